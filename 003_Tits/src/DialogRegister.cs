using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// CSV (またはタブ区切り) の行を titles テーブルに登録するためのダイアログ
    /// </summary>
    public class DialogRegister : Dialog {
        private IContainer components;
        private TextBox txtCSV;
        private Button btnPaste;
        private OKCancel okCancel1;
        private ErrorProvider errorProvider1;

        public DialogRegister() {
            this.InitializeComponent();
            this.okCancel1.OnButtonClick += (buttons) => {
                if (buttons == OKCancel.Buttons.OK) {
                    errorProvider1.Clear();
                    string[] lines = CSVText;
                    if (lines.Length == 0) {
                        errorProvider1.SetError(txtCSV, "登録する行がありません。");
                        return;
                    }
                    // TitleClass.InsertCSV reads ten fields from every line.
                    for (int i = 0; i < lines.Length; i++) {
                        if (lines[i].Split(',', '\t').Length < 10) {
                            errorProvider1.SetError(txtCSV, (i + 1) + " 行目の項目が 10 個に足りません。");
                            return;
                        }
                    }
                    this.DialogResult = DialogResult.OK;
                }
                else {
                    this.DialogResult = DialogResult.Cancel;
                }
            };
        }

        /// <summary>登録する行 (空行を除く)</summary>
        public string[] CSVText {
            get {
                List<string> lines = new List<string>();
                foreach (string line in txtCSV.Lines) {
                    if (line.Trim() != "") {
                        lines.Add(line);
                    }
                }
                return lines.ToArray();
            }
        }

        private void btnPaste_Click(object sender, EventArgs e) {
            this.txtCSV.Paste();
        }

        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent() {
            this.components = new Container();
            this.txtCSV = new TextBox();
            this.btnPaste = new Button();
            this.okCancel1 = new OKCancel();
            this.errorProvider1 = new ErrorProvider(this.components);
            this.SuspendLayout();
            this.Controls.Add(new Label {
                Text = "1 行に 1 項目を、コンマまたはタブで区切って入力します。\r\n"
                    + "主キー,タイトル,パス,サムネイル,グループ,分類,備考,オブジェクト区分,タグ,タイムスタンプ",
                AutoSize = true, Location = new Point(12, 9) });
            this.txtCSV.Multiline = true;
            this.txtCSV.WordWrap = false;
            this.txtCSV.ScrollBars = ScrollBars.Both;
            this.txtCSV.AcceptsReturn = true;
            this.txtCSV.SetBounds(12, 40, 576, 240);
            this.btnPaste.SetBounds(12, 292, 82, 28);
            this.btnPaste.Text = "貼り付け";
            this.btnPaste.Click += new EventHandler(this.btnPaste_Click);
            this.okCancel1.SetBounds(415, 286, 178, 41);
            this.errorProvider1.ContainerControl = this;
            this.ClientSize = new Size(620, 330);
            this.Controls.AddRange(new Control[] { this.txtCSV, this.btnPaste, this.okCancel1 });
            this.Text = "CSV の登録";
            this.ResumeLayout(false);
        }
    }
}
