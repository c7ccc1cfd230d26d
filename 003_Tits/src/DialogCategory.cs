using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// categories テーブル (分類の一覧) を表で編集するダイアログ。OK で書き戻す
    /// </summary>
    public class DialogCategory : Dialog {
        private DataGridView grid;
        private CategoryClass categories;

        public DialogCategory() {
            this.Text = "分類の編集";
            this.ClientSize = new Size(320, 300);
            this.categories = new CategoryClass();
            this.grid = EditTable(this, categories, "分類");
            AddOKCancel(() => SaveTable(this, grid, categories));
            this.grid.BringToFront();
        }

        /// <summary>
        /// table を編集する表を dialog に置く。headers は列の見出し
        /// </summary>
        internal static DataGridView EditTable(Form dialog, TableClass table, params string[] headers) {
            DataGridView grid = new DataGridView { Dock = DockStyle.Fill, DataSource = table.Table };
            grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
            dialog.Controls.Add(grid);
            dialog.Load += (sender, e) => {
                for (int i = 0; i < headers.Length; i++) {
                    grid.Columns[i].HeaderText = headers[i];
                }
            };
            return grid;
        }

        /// <summary>
        /// 空欄のない表だけをテーブルに書き戻す。書き戻したとき真
        /// </summary>
        internal static bool SaveTable(Dialog dialog, DataGridView grid, TableClass table) {
            grid.EndEdit();
            dialog.BindingContext[table.Table].EndCurrentEdit();
            foreach (DataRow row in table.Rows) {
                if (row.RowState == DataRowState.Deleted) continue;
                foreach (object v in row.ItemArray) {
                    if (v is DBNull || v.ToString() == "") {
                        MessageBox.Show("空欄の行があります。", "エラー");
                        return false;
                    }
                }
            }
            try {
                table.Save();
                return true;
            }
            catch (Exception ex) {
                MessageBox.Show("保存に失敗しました。" + ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return false;
            }
        }
    }
}
