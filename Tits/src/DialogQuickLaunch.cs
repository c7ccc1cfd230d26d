/*
 * Edits the list of quick-launch programs, keeping each QuickLaunchItem in its row's Tag. The
 * caller sets Items, the user adds or deletes rows, and the caller then reads Items and IsDirty.
 * The rows are the only storage, so Items builds a new array from them on each read. Any add or
 * delete sets IsDirty and nothing here resets it, even when a deletion undoes an addition. The OK
 * check returns true, and nothing is saved by the dialog itself.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// クィック起動のプログラム (ツールバーのボタン) を追加・削除するダイアログ
    /// </summary>
    public class DialogQuickLaunch : Dialog {
        private ListView listView1;
        private TextBox txtName;
        private BrowseFile filePath;

        public DialogQuickLaunch() {
            this.Text = "クィック起動";
            this.ClientSize = new Size(480, 340);
            this.listView1 = new ListView { View = View.Details, FullRowSelect = true, HideSelection = false, Dock = DockStyle.Fill };
            this.listView1.Columns.Add("名前", 120);
            this.listView1.Columns.Add("パス", 320);
            this.txtName = new TextBox { Location = new Point(80, 8), Width = 200 };
            this.filePath = new BrowseFile { Location = new Point(80, 36), Width = 300, Title = "プログラムの選択",
                Filter = "プログラム (*.exe)|*.exe|すべてのファイル (*.*)|*.*" };
            Button btnDelete = new Button { Text = "削除", Location = new Point(390, 4), AutoSize = true };
            Button btnAdd = new Button { Text = "追加", Location = new Point(390, 34), AutoSize = true };
            btnDelete.Click += new EventHandler(this.btnDelete_Click);
            btnAdd.Click += new EventHandler(this.btnAdd_Click);
            Panel panel = new Panel { Dock = DockStyle.Bottom, Height = 66 };
            panel.Controls.AddRange(new Control[] { new Label { Text = "名前", AutoSize = true, Location = new Point(8, 11) }, this.txtName,
                new Label { Text = "プログラム", AutoSize = true, Location = new Point(8, 40) }, this.filePath, btnDelete, btnAdd });
            this.Controls.Add(panel);
            AddOKCancel(() => true);
            // The bottom panel and the OK row are added first; the list is added last and brought
            // to front, so its Fill docking takes only the space above them.
            this.Controls.Add(this.listView1);
            this.listView1.BringToFront();
        }

        /// <summary>一覧が変更されたとき真</summary>
        public bool IsDirty { get; private set; }

        /// <summary>クィック起動の項目</summary>
        public QuickLaunchItem[] Items {
            get {
                List<QuickLaunchItem> items = new List<QuickLaunchItem>();
                foreach (ListViewItem lvi in listView1.Items) {
                    items.Add((QuickLaunchItem)lvi.Tag);
                }
                return items.ToArray();
            }
            set {
                // Setting Items replaces the rows without touching IsDirty, so loading the stored
                // list does not count as a change.
                listView1.Items.Clear();
                foreach (QuickLaunchItem item in value) {
                    this.AddItem(item);
                }
            }
        }

        private void AddItem(QuickLaunchItem item) {
            ListViewItem lvi = new ListViewItem(new string[] { item.Name, item.Path });
            lvi.Tag = item;
            listView1.Items.Add(lvi);
        }

        /// <summary>名前が空欄のときはファイル名を名前にする</summary>
        private void btnAdd_Click(object sender, EventArgs e) {
            // Earlier error marks are cleared before the path is checked again.
            errors.Clear();
            if (!Required(filePath, "プログラムのパスが空欄です。")) {
                return;
            }
            QuickLaunchItem item = new QuickLaunchItem();
            item.Path = filePath.FileName;
            // With no name given, the file name without its extension is used; for example,
            // C:\Tools\viewer.exe is named viewer.
            item.Name = (txtName.Text == "") ? Path.GetFileNameWithoutExtension(filePath.FileName) : txtName.Text;
            this.AddItem(item);
            // Both inputs are emptied so the next add starts blank.
            this.txtName.Text = "";
            this.filePath.FileName = "";
            IsDirty = true;
        }

        private void btnDelete_Click(object sender, EventArgs e) {
            // Each removal shrinks SelectedItems, so the loop keeps taking the first selected row
            // until none remain, which covers several selected rows.
            while (listView1.SelectedItems.Count > 0) {
                listView1.Items.Remove(listView1.SelectedItems[0]);
                IsDirty = true;
            }
        }
    }
}
