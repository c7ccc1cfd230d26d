using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// titles テーブルの検索条件 (WHERE 句) を作るダイアログ。直近の 3 件の条件を設定に残す。
    /// </summary>
    public class DialogQuery : Dialog {
        private IContainer components;
        private TableLayoutPanel tableLayoutPanel1;
        private TextBox txtTitle;
        private ComboBox cmbCategory;
        private TextBox txtAuthor;
        private TextBox txtPath;
        private TextBox txtInfo;
        private ComboBox cmbType;
        private TextBox txtTag;
        private TextBox txtDate1;
        private TextBox txtDate2;
        private ComboBox cmbCriteria;
        private OKCancel okCancel1;
        private ErrorProvider errorProvider1;
        // cmbType の 2 番目以降に対応する types.code
        private List<int> typeCodes = new List<int>();

        public DialogQuery() {
            this.InitializeComponent();
            this.okCancel1.OnButtonClick += (buttons) => {
                if (buttons == OKCancel.Buttons.OK) {
                    errorProvider1.Clear();
                    if (cmbCriteria.Text.Trim() == "") {
                        errorProvider1.SetError(cmbCriteria, "検索条件が空欄です。");
                        return;
                    }
                    if (Criteria != Document.settings.SQL1) {
                        Document.settings.NewSQL(Criteria);
                    }
                    this.DialogResult = DialogResult.OK;
                }
                else {
                    this.DialogResult = DialogResult.Cancel;
                }
            };
        }

        /// <summary>検索条件 (SELECT * FROM titles WHERE の後に続く部分)</summary>
        public string Criteria {
            get { return cmbCriteria.Text; }
        }

        private void DialogQuery_Load(object sender, EventArgs e) {
            try {
                foreach (string sql in new string[] { Document.settings.SQL1, Document.settings.SQL2, Document.settings.SQL3 }) {
                    if (!string.IsNullOrEmpty(sql)) {
                        this.cmbCriteria.Items.Add(sql);
                    }
                }
                this.cmbCategory.Items.AddRange(Document.titles.GetCategories());
                this.cmbType.Items.Add("(指定なし)");
                foreach (DataRow Row in new TypesClass().Rows) {
                    typeCodes.Add(Convert.ToInt32(Row[0]));
                    this.cmbType.Items.Add((string)Row[1]);
                }
                this.cmbType.SelectedIndex = 0;
            }
            catch (Exception ex) {
                MessageBox.Show("初期化に失敗しました。\r\n" + ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// 入力欄から条件を作り直す。タイトルと備考は部分一致、分類、グループとパスは先頭一致、
        /// 区分とタグは一致、日付 (yyyymmdd) はタイムスタンプの範囲。
        /// </summary>
        private void BuildCriteria(object sender, EventArgs e) {
            List<string> c = new List<string>();
            int n;
            if (txtTitle.Text != "") c.Add("caption LIKE '%" + txtTitle.Text.Replace("'", "''") + "%'");
            if (cmbCategory.Text != "") c.Add("category LIKE '" + cmbCategory.Text.Replace("'", "''") + "%'");
            if (txtAuthor.Text != "") c.Add("author LIKE '" + txtAuthor.Text.Replace("'", "''") + "%'");
            if (txtPath.Text != "") c.Add("path LIKE '" + txtPath.Text.Replace("'", "''") + "%'");
            if (txtInfo.Text != "") c.Add("info LIKE '%" + txtInfo.Text.Replace("'", "''") + "%'");
            if (cmbType.SelectedIndex > 0) c.Add("type=" + typeCodes[cmbType.SelectedIndex - 1]);
            if (int.TryParse(txtTag.Text, out n)) c.Add("tag=" + n);
            if (int.TryParse(txtDate1.Text, out n)) c.Add("tstamp>=" + n);
            if (int.TryParse(txtDate2.Text, out n)) c.Add("tstamp<=" + n);
            cmbCriteria.Text = string.Join(" AND ", c.ToArray());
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
            this.txtTitle = new TextBox();
            this.cmbCategory = new ComboBox();
            this.txtAuthor = new TextBox();
            this.txtPath = new TextBox();
            this.txtInfo = new TextBox();
            this.cmbType = new ComboBox();
            this.txtTag = new TextBox();
            this.txtDate1 = new TextBox();
            this.txtDate2 = new TextBox();
            this.cmbCriteria = new ComboBox();
            this.okCancel1 = new OKCancel();
            this.errorProvider1 = new ErrorProvider(this.components);
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            this.tableLayoutPanel1.ColumnCount = 2;
            this.tableLayoutPanel1.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 140F));
            this.tableLayoutPanel1.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100F));
            string[] labels = { "タイトル (部分一致)", "分類 (先頭一致)", "グループ (先頭一致)", "パス (先頭一致)", "備考 (部分一致)",
                "オブジェクト区分", "タグ", "登録日から (yyyymmdd)", "登録日まで (yyyymmdd)", "検索条件 (WHERE)" };
            Control[] fields = { txtTitle, cmbCategory, txtAuthor, txtPath, txtInfo, cmbType, txtTag, txtDate1, txtDate2, cmbCriteria };
            for (int i = 0; i < fields.Length; i++) {
                this.tableLayoutPanel1.Controls.Add(new Label { Text = labels[i], AutoSize = true, Anchor = AnchorStyles.Left }, 0, i);
                this.tableLayoutPanel1.Controls.Add(fields[i], 1, i);
                fields[i].Dock = DockStyle.Fill;
                if (fields[i] != cmbCriteria) {
                    fields[i].TextChanged += new EventHandler(this.BuildCriteria);
                }
            }
            this.tableLayoutPanel1.SetBounds(12, 12, 456, 275);
            this.cmbType.DropDownStyle = ComboBoxStyle.DropDownList;
            this.cmbType.SelectedIndexChanged += new EventHandler(this.BuildCriteria);
            this.okCancel1.SetBounds(295, 295, 178, 41);
            this.errorProvider1.ContainerControl = this;
            this.ClientSize = new Size(480, 340);
            this.Controls.Add(this.tableLayoutPanel1);
            this.Controls.Add(this.okCancel1);
            this.Text = "検索";
            this.Load += new EventHandler(this.DialogQuery_Load);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
        }
    }
}
