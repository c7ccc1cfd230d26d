namespace Tits
{
	/// <summary>
	/// プログラム全体で共有するデータ
	/// </summary>
	public static class Document
	{
		/// <summary> 設定 </summary>
		public static SettingClass settings = new SettingClass();
		/// <summary> データベース（接続するまでは null） </summary>
		public static TitleClass titles;
		/// <summary> ツリーノードのアイコン </summary>
		public static TreeNodeMark nodeMarks;
		/// <summary> 表示履歴 </summary>
		public static HistoryClass history;
	}
}
