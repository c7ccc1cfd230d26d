using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// categories テーブル (分類の一覧) を編集するダイアログ。OK で書き戻す
    /// </summary>
    public class DialogCategory : Dialog {
        private CategoryClass categories;

        public DialogCategory() {
            this.Text = "分類の編集";
            this.ClientSize = new Size(340, 300);
            this.categories = new CategoryClass();
            Button btnDelete = EditTable(this, categories, "分類");
            AddOKCancel(() => SaveTable(categories));
            this.okCancel.Parent.Controls.Add(btnDelete);
        }

        /// <summary>
        /// table の行の一覧と、headers の列ごとの入力欄と「追加」ボタンを dialog に置き、
        /// 選んだ行を消す「削除」ボタンを返す。変更は table.Table にだけ加える
        /// </summary>
        internal static Button EditTable(Form dialog, TableClass table, params string[] headers) {
            ListView list = new ListView { View = View.Details, FullRowSelect = true, HideSelection = false, Dock = DockStyle.Fill };
            FlowLayoutPanel panel = new FlowLayoutPanel { Dock = DockStyle.Top, Height = 32 };
            TextBox[] boxes = new TextBox[headers.Length];
            for (int i = 0; i < headers.Length; i++) {
                bool narrow = headers.Length > 1 && i == 0;
                list.Columns.Add(headers[i], narrow ? 60 : 140);
                boxes[i] = new TextBox { Width = narrow ? 50 : 120 };
                panel.Controls.Add(new Label { Text = headers[i], AutoSize = true, Margin = new Padding(3, 8, 0, 0) });
                panel.Controls.Add(boxes[i]);
            }
            Action show = () => {
                list.Items.Clear();
                foreach (DataRow row in table.Rows) {
                    if (row.RowState != DataRowState.Deleted) {
                        list.Items.Add(new ListViewItem(Array.ConvertAll(row.ItemArray, Convert.ToString)) { Tag = row });
                    }
                }
            };
            Button btnAdd = new Button { Text = "追加", AutoSize = true };
            btnAdd.Click += (sender, e) => {
                object[] values = Array.ConvertAll(boxes, box => (object)box.Text.Trim());
                if (Array.Exists(values, v => (string)v == "")) {
                    MessageBox.Show("空欄があります。", "エラー");
                    return;
                }
                try {
                    table.Table.Rows.Add(values);
                }
                catch (Exception ex) {
                    MessageBox.Show("追加できません。" + ex.Message, "エラー");
                    return;
                }
                foreach (TextBox box in boxes) {
                    box.Text = "";
                }
                show();
            };
            panel.Controls.Add(btnAdd);
            Button btnDelete = new Button { Text = "削除", Location = new Point(8, 6), AutoSize = true };
            btnDelete.Click += (sender, e) => {
                foreach (ListViewItem item in list.SelectedItems) {
                    ((DataRow)item.Tag).Delete();
                }
                show();
            };
            show();
            dialog.Controls.Add(list);
            dialog.Controls.Add(panel);
            return btnDelete;
        }

        /// <summary>
        /// 編集した表をテーブルに書き戻す。書き戻したとき真
        /// </summary>
        internal static bool SaveTable(TableClass table) {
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
