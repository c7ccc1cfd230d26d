/*
 * Edits one titles record through a form of labelled rows. DialogUpdate reuses the form by setting
 * the protected record field before it loads. OnLoad fills the category and type choices, then
 * either gives a new item a number from GetNumber or copies the stored record into the controls.
 * Each read of Record builds a new TitleRecord from the controls. It maps the type combo's index
 * back to its types code through typeCodes, which OnLoad fills in the same order as the combo.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;

namespace Tits
{
	/// <summary>
	/// ファイル・ディレクトリ・ボリュームの項目を入力する。主キーは開いたときに採番する
	/// </summary>
	public class DialogInsert : Dialog
	{
		/// <summary> 更新するレコード（挿入のときは null） </summary>
		protected TitleClass.TitleRecord record;
		/// <summary>
		/// typeCodes[i] is the types code of the entry shown at cmbType index i.
		/// </summary>
		private List<int> typeCodes = new List<int>();
		protected TextBox txtN, txtTitle, txtInfo;
		protected BrowseFile filePath, fileImage;
		protected ComboBox cmbAuthor, cmbCategory, cmbType;
		protected NumericUpDown spinTag;

		public DialogInsert()
		{
			Text = "項目の挿入";
			ClientSize = new System.Drawing.Size(520, 370);
			txtN = AddRow("主キー", new TextBox { ReadOnly = true });
			txtTitle = AddRow("タイトル", new TextBox());
			filePath = AddRow("パス", new BrowseFile { AllowDrop = true, Title = "パス" });
			fileImage = AddRow("サムネイル画像", new BrowseFile { AllowDrop = true, Title = "サムネイル画像", Filter = "画像 (*.jpg;*.bmp;*.png;*.gif)|*.jpg;*.bmp;*.png;*.gif|すべてのファイル (*.*)|*.*" });
			cmbAuthor = AddRow("グループや作者など", new ComboBox());
			cmbCategory = AddRow("分類", new ComboBox());
			txtInfo = AddRow("備考", new TextBox { Multiline = true, Height = 60, ScrollBars = ScrollBars.Vertical });
			cmbType = AddRow("オブジェクト区分", new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList });
			spinTag = AddRow("タグ", new NumericUpDown { Maximum = int.MaxValue });
			// 分類に登録済みのグループを候補にする。グループは新しい名前も入力できる
			cmbCategory.TextChanged += (s, e) =>
			{
				string author = cmbAuthor.Text;
				cmbAuthor.Items.Clear();
				cmbAuthor.Items.AddRange(Document.titles.GetAuthors(cmbCategory.Text));
				// The typed group is saved before the list is replaced and restored afterwards, so
				// picking a category does not discard the group the user entered.
				cmbAuthor.Text = author;
			};
			// 空欄のタイトル・パス・グループ・分類は受け付けない（最初の空欄だけを示す）
			AddOKCancel(() => Required(txtTitle, "タイトルが空欄です。") && Required(filePath, "パス名が空欄です。")
				&& Required(cmbAuthor, "グループが空欄です。") && Required(cmbCategory, "分類が空欄です。"));
		}

		protected override void OnLoad(EventArgs e)
		{
			base.OnLoad(e);
			try
			{
				// 分類は categories テーブルのものと、項目に使われているもの
				foreach (DataRow row in new CategoryClass().Rows)
				{
					cmbCategory.Items.Add((string)row[0]);
				}
				foreach (string category in Document.titles.GetCategories())
				{
					if (!cmbCategory.Items.Contains(category)) cmbCategory.Items.Add(category);
				}
				foreach (DataRow row in new TypesClass().Rows)
				{
					typeCodes.Add((int)row[0]);
					cmbType.Items.Add((string)row[1]);
				}
				if (record == null)
				{
					// A new item gets its key from GetNumber when the dialog opens, not when OK is
					// pressed.
					txtN.Text = Document.titles.GetNumber().ToString();
					if (cmbCategory.Items.Count > 0) cmbCategory.SelectedIndex = 0;
					// With an empty types table this line throws, and the catch below reports the
					// exception.
					cmbType.SelectedIndex = 0;
					return;
				}
				txtN.Text = record.n.ToString();
				txtTitle.Text = record.caption;
				filePath.FileName = record.path;
				fileImage.FileName = record.image;
				// The category is set first because its TextChanged refills the group list; the
				// group is set afterwards so it is not lost.
				cmbCategory.Text = record.category;
				cmbAuthor.Text = record.author;
				txtInfo.Text = record.info;
				// IndexOf returns -1 for a code missing from types, which leaves no type selected;
				// Record then stores 0.
				cmbType.SelectedIndex = typeCodes.IndexOf(record.type);
				spinTag.Value = record.tag;
			}
			catch (Exception ex)
			{
				MessageBox.Show("初期化に失敗しました。\r\n" + ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// 入力された項目。オブジェクト区分は types テーブルの code
		/// </summary>
		public TitleClass.TitleRecord Record
		{
			get
			{
				TitleClass.TitleRecord R = new TitleClass.TitleRecord();
				// A non-numeric key leaves n at 0.
				int.TryParse(txtN.Text, out R.n);
				R.caption = txtTitle.Text;
				R.path = filePath.FileName;
				R.image = fileImage.FileName;
				R.author = cmbAuthor.Text;
				R.category = cmbCategory.Text;
				R.info = txtInfo.Text;
				// The index maps back through typeCodes; for example, if the types rows hold codes
				// 5, 7 and 9 in that order, choosing the second entry stores 7.
				R.type = cmbType.SelectedIndex < 0 ? 0 : typeCodes[cmbType.SelectedIndex];
				R.tag = (int)spinTag.Value;
				// An update keeps the timestamp of the loaded record, while a new record gets 0.
				R.tstamp = record == null ? 0 : record.tstamp;
				return R;
			}
		}
	}

	/// <summary>
	/// 項目の更新。Record に渡したレコードを表示し、編集後の値を Record で返す
	/// </summary>
	public class DialogUpdate : DialogInsert
	{
		public DialogUpdate()
		{
			Text = "項目の更新";
		}

		/// <summary>
		/// new hides the base read-only property in order to add a setter; the value must be set
		/// before the dialog loads, because OnLoad reads record to fill the controls.
		/// </summary>
		public new TitleClass.TitleRecord Record
		{
			get { return base.Record; }
			set { record = value; }
		}
	}
}
