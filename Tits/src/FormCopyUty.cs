/*
 * Tab-separated path text dropped on the form or its log list is copied path by path into the
 * folder in cmbTarget. Each success or failure is logged and summed up in label2. After a drop,
 * that folder moves to the top of the target list, which is rewritten to TargetFile and read back
 * at construction. Directories are copied recursively.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using Tits.Properties;

namespace Tits {
    /// <summary>
    /// Copy utility: the paths dragged from the main list (tab-separated text) are copied, files
    /// and whole directories, into the chosen folder. The folders used are kept in the file
    /// Resources.CopyTarget beside the settings. The main window keeps one instance, so closing
    /// only hides it.
    /// </summary>
    public class FormCopyUty : Form {
        private Label label1;
        private ComboBox cmbTarget;
        private Button btnBrowse;
        private CheckBox chkOverwrite;
        private Label label2;
        private ListBox listBox1;

        public FormCopyUty() {
            this.InitializeComponent();
            // A missing or unreadable list is ignored and the combo starts empty; otherwise the
            // first saved folder, the most recent, is preselected.
            try {
                if (File.Exists(TargetFile)) {
                    this.cmbTarget.Items.AddRange(File.ReadAllLines(TargetFile));
                    if (this.cmbTarget.Items.Count > 0) {
                        this.cmbTarget.SelectedIndex = 0;
                    }
                }
            }
            catch (Exception) {
            }
        }

        private static string TargetFile {
            get { return Application.UserAppDataPath + "\\" + Resources.CopyTarget; }
        }

        /// <summary>
        /// Also wired to DragEnter; unless the effect is set to Copy, the drop is refused. Non-text
        /// data keeps the default effect, None.
        /// </summary>
        private void Target_DragOver(object sender, DragEventArgs e) {
            if (e.Data.GetDataPresent(DataFormats.StringFormat)) {
                e.Effect = DragDropEffects.Copy;
            }
        }

        private void Target_DragDrop(object sender, DragEventArgs e) {
            if (!e.Data.GetDataPresent(DataFormats.StringFormat)) {
                return;
            }
            string folder = cmbTarget.Text;
            // The folder is checked once before any copy, so a wrong target stops the whole drop
            // instead of failing every path.
            if (!Directory.Exists(folder)) {
                MessageBox.Show("コピー先のフォルダが見つかりません。" + folder, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            // For example, "a\tb" yields two paths. A trailing tab yields an empty path, which
            // fails and is logged.
            string[] paths = ((string)e.Data.GetData(DataFormats.StringFormat)).Split('\t');
            int count = 0;
            Cursor.Current = Cursors.WaitCursor;
            foreach (string path in paths) {
                try {
                    CopyPath(path, folder);
                    listBox1.Items.Add("コピー: " + path);
                    count++;
                }
                catch (Exception ex) {
                    listBox1.Items.Add("失敗: " + path + " (" + ex.Message + ")");
                }
            }
            Cursor.Current = Cursors.Default;
            // Scrolls so the newest log line is visible.
            listBox1.TopIndex = listBox1.Items.Count - 1;
            label2.Text = paths.Length.ToString() + " 件中 " + count.ToString() + " 件を " + folder + " にコピーしました。";
            SaveTarget(folder);
        }

        private void CopyPath(string source, string folder) {
            // Trailing separators are trimmed so that C:\a\ still yields the name a.
            string name = Path.GetFileName(source.TrimEnd('\\', '/'));
            if (Directory.Exists(source)) {
                string target = Path.Combine(folder, name);
                // CreateDirectory raises no error if the folder exists; each entry then copies
                // into it, so folder x becomes target\x with the same tree.
                Directory.CreateDirectory(target);
                foreach (string entry in Directory.GetFileSystemEntries(source)) {
                    CopyPath(entry, target);
                }
            }
            else {
                // An existing file of the same name is overwritten only when the checkbox is
                // ticked; otherwise the copy throws and the path is logged as failed.
                File.Copy(source, Path.Combine(folder, name), chkOverwrite.Checked);
            }
        }

        private void SaveTarget(string folder) {
            // Removing and then inserting keeps one entry per folder, newest first.
            if (cmbTarget.Items.Contains(folder)) {
                cmbTarget.Items.Remove(folder);
            }
            cmbTarget.Items.Insert(0, folder);
            cmbTarget.SelectedIndex = 0;
            List<string> lines = new List<string>();
            foreach (object item in cmbTarget.Items) {
                lines.Add((string)item);
            }
            try {
                File.WriteAllLines(TargetFile, lines.ToArray());
            }
            catch (Exception ex) {
                MessageBox.Show("コピー先一覧の保存に失敗しました。" + ex.Message, "エラー");
            }
        }

        private void FormCopyUty_FormClosing(object sender, FormClosingEventArgs e) {
            // Other close reasons, such as the application exiting, still close the form.
            if (e.CloseReason == CloseReason.UserClosing) {
                e.Cancel = true;
                this.Visible = false;
            }
        }

        private void InitializeComponent() {
            this.label1 = new Label();
            this.cmbTarget = new ComboBox();
            this.btnBrowse = Dialog.BrowseButton(this.cmbTarget, new FolderBrowserDialog());
            this.chkOverwrite = new CheckBox();
            this.label2 = new Label();
            this.listBox1 = new ListBox();
            this.SuspendLayout();
            this.label1.SetBounds(12, 15, 70, 14);
            this.label1.Text = "コピー先";
            this.cmbTarget.SetBounds(86, 12, 300, 20);
            this.cmbTarget.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.btnBrowse.SetBounds(394, 10, 76, 23);
            this.btnBrowse.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.chkOverwrite.SetBounds(86, 38, 300, 20);
            this.chkOverwrite.Text = "同名のファイルを上書きする";
            this.label2.SetBounds(12, 64, 458, 14);
            this.label2.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.label2.Text = "一覧の項目をここにドラッグするとコピー先にコピーします。";
            this.listBox1.SetBounds(12, 84, 458, 160);
            this.listBox1.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.listBox1.HorizontalScrollbar = true;
            this.listBox1.AllowDrop = true;
            this.listBox1.DragEnter += new DragEventHandler(this.Target_DragOver);
            this.listBox1.DragOver += new DragEventHandler(this.Target_DragOver);
            this.listBox1.DragDrop += new DragEventHandler(this.Target_DragDrop);
            this.AllowDrop = true;
            this.DragEnter += new DragEventHandler(this.Target_DragOver);
            this.DragOver += new DragEventHandler(this.Target_DragOver);
            this.DragDrop += new DragEventHandler(this.Target_DragDrop);
            this.AutoScaleDimensions = new SizeF(6F, 12F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(482, 256);
            this.Controls.AddRange(new Control[] { this.label1, this.cmbTarget, this.btnBrowse, this.chkOverwrite, this.label2, this.listBox1 });
            this.ShowInTaskbar = false;
            this.TopMost = true;
            this.Text = "コピー";
            this.FormClosing += new FormClosingEventHandler(this.FormCopyUty_FormClosing);
            this.ResumeLayout(false);
        }
    }
}
