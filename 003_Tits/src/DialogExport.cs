using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// Chooses an export or import (BackupClass) of one table and its text file. Only the titles
    /// table takes criteria (export) and the overwrite choice (import).
    /// </summary>
    public class DialogExport : Dialog {
        private IContainer components;
        private RadioButton rbExport;
        private RadioButton rbImport;
        private Label label1;
        private Label label2;
        private Label label3;
        private ComboBox cmbTable;
        private BrowseFile fileName;
        private CheckBox chkOverwrite;
        private TextBox txtCriteria;
        private OKCancel okCancel1;
        private ErrorProvider errorProvider1;

        public DialogExport() {
            this.InitializeComponent();
            this.cmbTable.Items.AddRange(new object[] { "titles", "categories", "types", "programs" });
            this.cmbTable.SelectedIndex = 0;
            this.okCancel1.OnButtonClick += new OKCancel.OKCancelDelegate((buttons) => {
                if (buttons == OKCancel.Buttons.OK) {
                    errorProvider1.Clear();
                    if (FileName == "") {
                        errorProvider1.SetError(fileName, "ファイル名が空欄です。");
                        return;
                    }
                    if (Import && !File.Exists(FileName)) {
                        errorProvider1.SetError(fileName, "ファイルが見つかりません。");
                        return;
                    }
                    this.DialogResult = DialogResult.OK;
                }
                else {
                    this.DialogResult = DialogResult.Cancel;
                }
            });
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
            get { return txtCriteria.Enabled ? txtCriteria.Text.Trim() : ""; }
        }

        private void UpdateState(object sender, EventArgs e) {
            bool titles = (cmbTable.Text == "titles");
            chkOverwrite.Enabled = titles && Import;
            txtCriteria.Enabled = titles && !Import;
            fileName.FileSave = !Import;
        }

        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent() {
            this.components = new Container();
            this.rbExport = new RadioButton();
            this.rbImport = new RadioButton();
            this.label1 = new Label();
            this.label2 = new Label();
            this.label3 = new Label();
            this.cmbTable = new ComboBox();
            this.fileName = new BrowseFile();
            this.chkOverwrite = new CheckBox();
            this.txtCriteria = new TextBox();
            this.okCancel1 = new OKCancel();
            this.errorProvider1 = new ErrorProvider(this.components);
            this.SuspendLayout();
            this.rbExport.SetBounds(12, 12, 120, 20);
            this.rbExport.Text = "エクスポート";
            this.rbExport.Checked = true;
            this.rbExport.CheckedChanged += new EventHandler(this.UpdateState);
            this.rbImport.SetBounds(140, 12, 120, 20);
            this.rbImport.Text = "インポート";
            this.label1.SetBounds(12, 45, 90, 14);
            this.label1.Text = "テーブル";
            this.cmbTable.SetBounds(110, 42, 150, 20);
            this.cmbTable.DropDownStyle = ComboBoxStyle.DropDownList;
            this.cmbTable.SelectedIndexChanged += new EventHandler(this.UpdateState);
            this.label2.SetBounds(12, 75, 90, 14);
            this.label2.Text = "ファイル";
            this.fileName.SetBounds(110, 70, 374, 25);
            this.fileName.FileName = "";
            this.fileName.Filter = "テキストファイル (*.txt)|*.txt|すべてのファイル (*.*)|*.*";
            this.fileName.InitalDirectory = "";
            this.fileName.Title = "ファイルの選択";
            this.label3.SetBounds(12, 107, 90, 14);
            this.label3.Text = "抽出条件 (WHERE)";
            this.txtCriteria.SetBounds(110, 104, 370, 19);
            this.chkOverwrite.SetBounds(110, 132, 370, 20);
            this.chkOverwrite.Text = "既存のタイトルを削除してから読み込む (上書き)";
            this.okCancel1.SetBounds(278, 162, 210, 41);
            this.errorProvider1.ContainerControl = this;
            this.AutoScaleDimensions = new SizeF(6F, 12F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(510, 208);
            this.Controls.AddRange(new Control[] { this.rbExport, this.rbImport, this.label1, this.cmbTable, this.label2,
                this.fileName, this.label3, this.txtCriteria, this.chkOverwrite, this.okCancel1 });
            this.Text = "エクスポート・インポート";
            this.ResumeLayout(false);
        }
    }
}
