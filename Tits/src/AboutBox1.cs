using System.Reflection;
using System.Windows.Forms;

namespace Tits
{
	/// <summary>
	/// バージョン情報
	/// </summary>
	public class AboutBox1 : Dialog
	{
		public AboutBox1()
		{
			Text = "TITSのバージョン情報";
			ClientSize = new System.Drawing.Size(320, 150);
			object[] copyright = Assembly.GetExecutingAssembly().GetCustomAttributes(typeof(AssemblyCopyrightAttribute), false);
			Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Bottom };
			Controls.Add(new Label
			{
				Dock = DockStyle.Fill,
				Padding = new Padding(12),
				Text = Application.ProductName + "\r\nバージョン " + Application.ProductVersion + "\r\n"
					+ (copyright.Length > 0 ? ((AssemblyCopyrightAttribute)copyright[0]).Copyright : "") + "\r\n" + Application.CompanyName,
			});
			Controls.Add(ok);
			AcceptButton = ok;
			// OK serves as both accept and cancel button, so Enter and Esc close the box the same
			// way.
			CancelButton = ok;
		}
	}
}
