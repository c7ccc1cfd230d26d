using System;
using System.ComponentModel;
using System.Data;
using System.Data.OleDb;
using System.Drawing;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// types テーブル (オブジェクト区分の番号と名前) を編集するダイアログ
    /// </summary>
    public class DialogType : Dialog {
        private IContainer components;
        private ListView listView1;
        private NumericUpDown spinCode;
        private TextBox txtInfo;
        private Button btnAdd;
        private Button btnDelete;
        private Button btnClose;
        private ErrorProvider errorProvider1;

        public DialogType() {
            this.InitializeComponent();
        }

        private void LoadTypes() {
            this.listView1.Items.Clear();
            foreach (DataRow Row in new TypesClass().Rows) {
                this.listView1.Items.Add(new ListViewItem(new string[] { Convert.ToString(Row[0]), (string)Row[1] }));
            }
        }

        private void DialogType_Load(object sender, EventArgs e) {
            try {
                this.LoadTypes();
            }
            catch (Exception ex) {
                MessageBox.Show("初期化に失敗しました。\r\n" + ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>types テーブルに対して SQL を実行し、一覧を読み直す</summary>
        private void Execute(string sql, params object[] values) {
            try {
                OleDbCommand cmd = new OleDbCommand(sql, Document.titles.CommandObject.Connection);
                foreach (object v in values) {
                    cmd.Parameters.AddWithValue("?", v);
                }
                cmd.ExecuteNonQuery();
                this.LoadTypes();
            }
            catch (Exception ex) {
                MessageBox.Show("例外を検出。" + ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void listView1_SelectedIndexChanged(object sender, EventArgs e) {
            if (listView1.SelectedItems.Count > 0) {
                this.spinCode.Value = int.Parse(listView1.SelectedItems[0].Text);
                this.txtInfo.Text = listView1.SelectedItems[0].SubItems[1].Text;
            }
        }

        /// <summary>番号がすでにあれば名前を変更し、なければ追加する</summary>
        private void btnAdd_Click(object sender, EventArgs e) {
            errorProvider1.Clear();
            if (txtInfo.Text == "") {
                errorProvider1.SetError(txtInfo, "名前が空欄です。");
                return;
            }
            int code = (int)spinCode.Value;
            foreach (ListViewItem item in listView1.Items) {
                if (item.Text == code.ToString()) {
                    this.Execute("UPDATE types SET info=? WHERE code=?", txtInfo.Text, code);
                    return;
                }
            }
            this.Execute("INSERT INTO types VALUES(?,?)", code, txtInfo.Text);
        }

        private void btnDelete_Click(object sender, EventArgs e) {
            if (listView1.SelectedItems.Count > 0 && MessageBox.Show("区分「" + listView1.SelectedItems[0].SubItems[1].Text + "」を削除しますか？", "確認",
                MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes) {
                this.Execute("DELETE FROM types WHERE code=?", int.Parse(listView1.SelectedItems[0].Text));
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
            this.spinCode = new NumericUpDown();
            this.txtInfo = new TextBox();
            this.btnAdd = new Button();
            this.btnDelete = new Button();
            this.btnClose = new Button();
            this.errorProvider1 = new ErrorProvider(this.components);
            this.SuspendLayout();
            this.spinCode.SetBounds(12, 14, 60, 19);
            this.spinCode.Maximum = 9999;
            this.txtInfo.SetBounds(80, 14, 150, 19);
            this.btnAdd.SetBounds(248, 10, 82, 28);
            this.btnAdd.Text = "追加・変更";
            this.btnAdd.Click += new EventHandler(this.btnAdd_Click);
            this.listView1.View = View.Details;
            this.listView1.FullRowSelect = true;
            this.listView1.MultiSelect = false;
            this.listView1.HideSelection = false;
            this.listView1.Columns.Add("番号", 50);
            this.listView1.Columns.Add("名前", 150);
            this.listView1.SetBounds(12, 46, 218, 220);
            this.listView1.SelectedIndexChanged += new EventHandler(this.listView1_SelectedIndexChanged);
            this.btnDelete.SetBounds(248, 46, 82, 28);
            this.btnDelete.Text = "削除";
            this.btnDelete.Click += new EventHandler(this.btnDelete_Click);
            this.btnClose.SetBounds(248, 238, 82, 28);
            this.btnClose.Text = "閉じる";
            this.btnClose.DialogResult = DialogResult.OK;
            this.errorProvider1.ContainerControl = this;
            this.CancelButton = this.btnClose;
            this.ClientSize = new Size(342, 278);
            this.Controls.AddRange(new Control[] { this.spinCode, this.txtInfo, this.btnAdd, this.listView1, this.btnDelete, this.btnClose });
            this.Text = "オブジェクト区分の編集";
            this.Load += new EventHandler(this.DialogType_Load);
            this.ResumeLayout(false);
        }
    }
}
