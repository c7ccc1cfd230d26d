/*
 * Shows the entries of Document.history as one list row each and keeps each entry object in its
 * row's Tag, so SelectedItem can hand back that same object. Double-clicking a row, or pressing OK
 * with a row selected, closes the dialog with OK. Pressing OK with nothing selected shows an error
 * and makes the check return false. The sync button passes the selected entry's category and group
 * to OnSyncTreeView, so the caller can move its tree without closing the dialog.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// 開いた項目の履歴を一覧表示し、選んだ項目を返すダイアログ
    /// </summary>
    public class DialogHistory : Dialog {
        /// <summary>ツリービューの分類とグループのノードを選択する</summary>
        public delegate void SyncTreeView(string category, string author);

        /// <summary>「ツリーと同期」で呼ばれる</summary>
        public SyncTreeView OnSyncTreeView;

        private ListView listView1;

        public DialogHistory() {
            this.Text = "履歴";
            this.ClientSize = new Size(620, 360);
            this.listView1 = new ListView { View = View.Details, FullRowSelect = true, MultiSelect = false, HideSelection = false, Dock = DockStyle.Fill };
            foreach (string header in new string[] { "タイトル", "グループ", "分類", "パス", "備考" }) {
                this.listView1.Columns.Add(header, 120);
            }
            foreach (HistoryClass.HistoryItem item in Document.history.Items) {
                // The order of these values must match the headers above: caption, author,
                // category, path, info.
                ListViewItem lvi = new ListViewItem(new string[] { item.caption, item.author, item.category, item.path, item.info });
                lvi.Tag = item;
                this.listView1.Items.Add(lvi);
            }
            this.listView1.DoubleClick += (sender, e) => {
                // A double-click on empty space leaves nothing selected, so DialogResult is not
                // set.
                if (SelectedItem != null) {
                    this.DialogResult = DialogResult.OK;
                }
            };
            this.Controls.Add(this.listView1);
            AddOKCancel(() => {
                if (SelectedItem == null) {
                    MessageBox.Show("項目が選択されていません。", "エラー");
                }
                return SelectedItem != null;
            });
            // Brought to front after the OK row is added, so the Fill-docked list takes only the
            // space above that row.
            this.listView1.BringToFront();
            Button btnSync = new Button { Text = "ツリーと同期", Location = new Point(8, 6), AutoSize = true };
            btnSync.Click += new EventHandler(this.btnSync_Click);
            // The sync button is placed at a fixed position inside the container that holds OK and
            // Cancel.
            this.okCancel.Parent.Controls.Add(btnSync);
        }

        /// <summary>選択された履歴項目 (未選択のとき null)</summary>
        public HistoryClass.HistoryItem SelectedItem {
            get {
                // MultiSelect is off, so the first selected item is the only one.
                return (listView1.SelectedItems.Count > 0) ? (HistoryClass.HistoryItem)listView1.SelectedItems[0].Tag : null;
            }
        }

        private void btnSync_Click(object sender, EventArgs e) {
            if (SelectedItem != null && OnSyncTreeView != null) {
                OnSyncTreeView(SelectedItem.category, SelectedItem.author);
            }
        }
    }
}
