using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// 項目の複製先の分類とグループを選ぶダイアログ
    /// </summary>
    public class DialogDuplicate : Dialog {
        private TableLayoutPanel tableLayoutPanel1;
        private ComboBox cmbCategory;
        private ComboBox cmbAuthor;
        private OKCancel okCancel1;

        public DialogDuplicate() {
            this.InitializeComponent();
            this.okCancel1.OnButtonClick += (buttons) => {
                this.DialogResult = (buttons == OKCancel.Buttons.OK) ? DialogResult.OK : DialogResult.Cancel;
            };
        }

        /// <summary>複製先の分類</summary>
        public string Category {
            get { return cmbCategory.Text; }
            set { cmbCategory.Text = value; }
        }

        /// <summary>複製先のグループ (呼び出し側が現在のグループを渡す)</summary>
        public string Author {
            get { return cmbAuthor.Text; }
            set { cmbAuthor.Text = value; }
        }

        private void DialogDuplicate_Load(object sender, EventArgs e) {
            string cat = cmbCategory.Text, aut = cmbAuthor.Text;
            try {
                foreach (DataRow Row in new CategoryClass().Rows) {
                    this.cmbCategory.Items.Add((string)Row[0]);
                }
                if (cat == "" && this.cmbCategory.Items.Count > 0) {
                    this.cmbCategory.SelectedIndex = 0;
                }
                else {
                    this.cmbCategory.Text = cat;
                }
                this.cmbAuthor.Text = aut;
            }
            catch (Exception ex) {
                MessageBox.Show("初期化に失敗しました。\r\n" + ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void cmbCategory_TextChanged(object sender, EventArgs e) {
            // The typed group is kept; only the suggestions follow the category.
            string aut = cmbAuthor.Text;
            cmbAuthor.Items.Clear();
            cmbAuthor.Items.AddRange(Document.titles.GetAuthors(cmbCategory.Text));
            cmbAuthor.Text = aut;
        }

        private void InitializeComponent() {
            this.tableLayoutPanel1 = new TableLayoutPanel();
            this.cmbCategory = new ComboBox();
            this.cmbAuthor = new ComboBox();
            this.okCancel1 = new OKCancel();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            this.tableLayoutPanel1.ColumnCount = 2;
            this.tableLayoutPanel1.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 100F));
            this.tableLayoutPanel1.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100F));
            this.tableLayoutPanel1.Controls.Add(new Label { Text = "複製先の分類", AutoSize = true, Anchor = AnchorStyles.Left }, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.cmbCategory, 1, 0);
            this.tableLayoutPanel1.Controls.Add(new Label { Text = "複製先のグループ", AutoSize = true, Anchor = AnchorStyles.Left }, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.cmbAuthor, 1, 1);
            this.tableLayoutPanel1.SetBounds(12, 12, 376, 60);
            this.cmbCategory.Dock = DockStyle.Fill;
            this.cmbCategory.TextChanged += new EventHandler(this.cmbCategory_TextChanged);
            this.cmbAuthor.Dock = DockStyle.Fill;
            this.okCancel1.SetBounds(215, 80, 178, 41);
            this.ClientSize = new Size(400, 125);
            this.Controls.Add(this.tableLayoutPanel1);
            this.Controls.Add(this.okCancel1);
            this.Text = "項目の複製";
            this.Load += new EventHandler(this.DialogDuplicate_Load);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
        }
    }
}
