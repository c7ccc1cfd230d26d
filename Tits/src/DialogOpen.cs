/*
 * Asks for the database file to connect to and whether to connect automatically at the next start;
 * the checkbox starts from Document.settings.AutoConnect. The only check is that the path is
 * filled in; the file's existence is not checked here.
 */
using System.Windows.Forms;

namespace Tits
{
	/// <summary>
	/// 接続するデータベースファイルと自動接続の選択。存在しないファイルは TitleClass がテンプレートから作る
	/// </summary>
	public class DialogOpen : Dialog
	{
		private BrowseFile fileDb;
		private CheckBox chkAutoConnect;

		public DialogOpen()
		{
			Text = "データベースを開く";
			ClientSize = new System.Drawing.Size(480, 110);
			fileDb = AddRow("データベースファイル", new BrowseFile { AllowDrop = true, Filter = "データベース (*.mdb)|*.mdb|すべてのファイル (*.*)|*.*", Title = "データベースファイル" });
			chkAutoConnect = AddRow("", new CheckBox { Text = "次回から起動時に自動接続する" });
			AddOKCancel(() => Required(fileDb, "データベースファイルが空欄です。"));
			AutoConnect = Document.settings.AutoConnect;
		}

		public string DbPath
		{
			get { return fileDb.FileName; }
			set { fileDb.FileName = value; }
		}

		public bool AutoConnect
		{
			get { return chkAutoConnect.Checked; }
			set { chkAutoConnect.Checked = value; }
		}
	}
}
