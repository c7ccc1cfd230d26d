using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// Chooses a backup of the database file to DBPath, or a restore from DBPath.
    /// </summary>
    public class DialogBackup : Dialog {
        private IContainer components;
        private RadioButton rbBackup;
        private RadioButton rbRestore;
        private Label label1;
        private BrowseFile fileDB;
        private OKCancel okCancel1;
        private ErrorProvider errorProvider1;

        public DialogBackup() {
            this.InitializeComponent();
            this.okCancel1.OnButtonClick += new OKCancel.OKCancelDelegate((buttons) => {
                if (buttons == OKCancel.Buttons.OK) {
                    errorProvider1.Clear();
                    if (DBPath == "") {
                        errorProvider1.SetError(fileDB, "ファイル名が空欄です。");
                        return;
                    }
                    if (Restore && !File.Exists(DBPath)) {
                        errorProvider1.SetError(fileDB, "ファイルが見つかりません。");
                        return;
                    }
                    this.DialogResult = DialogResult.OK;
                }
                else {
                    this.DialogResult = DialogResult.Cancel;
                }
            });
        }

        public bool Restore {
            get { return rbRestore.Checked; }
        }

        public string DBPath {
            get { return fileDB.FileName; }
        }

        private void rbBackup_CheckedChanged(object sender, EventArgs e) {
            fileDB.FileSave = rbBackup.Checked;
        }

        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent() {
            this.components = new Container();
            this.rbBackup = new RadioButton();
            this.rbRestore = new RadioButton();
            this.label1 = new Label();
            this.fileDB = new BrowseFile();
            this.okCancel1 = new OKCancel();
            this.errorProvider1 = new ErrorProvider(this.components);
            this.SuspendLayout();
            this.rbBackup.SetBounds(12, 12, 120, 20);
            this.rbBackup.Text = "バックアップ";
            this.rbBackup.Checked = true;
            this.rbBackup.CheckedChanged += new EventHandler(this.rbBackup_CheckedChanged);
            this.rbRestore.SetBounds(140, 12, 120, 20);
            this.rbRestore.Text = "リストア";
            this.label1.SetBounds(12, 45, 90, 14);
            this.label1.Text = "ファイル";
            this.fileDB.SetBounds(110, 40, 374, 25);
            this.fileDB.FileName = "";
            this.fileDB.FileSave = true;
            this.fileDB.Filter = "データベース (*.mdb)|*.mdb|すべてのファイル (*.*)|*.*";
            this.fileDB.InitalDirectory = "";
            this.fileDB.Title = "データベースファイルの選択";
            this.okCancel1.SetBounds(278, 76, 210, 41);
            this.errorProvider1.ContainerControl = this;
            this.AutoScaleDimensions = new SizeF(6F, 12F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(510, 122);
            this.Controls.AddRange(new Control[] { this.rbBackup, this.rbRestore, this.label1, this.fileDB, this.okCancel1 });
            this.Text = "バックアップ・リストア";
            this.ResumeLayout(false);
        }
    }
}
