/*
 * Collects pasted lines to register into titles. CSVText drops blank lines and returns the rest
 * unchanged. The OK check rejects empty input and any line whose comma-or-tab split gives fewer
 * than ten fields. The error names the first such line by its one-based position among the
 * non-blank lines.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// CSV (またはタブ区切り) の行を titles テーブルに登録するためのダイアログ
    /// </summary>
    public class DialogRegister : Dialog {
        private TextBox txtCSV;

        public DialogRegister() {
            this.Text = "CSV の登録";
            this.ClientSize = new Size(620, 330);
            this.Controls.Add(new Label { Dock = DockStyle.Top, Height = 44, Padding = new Padding(4),
                Text = "1 行に 1 項目を、コンマまたはタブで区切って入力します。\r\n"
                    + "主キー,タイトル,パス,サムネイル,グループ,分類,備考,オブジェクト区分,タグ,タイムスタンプ" });
            this.txtCSV = new TextBox { Multiline = true, WordWrap = false, ScrollBars = ScrollBars.Both, AcceptsReturn = true, Dock = DockStyle.Fill };
            this.Controls.Add(this.txtCSV);
            AddOKCancel(() => {
                string[] lines = CSVText;
                if (lines.Length == 0) {
                    MessageBox.Show("登録する行がありません。", "エラー");
                    return false;
                }
                // TitleClass.InsertCSV reads ten fields from every line.
                for (int i = 0; i < lines.Length; i++) {
                    // Counts fields rather than separators: nine separators make ten fields, a,b
                    // gives two, commas and tabs may be mixed, and extra fields pass.
                    if (lines[i].Split(',', '\t').Length < 10) {
                        // i + 1 counts only non-blank lines, so it can differ from the position in
                        // the text box when blank lines come earlier.
                        MessageBox.Show((i + 1) + " 行目の項目が 10 個に足りません。", "エラー");
                        return false;
                    }
                }
                return true;
            });
            this.txtCSV.BringToFront();
        }

        /// <summary>登録する行 (空行を除く)</summary>
        public string[] CSVText {
            get {
                List<string> lines = new List<string>();
                foreach (string line in txtCSV.Lines) {
                    // Whitespace-only lines are dropped, but the kept lines are returned without
                    // trimming.
                    if (line.Trim() != "") {
                        lines.Add(line);
                    }
                }
                return lines.ToArray();
            }
        }
    }
}
