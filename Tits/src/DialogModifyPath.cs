/*
 * Collects a path rewrite for the items of one category and group: the text to replace, its
 * replacement, and whether thumbnail paths or item paths are changed. Data returns these as a
 * ModifyItem. Choosing a category refills the group list through DialogDuplicate.FillAuthors and
 * selects its first group. OldDirectory puts the same value in both path boxes, so the user edits
 * only the part that changes.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// グループの項目のパス (またはサムネイルのパス) の一部を置き換えるダイアログ
    /// </summary>
    public class DialogModifyPath : Dialog {
        /// <summary>
        /// 置換情報 (TitleClass.ModifyFilePath が使う)
        /// </summary>
        public class ModifyItem {
            public string Category;
            public string Author;
            public string OldPath;
            public string NewPath;
            /// <summary>真のときサムネイルのパス、偽のとき項目のパスを置き換える</summary>
            public bool Thumbnail;
        }

        private ComboBox cmbCategory;
        private ComboBox cmbAuthor;
        private TextBox txtOld;
        private TextBox txtNew;
        private CheckBox chkThumbnail;

        public DialogModifyPath() {
            this.Text = "パス名の変更";
            this.ClientSize = new Size(480, 190);
            // DropDownList limits the category to those already used by items, which are loaded at
            // the end of the constructor.
            this.cmbCategory = AddRow("分類", new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList });
            // The group box stays editable and is not among the required fields, so it may be left
            // empty.
            this.cmbAuthor = AddRow("グループ", new ComboBox());
            this.txtOld = AddRow("変更前のパス", new TextBox());
            this.txtNew = AddRow("変更後のパス", new TextBox());
            this.chkThumbnail = AddRow("", new CheckBox { Text = "サムネイルのパスを変更する" });
            this.cmbCategory.SelectedIndexChanged += (sender, e) => {
                DialogDuplicate.FillAuthors(cmbCategory, cmbAuthor);
                if (cmbAuthor.Items.Count > 0) {
                    cmbAuthor.SelectedIndex = 0;
                }
            };
            // Adding items does not select one, so the group list stays empty until a category is
            // picked.
            this.cmbCategory.Items.AddRange(Document.titles.GetCategories());
            // Only the category and the old path are required; an empty new path passes.
            AddOKCancel(() => Required(cmbCategory, "分類が空欄です。") && Required(txtOld, "変更前のパスが空欄です。"));
        }

        /// <summary>変更前のディレクトリ (変更前と変更後のパスの初期値)</summary>
        public string OldDirectory {
            get { return txtOld.Text; }
            set { txtOld.Text = value; txtNew.Text = value; }
        }

        public ModifyItem Data {
            get {
                // A new ModifyItem is built on every read, so later edits to the controls do not
                // change an item already taken.
                ModifyItem item = new ModifyItem();
                item.Category = cmbCategory.Text;
                item.Author = cmbAuthor.Text;
                item.OldPath = txtOld.Text;
                item.NewPath = txtNew.Text;
                item.Thumbnail = chkThumbnail.Checked;
                return item;
            }
        }
    }
}
