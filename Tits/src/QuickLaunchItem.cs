namespace Tits
{
	/// <summary>
	/// クィック起動のボタン（Resources.QuickLaunch に XmlSerializer で保存）
	/// </summary>
	public class QuickLaunchItem
	{
		/// <summary> ボタンのツールチップ </summary>
		public string Name { get; set; }
		/// <summary> 起動するプログラム </summary>
		public string Path { get; set; }
	}
}
