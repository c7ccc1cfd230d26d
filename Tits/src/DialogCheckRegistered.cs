/*
 * Search dialog for files not yet registered: the search button lists each file in the chosen
 * folder, optionally with its subfolders, that Document.titles.ExistsPath does not find. The
 * folder box starts from the SearchPath setting, and searching an existing folder saves it back.
 */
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
        private Label label2;
        private TextBox txtFolder;
        private CheckBox chkSubDirectory;
        private ListBox listBox1;

        public DialogCheckRegistered() {
            this.Text = "未登録ファイルを探す";
            this.ClientSize = new Size(578, 372);
            this.txtFolder = new TextBox { Text = Settings.Default.SearchPath };
            AddRow("フォルダ", this.txtFolder, BrowseButton(this.txtFolder, new FolderBrowserDialog()));
            Button btnCheck = new Button { Text = "検索" };
            btnCheck.Click += new EventHandler(this.btnCheck_Click);
            this.chkSubDirectory = AddRow("", new CheckBox { Text = "サブフォルダも検索する" }, btnCheck);
            this.label2 = AddRow("", new Label());
            this.listBox1 = AddRow("", new ListBox { HorizontalScrollbar = true, Height = 240 });
            // Close returns OK; the dialog has no other result.
            this.Controls.Add(new FlowLayoutPanel { Dock = DockStyle.Bottom, AutoSize = true, FlowDirection = FlowDirection.RightToLeft,
                Controls = { new Button { Text = "閉じる", DialogResult = DialogResult.OK } } });
        }

        private void btnCheck_Click(object sender, EventArgs e) {
            string folder = txtFolder.Text;
            if (!Directory.Exists(folder)) {
                MessageBox.Show("フォルダが見つかりません。" + folder, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            // Settings are saved only when the folder changed.
            if (Settings.Default.SearchPath != folder) {
                Settings.Default.SearchPath = folder;
                Settings.Default.Save();
            }
            Cursor.Current = Cursors.WaitCursor;
            try {
                listBox1.Items.Clear();
                // The whole file list is read before checking, so its length is the total reported
                // below.
                string[] files = Directory.GetFiles(folder, "*", chkSubDirectory.Checked ? SearchOption.AllDirectories : SearchOption.TopDirectoryOnly);
                foreach (string file in files) {
                    if (!Document.titles.ExistsPath(file)) {
                        listBox1.Items.Add(file);
                    }
                }
                // With 10 files found and 3 not registered, the label reads 10 件中 3 件が未登録です。
                label2.Text = files.Length.ToString() + " 件中 " + listBox1.Items.Count.ToString() + " 件が未登録です。";
            }
            catch (Exception ex) {
                MessageBox.Show("例外を検出。" + ex.Message, "エラー");
            }
            finally {
                // The wait cursor is reset in finally so a failure does not leave it showing.
                Cursor.Current = Cursors.Default;
            }
        }
    }
}
