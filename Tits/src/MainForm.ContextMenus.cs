/*
 * Context-menu and toolbar handlers for the main form that launch external programs on the
 * selected record. The record comes from the list view on tab 0 or from the search-result grid on
 * tab 1, and in both the path sits in column or subitem 2. All launches share the one process
 * component, process1, and each handler sets only the StartInfo fields it needs before Start, so
 * any field it leaves alone keeps its value from the previous launch. Grid handlers read the row
 * of the first selected cell, while list handlers read CurrentRecord or the first selected list
 * item. Exceptions from launching are caught and shown in a message box.
 */
namespace Tits
{
	using System;
	using System.ComponentModel;
	using System.IO;
	using System.Security.Permissions;
	using System.Text;
	using System.Windows.Forms;
	using Tits.Function;

	public partial class MainForm : System.Windows.Forms.Form
	{
		/// <summary>
		/// 実行ファイルを指定しての実行.
		/// </summary>
		private void mnuListViewRunWith_Click(object sender, EventArgs e)
		{
			// The user picks an executable, and the selected target's path becomes its only
			// argument.
			DialogRunWith dialog = new DialogRunWith();
			if (dialog.ShowDialog() == DialogResult.OK)
			{
				try
				{
					// Arguments is cleared first so that an empty value afterwards means no target
					// was found. On tab 0 that target is the first selected list item; otherwise
					// it is a fully selected grid row, else the row of the first selected cell.
					process1.StartInfo.Arguments = "";
					if (tabControl1.SelectedIndex == 0)
					{
						process1.StartInfo.Arguments = listView1.SelectedItems[0].SubItems[2].Text;
					}
					else if (dataGridView1.SelectedRows.Count > 0)
					{
						process1.StartInfo.Arguments = dataGridView1.SelectedRows[0].Cells[2].Value.ToString();
					}
					else if (dataGridView1.SelectedCells.Count > 0)
					{
						int i = dataGridView1.SelectedCells[0].RowIndex;
						process1.StartInfo.Arguments = dataGridView1.Rows[i].Cells[2].Value.ToString();
					}
					// With no target found, nothing is started.
					if (process1.StartInfo.Arguments != "")
					{
						process1.StartInfo.FileName = dialog.Path;
						process1.StartInfo.Verb = "";
						// The working directory is the executable's own folder, so a picked path
						// of C:\Tools\viewer.exe gives C:\Tools.
						process1.StartInfo.WorkingDirectory = Path.GetDirectoryName(dialog.Path);
						process1.Start();
						// Only launches from the list are written to history, using
						// CurrentRecord's fields together with the path actually passed.
						if (tabControl1.SelectedIndex == 0)
						{
							Document.history.Add(CurrentRecord.caption, CurrentRecord.author, CurrentRecord.category,
								process1.StartInfo.Arguments, CurrentRecord.info);
						}
					}
				}
				catch (Exception x)
				{
					MessageBox.Show("致命的エラーを検出。" + x.Message, "エラー");
				}
			}
		}

		/// <summary>
		/// 格納場所を開く.
		/// </summary>
		private void mnuOpenPlace_Click(object sender, EventArgs e)
		{
			// The query enables the toolbar button for the grid too: there it opens the grid row's place.
			if (tabControl1.SelectedIndex == 1)
			{
				mnuGridOpenPlace_Click(sender, e);
				return;
			}
			// For an existing file its containing folder is opened, so C:\a\b.txt opens C:\a; any
			// other path is handed to the shell as it is.
			string path = CurrentRecord.path;

			try
			{
				string current_folder = path;
				if (System.IO.File.Exists(path))
				{
					current_folder = System.IO.Path.GetDirectoryName(path);
				}
				process1.StartInfo.FileName = current_folder;
				process1.StartInfo.Arguments = "";
				process1.StartInfo.Verb = "";
				// Shell execution is what lets a folder path open in the file browser.
				process1.StartInfo.UseShellExecute = true;
				process1.Start();
			}
			catch (Exception x)
			{
				MessageBox.Show("例外を検出。" + x.Message, "エラー");
			}
		}

		/// <summary>
		/// 情報を開く.
		/// </summary>
		private void mnuInformation_Click(object sender, EventArgs e)
		{
			// The info field may be a file path or inline text, and the branches below choose how
			// to show it.
			string path = CurrentRecord.info;

			try
			{
				// The handler is reassigned on every open, so a save from the info window updates
				// the record it was opened for, whatever is selected by then.
				int n = CurrentRecord.n;
				infoWindow.OnUpdateInfo = delegate(string newinfo)
				{
					if (Document.titles.UpdateInfo(n, newinfo) == ErrorCode.SUCCESS)
					{
						MessageBox.Show("レコード'" + n.ToString() + "'の情報を更新しました。(注意)表示は自動的に更新されません。",
							"結果");
					}
					else
					{
						MessageBox.Show("情報の更新に失敗しました。", "結果", MessageBoxButtons.OK, MessageBoxIcon.Error);
					}
				};

				if (System.IO.File.Exists(path))
				{
					string ext = System.IO.Path.GetExtension(path).ToLower();
					// The extension is lowercased first, so .PDF also matches; these types open in
					// their associated application.
					if (ext == ".chm" || ext == ".pdf" || ext == ".htm" || ext == ".html" || ext == ".txt")
					{
						// File, open with associated app.
						process1.StartInfo.FileName = path;
						process1.StartInfo.Arguments = "";
						process1.StartInfo.Verb = "";
						process1.StartInfo.WorkingDirectory = System.IO.Path.GetDirectoryName(path);
						process1.Start();
					}
					else
					{
						// Other existing files are not launched; their path is passed to the info
						// window as its content.
						infoWindow.Content = path;
						infoWindow.Title = CurrentRecord.caption + "の情報";
						infoWindow.Visible = true;
					}
				}
				else
				{
					// Not exist. Content
					infoWindow.Content = path;
					// The title is built from the caption of the record that is current at open
					// time.
					infoWindow.Title = CurrentRecord.caption + "の情報";
					infoWindow.Visible = true;
				}
			}
			catch (Exception x)
			{
				MessageBox.Show("例外を検出。" + x.Message, "エラー");
			}
		}

		/// <summary>
		/// コマンド指定しての実行.
		/// </summary>
		private void mnuListViewExec_Click(object sender, EventArgs e)
		{
			DialogRunWith2 dialog = new DialogRunWith2();
			if (dialog.ShowDialog() == DialogResult.OK)
			{
				try
				{
					// The command is the file to start; its arguments are param1, the path and param2.
					process1.StartInfo.FileName = dialog.Command;
					// An empty cmd makes GetCommand return param1, the quoted item path and
					// param2, which become the arguments to the dialog's command.
					process1.StartInfo.Arguments = GetCommand("", dialog.Parameter1, dialog.Parameter2);
					process1.StartInfo.Verb = "";
					process1.StartInfo.WorkingDirectory = dialog.WorkingDirectory;
					process1.StartInfo.UseShellExecute = true;
					process1.Start();
				}
				catch (Exception x)
				{
					MessageBox.Show("例外を検出。" + x.Message, "エラー");
				}
			}
		}

		/// <summary>
		/// コマンドを取り出す.
		/// </summary>
		private string GetCommand(string cmd, string param1, string param2)
		{
			// Builds a command line in the order cmd, param1, item path, param2, wrapping cmd and
			// the path in quotes when they contain a space. For example, cmd "", param1 "-a" and
			// path C:\My File.txt build " -a \"C:\My File.txt\"", and the final Trim drops the
			// leading space.
			System.Text.StringBuilder sb = new System.Text.StringBuilder();
			if (cmd.IndexOf(" ") >= 0)
			{
				sb.Append("\"");
			}
			sb.Append(cmd);
			if (cmd.IndexOf(" ") >= 0)
			{
				sb.Append("\"");
			}
			sb.Append(" ");
			if (param1 != "")
			{
				sb.Append(param1);
				sb.Append(" ");
			}
			// The path comes from the first selected list item, so the caller needs a selection in
			// the list view.
			if (listView1.SelectedItems[0].SubItems[2].Text.IndexOf(" ") >= 0)
			{
				sb.Append("\"");
			}
			sb.Append(listView1.SelectedItems[0].SubItems[2].Text);
			if (listView1.SelectedItems[0].SubItems[2].Text.IndexOf(" ") >= 0)
			{
				sb.Append("\"");
			}
			if (param2 != "")
			{
				sb.Append(" ");
				sb.Append(param2);
			}

			return sb.ToString().Trim();
		}

		/// <summary>
		/// 秀丸で開く.
		/// </summary>
		private void mnuOpenWithHidemaru_Click(object sender, EventArgs e)
		{
			// A type of 0 marks a record registered as a file, and every other type is refused.
			if(CurrentRecord.type != 0)
			{
				MessageBox.Show("このオブジェクトはファイルとして登録されていません（秀丸で開くことができません）。",
					"エラー", MessageBoxButtons.OK, MessageBoxIcon.Information);
				return;
			}

			try
			{
				// テキストフォームかそうでないかチェック
				string ext = System.IO.Path.GetExtension(CurrentRecord.path);
				// The comparison is case-sensitive, so .TXT falls through to the confirmation
				// prompt.
				if (ext != ".txt" && ext != ".ini" && ext != ".m3u" && ext != ".html" && ext != ".htm"
					&& ext != ".xml" && ext != ".c" && ext != ".cs" && ext != ".vb" && ext != ".cpp"
					&& ext != ".h" && ext != ".js" && ext != ".vbs" && ext != ".bat")
				{
					if (MessageBox.Show("このファイルはテキストファイルでない可能性があります。テキストとして開きますか?",
						"確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.No)
					{
						return;
					}
				}

				// The editor path is built from the ProgramFiles environment variable; if no
				// executable is found there, Start throws and the catch below reports it.
				process1.StartInfo.FileName = System.Environment.GetEnvironmentVariable("ProgramFiles")
					+ "\\Hidemaru\\Hidemaru.exe";
				// The path is quoted so that spaces in it stay inside one argument.
				process1.StartInfo.Arguments = "\"" + CurrentRecord.path + "\"";
				process1.StartInfo.Verb = "";
				process1.Start();
			}
			catch (Exception x)
			{
				MessageBox.Show("例外を検出。" + x.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// プレイリスト「Playlist.m3u」を作成して開く.
		/// </summary>
		private void mnuOpenAsPlaylist_Click(object sender, EventArgs e)
		{
			try
			{
				// The paths of all selected list items are written one per line to a fixed file in
				// the user's application data folder. The file is overwritten each time and then
				// opened with its associated application.
				string file = Application.UserAppDataPath + "\\Playlist.m3u";
				System.Text.StringBuilder sb = new System.Text.StringBuilder();
				string path = "";
				foreach (ListViewItem item in listView1.SelectedItems)
				{
					path = item.SubItems[2].Text;
					sb.Append(path + "\r\n");
				}
				// The text is written in the system default encoding.
				System.IO.File.WriteAllText(file, sb.ToString(), System.Text.Encoding.Default);
				process1.StartInfo.FileName = file;
				process1.StartInfo.UseShellExecute = true;
				process1.StartInfo.Arguments = "";
				process1.StartInfo.Verb = "";
				process1.Start();
			}
			catch (Exception x)
			{
				MessageBox.Show("例外を検出。" + x.Message, "エラー");
			}
		}

		/// <summary>
		/// プロパティ.
		/// </summary>
		private void mnuListViewProperty_Click(object sender, EventArgs e)
		{
			// Forwards to the general property handler.
			mnuProperty1_Click(sender, e);
		}

		/// <summary>
		/// データグリッド - 検索結果 - 開く > 一覧の「プログラムから開く」メニューと同じ.
		/// </summary>
		private void mnuGridOpen_Click(object sender, EventArgs e)
		{
			mnuListViewOpen_Click(sender, e);
		}

		/// <summary>
		/// データグリッド - 検索結果 - 編集.
		/// </summary>
		private void mnuGridEdit_Click(object sender, EventArgs e)
		{
			// Verb is set before the try, so it stays "edit" on process1 until another handler
			// changes it; the other handlers here that fill StartInfo themselves reset it to
			// empty.
			process1.StartInfo.Verb = "edit";
			try
			{
				if (dataGridView1.SelectedCells.Count > 0)
				{
					string path = dataGridView1.Rows[dataGridView1.SelectedCells[0].RowIndex].Cells[2].Value.ToString();
					// Only an existing file is accepted, and folders or missing paths get the
					// error message.
					if (System.IO.File.Exists(path))
					{
						// Only a file can be selected.
						process1.StartInfo.FileName = path;
						process1.StartInfo.Arguments = "";
						process1.Start();
					}
					else
					{
						MessageBox.Show("このオブジェクトは編集できません。指定したパスはファイルではありません。", 
							"エラー", MessageBoxButtons.OK, MessageBoxIcon.Error);
					}
				}
				else
				{
					MessageBox.Show("編集対象のオブジェクトが選択されていません。", "エラー"
						, MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
			}
			catch (Exception x)
			{
				MessageBox.Show("致命的エラーを検出。" + x.Message, "エラー");
			}
		}

		/// <summary>
		/// データグリッド - 検索結果 - 実行ファイル指定で実行.
		/// </summary>
		private void mnuGridRunWith_Click(object sender, EventArgs e)
		{
			DialogRunWith dialog = new DialogRunWith();
			if (dialog.ShowDialog() == DialogResult.OK)
			{
				try
				{
					process1.StartInfo.FileName = dialog.Path;
					// The argument is the path from the row of the first selected cell; with no
					// cell selected the indexer throws and the catch shows the message.
					process1.StartInfo.Arguments = dataGridView1.Rows[
						dataGridView1.SelectedCells[0].RowIndex].Cells[2].Value.ToString();
					process1.StartInfo.Verb = "";
					process1.StartInfo.WorkingDirectory = Path.GetDirectoryName(dialog.Path);
					process1.Start();
				}
				catch (Exception x)
				{
					MessageBox.Show("致命的エラーを検出。" + x.Message, "エラー");
				}
			}
		}

		/// <summary>
		/// データグリッド - 検索結果 - 格納場所を開く.
		/// </summary>
		private void mnuGridOpenPlace_Click(object sender, EventArgs e)
		{
			try
			{
				// This mirrors the list version but takes the path from grid column 2.
				int idx = dataGridView1.SelectedCells[0].RowIndex;
				string path = dataGridView1.Rows[idx].Cells[2].Value.ToString();
				string current_folder = path;
				if (System.IO.File.Exists(path))
				{
					current_folder = System.IO.Path.GetDirectoryName(path);
				}
				process1.StartInfo.FileName = current_folder;
				process1.StartInfo.Arguments = "";
				process1.StartInfo.Verb = "";
				process1.StartInfo.UseShellExecute = true;
				process1.Start();
			}
			catch (Exception x)
			{
				MessageBox.Show("例外を検出。" + x.Message, "エラー");
			}
		}

		/// <summary>
		/// データグリッド - 保存.
		/// </summary>
		private void mnuDataGridSave_Click(object sender, EventArgs e)
		{
			saveFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
			if (saveFileDialog1.ShowDialog() == DialogResult.OK)
			{
				// Each row is written as one line holding the values of cells 0 to 9, each
				// followed by a tab, so every line ends with a tab. The file is written in
				// Shift_JIS.
				int i = 0;
				try
				{
					using (StreamWriter sw = new StreamWriter(saveFileDialog1.FileName, false,
						System.Text.Encoding.GetEncoding("Shift_JIS")))
					{
						// Writing stops at the first row whose column 0 value is null, such as the
						// new-row placeholder.
						while (dataGridView1.Rows[i].Cells[0].Value != null)
						{
							System.Text.StringBuilder sb = new System.Text.StringBuilder();
							for (int j = 0; j < 10; j++)
							{
								// Every one of the ten cells in a written row must hold a value,
								// since ToString is called on each.
								sb.Append(dataGridView1.Rows[i].Cells[j].Value.ToString());
								sb.Append("\t");
							}
							i++;
							sw.WriteLine(sb.ToString());
						}
						sw.Close();
						MessageBox.Show("ファイル保存が完了しました。", "結果");
					}
				}
				catch (Exception x)
				{
					MessageBox.Show("例外を検出。" + x.Message, "エラー");
				}
			}
		}

		/// <summary>
		/// データグリッド - 検索結果 - コピー.
		/// </summary>
		private void mnuDataGridCopy_Click(object sender, EventArgs e)
		{
			if (dataGridView1.SelectedCells.Count > 0)
			{
				StringBuilder sb = new StringBuilder();
				int idx = 0;
				// The cell order from SelectedCells decides both the text order and where the row
				// breaks fall.
				foreach (DataGridViewCell cell in dataGridView1.SelectedCells)
				{
					if (cell.Value != null)
					{
						sb.Append(cell.Value.ToString());
					}
					// A tab follows each cell whose next selected cell is in the same row, and a
					// line break ends each row; two rows of two cells give "a\tb\r\nc\td\r\n".
					if (idx < dataGridView1.SelectedCells.Count - 1 && dataGridView1.SelectedCells[idx + 1].RowIndex == cell.RowIndex)
					{
						sb.Append("\t");
					}
					else
					{
						sb.Append("\r\n");
					}
					idx++;
				}
				Clipboard.SetText(sb.ToString());
			}
		}

		/// <summary>
		/// データグリッド - 検索結果 - ツリーとの同期.
		/// </summary>
		private void mnuSyncNode_Click(object sender, EventArgs e)
		{
			if (dataGridView1.SelectedCells.Count == 0) return;
			int idx = dataGridView1.SelectedCells[0].RowIndex;
			// The new-row placeholder holds no item to find.
			if (dataGridView1.Rows[idx].IsNewRow) return;
			// Column 5 holds the category and column 4 the author, and both are used to find
			// the tree node before switching to the list tab.
			string category = dataGridView1.Rows[idx].Cells[5].Value.ToString();
			string author = dataGridView1.Rows[idx].Cells[4].Value.ToString();
			// The matching tree node is selected first, and only then is the list tab shown.
			this.SelectTreeNode(category, author);
			tabControl1.SelectedIndex = 0;
		}

		/// <summary>
		/// ステータスバー - 情報.
		/// </summary>
		private void mnuStatusBarInfo_Click(object sender, EventArgs e)
		{
			// Forwards to the same handler as the context menu, so it acts on CurrentRecord.
			mnuInformation_Click(sender, e);
		}

		/// <summary>
		/// ステータスバー - 消去.
		/// </summary>
		private void mnuStatusBarClear_Click(object sender, EventArgs e)
		{
			// Clears both status bar labels.
			statusLabel1.Text = "";
			statusLabel2.Text = "";
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// The components container is disposed only when disposing is true, before the base form
		/// releases its own resources.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}
		#endregion
	}
}
