using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// グループの項目のパス (またはサムネイルのパス) の先頭部分を置き換えるダイアログ
    /// </summary>
    public class DialogModifyPath : Dialog {
        /// <summary>
        /// 置換情報 (TitleClass.ModifyFilePath が使う)
        /// </summary>
        public class ModifyItem {
            public string Category;
            public string Author;
            public string OldPath;
            public string NewPath;
            /// <summary>真のときサムネイルのパス、偽のとき項目のパスを置き換える</summary>
            public bool Thumbnail;
        }

        private IContainer components;
        private TableLayoutPanel tableLayoutPanel1;
        private ComboBox cmbCategory;
        private ComboBox cmbAuthor;
        private TextBox txtOld;
        private TextBox txtNew;
        private CheckBox chkThumbnail;
        private OKCancel okCancel1;
        private ErrorProvider errorProvider1;

        public DialogModifyPath() {
            this.InitializeComponent();
            this.okCancel1.OnButtonClick += (buttons) => {
                if (buttons == OKCancel.Buttons.OK) {
                    errorProvider1.Clear();
                    if (cmbCategory.Text == "") {
                        errorProvider1.SetError(cmbCategory, "分類が空欄です。");
                        return;
                    }
                    if (txtOld.Text == "") {
                        errorProvider1.SetError(txtOld, "変更前のパスが空欄です。");
                        return;
                    }
                    this.DialogResult = DialogResult.OK;
                }
                else {
                    this.DialogResult = DialogResult.Cancel;
                }
            };
        }

        /// <summary>変更前のディレクトリ (初期値)</summary>
        public string OldDirectory {
            get { return txtOld.Text; }
            set { txtOld.Text = value; }
        }

        public ModifyItem Data {
            get {
                ModifyItem item = new ModifyItem();
                item.Category = cmbCategory.Text;
                item.Author = cmbAuthor.Text;
                item.OldPath = txtOld.Text;
                item.NewPath = txtNew.Text;
                item.Thumbnail = chkThumbnail.Checked;
                return item;
            }
        }

        private void DialogModifyPath_Load(object sender, EventArgs e) {
            this.cmbCategory.Items.AddRange(Document.titles.GetCategories());
            this.txtNew.Text = this.txtOld.Text;
        }

        private void cmbCategory_SelectedIndexChanged(object sender, EventArgs e) {
            cmbAuthor.Items.Clear();
            cmbAuthor.Items.AddRange(Document.titles.GetAuthors(cmbCategory.Text));
            if (cmbAuthor.Items.Count > 0) {
                cmbAuthor.SelectedIndex = 0;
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
            this.tableLayoutPanel1 = new TableLayoutPanel();
            this.cmbCategory = new ComboBox();
            this.cmbAuthor = new ComboBox();
            this.txtOld = new TextBox();
            this.txtNew = new TextBox();
            this.chkThumbnail = new CheckBox();
            this.okCancel1 = new OKCancel();
            this.errorProvider1 = new ErrorProvider(this.components);
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            this.tableLayoutPanel1.ColumnCount = 2;
            this.tableLayoutPanel1.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 110F));
            this.tableLayoutPanel1.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100F));
            this.tableLayoutPanel1.Controls.Add(new Label { Text = "分類", AutoSize = true, Anchor = AnchorStyles.Left }, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.cmbCategory, 1, 0);
            this.tableLayoutPanel1.Controls.Add(new Label { Text = "グループ", AutoSize = true, Anchor = AnchorStyles.Left }, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.cmbAuthor, 1, 1);
            this.tableLayoutPanel1.Controls.Add(new Label { Text = "変更前のパス", AutoSize = true, Anchor = AnchorStyles.Left }, 0, 2);
            this.tableLayoutPanel1.Controls.Add(this.txtOld, 1, 2);
            this.tableLayoutPanel1.Controls.Add(new Label { Text = "変更後のパス", AutoSize = true, Anchor = AnchorStyles.Left }, 0, 3);
            this.tableLayoutPanel1.Controls.Add(this.txtNew, 1, 3);
            this.tableLayoutPanel1.Controls.Add(this.chkThumbnail, 1, 4);
            this.tableLayoutPanel1.SetBounds(12, 12, 456, 145);
            this.cmbCategory.DropDownStyle = ComboBoxStyle.DropDownList;
            this.cmbCategory.Dock = DockStyle.Fill;
            this.cmbCategory.SelectedIndexChanged += new EventHandler(this.cmbCategory_SelectedIndexChanged);
            this.cmbAuthor.Dock = DockStyle.Fill;
            this.txtOld.Dock = DockStyle.Fill;
            this.txtNew.Dock = DockStyle.Fill;
            this.chkThumbnail.AutoSize = true;
            this.chkThumbnail.Text = "サムネイルのパスを変更する";
            this.okCancel1.SetBounds(295, 165, 178, 41);
            this.errorProvider1.ContainerControl = this;
            this.ClientSize = new Size(480, 210);
            this.Controls.Add(this.tableLayoutPanel1);
            this.Controls.Add(this.okCancel1);
            this.Text = "パス名の変更";
            this.Load += new EventHandler(this.DialogModifyPath_Load);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
        }
    }
}
