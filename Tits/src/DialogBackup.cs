/*
 * Backup or restore dialog: a pair of radio buttons and a BrowseFile, which the caller reads
 * through Restore and DBPath after OK.
 */
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// Chooses a backup of the database file to DBPath, or a restore from DBPath.
    /// </summary>
    public class DialogBackup : Dialog {
        private RadioButton rbBackup;
        private RadioButton rbRestore;
        private BrowseFile fileDB;
        private OKCancel okCancel1;

        public DialogBackup() {
            this.Text = "バックアップ・リストア";
            this.ClientSize = new Size(510, 122);
            this.rbBackup = new RadioButton { Text = "バックアップ", Checked = true, AutoSize = true };
            this.rbRestore = new RadioButton { Text = "リストア", AutoSize = true };
            AddRow("", new FlowLayoutPanel { AutoSize = true, Controls = { this.rbBackup, this.rbRestore } });
            this.fileDB = AddRow("ファイル", new BrowseFile { FileSave = true, InitalDirectory = "", Title = "データベースファイルの選択",
                Filter = "データベース (*.mdb)|*.mdb|すべてのファイル (*.*)|*.*" });
            // A backup picks a file to write, so it browses with a save dialog; switching to
            // restore flips to an open dialog.
            this.rbBackup.CheckedChanged += (sender, e) => fileDB.FileSave = rbBackup.Checked;
            // OK needs a file name, and for a restore the file must already exist, while a backup
            // accepts a new path; an empty name stops at Required and a restore of a missing file
            // stops at Reject, both keeping the dialog open.
            this.okCancel1 = AddOKCancel(() => Required(fileDB, "ファイル名が空欄です。")
                && (!Restore || File.Exists(DBPath) || Reject(fileDB, "ファイルが見つかりません。")));
        }

        public bool Restore {
            get { return rbRestore.Checked; }
        }

        public string DBPath {
            get { return fileDB.FileName; }
        }
    }
}
