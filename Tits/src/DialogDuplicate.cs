/*
 * Dialog asking for the category and group to copy an item to. Categories come from the categories
 * table, and each change of the category text refills the group choices from
 * Document.titles.GetAuthors for that category. OK always closes.
 */
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// 項目の複製先の分類とグループを選ぶダイアログ
    /// </summary>
    public class DialogDuplicate : Dialog {
        private ComboBox cmbCategory;
        private ComboBox cmbAuthor;

        public DialogDuplicate() {
            this.Text = "項目の複製";
            this.ClientSize = new Size(400, 110);
            this.cmbCategory = AddRow("複製先の分類", new ComboBox());
            this.cmbAuthor = AddRow("複製先のグループ", new ComboBox());
            this.cmbCategory.TextChanged += (sender, e) => FillAuthors(cmbCategory, cmbAuthor);
            // The caller checks the group itself after OK.
            AddOKCancel(() => true);
            try {
                foreach (DataRow Row in new CategoryClass().Rows) {
                    // Only the first column of each row is used, as the category name.
                    this.cmbCategory.Items.Add((string)Row[0]);
                }
                if (this.cmbCategory.Items.Count > 0) {
                    // Selecting the first category changes its text, which fills the group choices
                    // for it.
                    this.cmbCategory.SelectedIndex = 0;
                }
            }
            catch (Exception ex) {
                // On a read failure the dialog still opens, with an empty category list.
                MessageBox.Show("初期化に失敗しました。\r\n" + ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// 分類 cat のグループを author の候補にする。入力済みのグループ名は残す
        /// </summary>
        internal static void FillAuthors(ComboBox cat, ComboBox author) {
            // The group text is saved and put back because clearing Items can reset it, so a name
            // set by the caller or typed by the user survives a category change.
            string text = author.Text;
            author.Items.Clear();
            author.Items.AddRange(Document.titles.GetAuthors(cat.Text));
            author.Text = text;
        }

        /// <summary>複製先の分類 (新しい分類名も入力できる)</summary>
        public string Category {
            get { return cmbCategory.Text; }
            set { cmbCategory.Text = value; }
        }

        /// <summary>複製先のグループ (呼び出し側が現在のグループを渡す)</summary>
        public string Author {
            get { return cmbAuthor.Text; }
            set { cmbAuthor.Text = value; }
        }
    }
}
