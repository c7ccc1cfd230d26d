using System;
using System.ComponentModel;
using System.Data.OleDb;
using System.Drawing;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// Chooses the program (Path) that an item is run with. The programs table offers those used
    /// before; a program chosen anew is added to it on OK.
    /// </summary>
    public class DialogRunWith : Dialog {
        private IContainer components;
        private Label label1;
        private ComboBox cmbPath;
        private Button btnBrowse;
        private OpenFileDialog openFileDialog1;
        private OKCancel okCancel1;
        private ErrorProvider errorProvider1;

        public DialogRunWith() {
            this.InitializeComponent();
            try {
                OleDbDataReader reader = NewCommand("SELECT path FROM programs ORDER BY name").ExecuteReader();
                while (reader.Read()) {
                    this.cmbPath.Items.Add(reader.GetString(0));
                }
                reader.Close();
            }
            catch (Exception ex) {
                MessageBox.Show("プログラム一覧の読み込みに失敗しました。\r\n" + ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            this.okCancel1.OnButtonClick += new OKCancel.OKCancelDelegate((buttons) => {
                if (buttons == OKCancel.Buttons.OK) {
                    errorProvider1.Clear();
                    if (Path == "") {
                        errorProvider1.SetError(cmbPath, "プログラムが空欄です。");
                        return;
                    }
                    if (!cmbPath.Items.Contains(Path)) {
                        try {
                            OleDbCommand cmd = NewCommand("INSERT INTO programs VALUES(?, ?, ?)");
                            cmd.Parameters.AddWithValue("@p0", System.IO.Path.GetFileNameWithoutExtension(Path));
                            cmd.Parameters.AddWithValue("@p1", Path);
                            cmd.Parameters.AddWithValue("@p2", "");
                            cmd.ExecuteNonQuery();
                        }
                        catch (Exception ex) {
                            MessageBox.Show("プログラム一覧への登録に失敗しました。\r\n" + ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        }
                    }
                    this.DialogResult = DialogResult.OK;
                }
                else {
                    this.DialogResult = DialogResult.Cancel;
                }
            });
        }

        public string Path {
            get { return cmbPath.Text; }
        }

        private static OleDbCommand NewCommand(string sql) {
            return new OleDbCommand(sql, Document.titles.CommandObject.Connection);
        }

        private void btnBrowse_Click(object sender, EventArgs e) {
            if (openFileDialog1.ShowDialog() == DialogResult.OK) {
                cmbPath.Text = openFileDialog1.FileName;
            }
        }

        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent() {
            this.components = new Container();
            this.label1 = new Label();
            this.cmbPath = new ComboBox();
            this.btnBrowse = new Button();
            this.openFileDialog1 = new OpenFileDialog();
            this.okCancel1 = new OKCancel();
            this.errorProvider1 = new ErrorProvider(this.components);
            this.SuspendLayout();
            this.label1.SetBounds(12, 12, 300, 14);
            this.label1.Text = "実行するプログラム";
            this.cmbPath.SetBounds(12, 32, 380, 20);
            this.btnBrowse.SetBounds(404, 30, 76, 23);
            this.btnBrowse.Text = "参照...";
            this.btnBrowse.Click += new EventHandler(this.btnBrowse_Click);
            this.openFileDialog1.Filter = "プログラム (*.exe)|*.exe|すべてのファイル (*.*)|*.*";
            this.openFileDialog1.Title = "プログラムの選択";
            this.okCancel1.SetBounds(274, 64, 210, 41);
            this.errorProvider1.ContainerControl = this;
            this.AutoScaleDimensions = new SizeF(6F, 12F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(500, 110);
            this.Controls.AddRange(new Control[] { this.label1, this.cmbPath, this.btnBrowse, this.okCancel1 });
            this.Text = "プログラムを指定して実行";
            this.ResumeLayout(false);
        }
    }
}
