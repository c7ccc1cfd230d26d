/*
 * Every image of the given list becomes one large-icon item labelled with its index, in list
 * order, so an item's position equals its image index. SelectedIndex can therefore serve directly
 * as a node's image index. OK is refused without a selection, and a double-click on a selected
 * item sets the OK result.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// Shows every image of the tree's image list; SelectedIndex is the one picked for a node.
    /// </summary>
    public class DialogSelectNodeIcon : Dialog {
        private ListView listView1;
        private OKCancel okCancel1;

        public DialogSelectNodeIcon(ImageList imageList) {
            this.Text = "アイコンの選択";
            this.ClientSize = new Size(336, 246);
            // 右の余白はエラーのアイコンの場所
            this.Padding = new Padding(12, 12, 24, 0);
            this.listView1 = new ListView { View = View.LargeIcon, MultiSelect = false, HideSelection = false, Dock = DockStyle.Fill };
            this.listView1.DoubleClick += new EventHandler(this.listView1_DoubleClick);
            this.listView1.LargeImageList = imageList;
            for (int i = 0; i < imageList.Images.Count; i++) {
                this.listView1.Items.Add(i.ToString(), i);
            }
            this.Controls.Add(this.listView1);
            this.okCancel1 = AddOKCancel(() => SelectedIndex >= 0 || Reject(listView1, "アイコンが選択されていません。"));
        }

        public int SelectedIndex {
            // Returns -1 when nothing is selected; with MultiSelect off, at most one index is
            // present.
            get { return listView1.SelectedIndices.Count > 0 ? listView1.SelectedIndices[0] : -1; }
        }

        private void listView1_DoubleClick(object sender, EventArgs e) {
            if (SelectedIndex >= 0) {
                this.DialogResult = DialogResult.OK;
            }
        }
    }
}
