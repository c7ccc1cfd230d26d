using System;
using System.Drawing;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// Lists the nodes of one tree level by the text the tree shows them with (level 0: the
    /// categories, else the groups of category), so that the main window can go to the one picked
    /// (SelectedItem).
    /// </summary>
    public class DialogNodePosition : Dialog {
        private ListBox listBox1;
        private OKCancel okCancel1;

        public DialogNodePosition(int level, string category) {
            this.ClientSize = new Size(296, 284);
            // 右の余白はエラーのアイコンの場所
            this.Padding = new Padding(12, 12, 24, 0);
            this.listBox1 = new ListBox { Sorted = true, Dock = DockStyle.Fill };
            this.listBox1.DoubleClick += new EventHandler(this.listBox1_DoubleClick);
            if (level == 0) {
                this.Text = "分類の位置";
                foreach (string s in Document.titles.GetCategories()) {
                    this.listBox1.Items.Add(s == "" ? "不明" : s);
                }
            }
            else {
                this.Text = "グループの位置 (" + category + ")";
                foreach (string s in Document.titles.GetAuthors(category)) {
                    this.listBox1.Items.Add(s == "" ? "(null)" : s);
                }
            }
            this.Controls.Add(this.listBox1);
            this.okCancel1 = AddOKCancel(() => listBox1.SelectedIndex >= 0 || Reject(listBox1, "ノードが選択されていません。"));
        }

        public string SelectedItem {
            get { return (string)listBox1.SelectedItem; }
        }

        private void listBox1_DoubleClick(object sender, EventArgs e) {
            if (listBox1.SelectedIndex >= 0) {
                this.DialogResult = DialogResult.OK;
            }
        }
    }
}
