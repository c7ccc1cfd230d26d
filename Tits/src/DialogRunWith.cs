/*
 * Offers the programs stored in the programs table, sorted by name, as choices in an editable
 * combo with a browse button, and returns the chosen text through Path. On OK, a path not already
 * in the list is inserted as a new row. The row holds the file name as its name, the path itself,
 * and an empty third value. A failed insert is reported, but OK still succeeds. Both statements
 * run on the connection of Document.titles.CommandObject.
 */
using System;
using System.Data.OleDb;
using System.Drawing;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// Chooses the program (Path) that an item is run with. The programs table offers those used
    /// before; a program chosen anew is added to it on OK.
    /// </summary>
    public class DialogRunWith : Dialog {
        private ComboBox cmbPath;
        private OKCancel okCancel1;

        public DialogRunWith() {
            this.Text = "プログラムを指定して実行";
            this.ClientSize = new Size(500, 96);
            this.cmbPath = new ComboBox();
            AddRow("実行するプログラム", this.cmbPath, BrowseButton(this.cmbPath, new OpenFileDialog { Title = "プログラムの選択",
                Filter = "プログラム (*.exe)|*.exe|すべてのファイル (*.*)|*.*" }));
            try {
                // If reading fails, the error is shown and the dialog stays usable with whatever
                // paths were loaded.
                OleDbDataReader reader = NewCommand("SELECT path FROM programs ORDER BY name").ExecuteReader();
                while (reader.Read()) {
                    this.cmbPath.Items.Add(reader.GetString(0));
                }
                reader.Close();
            }
            catch (Exception ex) {
                MessageBox.Show("プログラム一覧の読み込みに失敗しました。\r\n" + ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            this.okCancel1 = AddOKCancel(() => {
                if (!Required(cmbPath, "プログラムが空欄です。")) {
                    return false;
                }
                // Contains matches exact text, so a path is inserted only when it is not in the
                // list exactly as typed.
                if (!cmbPath.Items.Contains(Path)) {
                    try {
                        OleDbCommand cmd = NewCommand("INSERT INTO programs VALUES(?, ?, ?)");
                        // System.IO.Path is written in full because the Path property hides it
                        // here; for example, C:\Apps\editor.exe is stored under the name editor.
                        cmd.Parameters.AddWithValue("@p0", System.IO.Path.GetFileNameWithoutExtension(Path));
                        cmd.Parameters.AddWithValue("@p1", Path);
                        cmd.Parameters.AddWithValue("@p2", "");
                        cmd.ExecuteNonQuery();
                    }
                    catch (Exception ex) {
                        MessageBox.Show("プログラム一覧への登録に失敗しました。\r\n" + ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }
                }
                return true;
            });
        }

        public string Path {
            get { return cmbPath.Text; }
        }

        private static OleDbCommand NewCommand(string sql) {
            // Every command uses the titles connection, which has to be open for ExecuteReader and
            // ExecuteNonQuery to run.
            return new OleDbCommand(sql, Document.titles.CommandObject.Connection);
        }
    }
}
