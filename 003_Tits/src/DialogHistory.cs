using System;
using System.Drawing;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// 開いた項目の履歴を一覧表示し、選んだ項目を返すダイアログ
    /// </summary>
    public class DialogHistory : Dialog {
        /// <summary>ツリービューの分類とグループのノードを選択する</summary>
        public delegate void SyncTreeView(string category, string author);

        /// <summary>「ツリーと同期」で呼ばれる</summary>
        public SyncTreeView OnSyncTreeView;

        private ListView listView1;
        private Button btnSync;
        private OKCancel okCancel1;

        public DialogHistory() {
            this.InitializeComponent();
            this.okCancel1.OnButtonClick += (buttons) => {
                if (buttons == OKCancel.Buttons.OK) {
                    if (SelectedItem == null) {
                        MessageBox.Show("項目が選択されていません。", "エラー");
                        return;
                    }
                    this.DialogResult = DialogResult.OK;
                }
                else {
                    this.DialogResult = DialogResult.Cancel;
                }
            };
        }

        /// <summary>選択された履歴項目 (未選択のとき null)</summary>
        public HistoryClass.HistoryItem SelectedItem {
            get {
                return (listView1.SelectedItems.Count > 0) ? (HistoryClass.HistoryItem)listView1.SelectedItems[0].Tag : null;
            }
        }

        private void DialogHistory_Load(object sender, EventArgs e) {
            foreach (HistoryClass.HistoryItem item in Document.history.Items) {
                ListViewItem lvi = new ListViewItem(new string[] { item.caption, item.author, item.category, item.path, item.info });
                lvi.Tag = item;
                this.listView1.Items.Add(lvi);
            }
        }

        private void btnSync_Click(object sender, EventArgs e) {
            if (SelectedItem != null && OnSyncTreeView != null) {
                OnSyncTreeView(SelectedItem.category, SelectedItem.author);
            }
        }

        private void listView1_DoubleClick(object sender, EventArgs e) {
            if (SelectedItem != null) {
                this.DialogResult = DialogResult.OK;
            }
        }

        private void InitializeComponent() {
            this.listView1 = new ListView();
            this.btnSync = new Button();
            this.okCancel1 = new OKCancel();
            this.SuspendLayout();
            this.listView1.View = View.Details;
            this.listView1.FullRowSelect = true;
            this.listView1.MultiSelect = false;
            this.listView1.HideSelection = false;
            this.listView1.Columns.Add("タイトル", 160);
            this.listView1.Columns.Add("グループ", 100);
            this.listView1.Columns.Add("分類", 80);
            this.listView1.Columns.Add("パス", 200);
            this.listView1.Columns.Add("備考", 100);
            this.listView1.SetBounds(12, 12, 596, 300);
            this.listView1.DoubleClick += new EventHandler(this.listView1_DoubleClick);
            this.btnSync.SetBounds(12, 326, 120, 28);
            this.btnSync.Text = "ツリーと同期";
            this.btnSync.Click += new EventHandler(this.btnSync_Click);
            this.okCancel1.SetBounds(435, 320, 178, 41);
            this.ClientSize = new Size(620, 365);
            this.Controls.Add(this.listView1);
            this.Controls.Add(this.btnSync);
            this.Controls.Add(this.okCancel1);
            this.Text = "履歴";
            this.Load += new EventHandler(this.DialogHistory_Load);
            this.ResumeLayout(false);
        }
    }
}
