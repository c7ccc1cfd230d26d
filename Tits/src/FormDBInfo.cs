/*
 * Builds a read-only text report once, at construction: user folder, template, database path and
 * auto-connect. When connected, it adds the row counts of four tables, the numbers of categories
 * and groups, and the pknumber value. The queries reuse the connection's shared command object and
 * overwrite its CommandText.
 */
using System.Text;
using System.Windows.Forms;

namespace Tits
{
	/// <summary>
	/// 制御DB（設定とユーザーフォルダ）と接続中のデータベースの情報
	/// </summary>
	public class FormDBInfo : Form
	{
		public FormDBInfo()
		{
			Text = "制御DB・データベース情報";
			ClientSize = new System.Drawing.Size(480, 240);
			StringBuilder sb = new StringBuilder();
			sb.AppendLine("ユーザーフォルダ: " + Application.UserAppDataPath);
			sb.AppendLine("テンプレート: " + Properties.Settings.Default.DBFile);
			sb.AppendLine("データベース: " + Document.settings.DBPath);
			sb.AppendLine("自動接続: " + (Document.settings.AutoConnect ? "する" : "しない"));
			// Both checks matter: titles is null before connecting, and without a command object
			// no query can run.
			if (Document.titles == null || Document.titles.CommandObject == null)
			{
				sb.AppendLine("接続していません。");
			}
			else
			{
				sb.AppendLine("接続中: " + Document.titles.DbPath);
				foreach (string table in new[] { "titles", "categories", "types", "programs" })
				{
					// The table name is bracketed, and ExecuteScalar returns the single count
					// value.
					Document.titles.CommandObject.CommandText = "SELECT count(*) FROM [" + table + "]";
					sb.AppendLine("テーブル " + table + ": " + Document.titles.CommandObject.ExecuteScalar() + " 行");
				}
				sb.AppendLine("分類: " + Document.titles.GetCategories().Length);
				sb.AppendLine("グループ: " + Document.titles.GetAuthors().Length);
				Document.titles.CommandObject.CommandText = "SELECT n FROM pknumber";
				sb.AppendLine("次の主キー: " + Document.titles.CommandObject.ExecuteScalar());
			}
			Controls.Add(new TextBox { Dock = DockStyle.Fill, Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Both, WordWrap = false, Text = sb.ToString() });
		}
	}
}
