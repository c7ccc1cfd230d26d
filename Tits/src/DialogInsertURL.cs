/*
 * Shows a form for entering one title record, checks it when OK is pressed, and returns the
 * entered values through Record. On Load the category and type lists are filled from new
 * CategoryClass and TypesClass tables, and Document.titles supplies the key number. Choosing a
 * category refreshes the author suggestions from Document.titles. The template links copy caption,
 * author, category index, info and tag to and from the static tmpData, which lets one instance
 * hand values to a later one. Record reads the controls on every get, so it returns whatever they
 * hold at that moment.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Data;
using System.Windows.Forms;

namespace Tits {
    public class DialogInsertURL : Dialog {
        /// <summary>
        /// A value type, so writing tmpData's fields changes the static copy in place. A template
        /// that was never saved has null strings and zero numbers.
        /// </summary>
        public struct RecordTemplate {
            public string caption;
            public int category;
            public string author;
            public string info;
            public int type;
            public int tag;
        }
        /// <summary>
        /// Static, so a saved template is shared by every instance of this dialog for the life of
        /// the process. It holds a category index rather than the category text.
        /// </summary>
        public static RecordTemplate tmpData;

        /// <summary>
        /// Replaced with a new table on each LoadTypes call; only its Rows are read here.
        /// </summary>
        private TypesClass types;
        /// <summary>
        /// Replaced on each LoadCategories call, in the same way as types.
        /// </summary>
        private CategoryClass categories;
        private System.ComponentModel.IContainer components;
        private Label label1;
        private Label label2;
        private TextBox txtN;
        private TextBox txtTitle;
        private GroupBox groupBox1;
        private Label label3;
        private Label label4;
        private Label label5;
        private Label label6;
        private Label label7;
        private Label label8;
        private Label label9;
        private BrowseFile fileImage;
        private TableLayoutPanel tableLayoutPanel1;
        private Panel panel1;
        private TextBox txtURL;
        private OKCancel okCancel1;
        private ErrorProvider errorProvider1;
        private Button button1;
        private Panel panel2;
        private Panel panel3;
        private TextBox txtInfo;
        private ComboBox cmbCategory;
        private ComboBox cmbType;
        private LinkLabel linkLabel2;
        private LinkLabel linkLabel1;
        private LinkLabel btnTempSave;
        private LinkLabel btnTempLoad;
        private ComboBox cmbAuthor;
        private NumericUpDown spinTag;

        /// <summary>
        /// Validation stops at the first empty required field, so only one error icon shows at a
        /// time. Leaving DialogResult unset keeps the dialog open for correction. The checks
        /// compare against "" only, so a field holding just spaces passes.
        /// </summary>
        public DialogInsertURL() {
            this.InitializeComponent();
            // One handler serves both buttons. Setting DialogResult closes the modal dialog, and
            // returning without setting it keeps the dialog open.
            this.okCancel1.OnButtonClick +=
                new OKCancel.OKCancelDelegate((buttons) => {
                    if (buttons == OKCancel.Buttons.OK) {
                        errorProvider1.Clear();
                        TakeTypedNumbers(tableLayoutPanel1);
                        if (txtTitle.Text == "") {
                            errorProvider1.SetError(txtTitle, "タイトルが空欄です。");
                            return;
                        }
                        if (txtURL.Text == "") {
                            errorProvider1.SetError(txtURL, "パス名が空欄です。");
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
                });
        }

        private void DialogInsertURL_Load(object sender, EventArgs e) {
            try {
                // Only the caption decides whether a template exists, so a template saved with an
                // empty title cannot be loaded.
                this.btnTempLoad.Enabled = (!string.IsNullOrEmpty(tmpData.caption));
                // Selecting the first category raises SelectedIndexChanged, which fills the author
                // suggestions before the default author text is set.
                this.LoadCategories();
                this.LoadTypes();
                // txtN is read-only, so the key can only come from here, and Record parses it
                // back.
                this.txtN.Text = Document.titles.GetNumber().ToString();
                // This must come after LoadTypes, which selects index 0. It requires at least four
                // types; with fewer it throws, the catch below reports it, and the author default
                // on the next line is skipped.
                this.cmbType.SelectedIndex = (int)TitleClass.titleType.URL;
                this.cmbAuthor.Text = "サイト名";
            }
            catch (Exception ex) {
                MessageBox.Show("初期化に失敗しました。\r\n" + ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        public TitleClass.TitleRecord Record {
            get {
                TitleClass.TitleRecord R = new TitleClass.TitleRecord();
                // A non-numeric key becomes 0 instead of throwing.
                R.n = StrToInt(txtN.Text);
                R.caption = txtTitle.Text;
                R.path = txtURL.Text;
                // Nothing checks the image; it starts as "" in InitializeComponent.
                R.image = fileImage.FileName;
                R.author = cmbAuthor.Text;
                R.category = cmbCategory.Text;
                R.info = txtInfo.Text;
                // The type is stored as its list index, while the category is stored as its
                // display text.
                R.type = this.cmbType.SelectedIndex;
                R.tag = (int)this.spinTag.Value;
                return R;
            }
        }

        /// <summary>
        /// TryParse leaves n at 0 when it fails, so "", "12a" and "99999999999" all give 0.
        /// </summary>
        private int StrToInt(string s) {
            int n = 0;
            int.TryParse(s, out n);
            return n;
        }

        /// <summary>
        /// Pastes clipboard text at the caret in txtURL, replacing any selected text.
        /// </summary>
        private void button1_Click(object sender, EventArgs e) {
            this.txtURL.Paste();
        }

        private void linkLabel1_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e) {
            DialogCategory d = new DialogCategory();
            d.ShowDialog();
            d.Dispose();
            // Reloading resets the selection to the first category and discards the user's choice.
            this.LoadCategories();
        }

        private void linkLabel2_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e) {
            DialogType d = new DialogType();
            d.ShowDialog();
            d.Dispose();
            // Reloading selects index 0 again, which drops the type chosen on Load.
            this.LoadTypes();
        }

        /// <summary>
        /// Items are added in row order, so the index saved in tmpData.category refers to this
        /// order. With an empty table nothing is selected, and the author suggestions are not
        /// rebuilt.
        /// </summary>
        private void LoadCategories() {
            categories = new CategoryClass();
            this.cmbCategory.Items.Clear();
            foreach (DataRow Row in categories.Rows) {
                // Column 0 holds the category name, which is the text Record stores and GetAuthors
                // is queried with.
                this.cmbCategory.Items.Add((string)Row[0]);
            }
            if (this.cmbCategory.Items.Count > 0) {
                this.cmbCategory.SelectedIndex = 0;
            }
        }

        /// <summary>
        /// The row position becomes the list index, which Record returns as the type and which Load
        /// sets from the TitleClass.titleType value.
        /// </summary>
        private void LoadTypes() {
            types = new TypesClass();
            this.cmbType.Items.Clear();
            foreach (DataRow Row in types.Rows) {
                this.cmbType.Items.Add((string)Row[1]);
            }
            if (this.cmbType.Items.Count > 0) {
                this.cmbType.SelectedIndex = 0;
            }
        }

        /// <summary>
        /// The load link is enabled only when the dialog opens, so it depends on a template saved
        /// by an earlier instance.
        /// </summary>
        private void btnTempLoad_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e) {
            this.txtTitle.Text = tmpData.caption;
            this.cmbAuthor.Text = tmpData.author;
            // An index beyond a category list that has shrunk since the template was saved leaves
            // the selection as it is. Selecting raises SelectedIndexChanged, which rebuilds the
            // author suggestions.
            if (tmpData.category < this.cmbCategory.Items.Count) {
                this.cmbCategory.SelectedIndex = tmpData.category;
            }
            this.txtInfo.Text = tmpData.info;
            // NumericUpDown throws if the saved tag lies outside the control's Minimum to Maximum
            // range.
            this.spinTag.Value = tmpData.tag;
        }

        /// <summary>
        /// Overwrites every template field except type. If no category is selected, -1 is saved; on
        /// a later load -1 passes the count check, and setting SelectedIndex to -1 clears the
        /// category selection.
        /// </summary>
        private void btnTempSave_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e) {
            tmpData.caption = txtTitle.Text;
            tmpData.author = cmbAuthor.Text;
            tmpData.category = cmbCategory.SelectedIndex;
            tmpData.info = txtInfo.Text;
            tmpData.tag = (int)spinTag.Value;
            MessageBox.Show("このデータがテンプレートして保存されました。次回、「テンプレートをロード」を行うと、このデータが復元されます。", "情報", MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

        /// <summary>
        /// Also raised when LoadCategories selects index 0 and when a template load selects its
        /// saved category.
        /// </summary>
        private void cmbCategory_SelectedIndexChanged(object sender, EventArgs e) {
            cmbAuthor.Items.Clear();
            // The author list is replaced with the authors already recorded under the chosen
            // category. The author box stays editable, so new names can still be typed.
            string[] Authors = Document.titles.GetAuthors(this.cmbCategory.Text);
            this.cmbAuthor.Items.AddRange(Authors);
        }

        /// <summary>
        /// components owns errorProvider1, so disposing it releases the error provider as well.
        /// </summary>
        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the nine-row grid: key, title, URL with paste button, image, author, category,
        /// info, type and tag. The category and type boxes are DropDownList, so only listed entries
        /// can be chosen, while the author box accepts any text. Layout stays suspended until every
        /// control has been added, and the NumericUpDown and ErrorProvider finish their
        /// BeginInit/EndInit pairs at the end.
        /// </summary>
        private void InitializeComponent() {
            this.components = new System.ComponentModel.Container();
            this.label1 = new Label();
            this.label2 = new Label();
            this.txtN = new TextBox();
            this.txtTitle = new TextBox();
            this.groupBox1 = new GroupBox();
            this.tableLayoutPanel1 = new TableLayoutPanel();
            this.label3 = new Label();
            this.label4 = new Label();
            this.label5 = new Label();
            this.label7 = new Label();
            this.label8 = new Label();
            this.label9 = new Label();
            this.fileImage = new BrowseFile();
            this.panel1 = new Panel();
            this.button1 = new Button();
            this.txtURL = new TextBox();
            this.label6 = new Label();
            this.panel2 = new Panel();
            this.linkLabel2 = new LinkLabel();
            this.cmbType = new ComboBox();
            this.panel3 = new Panel();
            this.linkLabel1 = new LinkLabel();
            this.cmbCategory = new ComboBox();
            this.txtInfo = new TextBox();
            this.cmbAuthor = new ComboBox();
            this.spinTag = new NumericUpDown();
            this.okCancel1 = new OKCancel();
            this.errorProvider1 = new ErrorProvider(this.components);
            this.btnTempSave = new LinkLabel();
            this.btnTempLoad = new LinkLabel();
            this.groupBox1.SuspendLayout();
            this.tableLayoutPanel1.SuspendLayout();
            this.panel1.SuspendLayout();
            this.panel2.SuspendLayout();
            this.panel3.SuspendLayout();
            ((ISupportInitialize)(this.spinTag)).BeginInit();
            ((ISupportInitialize)(this.errorProvider1)).BeginInit();
            this.SuspendLayout();
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new Point(3, 0);
            this.label1.Name = "label1";
            this.label1.Size = new Size(37, 12);
            this.label1.TabIndex = 0;
            this.label1.Text = "主キー";
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new Point(3, 23);
            this.label2.Name = "label2";
            this.label2.Size = new Size(40, 12);
            this.label2.TabIndex = 1;
            this.label2.Text = "タイトル";
            // 
            // txtN
            // 
            this.txtN.Location = new Point(142, 3);
            this.txtN.Name = "txtN";
            this.txtN.ReadOnly = true;
            this.txtN.Size = new Size(72, 19);
            this.txtN.TabIndex = 2;
            // 
            // txtTitle
            // 
            this.txtTitle.Location = new Point(142, 26);
            this.txtTitle.Name = "txtTitle";
            this.txtTitle.Size = new Size(371, 19);
            this.txtTitle.TabIndex = 2;
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.tableLayoutPanel1);
            this.groupBox1.Location = new Point(12, 12);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new Size(543, 307);
            this.groupBox1.TabIndex = 2;
            this.groupBox1.TabStop = false;
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.ColumnCount = 2;
            this.tableLayoutPanel1.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 26.8559F));
            this.tableLayoutPanel1.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 73.1441F));
            this.tableLayoutPanel1.Controls.Add(this.label1, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.label2, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.txtN, 1, 0);
            this.tableLayoutPanel1.Controls.Add(this.txtTitle, 1, 1);
            this.tableLayoutPanel1.Controls.Add(this.label3, 0, 2);
            this.tableLayoutPanel1.Controls.Add(this.label4, 0, 3);
            this.tableLayoutPanel1.Controls.Add(this.label5, 0, 4);
            this.tableLayoutPanel1.Controls.Add(this.label7, 0, 6);
            this.tableLayoutPanel1.Controls.Add(this.label8, 0, 7);
            this.tableLayoutPanel1.Controls.Add(this.label9, 0, 8);
            this.tableLayoutPanel1.Controls.Add(this.fileImage, 1, 3);
            this.tableLayoutPanel1.Controls.Add(this.panel1, 1, 2);
            this.tableLayoutPanel1.Controls.Add(this.label6, 0, 5);
            this.tableLayoutPanel1.Controls.Add(this.panel2, 1, 7);
            this.tableLayoutPanel1.Controls.Add(this.panel3, 1, 5);
            this.tableLayoutPanel1.Controls.Add(this.txtInfo, 1, 6);
            this.tableLayoutPanel1.Controls.Add(this.cmbAuthor, 1, 4);
            this.tableLayoutPanel1.Controls.Add(this.spinTag, 1, 8);
            this.tableLayoutPanel1.Location = new Point(11, 16);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 9;
            this.tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Absolute, 23F));
            this.tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Percent, 8.811529F));
            this.tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Percent, 24.50868F));
            this.tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Percent, 13.32166F));
            this.tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Percent, 10.0327F));
            this.tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Percent, 12.66903F));
            this.tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Percent, 9.283904F));
            this.tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Percent, 12.08858F));
            this.tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Percent, 9.283904F));
            this.tableLayoutPanel1.Size = new Size(519, 281);
            this.tableLayoutPanel1.TabIndex = 0;
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new Point(3, 45);
            this.label3.Name = "label3";
            this.label3.Size = new Size(27, 12);
            this.label3.TabIndex = 1;
            this.label3.Text = "URL";
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Location = new Point(3, 108);
            this.label4.Name = "label4";
            this.label4.Size = new Size(78, 12);
            this.label4.TabIndex = 1;
            this.label4.Text = "サムネイル画像";
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Location = new Point(3, 142);
            this.label5.Name = "label5";
            this.label5.Size = new Size(96, 12);
            this.label5.TabIndex = 1;
            this.label5.Text = "グループや作者など";
            // 
            // label7
            // 
            this.label7.AutoSize = true;
            this.label7.Location = new Point(3, 199);
            this.label7.Name = "label7";
            this.label7.Size = new Size(29, 12);
            this.label7.TabIndex = 1;
            this.label7.Text = "備考";
            // 
            // label8
            // 
            this.label8.AutoSize = true;
            this.label8.Location = new Point(3, 222);
            this.label8.Name = "label8";
            this.label8.Size = new Size(80, 12);
            this.label8.TabIndex = 1;
            this.label8.Text = "オブジェクト区分";
            // 
            // label9
            // 
            this.label9.AutoSize = true;
            this.label9.Location = new Point(3, 253);
            this.label9.Name = "label9";
            this.label9.Size = new Size(22, 12);
            this.label9.TabIndex = 1;
            this.label9.Text = "タグ";
            // 
            // fileImage
            // 
            this.fileImage.AllowDrop = true;
            this.fileImage.FileName = "";
            this.fileImage.FileSave = false;
            this.fileImage.Filter = "";
            this.fileImage.InitalDirectory = "";
            this.fileImage.Location = new Point(142, 111);
            this.fileImage.Name = "fileImage";
            this.fileImage.Size = new Size(374, 25);
            this.fileImage.TabIndex = 4;
            this.fileImage.Title = "";
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.button1);
            this.panel1.Controls.Add(this.txtURL);
            this.panel1.Location = new Point(142, 48);
            this.panel1.Name = "panel1";
            this.panel1.Size = new Size(374, 50);
            this.panel1.TabIndex = 7;
            // 
            // button1
            // 
            this.button1.Location = new Point(9, 27);
            this.button1.Name = "button1";
            this.button1.Size = new Size(76, 22);
            this.button1.TabIndex = 1;
            this.button1.Text = "貼り付け";
            this.button1.UseVisualStyleBackColor = true;
            this.button1.Click += new EventHandler(this.button1_Click);
            // 
            // txtURL
            // 
            this.txtURL.Location = new Point(3, 3);
            this.txtURL.Name = "txtURL";
            this.txtURL.Size = new Size(368, 19);
            this.txtURL.TabIndex = 0;
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Location = new Point(3, 167);
            this.label6.Name = "label6";
            this.label6.Size = new Size(29, 12);
            this.label6.TabIndex = 1;
            this.label6.Text = "分類";
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.linkLabel2);
            this.panel2.Controls.Add(this.cmbType);
            this.panel2.Location = new Point(142, 225);
            this.panel2.Name = "panel2";
            this.panel2.Size = new Size(374, 25);
            this.panel2.TabIndex = 8;
            // 
            // linkLabel2
            // 
            this.linkLabel2.AutoSize = true;
            this.linkLabel2.Location = new Point(202, 6);
            this.linkLabel2.Name = "linkLabel2";
            this.linkLabel2.Size = new Size(62, 12);
            this.linkLabel2.TabIndex = 2;
            this.linkLabel2.TabStop = true;
            this.linkLabel2.Text = "項目を追加";
            this.linkLabel2.Visible = false;
            this.linkLabel2.LinkClicked += new LinkLabelLinkClickedEventHandler(this.linkLabel2_LinkClicked);
            // 
            // cmbType
            // 
            this.cmbType.DropDownStyle = ComboBoxStyle.DropDownList;
            this.cmbType.FormattingEnabled = true;
            this.cmbType.Location = new Point(6, 3);
            this.cmbType.Name = "cmbType";
            this.cmbType.Size = new Size(190, 20);
            this.cmbType.TabIndex = 1;
            // 
            // panel3
            // 
            this.panel3.Controls.Add(this.linkLabel1);
            this.panel3.Controls.Add(this.cmbCategory);
            this.panel3.Location = new Point(142, 170);
            this.panel3.Name = "panel3";
            this.panel3.Size = new Size(373, 26);
            this.panel3.TabIndex = 9;
            // 
            // linkLabel1
            // 
            this.linkLabel1.AutoSize = true;
            this.linkLabel1.Location = new Point(202, 5);
            this.linkLabel1.Name = "linkLabel1";
            this.linkLabel1.Size = new Size(62, 12);
            this.linkLabel1.TabIndex = 1;
            this.linkLabel1.TabStop = true;
            this.linkLabel1.Text = "項目を追加";
            this.linkLabel1.LinkClicked += new LinkLabelLinkClickedEventHandler(this.linkLabel1_LinkClicked);
            // 
            // cmbCategory
            // 
            this.cmbCategory.DropDownStyle = ComboBoxStyle.DropDownList;
            this.cmbCategory.FormattingEnabled = true;
            this.cmbCategory.Location = new Point(6, 2);
            this.cmbCategory.Name = "cmbCategory";
            this.cmbCategory.Size = new Size(190, 20);
            this.cmbCategory.TabIndex = 0;
            this.cmbCategory.SelectedIndexChanged += new EventHandler(this.cmbCategory_SelectedIndexChanged);
            // 
            // txtInfo
            // 
            this.txtInfo.Location = new Point(142, 202);
            this.txtInfo.Name = "txtInfo";
            this.txtInfo.Size = new Size(373, 19);
            this.txtInfo.TabIndex = 10;
            // 
            // cmbAuthor
            // 
            this.cmbAuthor.FormattingEnabled = true;
            this.cmbAuthor.Location = new Point(142, 145);
            this.cmbAuthor.Name = "cmbAuthor";
            this.cmbAuthor.Size = new Size(193, 20);
            this.cmbAuthor.TabIndex = 11;
            // 
            // spinTag
            // 
            this.spinTag.Location = new Point(142, 256);
            this.spinTag.Name = "spinTag";
            this.spinTag.Size = new Size(62, 19);
            this.spinTag.TabIndex = 12;
            // 
            // okCancel1
            // 
            this.okCancel1.Location = new Point(369, 325);
            this.okCancel1.Name = "okCancel1";
            this.okCancel1.Size = new Size(173, 40);
            this.okCancel1.TabIndex = 3;
            // 
            // errorProvider1
            // 
            this.errorProvider1.ContainerControl = this;
            // 
            // btnTempSave
            // 
            this.btnTempSave.AutoSize = true;
            this.btnTempSave.Location = new Point(166, 335);
            this.btnTempSave.Name = "btnTempSave";
            this.btnTempSave.Size = new Size(113, 12);
            this.btnTempSave.TabIndex = 9;
            this.btnTempSave.TabStop = true;
            this.btnTempSave.Text = "テンプレートとして保存 ";
            this.btnTempSave.LinkClicked += new LinkLabelLinkClickedEventHandler(this.btnTempSave_LinkClicked);
            // 
            // btnTempLoad
            // 
            this.btnTempLoad.AutoSize = true;
            this.btnTempLoad.Location = new Point(26, 335);
            this.btnTempLoad.Name = "btnTempLoad";
            this.btnTempLoad.Size = new Size(100, 12);
            this.btnTempLoad.TabIndex = 8;
            this.btnTempLoad.TabStop = true;
            this.btnTempLoad.Text = "テンプレートをロード ";
            this.btnTempLoad.LinkClicked += new LinkLabelLinkClickedEventHandler(this.btnTempLoad_LinkClicked);
            // 
            // DialogInsertURL
            // 
            this.AutoScaleDimensions = new SizeF(6F, 12F);
            this.ClientSize = new Size(562, 366);
            this.Controls.Add(this.btnTempSave);
            this.Controls.Add(this.btnTempLoad);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.okCancel1);
            this.Name = "DialogInsertURL";
            this.Text = "URLの挿入";
            this.Load += new EventHandler(this.DialogInsertURL_Load);
            this.groupBox1.ResumeLayout(false);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.panel2.ResumeLayout(false);
            this.panel2.PerformLayout();
            this.panel3.ResumeLayout(false);
            this.panel3.PerformLayout();
            ((ISupportInitialize)(this.spinTag)).EndInit();
            ((ISupportInitialize)(this.errorProvider1)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
