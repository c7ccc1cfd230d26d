/*
 * Collects the settings for one export or import: the direction, a table and a file path, plus
 * criteria or an overwrite flag. It exposes them through read-only properties for the caller to
 * act on. UpdateState is hooked to the direction radio and the table combo. It enables the
 * criteria box only when exporting titles and the overwrite box only when importing titles, and it
 * switches the file picker between save and open modes. Overwrite and ExportCriteria check
 * Enabled, so a value entered earlier is ignored once its control is disabled.
 */
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// Chooses an export or import (BackupClass) of one table and its text file. Only the titles
    /// table takes criteria (export) and the overwrite choice (import).
    /// </summary>
    public class DialogExport : Dialog {
        private RadioButton rbExport;
        private RadioButton rbImport;
        private ComboBox cmbTable;
        private BrowseFile fileName;
        private CheckBox chkOverwrite;
        private TextBox txtCriteria;
        private OKCancel okCancel1;

        public DialogExport() {
            this.Text = "エクスポート・インポート";
            this.ClientSize = new Size(510, 208);
            this.rbExport = new RadioButton { Text = "エクスポート", Checked = true, AutoSize = true };
            this.rbImport = new RadioButton { Text = "インポート", AutoSize = true };
            // Only rbExport's CheckedChanged is hooked, because the two radios share one panel and
            // checking either one changes rbExport and so triggers UpdateState.
            AddRow("", new FlowLayoutPanel { AutoSize = true, Controls = { this.rbExport, this.rbImport } });
            this.cmbTable = AddRow("テーブル", new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList });
            this.fileName = AddRow("ファイル", new BrowseFile { InitalDirectory = "", Title = "ファイルの選択",
                Filter = "テキストファイル (*.txt)|*.txt|すべてのファイル (*.*)|*.*" });
            this.txtCriteria = AddRow("抽出条件 (WHERE)", new TextBox());
            this.chkOverwrite = AddRow("", new CheckBox { Text = "既存のタイトルを削除してから読み込む (上書き)" });
            this.rbExport.CheckedChanged += new EventHandler(this.UpdateState);
            this.cmbTable.SelectedIndexChanged += new EventHandler(this.UpdateState);
            this.cmbTable.Items.AddRange(new object[] { "titles", "categories", "types", "programs" });
            // The index is set after the handlers are hooked, so UpdateState runs once and the
            // initial enabled states match an export of titles.
            this.cmbTable.SelectedIndex = 0;
            // The file name must be filled in, and an import also needs the file to exist already;
            // an export accepts a file that does not exist yet.
            this.okCancel1 = AddOKCancel(() => Required(fileName, "ファイル名が空欄です。")
                && (!Import || File.Exists(FileName) || Reject(fileName, "ファイルが見つかりません。")));
        }

        public bool Import {
            get { return rbImport.Checked; }
        }

        public string TableName {
            get { return cmbTable.Text; }
        }

        public string FileName {
            get { return fileName.FileName; }
        }

        public bool Overwrite {
            get { return chkOverwrite.Enabled && chkOverwrite.Checked; }
        }

        public string ExportCriteria {
            // Empty means no criteria; whitespace-only text also becomes empty after Trim.
            get { return txtCriteria.Enabled ? txtCriteria.Text.Trim() : ""; }
        }

        private void UpdateState(object sender, EventArgs e) {
            // Compares the displayed text, so it depends on the combo holding exactly the four
            // names added in the constructor.
            bool titles = (cmbTable.Text == "titles");
            chkOverwrite.Enabled = titles && Import;
            txtCriteria.Enabled = titles && !Import;
            fileName.FileSave = !Import;
        }
    }
}
