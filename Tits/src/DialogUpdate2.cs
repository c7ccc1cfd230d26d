/*
 * Collects a primary-key range, optional category and group filters, and either a target column
 * with a new value or delete mode, and turns them into one SQL statement. cmbField's index picks
 * both the label and the entry of Columns, so the two lists must stay in the same order. The OK
 * check rejects a reversed range and, in update mode, non-integer text for the numeric columns;
 * that check is what lets SQL parse the value.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// 主キーの範囲 (と分類、グループ) の項目を一括して更新または削除する SQL を作るダイアログ
    /// </summary>
    public class DialogUpdate2 : Dialog {
        // 更新できる列 (cmbField の並び順)。6 番目からは数値の列
        private static readonly string[] Columns = { "caption", "path", "image", "author", "category", "info", "type", "tag" };

        private NumericUpDown spinBegin;
        private NumericUpDown spinEnd;
        private ComboBox cmbCategory;
        private ComboBox cmbAuthor;
        private ComboBox cmbField;
        private TextBox txtValue;
        private bool deleteMode;

        public DialogUpdate2() {
            this.ClientSize = new Size(400, 220);
            this.spinBegin = AddRow("開始主キー", new NumericUpDown { Maximum = int.MaxValue });
            this.spinEnd = AddRow("終了主キー", new NumericUpDown { Maximum = int.MaxValue });
            this.cmbCategory = AddRow("対象の分類", new ComboBox());
            this.cmbAuthor = AddRow("対象のグループ", new ComboBox());
            this.cmbField = AddRow("更新する項目", new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList });
            this.txtValue = AddRow("新しい値", new TextBox());
            this.cmbField.Items.AddRange(new object[] { "タイトル", "パス", "サムネイル", "グループ", "分類", "備考", "オブジェクト区分", "タグ" });
            // Index 5 is the info column (備考), so it is the default target.
            this.cmbField.SelectedIndex = 5;
            this.cmbCategory.TextChanged += (sender, e) => DialogDuplicate.FillAuthors(cmbCategory, cmbAuthor);
            this.cmbCategory.Items.AddRange(Document.titles.GetCategories());
            // Setting the property rather than the field also sets the title and enables the field
            // and value boxes.
            this.DeleteMode = false;
            AddOKCancel(() => {
                int n;
                if (spinBegin.Value > spinEnd.Value) {
                    errors.SetError(spinEnd, "終了主キーが開始主キーより小さくなっています。");
                    return false;
                }
                // Indices 6 and 7 (type, tag) are the integer columns; for example, "abc" for tag
                // is refused here.
                if (!deleteMode && cmbField.SelectedIndex >= 6 && !int.TryParse(txtValue.Text, out n)) {
                    errors.SetError(txtValue, "数値を入力してください。");
                    return false;
                }
                return true;
            });
            // A single selected item gives only the begin key.
            this.Load += (sender, e) => {
                // If only the begin key was set, the end key stays 0 and is raised to match,
                // giving a one-key range such as 42 to 42.
                if (spinEnd.Value < spinBegin.Value) {
                    spinEnd.Value = spinBegin.Value;
                }
            };
        }

        /// <summary>真のとき削除モード、偽のとき更新モード</summary>
        public bool DeleteMode {
            get { return deleteMode; }
            set {
                deleteMode = value;
                this.Text = value ? "一括削除" : "一括更新";
                this.cmbField.Enabled = !value;
                this.txtValue.Enabled = !value;
            }
        }

        public int PKeyBegin {
            get { return (int)spinBegin.Value; }
            set { spinBegin.Value = value; }
        }

        public int PKeyEnd {
            get { return (int)spinEnd.Value; }
            set { spinEnd.Value = value; }
        }

        /// <summary>対象の分類 (空欄のときは条件にしない)</summary>
        public string Category {
            get { return cmbCategory.Text; }
            set { cmbCategory.Text = value; }
        }

        /// <summary>対象のグループ (空欄のときは条件にしない)</summary>
        public string Author {
            get { return cmbAuthor.Text; }
            set { cmbAuthor.Text = value; }
        }

        /// <summary>
        /// 実行する UPDATE 文、削除モードでは DELETE 文。TitleClass.Execute が文だけを受け取るので、
        /// 値はリテラルとして埋め込む (文字列は引用符を二重にする)。
        /// </summary>
        public string SQL {
            get {
                // BETWEEN is inclusive, so the range 10 to 12 covers keys 10, 11 and 12.
                string where = " WHERE n BETWEEN " + PKeyBegin + " AND " + PKeyEnd;
                if (Category != "") {
                    where += " AND category='" + Category.Replace("'", "''") + "'";
                }
                if (Author != "") {
                    where += " AND author='" + Author.Replace("'", "''") + "'";
                }
                if (deleteMode) {
                    return "DELETE FROM titles" + where;
                }
                // Numeric text is re-parsed and printed as a plain integer, so " 7" becomes 7.
                // Text values are quoted with their quotes doubled, so it's becomes 'it''s'.
                string value = (cmbField.SelectedIndex >= 6) ? int.Parse(txtValue.Text).ToString() : "'" + txtValue.Text.Replace("'", "''") + "'";
                // For example, tag with value 3 and keys 1 to 5 gives UPDATE titles SET [tag]=3
                // WHERE n BETWEEN 1 AND 5.
                return "UPDATE titles SET [" + Columns[cmbField.SelectedIndex] + "]=" + value + where;
            }
        }
    }
}
