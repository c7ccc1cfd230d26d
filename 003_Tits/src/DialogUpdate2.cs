using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// 主キーの範囲 (と分類、グループ) の項目を一括して更新または削除する SQL を作るダイアログ
    /// </summary>
    public class DialogUpdate2 : Dialog {
        // 更新できる列 (cmbField の並び順)
        private static readonly string[] Columns = { "caption", "path", "image", "author", "category", "info", "type", "tag" };

        private IContainer components;
        private TableLayoutPanel tableLayoutPanel1;
        private NumericUpDown spinBegin;
        private NumericUpDown spinEnd;
        private ComboBox cmbCategory;
        private ComboBox cmbAuthor;
        private ComboBox cmbField;
        private TextBox txtValue;
        private OKCancel okCancel1;
        private ErrorProvider errorProvider1;
        private bool deleteMode;

        public DialogUpdate2() {
            this.InitializeComponent();
            this.okCancel1.OnButtonClick += (buttons) => {
                if (buttons == OKCancel.Buttons.OK) {
                    errorProvider1.Clear();
                    int n;
                    if (spinBegin.Value > spinEnd.Value) {
                        errorProvider1.SetError(spinEnd, "終了主キーが開始主キーより小さくなっています。");
                        return;
                    }
                    if (!deleteMode && cmbField.SelectedIndex >= 6 && !int.TryParse(txtValue.Text, out n)) {
                        errorProvider1.SetError(txtValue, "数値を入力してください。");
                        return;
                    }
                    this.DialogResult = DialogResult.OK;
                }
                else {
                    this.DialogResult = DialogResult.Cancel;
                }
            };
        }

        /// <summary>真のとき削除モード、偽のとき更新モード</summary>
        public bool DeleteMode {
            get { return deleteMode; }
            set {
                deleteMode = value;
                this.Text = value ? "一括削除" : "一括更新";
                this.cmbField.Enabled = !value;
                this.txtValue.Enabled = !value;
            }
        }

        public int PKeyBegin {
            get { return (int)spinBegin.Value; }
            set { spinBegin.Value = value; }
        }

        public int PKeyEnd {
            get { return (int)spinEnd.Value; }
            set { spinEnd.Value = value; }
        }

        /// <summary>対象の分類 (空欄のときは条件にしない)</summary>
        public string Category {
            get { return cmbCategory.Text; }
            set { cmbCategory.Text = value; }
        }

        /// <summary>対象のグループ (空欄のときは条件にしない)</summary>
        public string Author {
            get { return cmbAuthor.Text; }
            set { cmbAuthor.Text = value; }
        }

        /// <summary>
        /// 実行する UPDATE 文、削除モードでは DELETE 文。値は文字列リテラルとして埋め込む
        /// (引用符は二重にする)。
        /// </summary>
        public string SQL {
            get {
                string where = " WHERE n BETWEEN " + PKeyBegin + " AND " + PKeyEnd;
                if (Category != "") {
                    where += " AND category='" + Category.Replace("'", "''") + "'";
                }
                if (Author != "") {
                    where += " AND author='" + Author.Replace("'", "''") + "'";
                }
                if (deleteMode) {
                    return "DELETE FROM titles" + where;
                }
                string value = (cmbField.SelectedIndex >= 6) ? int.Parse(txtValue.Text).ToString() : "'" + txtValue.Text.Replace("'", "''") + "'";
                return "UPDATE titles SET [" + Columns[cmbField.SelectedIndex] + "]=" + value + where;
            }
        }

        private void DialogUpdate2_Load(object sender, EventArgs e) {
            string cat = cmbCategory.Text, aut = cmbAuthor.Text;
            if (spinEnd.Value < spinBegin.Value) {
                spinEnd.Value = spinBegin.Value;
            }
            this.cmbCategory.Items.AddRange(Document.titles.GetCategories());
            this.cmbCategory.Text = cat;
            this.cmbAuthor.Text = aut;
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
            this.spinBegin = new NumericUpDown();
            this.spinEnd = new NumericUpDown();
            this.cmbCategory = new ComboBox();
            this.cmbAuthor = new ComboBox();
            this.cmbField = new ComboBox();
            this.txtValue = new TextBox();
            this.okCancel1 = new OKCancel();
            this.errorProvider1 = new ErrorProvider(this.components);
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            this.tableLayoutPanel1.ColumnCount = 2;
            this.tableLayoutPanel1.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 110F));
            this.tableLayoutPanel1.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100F));
            this.tableLayoutPanel1.Controls.Add(new Label { Text = "開始主キー", AutoSize = true, Anchor = AnchorStyles.Left }, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.spinBegin, 1, 0);
            this.tableLayoutPanel1.Controls.Add(new Label { Text = "終了主キー", AutoSize = true, Anchor = AnchorStyles.Left }, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.spinEnd, 1, 1);
            this.tableLayoutPanel1.Controls.Add(new Label { Text = "対象の分類", AutoSize = true, Anchor = AnchorStyles.Left }, 0, 2);
            this.tableLayoutPanel1.Controls.Add(this.cmbCategory, 1, 2);
            this.tableLayoutPanel1.Controls.Add(new Label { Text = "対象のグループ", AutoSize = true, Anchor = AnchorStyles.Left }, 0, 3);
            this.tableLayoutPanel1.Controls.Add(this.cmbAuthor, 1, 3);
            this.tableLayoutPanel1.Controls.Add(new Label { Text = "更新する項目", AutoSize = true, Anchor = AnchorStyles.Left }, 0, 4);
            this.tableLayoutPanel1.Controls.Add(this.cmbField, 1, 4);
            this.tableLayoutPanel1.Controls.Add(new Label { Text = "新しい値", AutoSize = true, Anchor = AnchorStyles.Left }, 0, 5);
            this.tableLayoutPanel1.Controls.Add(this.txtValue, 1, 5);
            this.tableLayoutPanel1.SetBounds(12, 12, 376, 170);
            this.spinBegin.Maximum = int.MaxValue;
            this.spinEnd.Maximum = int.MaxValue;
            this.cmbCategory.Dock = DockStyle.Fill;
            this.cmbCategory.TextChanged += new EventHandler(this.cmbCategory_TextChanged);
            this.cmbAuthor.Dock = DockStyle.Fill;
            this.cmbField.DropDownStyle = ComboBoxStyle.DropDownList;
            this.cmbField.Items.AddRange(new object[] { "タイトル", "パス", "サムネイル", "グループ", "分類", "備考", "オブジェクト区分", "タグ" });
            this.cmbField.SelectedIndex = 5;
            this.txtValue.Dock = DockStyle.Fill;
            this.okCancel1.SetBounds(215, 190, 178, 41);
            this.errorProvider1.ContainerControl = this;
            this.ClientSize = new Size(400, 235);
            this.Controls.Add(this.tableLayoutPanel1);
            this.Controls.Add(this.okCancel1);
            this.Text = "一括更新";
            this.Load += new EventHandler(this.DialogUpdate2_Load);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
        }
    }
}
