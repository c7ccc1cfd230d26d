/*
 * Shows a name–value map as a two-column grid, one row per pair, in the dictionary's enumeration
 * order. It edits nothing, and its OK check returns true.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// 項目のプロパティ (名前と値の組) を一覧表示するダイアログ
    /// </summary>
    public class DialogProperty : Dialog {
        private ListView listView1;

        public DialogProperty(Dictionary<string, string> map) {
            this.Text = "プロパティ";
            this.ClientSize = new Size(480, 300);
            this.listView1 = new ListView { View = View.Details, FullRowSelect = true, GridLines = true, Dock = DockStyle.Fill };
            this.listView1.Columns.Add("項目", 110);
            this.listView1.Columns.Add("値", 340);
            foreach (KeyValuePair<string, string> pair in map) {
                this.listView1.Items.Add(new ListViewItem(new string[] { pair.Key, pair.Value }));
            }
            this.Controls.Add(this.listView1);
            AddOKCancel(() => true);
            // Brought to front after the OK row is added, so the Fill-docked grid takes only the
            // space above that row.
            this.listView1.BringToFront();
        }
    }
}
