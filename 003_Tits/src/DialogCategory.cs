using System;
using System.ComponentModel;
using System.Data;
using System.Data.OleDb;
using System.Drawing;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// categories テーブル (分類の一覧) を編集するダイアログ
    /// </summary>
    public class DialogCategory : Dialog {
        private IContainer components;
        private ListBox lstCategory;
        private TextBox txtCategory;
        private Button btnAdd;
        private Button btnDelete;
        private Button btnClose;
        private ErrorProvider errorProvider1;

        public DialogCategory() {
            this.InitializeComponent();
        }

        private void LoadCategories() {
            this.lstCategory.Items.Clear();
            foreach (DataRow Row in new CategoryClass().Rows) {
                this.lstCategory.Items.Add((string)Row[0]);
            }
        }

        private void DialogCategory_Load(object sender, EventArgs e) {
            try {
                this.LoadCategories();
            }
            catch (Exception ex) {
                MessageBox.Show("初期化に失敗しました。\r\n" + ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>categories テーブルに対して SQL を実行し、一覧を読み直す</summary>
        private void Execute(string sql, string category) {
            try {
                OleDbCommand cmd = new OleDbCommand(sql, Document.titles.CommandObject.Connection);
                cmd.Parameters.AddWithValue("?", category);
                cmd.ExecuteNonQuery();
                this.LoadCategories();
            }
            catch (Exception ex) {
                MessageBox.Show("例外を検出。" + ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void btnAdd_Click(object sender, EventArgs e) {
            errorProvider1.Clear();
            string cat = txtCategory.Text.Trim();
            if (cat == "") {
                errorProvider1.SetError(txtCategory, "分類が空欄です。");
                return;
            }
            foreach (string s in lstCategory.Items) {
                if (string.Compare(s, cat, true) == 0) {
                    errorProvider1.SetError(txtCategory, "この分類はすでにあります。");
                    return;
                }
            }
            this.Execute("INSERT INTO categories VALUES(?)", cat);
            this.txtCategory.Text = "";
        }

        private void btnDelete_Click(object sender, EventArgs e) {
            if (lstCategory.SelectedItem != null && MessageBox.Show("分類「" + lstCategory.SelectedItem + "」を一覧から削除しますか？", "確認",
                MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes) {
                this.Execute("DELETE FROM categories WHERE category=?", (string)lstCategory.SelectedItem);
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
            this.lstCategory = new ListBox();
            this.txtCategory = new TextBox();
            this.btnAdd = new Button();
            this.btnDelete = new Button();
            this.btnClose = new Button();
            this.errorProvider1 = new ErrorProvider(this.components);
            this.SuspendLayout();
            this.txtCategory.SetBounds(12, 14, 200, 19);
            this.btnAdd.SetBounds(230, 10, 82, 28);
            this.btnAdd.Text = "追加";
            this.btnAdd.Click += new EventHandler(this.btnAdd_Click);
            this.lstCategory.SetBounds(12, 46, 200, 220);
            this.btnDelete.SetBounds(230, 46, 82, 28);
            this.btnDelete.Text = "削除";
            this.btnDelete.Click += new EventHandler(this.btnDelete_Click);
            this.btnClose.SetBounds(230, 238, 82, 28);
            this.btnClose.Text = "閉じる";
            this.btnClose.DialogResult = DialogResult.OK;
            this.errorProvider1.ContainerControl = this;
            this.AcceptButton = this.btnAdd;
            this.CancelButton = this.btnClose;
            this.ClientSize = new Size(324, 278);
            this.Controls.AddRange(new Control[] { this.txtCategory, this.btnAdd, this.lstCategory, this.btnDelete, this.btnClose });
            this.Text = "分類の編集";
            this.Load += new EventHandler(this.DialogCategory_Load);
            this.ResumeLayout(false);
        }
    }
}
