/*
 * A file-name box docked to fill beside a right-docked browse button; FileName and the Text
 * override both read and write the text box, so setting Text sets the path.
 */
using System.Windows.Forms;

namespace Tits
{
	/// <summary>
	/// ファイル名の入力欄と参照ボタン。AllowDrop のときはファイルのドロップも受け付ける
	/// </summary>
	public class BrowseFile : UserControl
	{
		private TextBox textBox1 = new TextBox();
		private Button button1 = new Button();

		/// <summary> 真なら保存ダイアログ、偽なら開くダイアログで参照する </summary>
		public bool FileSave { get; set; }
		public string Filter { get; set; }
		public string InitalDirectory { get; set; }
		public string Title { get; set; }

		public string FileName
		{
			get { return textBox1.Text; }
			set { textBox1.Text = value; }
		}

		public override string Text
		{
			get { return FileName; }
			set { FileName = value; }
		}

		public BrowseFile()
		{
			textBox1.Dock = DockStyle.Fill;
			button1.Dock = DockStyle.Right;
			button1.Width = 60;
			button1.Text = "参照...";
			button1.Click += (s, e) => Browse();
			Controls.Add(textBox1);
			Controls.Add(button1);
			Height = 25;
			// Only file drops get the Copy effect; for other data the effect is left unset, so the
			// drop is refused.
			DragEnter += (s, e) =>
			{
				if (e.Data.GetDataPresent(DataFormats.FileDrop))
				{
					e.Effect = DragDropEffects.Copy;
				}
			};
			DragDrop += (s, e) =>
			{
				// Only the first of several dropped files is taken.
				string[] files = (string[])e.Data.GetData(DataFormats.FileDrop);
				if (files != null && files.Length > 0)
				{
					FileName = files[0];
				}
			};
		}

		private void Browse()
		{
			// The dialog type is chosen at each click, so a change of FileSave applies to the next
			// browse, and the current FileName is passed in as the starting name.
			using (FileDialog dlg = FileSave ? (FileDialog)new SaveFileDialog() : new OpenFileDialog())
			{
				dlg.Filter = Filter;
				dlg.InitialDirectory = InitalDirectory;
				dlg.Title = Title;
				dlg.FileName = FileName;
				if (dlg.ShowDialog() == DialogResult.OK)
				{
					FileName = dlg.FileName;
				}
			}
		}
	}
}
