using System.Windows.Forms;

namespace Tits
{
	/// <summary>
	/// ダイアログの基本フォーム
	/// </summary>
	public class Dialog : Form
	{
		public Dialog()
		{
			FormBorderStyle = FormBorderStyle.FixedDialog;
			MaximizeBox = false;
			MinimizeBox = false;
			ShowInTaskbar = false;
			StartPosition = FormStartPosition.CenterParent;
		}
	}
}
