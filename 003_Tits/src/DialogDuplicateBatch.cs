using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// 主キーの範囲の項目を、指定した分類とグループへ連続して複製するダイアログ
    /// </summary>
    public class DialogDuplicateBatch : Dialog {
        private IContainer components;
        private TableLayoutPanel tableLayoutPanel1;
        private NumericUpDown spinFrom;
        private NumericUpDown spinTo;
        private ComboBox cmbCategory;
        private ComboBox cmbAuthor;
        private OKCancel okCancel1;
        private ErrorProvider errorProvider1;

        public DialogDuplicateBatch() {
            this.InitializeComponent();
            this.okCancel1.OnButtonClick += (buttons) => {
                if (buttons == OKCancel.Buttons.OK) {
                    errorProvider1.Clear();
                    if (spinFrom.Value > spinTo.Value) {
                        errorProvider1.SetError(spinTo, "終了主キーが開始主キーより小さくなっています。");
                        return;
                    }
                    if (cmbCategory.Text == "") {
                        errorProvider1.SetError(cmbCategory, "分類が空欄です。");
                        return;
                    }
                    if (cmbAuthor.Text == "") {
                        errorProvider1.SetError(cmbAuthor, "グループが空欄です。");
                        return;
                    }
                    this.DialogResult = DialogResult.OK;
                }
                else {
                    this.DialogResult = DialogResult.Cancel;
                }
            };
        }

        /// <summary>選択範囲の先頭の主キー (初期値)</summary>
        public int PKeyBegin { get; set; }

        /// <summary>選択範囲の末尾の主キー (初期値)</summary>
        public int PKeyEnd { get; set; }

        /// <summary>複製する開始主キー</summary>
        public int PKeyFrom {
            get { return (int)spinFrom.Value; }
        }

        /// <summary>複製する終了主キー</summary>
        public int PKeyTo {
            get { return (int)spinTo.Value; }
        }

        /// <summary>複製先の分類</summary>
        public string Category {
            get { return cmbCategory.Text; }
        }

        /// <summary>複製先のグループ</summary>
        public string Author {
            get { return cmbAuthor.Text; }
        }

        private void DialogDuplicateBatch_Load(object sender, EventArgs e) {
            this.spinFrom.Value = PKeyBegin;
            this.spinTo.Value = Math.Max(PKeyBegin, PKeyEnd);
            try {
                foreach (DataRow Row in new CategoryClass().Rows) {
                    this.cmbCategory.Items.Add((string)Row[0]);
                }
            }
            catch (Exception ex) {
                MessageBox.Show("初期化に失敗しました。\r\n" + ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void cmbCategory_TextChanged(object sender, EventArgs e) {
            string aut = cmbAuthor.Text;
            cmbAuthor.Items.Clear();
            cmbAuthor.Items.AddRange(Document.titles.GetAuthors(cmbCategory.Text));
            cmbAuthor.Text = aut;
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
            this.spinFrom = new NumericUpDown();
            this.spinTo = new NumericUpDown();
            this.cmbCategory = new ComboBox();
            this.cmbAuthor = new ComboBox();
            this.okCancel1 = new OKCancel();
            this.errorProvider1 = new ErrorProvider(this.components);
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            this.tableLayoutPanel1.ColumnCount = 2;
            this.tableLayoutPanel1.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 110F));
            this.tableLayoutPanel1.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100F));
            this.tableLayoutPanel1.Controls.Add(new Label { Text = "開始主キー", AutoSize = true, Anchor = AnchorStyles.Left }, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.spinFrom, 1, 0);
            this.tableLayoutPanel1.Controls.Add(new Label { Text = "終了主キー", AutoSize = true, Anchor = AnchorStyles.Left }, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.spinTo, 1, 1);
            this.tableLayoutPanel1.Controls.Add(new Label { Text = "複製先の分類", AutoSize = true, Anchor = AnchorStyles.Left }, 0, 2);
            this.tableLayoutPanel1.Controls.Add(this.cmbCategory, 1, 2);
            this.tableLayoutPanel1.Controls.Add(new Label { Text = "複製先のグループ", AutoSize = true, Anchor = AnchorStyles.Left }, 0, 3);
            this.tableLayoutPanel1.Controls.Add(this.cmbAuthor, 1, 3);
            this.tableLayoutPanel1.SetBounds(12, 12, 376, 116);
            this.spinFrom.Maximum = int.MaxValue;
            this.spinTo.Maximum = int.MaxValue;
            this.cmbCategory.Dock = DockStyle.Fill;
            this.cmbCategory.TextChanged += new EventHandler(this.cmbCategory_TextChanged);
            this.cmbAuthor.Dock = DockStyle.Fill;
            this.okCancel1.SetBounds(215, 136, 178, 41);
            this.errorProvider1.ContainerControl = this;
            this.ClientSize = new Size(400, 180);
            this.Controls.Add(this.tableLayoutPanel1);
            this.Controls.Add(this.okCancel1);
            this.Text = "連続複製";
            this.Load += new EventHandler(this.DialogDuplicateBatch_Load);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
        }
    }
}
