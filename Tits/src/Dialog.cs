using System;
using System.Windows.Forms;

namespace Tits
{
	/// <summary>
	/// ダイアログの基本フォーム。AddRow と AddOKCancel で「ラベル・入力欄」の行と OK/Cancel を並べられる
	/// </summary>
	public class Dialog : Form
	{
		private TableLayoutPanel table;
		protected OKCancel okCancel;
		protected ErrorProvider errors;

		public Dialog()
		{
			FormBorderStyle = FormBorderStyle.FixedDialog;
			MaximizeBox = false;
			MinimizeBox = false;
			ShowInTaskbar = false;
			StartPosition = FormStartPosition.CenterParent;
		}

		/// <summary>
		/// 表の末尾に label と control の行を加える。button があればその右に置き、なければ control を右端まで広げる
		/// </summary>
		protected T AddRow<T>(string label, T control, Control button = null) where T : Control
		{
			if (table == null)
			{
				// 最後の列は空けておく: Mono は errors のアイコンを入力欄と同じ行の空いた列に置く
				table = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = 4, Padding = new Padding(8) };
				table.ColumnStyles.Add(new ColumnStyle(SizeType.AutoSize));
				table.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100));
				table.ColumnStyles.Add(new ColumnStyle(SizeType.AutoSize));
				table.ColumnStyles.Add(new ColumnStyle(SizeType.AutoSize));
				Controls.Add(table);
				table.BringToFront();
			}
			control.Dock = DockStyle.Fill;
			table.Controls.Add(new Label { Text = label, AutoSize = true, Anchor = AnchorStyles.Left }, 0, table.RowCount);
			table.Controls.Add(control, 1, table.RowCount);
			if (button != null) table.Controls.Add(button, 2, table.RowCount);
			else table.SetColumnSpan(control, 2);
			table.RowCount++;
			return control;
		}

		/// <summary>
		/// 下端に OK/Cancel を置いて返す。OK は valid が真を返したときだけダイアログを閉じる
		/// </summary>
		protected OKCancel AddOKCancel(Func<bool> valid)
		{
			errors = new ErrorProvider { ContainerControl = this };
			okCancel = new OKCancel { Dock = DockStyle.Right };
			Panel panel = new Panel { Dock = DockStyle.Bottom, Height = okCancel.Height };
			panel.Controls.Add(okCancel);
			Controls.Add(panel);
			okCancel.OnButtonClick += (buttons) =>
			{
				errors.Clear();
				if (table != null) TakeTypedNumbers(table);
				if (buttons == OKCancel.Buttons.CANCEL)
				{
					DialogResult = DialogResult.Cancel;
				}
				else if (valid())
				{
					DialogResult = DialogResult.OK;
				}
			};
			return okCancel;
		}

		/// <summary>
		/// Mono's NumericUpDown leaves the first typed edit out of Value: the typed numbers count.
		/// </summary>
		protected static void TakeTypedNumbers(Control parent)
		{
			foreach (Control c in parent.Controls)
			{
				NumericUpDown spin = c as NumericUpDown;
				decimal v;
				if (spin != null && decimal.TryParse(spin.Text, out v)) spin.Value = Math.Max(spin.Minimum, Math.Min(spin.Maximum, v));
			}
		}

		/// <summary>
		/// control の Text が空欄なら message を示して偽を返す
		/// </summary>
		protected bool Required(Control control, string message)
		{
			return control.Text != "" || Reject(control, message);
		}

		/// <summary>
		/// control に message を示して偽を返す
		/// </summary>
		protected bool Reject(Control control, string message)
		{
			errors.SetError(control, message);
			return false;
		}

		/// <summary>
		/// 「参照...」ボタン。dialog (ファイルまたはフォルダの選択) で選んだパスを target に入れる
		/// </summary>
		internal static Button BrowseButton(Control target, CommonDialog dialog)
		{
			Button button = new Button { Text = "参照..." };
			FolderBrowserDialog folder = dialog as FolderBrowserDialog;
			button.Click += (s, e) =>
			{
				if (folder != null) folder.SelectedPath = target.Text;
				if (dialog.ShowDialog() == DialogResult.OK) target.Text = folder != null ? folder.SelectedPath : ((FileDialog)dialog).FileName;
			};
			return button;
		}
	}
}
