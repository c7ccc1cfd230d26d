using System.Windows.Forms;

namespace Access2007
{
	// コマンド発行通知デリゲート
	public delegate void SetCommandDelegate(string cmd);
}
