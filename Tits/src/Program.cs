/*
 * Enables visual styles and GDI text rendering, then runs MainForm's message loop until that form
 * closes.
 */
using System;
using System.Windows.Forms;

namespace Tits
{
	static class Program
	{
		/// <summary>
		/// Tits.exe: 設定のデータベースを使う（初回は Settings.DBFile をカレントフォルダからコピーする）
		/// </summary>
		[STAThread]
		static void Main()
		{
			Application.EnableVisualStyles();
			Application.SetCompatibleTextRenderingDefault(false);
			Application.Run(new MainForm());
		}
	}
}
