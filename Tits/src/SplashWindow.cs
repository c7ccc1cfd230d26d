/*
 * Builds a fixed-size 360 by 140 white window that is centred and kept off the taskbar. Its title,
 * message and version labels are read and written through matching string properties.
 */
using System.Drawing;
using System.Windows.Forms;

namespace Tits
{
	/// <summary>
	/// 起動・終了処理の間に出す表題・メッセージ・バージョンの窓
	/// </summary>
	public class SplashWindow : Form
	{
		private Label lblTitle = new Label { Dock = DockStyle.Top, Height = 48, Text = "TITS", TextAlign = ContentAlignment.MiddleCenter, Font = new Font(Control.DefaultFont.FontFamily, 16, FontStyle.Bold) };
		private Label lblMessage = new Label { Dock = DockStyle.Fill, Text = "起動しています。しばらくお待ち下さい。", TextAlign = ContentAlignment.MiddleCenter };
		private Label lblVersion = new Label { Dock = DockStyle.Bottom, TextAlign = ContentAlignment.MiddleRight };

		public SplashWindow()
		{
			FormBorderStyle = FormBorderStyle.FixedSingle;
			ControlBox = false;
			ShowInTaskbar = false;
			StartPosition = FormStartPosition.CenterScreen;
			BackColor = Color.White;
			ClientSize = new Size(360, 140);
			// Fill-docked lblMessage is added first because WinForms docks controls from the last
			// index back, so the Bottom and Top labels take their edges before it fills the rest.
			Controls.AddRange(new Control[] { lblMessage, lblTitle, lblVersion });
		}

		public string Title
		{
			get { return lblTitle.Text; }
			set { lblTitle.Text = value; }
		}

		public string Message
		{
			get { return lblMessage.Text; }
			set { lblMessage.Text = value; }
		}

		public string Version
		{
			get { return lblVersion.Text; }
			set { lblVersion.Text = value; }
		}
	}
}
