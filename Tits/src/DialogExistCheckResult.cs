/*
 * Builds a read-only report of registered items whose paths are missing on disk. When the form
 * loads, it queries the titles store for rows of type 0 or 1 ordered by n and tests each path as
 * both a file and a directory. A list row is added only when neither exists. The header label then
 * shows how many rows were checked and how many were missing. Nothing is written back, and the
 * only button closes the dialog with OK.
 */
using System;
using System.Data;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// Lists the registered files and directories (types 0 and 1) whose paths no longer exist.
    /// The check runs when the dialog loads.
    /// </summary>
    public class DialogExistCheckResult : Dialog {
        private Label label1;
        private ListView listView1;

        public DialogExistCheckResult() {
            this.Text = "存在チェックの結果";
            this.ClientSize = new Size(684, 376);
            this.label1 = new Label { Dock = DockStyle.Top, Height = 24, Padding = new Padding(8, 8, 8, 0) };
            this.listView1 = new ListView { View = View.Details, FullRowSelect = true, Dock = DockStyle.Fill };
            this.listView1.Columns.Add("主キー", 60);
            this.listView1.Columns.Add("タイトル", 160);
            this.listView1.Columns.Add("パス", 260);
            this.listView1.Columns.Add("分類", 80);
            this.listView1.Columns.Add("グループ", 80);
            Button btnClose = new Button { Text = "閉じる", DialogResult = DialogResult.OK };
            // The Fill-docked list comes first in the collection, so it is docked after the top
            // label and the bottom button panel and takes only the space they leave.
            this.Controls.AddRange(new Control[] { this.listView1, this.label1,
                new FlowLayoutPanel { Dock = DockStyle.Bottom, AutoSize = true, FlowDirection = FlowDirection.RightToLeft, Controls = { btnClose } } });
            this.AcceptButton = btnClose;
            this.Load += new EventHandler(this.DialogExistCheckResult_Load);
        }

        private void DialogExistCheckResult_Load(object sender, EventArgs e) {
            Cursor.Current = Cursors.WaitCursor;
            try {
                // A null table is treated as a failed query, and the reason shown comes from
                // ErrorMessage; the list then stays empty.
                DataTable dt = Document.titles.Query("type IN (0, 1) ORDER BY n");
                if (dt == null) {
                    MessageBox.Show("チェックに失敗しました。" + Document.titles.ErrorMessage, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    return;
                }
                foreach (DataRow Row in dt.Rows) {
                    // Column 2 is taken as the path, and columns 1, 5 and 4 below fill the title,
                    // category and group columns, so the query's column order must match the
                    // list's columns.
                    string path = (string)Row[2];
                    // Testing both File and Directory lets one check cover type 0 and type 1 rows
                    // without reading the type column.
                    if (File.Exists(path) || Directory.Exists(path)) {
                        continue;
                    }
                    ListViewItem lv = new ListViewItem(Row[0].ToString());
                    lv.SubItems.AddRange(new string[] { (string)Row[1], path, (string)Row[5], (string)Row[4] });
                    this.listView1.Items.Add(lv);
                }
                // Counts all rows read against the rows listed; for example, 120 rows read with 5
                // missing puts 120 first and 5 second in the label.
                this.label1.Text = dt.Rows.Count.ToString() + " 件中 " + this.listView1.Items.Count.ToString() + " 件のパスが存在しません。";
            }
            finally {
                // Runs in finally so the cursor is restored even on the early return after a
                // failed query.
                Cursor.Current = Cursors.Default;
            }
        }
    }
}
