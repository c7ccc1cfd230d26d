/*
 * Drives the main window. On load it uses a named mutex to detect another running copy and makes
 * sure the database file exists, copying an older one or the default if needed. It can then
 * auto-connect and fill the tree and list, and it readies the rest of the window: splitter,
 * optional tool entries, quick launch and the web listener. On close it saves the settings,
 * history, node marks and quick-launch list and closes the database. Menu and context-menu
 * handlers recompute which items are enabled each time they open, mostly from whether
 * Document.titles exists with a non-null CommandObject and from the current selection.
 */
using System;
using System.IO;
using System.Threading;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;
using System.Collections.Generic;
using Tits.Properties;
using Tits.Function;

namespace Tits
{
	public partial class MainForm : Form
	{
		public const string MutexName = "Tits3";
		public Mutex mutex1 = null;
		public const string MutexName2 = "TitsHttp";
		public Mutex mutex2;
		/// <summary>
		/// Set only when the user declines to run alongside another copy; FormClosing then returns
		/// at once and saves nothing.
		/// </summary>
		private bool flagExist;
		public string Gv;
		public List<TitleClass.TitleRecord> records;
		FormDBInfo formDbInfo;
		FormInfomation infoWindow;
		Icon folderIcon;
		TreeNode beforeNode;
		public List<QuickLaunchItem> quickItems;
		bool IsQuickLaunchDirty = false;
		int startIndex;
		FormCopyUty frmCopyUty;

		public MainForm()
		{
			InitializeComponent();
			records = null;
			folderIcon = Properties.Resources.FOLDER;
		}

		private void MainForm_Load(object sender, EventArgs e)
		{

			bool newDB = false;
			// The mutex is requested with initial ownership; if another process already holds it,
			// WaitOne(1) times out after one millisecond and returns false, which triggers the
			// warning.
			mutex1 = new Mutex(true, MutexName);
			if (!mutex1.WaitOne(1))
			{
				if (MessageBox.Show("他に実行中のティッツがあります。続行しますか？\r\n(警告)複数のティッツを起動するとデータの整合性が失われる可能性があります。", "注意", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.No)
				{
					flagExist = true;
					this.Close();
					return;
				}
			}

			using (SplashWindow s = new SplashWindow())
			{
				s.Version = "Version " + Application.ProductVersion;
				s.Show();
				Application.DoEvents();
				// Missing database: with the old default file present, answering Yes lets the user
				// pick a prior database, which is copied along with the QuickLaunch and NodeMarks
				// files from the same folder; answering No copies the default file. Either way
				// newDB blocks auto-connect for this start.
				if (!File.Exists(Document.settings.DBPath))
				{
					if (File.Exists(Settings.Default.DBFile))
					{
						// 古いバージョンだったら。
						if (MessageBox.Show("データベースファイルが見つかりません。前のバージョンを使用していた場合、それら関連ファイルも含めて以前のファイルをコピーしますか?", "確認",
							MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
						{
							openFileDialog1.InitialDirectory = Application.UserAppDataPath;
							if (openFileDialog1.ShowDialog() == DialogResult.OK)
							{
								File.Copy(openFileDialog1.FileName, Document.settings.DBPath);
								string before = Path.GetDirectoryName(openFileDialog1.FileName);
								string after = Path.GetDirectoryName(Document.settings.DBPath);
								if (File.Exists(before + "\\" + Resources.QuickLaunch))
								{
									File.Copy(before + "\\" + Resources.QuickLaunch, after + "\\" + Resources.QuickLaunch);
								}
								if (File.Exists(before + "\\" + Resources.NodeMarks))
								{
									File.Copy(before + "\\" + Resources.NodeMarks, after + "\\" + Resources.NodeMarks);
								}
							}
						}
						else
						{
							File.Copy(Settings.Default.DBFile, Document.settings.DBPath);
						}
						newDB = true;
					}
					else
					{
						MessageBox.Show("実行に必要なデータベースファイルが見つかりません。" + Settings.Default.DBFile, "エラー");
						// Returning here skips the rest of setup, so history, quick launch and the
						// info windows stay null for this session.
						return;
					}
				}

				Gv = Path.Combine(Application.StartupPath, "Gvvb.exe");

				Document.nodeMarks = new TreeNodeMark();

				ResizeMe();
				imageList2.ImageSize = new Size(Document.settings.IconSize, Document.settings.IconSize);
				// The tree and tabs stay disabled until a connection succeeds; only the
				// auto-connect path below re-enables them.
				tabControl1.Enabled = false;
				treeView1.Enabled = false;
				// 自動接続
				if (!newDB && Document.settings.AutoConnect)
				{
					try
					{
						if (!File.Exists(Document.settings.DBPath))
						{
							MessageBox.Show("データベースファルのパスが不正です。自動接続は無効化されました。\r\n" + Document.settings.DBPath, "エラー");
							Document.settings.AutoConnect = false;
							Document.settings.Save();
							mnuFileOpen.Enabled = true;
							// Jumping to the label skips the connected setup, so the toolbar
							// buttons and the tree and tabs remain disabled.
							goto autoConnectEnd;
						}
						Document.titles = new TitleClass(Document.settings.DBPath, false);
						if (!Document.titles.Open())
						{
							MessageBox.Show("データベースに接続できません。", "エラー");
							goto autoConnectEnd;
						}
						mnuFileOpen1.Enabled = false;
						// A false result means the tree has nothing to show, so the list is filled
						// only when the tree has content.
						if (!ShowTreeView())
						{
							MessageBox.Show("コンテンツが登録されていません。「編集/挿入」メニューあるいは挿入ツールボタンでコンテンツを追加してください。", "情報", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
						}
						else
						{
							ShowListView();
						}
						statusLabel2.Text = Document.settings.DBPath + "に接続しました。";
						btnInsert1.Enabled = true;
						btnQuery1.Enabled = true;
						btnAddBatch.Enabled = true;
						btnUpdateBatch.Enabled = true;
						btnDuplicate.Enabled = true;
						btnWeb.Enabled = true;
						mnuWebStartPause.Enabled = true;
						tabControl1.Enabled = true;
						treeView1.Enabled = true;
						btnCollapse.Enabled = true;
						Document.titles.CheckNumber();
					}
					catch (Exception ex)
					{
						MessageBox.Show("データベースに接続できません。" + ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error);
						Document.settings.AutoConnect = false;
						// IsDirty is cleared, so disabling auto-connect is written at close only
						// if another handler, such as MainForm_Resize, marks the settings dirty
						// again.
						Document.settings.IsDirty = false;
					}
				}
				else
				{
					statusLabel2.Image = Resources.OPEN;
					statusLabel2.Text = "ここをクリックしてデータベースに接続してください。";
				}
				// A failed auto-connect comes here too: the window is readied all the same.
				autoConnectEnd:
				CreateTitsIni();

				Document.history = new HistoryClass();
				Document.history.Load();
				// The saved splitter position is accepted only from 120 to half the form width;
				// for an 800-pixel form that is 120 to 400, and anything else falls back to 200.
				if (Document.settings.SplitterDistance < 120 || Document.settings.SplitterDistance > this.Width/2)
				{
					splitContainer1.SplitterDistance = 200;
				}
				else
				{
					splitContainer1.SplitterDistance = Document.settings.SplitterDistance;
				}
				// Each external tool entry is shown only when its executable sits in the
				// application's startup folder.
				mnuToolRenameAll.Visible = File.Exists(Application.StartupPath + "\\RenameAll.exe");
				mnuToolGVVC.Visible = File.Exists(Application.StartupPath + "\\GVVC.exe");
				mnuToolAccess2007.Visible = File.Exists(Application.StartupPath + "\\Access2007.exe");
				mnuWeb.Visible = File.Exists(Application.StartupPath + "\\TitsHttp.exe");
				// Available is read instead of Visible because Visible reports false while the
				// Tools drop-down holding mnuWeb is closed.
				btnWeb.Visible = mnuWeb.Available;
				quickItems = new List<QuickLaunchItem>();
				// Records the count of the fixed toolbar items before ShowQuickLaunch runs.
				startIndex = toolStrip1.Items.Count;
				ShowQuickLaunch(false);
				infoWindow = new FormInfomation();
				frmCopyUty = new FormCopyUty();

				string hidemaru = System.Environment.GetEnvironmentVariable("ProgramFiles") + @"\Hidemaru\Hidemaru.exe";

				mnuOpenWithHidemaru.Visible = File.Exists(hidemaru);

				// On a successful start the listener captions and images switch to the stop state;
				// any failure is swallowed and the start captions remain.
				if (Document.settings.WebAutoStart)
				{
					try
					{
						TitsHttp.StartInfo.FileName = Path.Combine(Application.StartupPath, Resources.TitsHttp);
						TitsHttp.Start();
						mnuWebStartPause.Text = "リスナ停止";
						mnuWebStartPause.Image = Resources.ListenerPause;
						btnWeb.Image = Resources.ListenerPause;
						btnWeb.Text = "リスナ停止";
					}
					catch (Exception)
					{
					}
				}
			}
		}

		private void MainForm_FormClosing(object sender, FormClosingEventArgs e)
		{
			if (flagExist)
			{
				return;
			}
			using (SplashWindow s = new SplashWindow())
			{
				s.Title = "閉じています。";
				s.Message = "状態を保存しています。しばらくお待ち下さい。";
				s.Version = Application.ProductVersion;
				s.Show();
				Application.DoEvents();

				// 終了時処理
				// 設定ファイルの保存
				if (Document.settings.SplitterDistance != splitContainer1.SplitterDistance)
				{
					Document.settings.SplitterDistance = splitContainer1.SplitterDistance;
					Document.settings.IsDirty = true;
				}
				if (Document.settings.IsDirty)
				{
					Document.settings.Save();
				}
				if (Document.history != null) Document.history.Save();
				if (Document.nodeMarks != null) Document.nodeMarks.Save();
				if (Document.titles != null && Document.titles.CommandObject != null)
				{
					Document.titles.Close();
				}
				if (IsQuickLaunchDirty)
				{
					SaveQuickLaunch();
				}
				// The button caption serves as the running flag: it reads the stop caption only
				// after a successful start and before TitsHttp_Exited. The listener is not stopped
				// here; the user is only reminded.
				if (TitsHttp != null && btnWeb.Text == "リスナ停止")
				{
					MessageBox.Show("リスナが動作している場合は手動で停止してください。\r\n(リスナはそのまま単独で動作させることもできます。)", "注意", MessageBoxButtons.OK, MessageBoxIcon.Information);
				}

				try
				{
					DriveInfo drive = new DriveInfo("F:\\");
					if (Application.ProductVersion == "3.0.0.0" && drive.DriveType == DriveType.Fixed)
					{
						MessageBox.Show("ドライブF(外付けディスク)の電源がオンです。", "情報");
					}
				}
				catch (Exception)
				{
				}
			}
		}

		/// <summary>
		/// Because the process has EnableRaisingEvents set and the form as its SynchronizingObject,
		/// this runs on the UI thread. It restores the start captions, which also clears the
		/// running flag that FormClosing reads.
		/// </summary>
		private void TitsHttp_Exited(object sender, EventArgs e)
		{
			mnuWebStartPause.Text = "リスナスタート";
			btnWeb.Image = Resources.ListenerStart;
			mnuWebStartPause.Image = Resources.ListenerStart;
			btnWeb.Text = "リスナスタート";
		}

		private void MainForm_Resize(object sender, EventArgs e)
		{
			// Every resize marks the settings dirty, so Save runs at close whenever the window was
			// resized.
			Document.settings.IsDirty = true;
			Document.settings.FormWidth = this.Width;
			Document.settings.FormHeight = this.Height;
		}

		private void listView1_DragEnter(object sender, DragEventArgs e)
		{
			// Only file-drop data gets the Copy effect; other data keeps the default effect, so
			// the drop is refused.
			if (e.Data.GetDataPresent(DataFormats.FileDrop))
			{
				e.Effect = DragDropEffects.Copy;
			}
		}

		private void listView1_DragOver(object sender, DragEventArgs e)
		{
			if (e.Data.GetDataPresent(DataFormats.FileDrop))
			{
				e.Effect = DragDropEffects.Copy;
			}
		}


		/// <summary>
		/// Registers each dropped path as a new record, taking category and author from the
		/// selected tree node. With nothing selected, or a node deeper than level 1, they are その他
		/// and 不明. A level-0 node gives its stored category with author 不明. A level-1 node named
		/// Foo under a category node gives that parent's stored category with author Foo.
		/// </summary>
		private void listView1_DragDrop(object sender, DragEventArgs e)
		{
			if (e.Data.GetDataPresent(DataFormats.FileDrop))
			{
				string[] items = (string[])e.Data.GetData(DataFormats.FileDrop);

				string prevCategory = "";
				string prevAuthor = "";
				try
				{
					// The finally block resets the wait cursor even when an insert throws partway
					// through the list.
					WaitCursor = true;
					foreach (string item in items)
					{
						string caption;

						FileInfo fi = new FileInfo(item);
						TitleClass.TitleRecord rec = new TitleClass.TitleRecord();
						// Directories are recognised by attribute and stored with the DIRECTORY
						// type and their folder name; files get type 0 and a caption from
						// GetFileName.
						if ((fi.Attributes & FileAttributes.Directory) != 0)
						{
							caption = fi.Name;
							rec.type = (int)TitleClass.titleType.DIRECTORY; // ディレクトリ
						}
						else
						{
							caption = GetFileName(item);
							rec.type = 0;
						}
						statusLabel2.Text = caption + "を登録中。";
						rec.n = Document.titles.GetNumber();
						rec.path = item;
						rec.caption = caption;
						rec.tstamp = GetTimeStamp();
						if (treeView1.SelectedNode == null)
						{
							rec.category = "その他";
							rec.author = "不明";
						}
						else if (treeView1.SelectedNode.Level == 1)
						{
							rec.category = StoredCategory(treeView1.SelectedNode.Parent);
							rec.author = treeView1.SelectedNode.Text;
						}
						else if (treeView1.SelectedNode.Level == 0)
						{
							rec.category = StoredCategory(treeView1.SelectedNode);
							rec.author = "不明";
						}
						else
						{
							rec.category = "その他";
							rec.author = "不明";
						}
						prevCategory = rec.category;
						prevAuthor = rec.author;
						// After each successful insert the tree and list are rebuilt and the new
						// record selected; a failed insert is skipped with no message.
						if (Document.titles.Insert(rec) == ErrorCode.SUCCESS)
						{
							ShowTreeView();
							ShowListView();
							SelectTreeNode(rec);
						}
					}
					statusLabel2.Text = "登録完了。";
					// prevCategory stays empty only when nothing was dropped. Otherwise the last
					// record's category and author node is reselected after all the rebuilds.
					if (prevCategory != "")
					{
						SelectTreeNode(prevCategory, prevAuthor);
					}
				}
				catch (Exception ex)
				{
					MessageBox.Show("例外を検出。" + ex.Message, "エラー");
					statusLabel2.Text = "エラーのため登録が完了しませんでした。";
				}
				finally
				{
					WaitCursor = false;
				}
			}
		}

		private void treeView1_AfterSelect(object sender, TreeViewEventArgs e)
		{
			// Rebuilding the list clears its selection, so every per-item button is disabled until
			// a list item is chosen again.
			ShowListView();
			statusLabel2.Text = treeView1.SelectedNode.Text;
			btnRun.Enabled = false;
			btnRunWith.Enabled = false;
			btnEdit.Enabled = false;
			btnDelete1.Enabled = false;
			btnUpdate1.Enabled = false;
			btnOpenPlace.Enabled = false;
			btnDup.Enabled = false;
			int n = treeView1.SelectedNode.Level;
			// Icon view is offered only below the top tree level.
			btnViewIcon.Enabled = n > 0;
		}


		private void listView1_MouseClick(object sender, MouseEventArgs e)
		{
		}

		private void mnuFile1_DropDownOpening(object sender, EventArgs e)
		{
			// With no titles object only Open is enabled. Otherwise Open is enabled only while
			// unconnected, while Export and Backup need a connection.
			if (Document.titles == null)
			{
				mnuFileOpen1.Enabled = true;
				mnuExport.Enabled = false;
				mnuFileBakcup.Enabled = false;
				return;
			}
			if (Document.titles.CommandObject == null)
			{
				mnuFileOpen1.Enabled = true;
			}
			else
			{
				mnuFileOpen1.Enabled = false;
			}
			if (Document.titles.CommandObject == null)
			{
				mnuExport.Enabled = false;
			}
			else
			{
				mnuExport.Enabled = true;
			}
            mnuFileBakcup.Enabled = mnuExport.Enabled;
		}

		private void mnuEdit1_DropDownOpening(object sender, EventArgs e)
		{
			bool opened = Document.titles != null && Document.titles.CommandObject != null;
			mnuInsert2.Enabled = opened;
			mnuEditModifyPath.Enabled = opened;
			// Tab 0 is the list and uses the list's selection; the search-results grid uses its
			// rows, and duplication is never offered there.
			if (tabControl1.SelectedIndex == 0)
			{
				mnuEditUpdate1.Enabled = opened && listView1.SelectedItems.Count > 0;
				mnuEditDelete1.Enabled = opened && listView1.SelectedItems.Count > 0;
				mnuEditCopy1.Enabled = opened && listView1.SelectedItems.Count > 0;
				mnuEditDup.Enabled = opened && listView1.SelectedItems.Count > 0;
			}
			else
			{
				mnuEditUpdate1.Enabled = opened && dataGridView1.SelectedRows.Count > 0;
				mnuEditDelete1.Enabled = mnuEditUpdate1.Enabled;
				// Copy checks selected cells, so a single selected cell enables it even though
				// Update and Delete need whole rows.
				mnuEditCopy1.Enabled = opened && dataGridView1.SelectedCells.Count > 0;
				mnuEditDup.Enabled = false;
			}
		}

		private void mnuView1_DropDownOpening(object sender, EventArgs e)
		{
			bool opened = Document.titles != null && Document.titles.CommandObject != null;
			mnuProperty1.Enabled = listView1.SelectedItems.Count > 0 && opened;
			mnuViewUpdate.Enabled = opened;
			mnuQuery1.Enabled = opened;
			// With no node selected the level counts as 0, so icon view stays disabled.
			int n = treeView1.SelectedNode == null ? 0 : treeView1.SelectedNode.Level;
			mnuViewIcon.Enabled = n > 0;
		}

		private void contextMenuStrip1_Opening(object sender, System.ComponentModel.CancelEventArgs e)
		{
			// Info needs a connection, a list selection and non-empty status text.
			mnuStatusBarInfo.Enabled = Document.titles != null && Document.titles.CommandObject != null
				&& listView1.SelectedItems.Count > 0 && statusLabel2.Text != "";
		}

		private void contextMenuStrip2_Opening(object sender, System.ComponentModel.CancelEventArgs e)
		{
			// With a top-level node selected the whole context menu is disabled and the item
			// checks below are skipped.
			if( treeView1.SelectedNode != null && treeView1.SelectedNode.Level == 0 )
			{
				contextMenuStrip2.Enabled = false;
				return;
			}
			contextMenuStrip2.Enabled = true;
			bool opened = Document.titles != null && Document.titles.CommandObject != null;
			mnuListViewUpdate.Enabled = listView1.SelectedItems.Count > 0 && opened;
			mnuListViewDelete.Enabled = mnuListViewUpdate.Enabled;
			mnuDuplicate.Enabled = mnuListViewUpdate.Enabled;
			mnuListViewCopy.Enabled = mnuListViewUpdate.Enabled;
			mnuListViewOpen.Enabled = mnuListViewUpdate.Enabled;
            mnuListViewRunWith.Enabled = mnuListViewUpdate.Enabled;
            mnuListViewExec.Enabled = mnuListViewUpdate.Enabled;
            mnuListViewEdit.Enabled = mnuListViewUpdate.Enabled;
            mnuInformation.Enabled = mnuListViewUpdate.Enabled;
            mnuListViewProperty.Enabled = mnuListViewUpdate.Enabled;
			mnuOpenPlace.Enabled = mnuListViewUpdate.Enabled;
			mnuOpenWithHidemaru.Enabled = mnuListViewUpdate.Enabled;
			// Opening as a playlist needs at least two selected items on top of the shared
			// condition.
			mnuOpenAsPlaylist.Enabled = mnuListViewUpdate.Enabled && listView1.SelectedItems.Count > 1;

			if (CurrentRecord != null && treeView1.SelectedNode != null)
			{
				// Editing is allowed only for type-0 records under a level-1 node; ToLower makes
				// the .exe test match any letter case.
				mnuListViewEdit.Enabled = CurrentRecord.type == 0 && treeView1.SelectedNode.Level == 1;
				string ext = Path.GetExtension(CurrentRecord.path).ToLower();
				if (ext == ".exe")
				{
					mnuListViewEdit.Enabled = false;
				}
			}
		}

		private void mnuTool1_DropDownOpening(object sender, EventArgs e)
		{
			// Tool items check only that a titles object exists, not that it is connected;
			// directory info also needs a list selection.
			mnuSection1.Enabled = Document.titles != null;
			mnuSection2.Enabled = mnuSection1.Enabled;
			mnuToolUpdate.Enabled = mnuSection1.Enabled;
			mnuToolRegister.Enabled = mnuSection1.Enabled;
			mnuCheckPath.Enabled = mnuSection1.Enabled;
			mnuGetDirInfo.Enabled = mnuSection1.Enabled & listView1.SelectedItems.Count > 0;
			mnuToolCopy.Enabled = mnuSection1.Enabled;
		}
	}
}
