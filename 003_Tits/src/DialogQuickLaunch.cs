using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// クィック起動のプログラム (ツールバーのボタン) を追加・削除するダイアログ
    /// </summary>
    public class DialogQuickLaunch : Dialog {
        private IContainer components;
        private ListView listView1;
        private TextBox txtName;
        private BrowseFile filePath;
        private Button btnAdd;
        private Button btnDelete;
        private OKCancel okCancel1;
        private ErrorProvider errorProvider1;

        public DialogQuickLaunch() {
            this.InitializeComponent();
            this.okCancel1.OnButtonClick += (buttons) => {
                this.DialogResult = (buttons == OKCancel.Buttons.OK) ? DialogResult.OK : DialogResult.Cancel;
            };
        }

        /// <summary>一覧が変更されたとき真</summary>
        public bool IsDirty { get; private set; }

        /// <summary>クィック起動の項目</summary>
        public QuickLaunchItem[] Items {
            get {
                List<QuickLaunchItem> items = new List<QuickLaunchItem>();
                foreach (ListViewItem lvi in listView1.Items) {
                    items.Add((QuickLaunchItem)lvi.Tag);
                }
                return items.ToArray();
            }
            set {
                listView1.Items.Clear();
                foreach (QuickLaunchItem item in value) {
                    this.AddItem(item);
                }
            }
        }

        private void AddItem(QuickLaunchItem item) {
            ListViewItem lvi = new ListViewItem(new string[] { item.Name, item.Path });
            lvi.Tag = item;
            listView1.Items.Add(lvi);
        }

        /// <summary>名前が空欄のときはファイル名を名前にする</summary>
        private void btnAdd_Click(object sender, EventArgs e) {
            errorProvider1.Clear();
            if (filePath.FileName == "") {
                errorProvider1.SetError(filePath, "プログラムのパスが空欄です。");
                return;
            }
            QuickLaunchItem item = new QuickLaunchItem();
            item.Path = filePath.FileName;
            item.Name = (txtName.Text == "") ? Path.GetFileNameWithoutExtension(filePath.FileName) : txtName.Text;
            this.AddItem(item);
            this.txtName.Text = "";
            this.filePath.FileName = "";
            IsDirty = true;
        }

        private void btnDelete_Click(object sender, EventArgs e) {
            while (listView1.SelectedItems.Count > 0) {
                listView1.Items.Remove(listView1.SelectedItems[0]);
                IsDirty = true;
            }
        }

        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent() {
            this.components = new Container();
            this.listView1 = new ListView();
            this.txtName = new TextBox();
            this.filePath = new BrowseFile();
            this.btnAdd = new Button();
            this.btnDelete = new Button();
            this.okCancel1 = new OKCancel();
            this.errorProvider1 = new ErrorProvider(this.components);
            this.SuspendLayout();
            this.listView1.View = View.Details;
            this.listView1.FullRowSelect = true;
            this.listView1.HideSelection = false;
            this.listView1.Columns.Add("名前", 120);
            this.listView1.Columns.Add("パス", 300);
            this.listView1.SetBounds(12, 12, 456, 180);
            this.btnDelete.SetBounds(386, 198, 82, 28);
            this.btnDelete.Text = "削除";
            this.btnDelete.Click += new EventHandler(this.btnDelete_Click);
            this.Controls.Add(new Label { Text = "名前", AutoSize = true, Location = new Point(12, 240) });
            this.txtName.SetBounds(80, 237, 150, 19);
            this.Controls.Add(new Label { Text = "プログラム", AutoSize = true, Location = new Point(12, 268) });
            this.filePath.SetBounds(80, 262, 300, 25);
            this.filePath.Filter = "プログラム (*.exe)|*.exe|すべてのファイル (*.*)|*.*";
            this.filePath.Title = "プログラムの選択";
            this.btnAdd.SetBounds(386, 260, 82, 28);
            this.btnAdd.Text = "追加";
            this.btnAdd.Click += new EventHandler(this.btnAdd_Click);
            this.okCancel1.SetBounds(295, 300, 178, 41);
            this.errorProvider1.ContainerControl = this;
            this.ClientSize = new Size(480, 345);
            this.Controls.AddRange(new Control[] { this.listView1, this.btnDelete, this.txtName, this.filePath, this.btnAdd, this.okCancel1 });
            this.Text = "クィック起動";
            this.ResumeLayout(false);
        }
    }
}
