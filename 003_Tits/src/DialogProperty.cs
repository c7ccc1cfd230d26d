using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// 項目のプロパティ (名前と値の組) を一覧表示するダイアログ
    /// </summary>
    public class DialogProperty : Dialog {
        private ListView listView1;
        private Button btnClose;

        public DialogProperty(Dictionary<string, string> map) {
            this.InitializeComponent();
            foreach (KeyValuePair<string, string> pair in map) {
                this.listView1.Items.Add(new ListViewItem(new string[] { pair.Key, pair.Value }));
            }
        }

        private void InitializeComponent() {
            this.listView1 = new ListView();
            this.btnClose = new Button();
            this.SuspendLayout();
            this.listView1.View = View.Details;
            this.listView1.FullRowSelect = true;
            this.listView1.GridLines = true;
            this.listView1.Columns.Add("項目", 110);
            this.listView1.Columns.Add("値", 340);
            this.listView1.SetBounds(12, 12, 456, 240);
            this.listView1.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.btnClose.SetBounds(386, 260, 82, 28);
            this.btnClose.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.btnClose.Text = "閉じる";
            this.btnClose.DialogResult = DialogResult.OK;
            this.AcceptButton = this.btnClose;
            this.CancelButton = this.btnClose;
            this.ClientSize = new Size(480, 296);
            this.Controls.Add(this.listView1);
            this.Controls.Add(this.btnClose);
            this.Text = "プロパティ";
            this.ResumeLayout(false);
        }
    }
}
