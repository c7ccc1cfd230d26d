/*
 * Dialog for copying a range of primary keys to one category and group. The caller sets PKeyBegin
 * and PKeyEnd, which are copied into the spinners at Load, and after OK reads PKeyFrom, PKeyTo,
 * Category and Author. Validation runs after AddOKCancel has taken typed numbers into Value.
 */
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// 主キーの範囲の項目を、指定した分類とグループへ連続して複製するダイアログ
    /// </summary>
    public class DialogDuplicateBatch : Dialog {
        private NumericUpDown spinFrom;
        private NumericUpDown spinTo;
        private ComboBox cmbCategory;
        private ComboBox cmbAuthor;

        public DialogDuplicateBatch() {
            this.Text = "連続複製";
            this.ClientSize = new Size(400, 165);
            // Maximum int.MaxValue and the default minimum of zero keep the int casts in PKeyFrom
            // and PKeyTo in range.
            this.spinFrom = AddRow("開始主キー", new NumericUpDown { Maximum = int.MaxValue });
            this.spinTo = AddRow("終了主キー", new NumericUpDown { Maximum = int.MaxValue });
            this.cmbCategory = AddRow("複製先の分類", new ComboBox());
            this.cmbAuthor = AddRow("複製先のグループ", new ComboBox());
            this.cmbCategory.TextChanged += (sender, e) => DialogDuplicate.FillAuthors(cmbCategory, cmbAuthor);
            AddOKCancel(() => {
                // A reversed range, such as from 10 to 5, marks the end box and keeps the dialog
                // open.
                if (spinFrom.Value > spinTo.Value) {
                    errors.SetError(spinTo, "終了主キーが開始主キーより小さくなっています。");
                    return false;
                }
                return Required(cmbCategory, "分類が空欄です。") && Required(cmbAuthor, "グループが空欄です。");
            });
            // Values are set at Load rather than in the constructor because PKeyBegin and PKeyEnd
            // can only be set after construction.
            this.Load += (sender, e) => {
                this.spinFrom.Value = PKeyBegin;
                // If the end is below the start, for example begin 7 and end 3, both spinners
                // start at 7.
                this.spinTo.Value = Math.Max(PKeyBegin, PKeyEnd);
            };
            try {
                // Unlike DialogDuplicate, no category is preselected, so the group list stays
                // empty until one is chosen or typed.
                foreach (DataRow Row in new CategoryClass().Rows) {
                    this.cmbCategory.Items.Add((string)Row[0]);
                }
            }
            catch (Exception ex) {
                MessageBox.Show("初期化に失敗しました。\r\n" + ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>選択範囲の先頭の主キー (開始主キーの初期値)</summary>
        public int PKeyBegin { get; set; }

        /// <summary>選択範囲の末尾の主キー (終了主キーの初期値)</summary>
        public int PKeyEnd { get; set; }

        public int PKeyFrom {
            get { return (int)spinFrom.Value; }
        }

        public int PKeyTo {
            get { return (int)spinTo.Value; }
        }

        public string Category {
            get { return cmbCategory.Text; }
        }

        public string Author {
            get { return cmbAuthor.Text; }
        }
    }
}
