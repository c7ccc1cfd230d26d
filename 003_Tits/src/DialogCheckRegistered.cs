using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using Tits.Properties;

namespace Tits {
    /// <summary>
    /// Lists the files of a folder whose paths are not registered. The folder is kept in the
    /// SearchPath setting for the next time.
    /// </summary>
    public class DialogCheckRegistered : Dialog {
        private Label label1;
        private Label label2;
        private TextBox txtFolder;
        private Button btnBrowse;
        private CheckBox chkSubDirectory;
        private Button btnCheck;
        private ListBox listBox1;
        private Button btnClose;
        private FolderBrowserDialog folderBrowserDialog1;

        public DialogCheckRegistered() {
            this.InitializeComponent();
            this.txtFolder.Text = Settings.Default.SearchPath;
        }

        private void btnBrowse_Click(object sender, EventArgs e) {
            folderBrowserDialog1.SelectedPath = txtFolder.Text;
            if (folderBrowserDialog1.ShowDialog() == DialogResult.OK) {
                txtFolder.Text = folderBrowserDialog1.SelectedPath;
            }
        }

        private void btnCheck_Click(object sender, EventArgs e) {
            string folder = txtFolder.Text;
            if (!Directory.Exists(folder)) {
                MessageBox.Show("フォルダが見つかりません。" + folder, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            if (Settings.Default.SearchPath != folder) {
                Settings.Default.SearchPath = folder;
                Settings.Default.Save();
            }
            Cursor.Current = Cursors.WaitCursor;
            try {
                listBox1.Items.Clear();
                string[] files = Directory.GetFiles(folder, "*", chkSubDirectory.Checked ? SearchOption.AllDirectories : SearchOption.TopDirectoryOnly);
                foreach (string file in files) {
                    if (!Document.titles.ExistsPath(file)) {
                        listBox1.Items.Add(file);
                    }
                }
                label2.Text = files.Length.ToString() + " 件中 " + listBox1.Items.Count.ToString() + " 件が未登録です。";
            }
            catch (Exception ex) {
                MessageBox.Show("例外を検出。" + ex.Message, "エラー");
            }
            finally {
                Cursor.Current = Cursors.Default;
            }
        }

        private void InitializeComponent() {
            this.label1 = new Label();
            this.label2 = new Label();
            this.txtFolder = new TextBox();
            this.btnBrowse = new Button();
            this.chkSubDirectory = new CheckBox();
            this.btnCheck = new Button();
            this.listBox1 = new ListBox();
            this.btnClose = new Button();
            this.folderBrowserDialog1 = new FolderBrowserDialog();
            this.SuspendLayout();
            this.label1.SetBounds(12, 15, 60, 14);
            this.label1.Text = "フォルダ";
            this.txtFolder.SetBounds(80, 12, 400, 19);
            this.btnBrowse.SetBounds(490, 10, 76, 23);
            this.btnBrowse.Text = "参照...";
            this.btnBrowse.Click += new EventHandler(this.btnBrowse_Click);
            this.chkSubDirectory.SetBounds(80, 40, 250, 20);
            this.chkSubDirectory.Text = "サブフォルダも検索する";
            this.btnCheck.SetBounds(490, 38, 76, 23);
            this.btnCheck.Text = "検索";
            this.btnCheck.Click += new EventHandler(this.btnCheck_Click);
            this.label2.SetBounds(12, 68, 550, 14);
            this.listBox1.SetBounds(12, 88, 554, 240);
            this.listBox1.HorizontalScrollbar = true;
            this.btnClose.SetBounds(484, 336, 82, 28);
            this.btnClose.Text = "閉じる";
            this.btnClose.DialogResult = DialogResult.OK;
            this.AutoScaleDimensions = new SizeF(6F, 12F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(578, 372);
            this.Controls.AddRange(new Control[] { this.label1, this.txtFolder, this.btnBrowse, this.chkSubDirectory, this.btnCheck,
                this.label2, this.listBox1, this.btnClose });
            this.Text = "未登録ファイルを探す";
            this.ResumeLayout(false);
        }
    }
}
