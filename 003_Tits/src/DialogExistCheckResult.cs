using System;
using System.Data;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// Lists the registered files and directories (types 0 and 1) whose paths no longer exist.
    /// The check runs when the dialog loads.
    /// </summary>
    public class DialogExistCheckResult : Dialog {
        private Label label1;
        private ListView listView1;
        private Button btnClose;

        public DialogExistCheckResult() {
            this.InitializeComponent();
        }

        private void DialogExistCheckResult_Load(object sender, EventArgs e) {
            Cursor.Current = Cursors.WaitCursor;
            try {
                DataTable dt = Document.titles.Query("type IN (0, 1) ORDER BY n");
                if (dt == null) {
                    MessageBox.Show("チェックに失敗しました。" + Document.titles.ErrorMessage, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    return;
                }
                foreach (DataRow Row in dt.Rows) {
                    string path = (string)Row[2];
                    if (File.Exists(path) || Directory.Exists(path)) {
                        continue;
                    }
                    ListViewItem lv = new ListViewItem(Row[0].ToString());
                    lv.SubItems.AddRange(new string[] { (string)Row[1], path, (string)Row[5], (string)Row[4] });
                    this.listView1.Items.Add(lv);
                }
                this.label1.Text = dt.Rows.Count.ToString() + " 件中 " + this.listView1.Items.Count.ToString() + " 件のパスが存在しません。";
            }
            finally {
                Cursor.Current = Cursors.Default;
            }
        }

        private void InitializeComponent() {
            this.label1 = new Label();
            this.listView1 = new ListView();
            this.btnClose = new Button();
            this.SuspendLayout();
            this.label1.SetBounds(12, 12, 560, 14);
            this.listView1.SetBounds(12, 32, 660, 300);
            this.listView1.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.listView1.View = View.Details;
            this.listView1.FullRowSelect = true;
            this.listView1.Columns.Add("主キー", 60);
            this.listView1.Columns.Add("タイトル", 160);
            this.listView1.Columns.Add("パス", 260);
            this.listView1.Columns.Add("分類", 80);
            this.listView1.Columns.Add("グループ", 80);
            this.btnClose.SetBounds(590, 340, 82, 28);
            this.btnClose.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.btnClose.Text = "閉じる";
            this.btnClose.DialogResult = DialogResult.OK;
            this.AutoScaleDimensions = new SizeF(6F, 12F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(684, 376);
            this.Controls.AddRange(new Control[] { this.label1, this.listView1, this.btnClose });
            this.AcceptButton = this.btnClose;
            this.Text = "存在チェックの結果";
            this.Load += new EventHandler(this.DialogExistCheckResult_Load);
            this.ResumeLayout(false);
        }
    }
}
