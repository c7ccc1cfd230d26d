using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// Asks for the category that a group node is moved to (NodeName). The list offers the
    /// categories in use and those of the categories table; a new name may be typed.
    /// </summary>
    public class DialogTreeNodeMove : Dialog {
        private ComboBox cmbCategory;
        private OKCancel okCancel1;

        public DialogTreeNodeMove() {
            this.Text = "ノードの移動";
            this.ClientSize = new Size(340, 96);
            this.cmbCategory = AddRow("移動先の分類", new ComboBox());
            try {
                this.cmbCategory.Items.AddRange(Document.titles.GetCategories());
                foreach (DataRow Row in new CategoryClass().Rows) {
                    if (!this.cmbCategory.Items.Contains((string)Row[0])) {
                        this.cmbCategory.Items.Add((string)Row[0]);
                    }
                }
            }
            catch (Exception ex) {
                MessageBox.Show("分類の読み込みに失敗しました。\r\n" + ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            this.okCancel1 = AddOKCancel(() => Required(cmbCategory, "移動先の分類が空欄です。"));
        }

        public string NodeName {
            get { return cmbCategory.Text; }
        }
    }
}
