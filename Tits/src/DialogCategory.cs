/*
 * Category editor that hands all work to EditTable, which puts a list, one input box per header,
 * and add, delete and close buttons on a form for a given table. The list is rebuilt from the read
 * callback each time it is shown. Add and delete run parameterized OleDb commands on the titles
 * connection, and every command, failed or not, refreshes the list from the table. DialogCategory
 * passes the categories table with its single category column as both content and key.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.Drawing;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// categories テーブル (分類の一覧) を編集するダイアログ。追加と削除はすぐにテーブルに書く
    /// </summary>
    public class DialogCategory : Dialog {
        public DialogCategory() {
            this.Text = "分類の編集";
            this.ClientSize = new Size(340, 300);
            EditTable(this, () => new CategoryClass(), "categories", "category", false, "分類");
        }

        /// <summary>
        /// table の行の一覧と、headers の列ごとの入力欄と「追加」「削除」「閉じる」ボタンを dialog に置く。
        /// 削除は key 列の値で行を選ぶ。numericKey のとき先頭の列は数値
        /// </summary>
        internal static void EditTable(Form dialog, Func<TableClass> read, string table, string key, bool numericKey, params string[] headers) {
            ListView list = new ListView { View = View.Details, FullRowSelect = true, HideSelection = false, Dock = DockStyle.Fill };
            FlowLayoutPanel panel = new FlowLayoutPanel { Dock = DockStyle.Top, Height = 32 };
            TextBox[] boxes = new TextBox[headers.Length];
            for (int i = 0; i < headers.Length; i++) {
                // With numericKey the first column and box are narrower, sized for the number.
                bool narrow = numericKey && i == 0;
                list.Columns.Add(headers[i], narrow ? 60 : 140);
                boxes[i] = new TextBox { Width = narrow ? 50 : 120 };
                panel.Controls.Add(new Label { Text = headers[i], AutoSize = true, Margin = new Padding(3, 8, 0, 0) });
                panel.Controls.Add(boxes[i]);
            }
            // show rebuilds the list from a fresh read of the whole table, each row's values
            // converted to strings in column order.
            Action show = () => {
                list.Items.Clear();
                foreach (DataRow row in read().Rows) {
                    list.Items.Add(new ListViewItem(Array.ConvertAll(row.ItemArray, Convert.ToString)));
                }
            };
            Func<string, object[], bool> execute = (sql, values) => {
                try {
                    OleDbCommand cmd = new OleDbCommand(sql, Document.titles.CommandObject.Connection);
                    foreach (object v in values) {
                        // OleDb binds ? markers by position, so the values must be in the table's
                        // column order.
                        cmd.Parameters.AddWithValue("?", v);
                    }
                    cmd.ExecuteNonQuery();
                    return true;
                }
                catch (Exception ex) {
                    MessageBox.Show("例外を検出。" + ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    return false;
                }
                finally {
                    // Refreshing in finally keeps the list matching the table after failed
                    // commands too.
                    show();
                }
            };
            Button btnAdd = new Button { Text = "追加", AutoSize = true };
            btnAdd.Click += (sender, e) => {
                int n = 0;
                object[] values = Array.ConvertAll(boxes, box => (object)box.Text.Trim());
                // Any empty trimmed field rejects the row; with numericKey the first box must also
                // parse as an int.
                if (Array.Exists(values, v => (string)v == "") || (numericKey && !int.TryParse(boxes[0].Text, out n))) {
                    MessageBox.Show(numericKey ? "番号は数値で、名前は空欄にできません。" : "空欄があります。", "エラー");
                    return;
                }
                if (numericKey) {
                    // The key is passed as an int so the parameter gets a numeric type.
                    values[0] = n;
                }
                // One marker per value: with three values new string(',', 2) is ",,", each comma
                // becomes ",?", giving "?,?,?"; a single value gives "?".
                string marks = "?" + new string(',', values.Length - 1).Replace(",", ",?");
                // Boxes are cleared only after a successful insert, so a rejected row can be
                // corrected and retried.
                if (execute("INSERT INTO [" + table + "] VALUES(" + marks + ")", values)) {
                    foreach (TextBox box in boxes) {
                        box.Text = "";
                    }
                }
            };
            panel.Controls.Add(btnAdd);
            Button btnDelete = new Button { Text = "削除", Location = new Point(8, 6), AutoSize = true };
            btnDelete.Click += (sender, e) => {
                // Keys are copied out first because each execute calls show, which clears the list
                // and its selection.
                List<object> keys = new List<object>();
                foreach (ListViewItem item in list.SelectedItems) {
                    // The key is read from the item's first column text.
                    keys.Add(numericKey ? (object)int.Parse(item.Text) : item.Text);
                }
                if (keys.Count > 0 && MessageBox.Show("選択した行を削除しますか？", "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes) {
                    foreach (object k in keys) {
                        execute("DELETE FROM [" + table + "] WHERE [" + key + "]=?", new object[] { k });
                    }
                }
            };
            Button btnClose = new Button { Text = "閉じる", AutoSize = true, DialogResult = DialogResult.OK,
                Location = new Point(dialog.ClientSize.Width - 90, 6), Anchor = AnchorStyles.Top | AnchorStyles.Right };
            Panel bottom = new Panel { Dock = DockStyle.Bottom, Height = 40, Width = dialog.ClientSize.Width };
            bottom.Controls.AddRange(new Control[] { btnDelete, btnClose });
            // list is added first, so it is docked last and fills the space left by the top panel
            // and the bottom bar.
            dialog.Controls.AddRange(new Control[] { list, panel, bottom });
            // Enter adds the typed row and Esc closes.
            dialog.AcceptButton = btnAdd;
            dialog.CancelButton = btnClose;
            dialog.ActiveControl = boxes[0];
            show();
        }
    }
}
