/*
 * Builds a WHERE clause for titles in two ways. Every change to a field box rebuilds the criteria
 * text through BuildCriteria. The criteria combo can also be typed in directly or filled from the
 * saved clauses SQL1 to SQL3. On OK an empty clause is rejected, and a clause that differs from
 * SQL1 is passed to settings.NewSQL. Criteria returns the combo text as it is, so hand edits last
 * only until a field box changes and rebuilds the text.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// titles テーブルの検索条件 (WHERE 句) を作るダイアログ。直近の 3 件の条件を設定に残す。
    /// </summary>
    public class DialogQuery : Dialog {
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
        // cmbType の 2 番目以降に対応する types.code
        private List<int> typeCodes = new List<int>();

        public DialogQuery() {
            this.Text = "検索";
            this.ClientSize = new Size(480, 330);
            this.txtTitle = AddRow("タイトル (部分一致)", new TextBox());
            this.cmbCategory = AddRow("分類 (先頭一致)", new ComboBox());
            this.txtAuthor = AddRow("グループ (先頭一致)", new TextBox());
            this.txtPath = AddRow("パス (先頭一致)", new TextBox());
            this.txtInfo = AddRow("備考 (部分一致)", new TextBox());
            this.cmbType = AddRow("オブジェクト区分", new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList });
            this.txtTag = AddRow("タグ", new TextBox());
            this.txtDate1 = AddRow("登録日から (yyyymmdd)", new TextBox());
            this.txtDate2 = AddRow("登録日まで (yyyymmdd)", new TextBox());
            this.cmbCriteria = AddRow("検索条件 (WHERE)", new ComboBox());
            // Empty saved slots are skipped, so the list holds only stored clauses.
            foreach (string sql in new string[] { Document.settings.SQL1, Document.settings.SQL2, Document.settings.SQL3 }) {
                if (!string.IsNullOrEmpty(sql)) {
                    this.cmbCriteria.Items.Add(sql);
                }
            }
            try {
                this.cmbCategory.Items.AddRange(Document.titles.GetCategories());
                // Index 0 means no type filter, so typeCodes runs one position behind the combo's
                // indices.
                this.cmbType.Items.Add("(指定なし)");
                foreach (DataRow Row in new TypesClass().Rows) {
                    typeCodes.Add(Convert.ToInt32(Row[0]));
                    this.cmbType.Items.Add((string)Row[1]);
                }
                // Selected before the handlers below are hooked, so opening the dialog does not
                // overwrite the criteria text.
                this.cmbType.SelectedIndex = 0;
            }
            catch (Exception ex) {
                MessageBox.Show("初期化に失敗しました。\r\n" + ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            // The type combo is not in this list; it is hooked separately through
            // SelectedIndexChanged.
            foreach (Control c in new Control[] { txtTitle, cmbCategory, txtAuthor, txtPath, txtInfo, txtTag, txtDate1, txtDate2 }) {
                c.TextChanged += new EventHandler(this.BuildCriteria);
            }
            this.cmbType.SelectedIndexChanged += new EventHandler(this.BuildCriteria);
            AddOKCancel(() => {
                if (!Required(cmbCriteria, "検索条件が空欄です。")) {
                    return false;
                }
                // Compared only with the newest saved clause, so repeating the last search does
                // not store it again.
                if (Criteria != Document.settings.SQL1) {
                    Document.settings.NewSQL(Criteria);
                }
                return true;
            });
        }

        /// <summary>検索条件 (SELECT * FROM [titles] WHERE の後に続く部分)</summary>
        public string Criteria {
            get { return cmbCriteria.Text; }
        }

        /// <summary>
        /// 入力欄から条件を作り直す。タイトルと備考は部分一致、分類、グループとパスは先頭一致、
        /// 区分とタグは一致、日付 (yyyymmdd) はタイムスタンプの範囲。
        /// </summary>
        private void BuildCriteria(object sender, EventArgs e) {
            List<string> c = new List<string>();
            int n;
            // Single quotes are doubled so the input stays inside the SQL literal; for example,
            // O'Neil becomes caption LIKE '%O''Neil%'.
            if (txtTitle.Text != "") c.Add("caption LIKE '%" + txtTitle.Text.Replace("'", "''") + "%'");
            if (cmbCategory.Text != "") c.Add("category LIKE '" + cmbCategory.Text.Replace("'", "''") + "%'");
            if (txtAuthor.Text != "") c.Add("author LIKE '" + txtAuthor.Text.Replace("'", "''") + "%'");
            if (txtPath.Text != "") c.Add("path LIKE '" + txtPath.Text.Replace("'", "''") + "%'");
            if (txtInfo.Text != "") c.Add("info LIKE '%" + txtInfo.Text.Replace("'", "''") + "%'");
            // Index 1 maps to typeCodes[0], index 2 to typeCodes[1], and so on.
            if (cmbType.SelectedIndex > 0) c.Add("type=" + typeCodes[cmbType.SelectedIndex - 1]);
            if (int.TryParse(txtTag.Text, out n)) c.Add("tag=" + n);
            // Date text is parsed as an int and compared directly with tstamp; text that does not
            // parse adds no condition.
            if (int.TryParse(txtDate1.Text, out n)) c.Add("tstamp>=" + n);
            if (int.TryParse(txtDate2.Text, out n)) c.Add("tstamp<=" + n);
            // For example, title abc with tag 3 gives caption LIKE '%abc%' AND tag=3; with all
            // boxes empty the text becomes empty, which the OK check rejects.
            cmbCriteria.Text = string.Join(" AND ", c.ToArray());
        }
    }
}
