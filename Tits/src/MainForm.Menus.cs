/*
 * Menu and context-menu handlers for the main form. Each one reads the current selection from the
 * list view (tab 0), the query grid (tab 1) or the tree view, and calls Document.titles, settings,
 * history or nodeMarks to query or change stored records. It then either rebuilds the views
 * through ShowTreeView, SelectTreeNode and ShowListView, or tells the user to refresh by hand. All
 * launching handlers share the one process1 component and set FileName, Arguments and Verb before
 * Start. UseShellExecute and WorkingDirectory are set only by some handlers, so otherwise they
 * keep whatever the previous launch left on process1.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using System.Data.OleDb;
using Tits.Function;

namespace Tits
{
	/// <summary>
	/// メインフォーム
	/// </summary>
	public partial class MainForm : System.Windows.Forms.Form
	{
        /// <summary>
        /// 「項目の削除」メニューのイベント処理
        /// </summary>
        private void mnuEditDelete_Click(object sender, System.EventArgs e)
		{
			// Nothing is deleted unless the list view has a selection and records are loaded,
			// because the steps below read CurrentRecord.
			if(this.listView1.SelectedIndices.Count == 0 || records == null )
			{
				MessageBox.Show("削除すべき正しい項目が選択されていません。", "エラー");
				return;
			}

			// A multiple selection is never deleted here. A Yes hands over to the bulk dialog in
			// delete mode (true), which prefills its key range from the first and last selected
			// items.
			if(listView1.SelectedItems.Count > 1)
			{
				if(MessageBox.Show("複数項目を一括して削除する場合は、「一括更新・削除」ダイアログを使用します。"
					+ "「一括更新・削除」ダイアログを開きますか？", "ヒント", 
					System.Windows.Forms.MessageBoxButtons.YesNo,
					System.Windows.Forms.MessageBoxIcon.Question) == DialogResult.Yes)
				{
					this.UpdateDialog2_Open(true,sender,e);
				}
				return;

			}

			// Only a No returns here. Closing the box by other means yields neither Yes nor No, so
			// the delete goes ahead.
			if(MessageBox.Show("この項目を本当に削除しますか？", "確認", 
				System.Windows.Forms.MessageBoxButtons.YesNo,
				System.Windows.Forms.MessageBoxIcon.Question) == DialogResult.No)
			{
				return;
			}

			// Category and group are captured before Delete, so reselection below uses the deleted
			// record's node rather than whatever CurrentRecord becomes after the views are
			// rebuilt.
			string curCategory = CurrentRecord.category;
			string curAuthor = CurrentRecord.author;
			try
			{
				if( Document.titles.Delete(CurrentRecord.n) == ErrorCode.SUCCESS ) 
				{
					this.statusLabel2.Text = "削除に成功しました。";
					// Counts the rows still left in the same category and group. Single quotes are
					// doubled so a name keeps to one SQL string literal, and a null name becomes
					// an empty string. Example: a group named a'b is sent as author='a''b'.
					DataTable remaining =
						Document.titles.Query("category='" + 
						(curCategory ?? "").Replace("'", "''") + "' AND " +
						"author='" + (curAuthor ?? "").Replace("'", "''") + "'");
					
					// Both views are rebuilt first. The old node is then reselected only when the
					// query found remaining rows for that category and group; otherwise the
					// selection is whatever ShowTreeView produced.
					ShowListView();
					ShowTreeView();
					if( remaining.Rows.Count > 0 )
					{
						SelectTreeNode(curCategory, curAuthor);
					}
				}
				else
				{
					MessageBox.Show("削除に失敗しました。", "エラー");
					this.statusLabel2.Text = "削除に失敗しました。";
				}
			}
			catch(Exception )
			{
				// This catch covers Delete, the follow-up Query and both view rebuilds, so an
				// exception in any of them shows the same failure message.
				MessageBox.Show("致命的例外が発生しました。削除に失敗しました。", "エラー");
				this.statusLabel2.Text = "削除に失敗しました。";
			}
		}
        /// <summary>
        /// 「ディレクトリの変更」メニューのイベント処理
        /// </summary>
		private void mnuEditModifyPath_Click(object sender, System.EventArgs e)
		{
			// Prefills the old directory from the current record: the path itself when it is an
			// existing directory, otherwise its parent. Example: a file record C:\a\b.txt suggests
			// C:\a.
			DialogModifyPath dlg = new DialogModifyPath();
			if(CurrentRecord != null)
			{
				// If the path cannot be examined, the empty catch leaves OldDirectory unset and
				// the dialog still opens. With no current record the dialog opens with nothing
				// prefilled.
				try
				{
					if(Directory.Exists(CurrentRecord.path))
					{
						dlg.OldDirectory = CurrentRecord.path;
					}
					else
					{
						dlg.OldDirectory = Path.GetDirectoryName(CurrentRecord.path);
					}
					
				}
				catch(Exception)
				{
				}
			}
			if( dlg.ShowDialog() != DialogResult.OK )
			{
				return;
			}

			// ModifyFilePath receives the dialog's Data and reports success as a bool. Nothing is
			// refreshed afterwards, which the success message tells the user.
			if( Document.titles.ModifyFilePath(dlg.Data) )
			{
				MessageBox.Show("パス名の変更に成功しました。\r\n(表示は自動的に更新されません。表示更新を手動で行ってください。)", "結果");
				this.statusLabel2.Text = "パス名の変更に成功しました。";
			}
			else
			{
                MessageBox.Show("パス名の変更に失敗しました。", "エラー");
				this.statusLabel2.Text = "パス名の変更に失敗しました。";
			}
        }
        /// <summary>
        /// 「コピー」メニューのイベント処理
        /// </summary>
		private void mnuEditCopy1_Click(object sender, System.EventArgs e)
		{
            // Copy acts on the visible tab. Tab 0 copies the current list record, tab 1 copies the
            // grid's selected cells, and any other index does nothing.
            switch (tabControl1.SelectedIndex)
            {
                case 0:
                    if (this.listView1.SelectedIndices.Count == 0 || records == null)
                    {
                        // With no usable selection the clipboard is cleared rather than left
                        // holding an earlier copy.
                        Clipboard.Clear();
                        return;
                    }
                    // Builds one tab-separated line of ten fields: key, caption, path, image,
                    // author, category, info, type, tag, timestamp. There is no trailing tab or
                    // newline, so it pastes as a single spreadsheet row.
                    StringBuilder sb = new StringBuilder();
                    sb.Append(CurrentRecord.n.ToString() + "\t");
                    sb.Append(CurrentRecord.caption + "\t");
                    sb.Append(CurrentRecord.path + "\t");
                    sb.Append(CurrentRecord.image + "\t");
                    sb.Append(CurrentRecord.author + "\t");
                    sb.Append(CurrentRecord.category + "\t");
                    sb.Append(CurrentRecord.info + "\t");
                    sb.Append(CurrentRecord.type.ToString() + "\t");
                    sb.Append(CurrentRecord.tag.ToString() + "\t");
                    sb.Append(CurrentRecord.tstamp.ToString());
                    Clipboard.SetText(sb.ToString());
                    return;
                case 1:
                    // With no selected cells the clipboard is left unchanged.
                    if (this.dataGridView1.SelectedCells.Count > 0)
                    {
                        StringBuilder sb2 = new StringBuilder();

                        // i counts cells so the last one can be told apart. Every cell but the
                        // last is followed by a tab and the last by a newline, so three cells A,
                        // B, C give A\tB\tC\n whatever rows they came from. Convert.ToString turns
                        // null or DBNull into an empty field.
                        int i = 0;
                        foreach (DataGridViewCell cell in this.dataGridView1.SelectedCells)
                        {
                            if (i == this.dataGridView1.SelectedCells.Count - 1)
                            {
                                sb2.Append(Convert.ToString(cell.Value) + "\n");
                            }
                            else
                            {
                                sb2.Append(Convert.ToString(cell.Value) + "\t");
                            }
                            i++;
                        }
                        Clipboard.SetText(sb2.ToString());
                    }
                    return;
            }
		}
        /// <summary>
        /// 「アイコン」メニューのイベント処理
        /// </summary>
		private void mnuViewIcon_Click(object sender, System.EventArgs e)
		{
			this.listView1.View = System.Windows.Forms.View.LargeIcon;
			// ShowListView is called after the mode change so the list is refilled under the new
			// view.
			this.ShowListView();
		}
        /// <summary>
        /// 「詳細」メニューのイベント処理
        /// </summary>
		private void mnuViewDetail1_Click(object sender, System.EventArgs e)
		{
			this.listView1.View = System.Windows.Forms.View.Details;
			// Same as the icon handler, but switches to the details view before refilling.
			this.ShowListView();
		}
        /// <summary>
        /// 「検索...」メニューのイベント処理
        /// </summary>
		private void mnuQuery1_Click(object sender, System.EventArgs e)
		{
			DialogQuery dlg = new DialogQuery();
			// The dialog's criteria string is passed to Query unchanged. The result becomes the
			// grid's data source and the form switches to tab 1.
			if( dlg.ShowDialog() == DialogResult.OK )
			{
                // WaitCursor is cleared in the finally block, so it goes off on both success and
                // failure.
                WaitCursor = true;
                try
                {
                    DataTable dtb = Document.titles.Query(dlg.Criteria);
                    dataGridView1.DataSource = dtb;

                    // Columns are sized by index. A result with fewer than two columns throws here
                    // and ends in the catch, which disables the buttons.
                    dataGridView1.Columns[0].Width = 64;
                    dataGridView1.Columns[1].Width = 240;

                    this.tabControl1.SelectedIndex = 1;
                    // Delete, update, run, open-location and duplicate buttons follow whether any
                    // rows came back, while edit stays off on the grid tab.
                    this.btnDelete1.Enabled = (dataGridView1.Rows.Count > 0);
                    this.btnUpdate1.Enabled = this.btnDelete1.Enabled;
                    this.btnEdit.Enabled = false;
                    this.btnRun.Enabled = this.btnDelete1.Enabled;
                    this.btnRunWith.Enabled = this.btnDelete1.Enabled;
                    this.btnRunWith2.Enabled = this.btnDelete1.Enabled;
                    this.btnOpenPlace.Enabled = this.btnDelete1.Enabled;
                    this.btnDup.Enabled = this.btnDelete1.Enabled;

                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    this.btnDelete1.Enabled = false;
                    this.btnUpdate1.Enabled = false;
                    this.btnEdit.Enabled = false;
                    this.btnRun.Enabled = false;
                    this.btnRunWith.Enabled = false;
                    this.btnRunWith2.Enabled = false;
                    this.btnOpenPlace.Enabled = false;
                    this.btnDup.Enabled = false;
                }
                finally
                {
                    WaitCursor = false;
                }

			}
		}
        /// <summary>
        /// 「プロパティ」メニューのイベント処理
        /// </summary>
		private void mnuProperty1_Click(object sender, System.EventArgs e)
		{
			Dictionary<string,string > map = new Dictionary<string, string>();
			// Properties are shown only when the list view has focus and a group node at tree
			// level 1 is selected. All other focus and level combinations return without doing
			// anything, as does having no tree node selected.
			if( this.treeView1.SelectedNode == null )
			{
				return;
			}
			if( this.treeView1.Focused && this.treeView1.SelectedNode.Level == 0 )
			{
				return;
			}
			else if( this.treeView1.Focused && this.treeView1.SelectedNode.Level == 1 )
			{
				return;
			}
			else if( this.listView1.Focused && this.treeView1.SelectedNode.Level == 0 )
			{
				return;
			}
			else if( this.listView1.Focused && this.treeView1.SelectedNode.Level == 1 )
			{
				// The ten map keys are fixed and distinct, so Add never meets a duplicate key. The
				// dialog is modal and the handler returns after it closes.
				map.Add("主キー", this.CurrentRecord.n.ToString());
				map.Add("タイトル", this.CurrentRecord.caption);
				map.Add("パス", this.CurrentRecord.path);
				map.Add("サムネイル", this.CurrentRecord.image);
				map.Add("分類", this.CurrentRecord.category);
				map.Add("グループ", this.CurrentRecord.author);
				map.Add("情報", this.CurrentRecord.info);
				map.Add("オブジェクト区分", this.CurrentRecord.type.ToString());
				map.Add("タグ", this.CurrentRecord.tag.ToString());
				map.Add("タイムスタンプ", this.CurrentRecord.tstamp.ToString());

				DialogProperty dlg = new DialogProperty(map);
				dlg.ShowDialog();

				return;
			}
			else if( this.dataGridView1.Focused )
			{
				return;
			}
        }
        /// <summary>
        /// 「履歴..」メニューのイベント処理
        /// </summary>
		private void mnuViewHistory_Click(object sender, System.EventArgs e)
		{
			DialogHistory dlg = new DialogHistory();
			// While the history dialog is open it can move the tree selection through
			// SelectTreeNode, passed in as its callback.
			dlg.OnSyncTreeView = new DialogHistory.SyncTreeView(SelectTreeNode);
			if( dlg.ShowDialog() == System.Windows.Forms.DialogResult.OK )
			{
				try
				{
					// The launch target is chosen in order. A directory, or an image that testJpeg
					// accepts, opens in Gv when that file exists. A floppy-type current record
					// asks first and opens the path itself. Anything else is opened directly.
					string path = dlg.SelectedItem.path;
					if( testDirectory(path) && File.Exists(Gv) )
					{
						process1.StartInfo.FileName = Gv;
						process1.StartInfo.Arguments = path;
					}
					else if( testJpeg(path) && File.Exists(Gv) )
					{
						process1.StartInfo.FileName = Gv;
						process1.StartInfo.Arguments = path;
					}
					else if( CurrentRecord != null && CurrentRecord.type == (int)TitleClass.titleType.FLOPPY_DISK )
					{  // ボリューム
						if( MessageBox.Show("ボリュームを開こうとしました。パス名が有効なパスで実際にメディアが適切なドライブに挿入されている"
							+ "必要があります。\r\nこのボリュームを開きますか?", "確認", 
							MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes )
						{
							process1.StartInfo.FileName = path;
							process1.StartInfo.Arguments = "";
						}
						else
						{
							// Declining returns before Start, so nothing is launched and the
							// earlier StartInfo values stay on process1.
							return;
						}
					}
					else
					{
						process1.StartInfo.FileName = path;
						process1.StartInfo.Arguments = "";
					}
					process1.StartInfo.Verb = "";
					// The working directory is the parent of the selected path. Any exception from
					// here or from Start is shown with its message.
					process1.StartInfo.WorkingDirectory = Path.GetDirectoryName(path);
					process1.Start();
				}
				catch(Exception ex)
				{
					MessageBox.Show("例外を検出。" + ex.Message, "エラー");
				}
				
			}
		}
        /// <summary>
        /// 「最新表示」メニューのイベント処理
        /// </summary>
		private void mnuViewUpdate_Click(object sender, System.EventArgs e)
		{
			// The selected group node is remembered by its parent's text and its own text, so it
			// can be found again after ShowTreeView rebuilds the tree.
			string curCategory = null;
			string curAuthor = null;

			TreeNode currentNode = this.treeView1.SelectedNode;

            // 2009/12/29 ノードが選択されていない状態だと前回選択されたノードに跳んでしまう問題を回避
            if (currentNode == null)
            {
                ShowTreeView();
                return;
            }

			// A selected category node (level 0) leaves both names null, so no reselection happens
			// for it.
			if( currentNode.Level == 1 )
			{
				curCategory = currentNode.Parent.Text;
				curAuthor = currentNode.Text;
			}
			this.ShowTreeView();		
			
			if( curCategory != null || curAuthor != null )
			{
				this.SelectTreeNode(curCategory, curAuthor);
			}
			// ShowListView runs last, after any reselection.
			this.ShowListView();
		}
        /// <summary>
        /// 「分類...」メニューのイベント処理
        /// </summary>
		private void mnuSection1_Click(object sender, System.EventArgs e)
		{
			new DialogCategory().ShowDialog();
		}
        /// <summary>
        /// 「タグ...」メニューのイベント処理
        /// </summary>
		private void mnuSection2_Click(object sender, System.EventArgs e)
		{
			new DialogType().ShowDialog();
		}
        /// <summary>
        /// 「クィック起動...」メニューのイベント処理
        /// </summary>
		private void mnuQuickLaunch_Click(object sender, System.EventArgs e)
		{
			// The dialog is given an array copy of quickItems, so edits in the dialog don't touch
			// the list until OK.
			DialogQuickLaunch dlg = new DialogQuickLaunch();
			if( quickItems != null )
			{
				dlg.Items = quickItems.ToArray();
			}
			// Only OK with IsDirty applies changes. The list is cleared and refilled from the
			// dialog's items (left empty when those are null), the quick-launch bar is redrawn and
			// IsQuickLaunchDirty is set.
			if( dlg.ShowDialog() == DialogResult.OK && dlg.IsDirty )
			{
				this.quickItems.Clear();
				if( dlg.Items != null )
				{
					this.quickItems.AddRange(dlg.Items);
				}
				this.ShowQuickLaunch(true);
				IsQuickLaunchDirty = true;
			}
		}
        /// <summary>
        /// 「一括更新・削除...」メニューのイベント処理 
        /// </summary>
		private void mnuToolUpdate_Click(object sender, System.EventArgs e)
		{
			// false opens the shared bulk dialog in update mode; the delete handler passes true.
			this.UpdateDialog2_Open(false,sender,e);
		}
        /// <summary>
        /// 一括更新ダイアログを表示する共通ルーチン
        /// </summary>
        /// <param name="deleteMode">削除モードの時は真、更新モードの時は偽</param>
		private void UpdateDialog2_Open(bool deleteMode,object sender, System.EventArgs e)
		{
			DialogUpdate2 dlg = new DialogUpdate2();
			dlg.DeleteMode = deleteMode;
			// The key range is prefilled only when the first selected item's text parses as an
			// integer. The end key, category and group are added only when the last selected key
			// is strictly greater. Example: items 12 to 20 give PKeyBegin 12 and PKeyEnd 20, while
			// a single item 12 sets only PKeyBegin.
			if( this.listView1.SelectedItems.Count > 0)
			{
				int key1 = -1, key2 = -1;
				if( int.TryParse(this.listView1.SelectedItems[0].Text, out key1) )
				{
					dlg.PKeyBegin = key1;
					if( int.TryParse(this.listView1.SelectedItems[this.listView1.SelectedItems.Count-1].Text, out key2) && key2 > key1 )
					{
						dlg.PKeyEnd = key2;
						
						// SubItems 5 and 4 of the first selected item are read as category and
						// group.
						dlg.Category = this.listView1.SelectedItems[0].SubItems[5].Text;
						dlg.Author = this.listView1.SelectedItems[0].SubItems[4].Text;
					}
				}
			}

            if (dlg.ShowDialog() == DialogResult.OK)
            {
                try
                {
                    // Execute runs the SQL built by the dialog. Either way the form then returns
                    // to tab 0 and refreshes through the same path as the refresh menu.
                    int returnValue = Document.titles.Execute(dlg.SQL);
                    if (returnValue == ErrorCode.SUCCESS)
                    {
                        MessageBox.Show("コマンドの実行が終了しました。", "結果");
                    }
                    else
                    {
                        MessageBox.Show("コマンドの実行でエラーがありました。", "結果");
                    }
                    this.tabControl1.SelectedIndex = 0;
                    this.mnuViewUpdate_Click(sender, e);
                }
                catch (Exception ex)
                {
                    MessageBox.Show("例外を検出。" + ex.Message, "結果");
                }
            }
		}
        /// <summary>
        /// 「登録...」メニューのイベント処理
        /// </summary>
		private void mnuToolRegister_Click(object sender, System.EventArgs e)
		{
			DialogRegister dlg = new DialogRegister();
            if (dlg.ShowDialog() == DialogResult.OK)
            {
                this.WaitCursor = true;
                // The count returned by InsertCSV is compared with CSVText.Length. Neither message
                // refreshes the view; both ask the user to do it.
                if (Document.titles.InsertCSV(dlg.CSVText) < dlg.CSVText.Length)
                {
                    MessageBox.Show("登録に失敗しました。表示/表示更新を実行して表示を最新にしてください。", "結果");
                }
                else
                {
                    MessageBox.Show("登録が完了しました。表示/表示更新を実行して表示を最新にしてください。", "結果");
                }
                // InsertCSV stops at the first line that fails and returns how many lines it
                // registered, so fewer than were given means the registration failed.
                this.WaitCursor = false;
            }
		}
        /// <summary>
        /// 「存在チェック」メニューのイベント処理
        /// </summary>
		private void mnuCheckExist_Click(object sender, System.EventArgs e)
		{
			// The check runs only after the user confirms, since the message warns it can take a
			// long time. The result dialog does the checking itself.
			if( MessageBox.Show("登録されているパス(ファイルとディレクトリ)が存在するかチェックします(時間がかかる場合があります)。\r\n"
				+ "実行しますか?", "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes )
			{
				new DialogExistCheckResult().ShowDialog();
			}
		}
        /// <summary>
        /// 「GVVC起動」メニューのイベント処理
        /// </summary>
		private void mnuToolGVVC_Click(object sender, System.EventArgs e)
		{
			try
			{
				// Starts an executable in the application's startup folder. UseShellExecute is set
				// to true here and stays that way on process1 for later launches.
				this.process1.StartInfo.FileName = Path.Combine(Application.StartupPath, "GVVC.exe");
				this.process1.StartInfo.UseShellExecute = true;
				this.process1.StartInfo.Arguments = "";
				this.process1.StartInfo.Verb = "";
				this.process1.Start();
			}
			catch(Exception ex)
			{
				MessageBox.Show("例外を検出。" + ex.Message, "エラー");
			}
		}

        /// <summary>
        /// 「データベース(Access2007)起動」メニューのイベント処理
        /// </summary>
		private void mnuToolAccess2007_Click(object sender, System.EventArgs e)
		{
			string arg = "";
			try
			{
				process1.StartInfo.FileName = Path.Combine(Application.StartupPath, "Access2007.exe");
				process1.StartInfo.UseShellExecute = true;
				if( MessageBox.Show("TITSデータベースを開きますか?",
					"確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes )
				{
					// On Yes the database path from settings is wrapped in quotes so a path with
					// spaces stays one argument. On No the program starts with no arguments.
					arg = "\"" + Document.settings.DBPath + "\"";
				}
                    
				process1.StartInfo.Arguments = arg;
				process1.StartInfo.Verb = "";
                    
				process1.Start();
			}
			catch(Exception ex)
			{
				MessageBox.Show("例外を検出。" + ex.Message, "エラー");
			}
		}
        /// <summary>
        /// 「未登録ファイルを探す...」メニューのイベント処理
        /// </summary>
		private void mnuCheckNotRegistered_Click(object sender, System.EventArgs e)
		{
			new DialogCheckRegistered().ShowDialog();
		}

        /// <summary>
        /// 「RenameAll起動」メニューのイベント処理
        /// </summary>
        private void mnuToolRenameAll_Click(object sender, System.EventArgs e)
        {
            this.process1.StartInfo.FileName = Path.Combine(Application.StartupPath, "RenameAll.exe");
            // FileName is set before the existence check, so it keeps this path even when the file
            // is missing. In that case only the message is shown and nothing starts.
            if (File.Exists(this.process1.StartInfo.FileName))
            {
                this.process1.StartInfo.Arguments = "";
                this.process1.StartInfo.Verb = "";
                this.process1.StartInfo.UseShellExecute = true;
                this.process1.StartInfo.WorkingDirectory = Application.StartupPath;
                this.process1.Start();
            }
            else
            {
                MessageBox.Show("必要なファイルがインストールされていません。", "エラー");
            }
        }
        /// <summary>
        /// 「連続複製...」メニューのイベント処理
        /// </summary>
		private void mnuDuplicateBatch_Click(object sender, System.EventArgs e)
		{
			DialogDuplicateBatch dlg = new DialogDuplicateBatch();
			// Same key-range prefill as the bulk dialog, but without category and group.
			if (this.listView1.SelectedItems.Count > 0)
			{
				int key1 = -1, key2 = -1;
				if (int.TryParse(this.listView1.SelectedItems[0].Text, out key1))
				{
					dlg.PKeyBegin = key1;
					if (int.TryParse(this.listView1.SelectedItems[this.listView1.SelectedItems.Count - 1].Text, out key2) && key2 > key1)
					{
						dlg.PKeyEnd = key2;
					}
				}
			}

			if (dlg.ShowDialog() == DialogResult.OK)
			{
				try
				{
					// A negative count means the whole batch failed, and
					// Document.titles.ErrorMessage is appended. Otherwise the count is compared
					// with the inclusive range size. Example: PKeyFrom 5 and PKeyTo 9 expect 5
					// copies; 3 gives the partial message, 0 the all-failed message.
					int cnt = Document.titles.DuplicateBatch(dlg.Category, dlg.Author, dlg.PKeyFrom, dlg.PKeyTo);
					if (cnt < 0)
					{
						MessageBox.Show("すべての項目の複製に失敗しました。" + Document.titles.ErrorMessage, "エラー");
					}
					else if (cnt < dlg.PKeyTo - dlg.PKeyFrom + 1)
					{
						if (cnt > 0)
						{
							MessageBox.Show("一部の項目の複製に失敗しました。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error);
						}
						else
						{
							MessageBox.Show("すべての項目の複製に失敗しました。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error);
						}
					}
					else
					{
						// No refresh follows a successful duplicate; the message asks the user to
						// press F5.
						MessageBox.Show("複製が完了しました。表示は自動的に更新されません。F5キーを押して表示更新を行ってください。", "結果");
					}
				}
				catch (Exception ex)
				{
					MessageBox.Show("例外を検出。" + ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
			}
		}
        /// <summary>
        /// 「オプション...」メニューのイベント処理
        /// </summary>
		private void mnuOption1_Click(object sender, System.EventArgs e)
		{
			DialogOptions dlg = new DialogOptions();
			// The options dialog can change list icon size at once through SetListViewIconSize.
			// Both views are rebuilt after it closes, whether it was confirmed or cancelled.
			dlg.setIconSize = new DialogOptions.SetIconSize(this.SetListViewIconSize);
			dlg.ShowDialog();
			this.ShowListView();
			this.ShowTreeView();
		}
        /// <summary>
        /// 「(サブ)ディレクトリ一覧の取得...」メニューのイベント処理
        /// </summary>
		private void mnuGetDirInfo_Click(object sender, System.EventArgs e)
		{
			// Only directory and volume records are scanned; any other type gets the explanatory
			// message at the end.
			if( CurrentRecord.type == (int)TitleClass.titleType.DIRECTORY || CurrentRecord.type == (int)TitleClass.titleType.FLOPPY_DISK )
			{
				try
				{
					DialogGetDirs dlg = new DialogGetDirs();
					dlg.SearchDirectory = CurrentRecord.path;
					if( dlg.ShowDialog() == DialogResult.OK )
					{
                        this.WaitCursor = true;

						string[] files;
						// SearchSubDirectory chooses between the whole tree and the top level
						// only. Only files are listed, not directories, each as a full path
						// followed by CRLF.
						if( dlg.SearchSubDirectory )
						{
							files = System.IO.Directory.GetFiles(CurrentRecord.path, "*.*", SearchOption.AllDirectories);
						}
						else
						{
							files = System.IO.Directory.GetFiles(CurrentRecord.path, "*.*", SearchOption.TopDirectoryOnly);
						}
						StringBuilder sb = new StringBuilder();
						foreach (string file in files)
						{
							sb.Append(file + "\r\n");
						}
						// The joined list replaces the record's info field through UpdateInfo. An
						// access error during GetFiles lands in the catch and nothing is updated.
						if( Document.titles.UpdateInfo(CurrentRecord.n, sb.ToString()) == ErrorCode.SUCCESS )
						{
							MessageBox.Show("レコード番号'" + CurrentRecord.n.ToString() + "'の情報フィールドが更新されました。\r\n"
								+ "(注意) 表示は自動的に更新されません。", 
								"結果");
						}
						else
						{
							MessageBox.Show("レコード番号'" + CurrentRecord.n.ToString() + "'の情報フィールドの更新に失敗しました。", 
								"エラー");
						}
					}
				}
				catch(Exception ex)
				{
					MessageBox.Show("例外を検出。" + ex.Message, "エラー");
				}
				finally 
				{
                    // The finally block also runs when the dialog was cancelled, which just sets
                    // an already cleared cursor to false again.
                    this.WaitCursor = false;
				}
			}
			else
			{
				MessageBox.Show("このメニューはディレクトリまたはボリュームの（サブ）ディレクトリ一覧を取得して情報フィールドに格納します。",
					"注意", MessageBoxButtons.OK, MessageBoxIcon.Information);
			}
		}
        /// <summary>
        /// 「コピー...」メニューのイベント処理
        /// </summary>
		private void mnuToolCopy_Click(object sender, System.EventArgs e)
		{
			// Makes the existing frmCopyUty instance visible instead of creating a new form.
			frmCopyUty.Visible = true;
			return;
		}
        /// <summary>
        /// 「リスナスタート／停止」メニューのイベント処理
        /// </summary>
        private void mnuWebStartPause_Click(object sender, EventArgs e)
        {
            try
            {
                // The menu text itself holds the toggle state: the start label means the listener
                // is not running. Starting takes the window style from settings and the file name
                // from a resource joined to the startup folder. It then switches both the menu
                // item and the toolbar button to the stop label and image.
                if (this.mnuWebStartPause.Text == "リスナスタート")
                {
                    if (Document.settings.WebMinimized == true)
                    {
                        TitsHttp.StartInfo.WindowStyle = ProcessWindowStyle.Minimized;
                    }
                    else
                    {
                        TitsHttp.StartInfo.WindowStyle = ProcessWindowStyle.Normal;
                    }
                    TitsHttp.StartInfo.WorkingDirectory = Application.StartupPath;
                    TitsHttp.StartInfo.FileName = Path.Combine(Application.StartupPath, Properties.Resources.TitsHttp);
                    TitsHttp.Start();
                    this.mnuWebStartPause.Text = "リスナ停止";
                    this.mnuWebStartPause.Image = Properties.Resources.ListenerPause;
                    this.btnWeb.Image = Properties.Resources.ListenerPause;
                    this.btnWeb.Text = "リスナ停止";
                }
                else
                {
                    // Kill throws when the process has exited or was never started. A failed Start
                    // also ends in this catch, which resets both controls to the start state
                    // either way.
                    TitsHttp.Kill();
                    this.mnuWebStartPause.Text = "リスナスタート";
                    this.btnWeb.Image = Properties.Resources.ListenerStart;
                    this.mnuWebStartPause.Image = Properties.Resources.ListenerStart;
                    this.btnWeb.Text = "リスナスタート";
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("すでにリスナは停止しています。" + ex.Message, "エラー");
                this.mnuWebStartPause.Text = "リスナスタート";
                this.btnWeb.Image = Properties.Resources.ListenerStart;
                this.mnuWebStartPause.Image = Properties.Resources.ListenerStart;
                this.btnWeb.Text = "リスナスタート";
            }
        }
        /// <summary>
        /// 「リスナ設定...」メニューのイベント処理
        /// </summary>
        private void mnuWebPreferrence_Click(object sender, EventArgs e)
        {
            // The dialog is seeded from settings. Only OK writes the values back and sets IsDirty
            // on settings.
            DialogWeb dlg = new DialogWeb();
            dlg.WebAutoStart = Document.settings.WebAutoStart;
            dlg.StartWithMinimized = Document.settings.WebMinimized;

            if (dlg.ShowDialog() == DialogResult.OK)
            {
                Document.settings.WebAutoStart = dlg.WebAutoStart;
                Document.settings.WebMinimized = dlg.StartWithMinimized;
                Document.settings.IsDirty = true;
            }
        }

        /// <summary>
        /// 「内容目次（ヘルプ)」メニューのイベント処理
        /// </summary>
		private void mnuHelpContent_Click(object sender, System.EventArgs e)
		{
            // The help file name comes from the project resources.
            Help.ShowHelp(this, Properties.Resources.HelpChm);
		}
        /// <summary>
        /// 「制御DB・データベース情報」メニューのイベント処理
        /// </summary>
		private void mnuHelpDB_Click(object sender, System.EventArgs e)
		{
			// Each click creates a new non-modal info form and stores it in formDbInfo, replacing
			// the reference to any earlier one.
			formDbInfo = new FormDBInfo();
			formDbInfo.Show();
		}
        /// <summary>
        /// 「TITSのバージョン情報」メニューのイベント処理
        /// </summary>
		private void mnuAbout1_Click(object sender, System.EventArgs e)
		{
			new AboutBox1().ShowDialog();
        }

        /// <summary>
        /// 「名前の変更」メニューのイベント処理
        /// </summary>
        private void mnuTreeView_Rename_Click(object sender, EventArgs e)
        {
            // Starts in-place label editing of the selected tree node.
            this.treeView1.SelectedNode.BeginEdit();
        }
        /// <summary>
        /// 「ノードの移動...」メニューのイベント処理
        /// </summary>
        private void mnuTreeView_Move_Click(object sender, EventArgs e)
        {
            DialogTreeNodeMove dlg = new DialogTreeNodeMove();
            if (dlg.ShowDialog() == DialogResult.OK)
            {
                try
                {
                    this.WaitCursor = true;

                    // The parent category node goes through StoredCategory before it is passed
                    // with the node's text and the dialog's target name. Only success triggers a
                    // full refresh.
                    int returnValue = Document.titles.MoveNodes(StoredCategory(treeView1.SelectedNode.Parent), treeView1.SelectedNode.Text, dlg.NodeName);

                    if (returnValue != ErrorCode.SUCCESS)
                    {
                        MessageBox.Show("項目の移動に失敗しました。", "エラー");
                    }
                    else
                    {
                        this.mnuViewUpdate_Click(sender, e);
                    }


                }
                catch (Exception ex)
                {
                    MessageBox.Show("例外を検出。" + ex.Message, "エラー");
                }
                finally
                {
                    WaitCursor = false;
                }
            }
        }

        /// <summary>
        /// 「アイコンの変更...」メニューの処理(ノードのみ)
        /// </summary>
        private void mnuChangeNodeIcon_Click(object sender, EventArgs e)
        {
            DialogSelectNodeIcon dlg = new DialogSelectNodeIcon(this.imageList1);
            if (dlg.ShowDialog() == DialogResult.OK)
            {
                // The chosen index is applied to the node at once and recorded in nodeMarks under
                // the parent's text and the node's own text.
                this.treeView1.SelectedNode.ImageIndex = dlg.SelectedIndex;

                Document.nodeMarks.Add(
                    this.treeView1.SelectedNode.Parent.Text,
                    this.treeView1.SelectedNode.Text,
                    dlg.SelectedIndex);
            }

        }
        /// <summary>
        /// 「アイコンを元に戻す」メニューの処理
        /// </summary>
        private void mnuRecoverIcon_Click(object sender, EventArgs e)
        {
            // The node image goes back to index 1, and its entry is removed from nodeMarks under
            // the same two names used when it was added.
            this.treeView1.SelectedNode.ImageIndex = 1;
            Document.nodeMarks.Remove(
                    this.treeView1.SelectedNode.Parent.Text,
                    this.treeView1.SelectedNode.Text);
        }

        /// <summary>
        /// 「ノードの位置」メニューのイベント処理
        /// </summary>
        private void mnuTreeNodePosition_Click(object sender, EventArgs e)
        {
            int level = 1;
            string category = "";
            if (this.treeView1.SelectedNode.Level == 0)
            {
                category = this.treeView1.SelectedNode.Text;
            }

            // The dialog receives level 1 and, when a category node is selected, that category's
            // text. Its chosen item is then selected as a group under that category through
            // SelectTreeNode.
            DialogNodePosition dlg = new DialogNodePosition(level, category);
            if (dlg.ShowDialog() == DialogResult.OK)
            {
                if (level == 0)
                {
                    foreach (TreeNode catNode in this.treeView1.Nodes)
                    {
                        if (catNode.Text == dlg.SelectedItem)
                        {
                            this.treeView1.SelectedNode = catNode;
                        }
                    }
                }
                else
                {
                    SelectTreeNode(category, dlg.SelectedItem);
                }
            }
        }

        /// <summary>
        /// 「このノードの登録を解除する」メニューの処理
        /// </summary>
        private void mnuDeleteNode_Click(object sender, EventArgs e)
        {
            try
            {
                if (MessageBox.Show("このノードに含まれる項目の登録がすべて解除されます。続行しますか?", "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    == DialogResult.Yes)
                {
                    string category,author;
                    // The node level sets the scope. Level 0 removes everything in the category
                    // (author null); level 1 removes only that group.
                    int selectMode = this.treeView1.SelectedNode.Level;
                    if (selectMode == 0)
                    {
                        category = StoredCategory(this.treeView1.SelectedNode);
                        author = null;
                    }
                    else
                    {
                        category = StoredCategory(this.treeView1.SelectedNode.Parent);
                        author = this.treeView1.SelectedNode.Text;
                    }
                    if (Document.titles.Delete(category, author) != ErrorCode.SUCCESS)
                    {
                        MessageBox.Show("ノードの削除に失敗しました。", "結果");
                    }
                    else
                    {
                        MessageBox.Show("ノードの削除に成功しました。", "結果");
                    }
                    // カレントノードが存在しない場合を除去

                    string[] categories = Document.titles.GetCategories();
                    // After a category delete, the tree is rebuilt and the first remaining
                    // category from GetCategories is selected, if any remain.
                    if (selectMode == 0)
                    {
                        ShowTreeView();
                        if (categories.Length > 0)
                        {
                            this.SelectTreeNode(categories[0], null);
                        }

                    }
                    else
                    {
                        // After a group delete, the selection moves to the parent when the
                        // category still has groups, else to the first root node. That node's
                        // first child is then selected and the view refreshed. A node with no
                        // children throws at Nodes[0] and ends in the catch.
                        string[] authors = Document.titles.GetAuthors(category);
                        if (authors.Length > 0)
                        {
                            this.treeView1.SelectedNode = this.treeView1.SelectedNode.Parent;
                        }
                        else
                        {
                            this.treeView1.SelectedNode = this.treeView1.Nodes[0];
                        }
                        this.SelectTreeNode(this.treeView1.SelectedNode.Text, this.treeView1.SelectedNode.Nodes[0].Text);
                        mnuViewUpdate_Click(sender, e);
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("致命的エラーを検出。" + ex.Message, "エラー");
            }

        }

        /// <summary>
        /// 「新規ノードの作成」メニューの処理
        /// </summary>
        private void mnuTreeNodeNew_Click(object sender, EventArgs e)
        {
            if (MessageBox.Show("空のノードは作成できません。最低ひとつの項目を登録する必要があります。続行しますか?", "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                == DialogResult.Yes)
            {
                // Creating a node is done by registering an item, so a Yes goes straight to the
                // insert handler.
                this.mnuEditInsert_Click(sender, e);
            }

        }

        /// <summary>
        /// 「編集...」メニューアイテムの処理。リストビュー
        /// </summary>
        private void mnuListViewEdit_Click(object sender, EventArgs e)
        {
            try
            {
                // SubItems[2] of the first selected item is read as the path. The edit verb asks
                // the shell for the file's associated editor. No selection, or no association,
                // throws into the catch.
                string path = this.listView1.SelectedItems[0].SubItems[2].Text;
                this.process1.StartInfo.FileName = path;
                this.process1.StartInfo.WorkingDirectory = Path.GetDirectoryName(path);
                this.process1.StartInfo.Arguments = "";
                this.process1.StartInfo.Verb = "edit";
                this.process1.Start();
            }
            catch (Exception ex)
            {
                MessageBox.Show("致命的エラーを検出。" + ex.Message, "エラー");
            }


        }

        /// <summary>
        /// 「開く」メニューアイテムの処理。リストビュー、DataGridビュー共用
        /// </summary>
        private void mnuListViewOpen_Click(object sender, EventArgs e)
        {
            string path = "";
            int type = 0;

            try
            {
                // On tab 0, path and type come from CurrentRecord. On the grid they come from
                // cells 2 and 7 of the first selected row, or else of the row holding the first
                // selected cell. An empty path does nothing.
                if (this.tabControl1.SelectedIndex == 0)
                {
                    path = this.CurrentRecord.path;
                    type = this.CurrentRecord.type;
                }
                else if (this.dataGridView1.SelectedRows.Count > 0)
                {
                    path = this.dataGridView1.SelectedRows[0].Cells[2].Value.ToString();
                    type = (int)(this.dataGridView1.SelectedRows[0].Cells[7].Value);
                }
                else if (this.dataGridView1.SelectedCells.Count > 0)
                {
                    int rowIndex = this.dataGridView1.SelectedCells[0].RowIndex;
                    path = this.dataGridView1.Rows[rowIndex].Cells[2].Value.ToString();
                    type = (int)(this.dataGridView1.Rows[rowIndex].Cells[7].Value);
                }

                if (path != "")
                {
                    this.process1.StartInfo.Verb = "";

                    this.process1.StartInfo.WorkingDirectory = Path.GetDirectoryName(path);


                    // Same launch order as the history handler: directory or image in Gv when Gv
                    // exists, then volume with confirmation, then everything else.
                    if (this.testDirectory(path) && File.Exists(Gv))
                    {  // ディレクトリ
                        this.process1.StartInfo.FileName = Gv;
                        this.process1.StartInfo.Arguments = path;
                        this.process1.Start();
                    }
                    else if (this.testJpeg(path) && File.Exists(Gv))
                    { //  GVVCが有効な画像
                        this.process1.StartInfo.FileName = Gv;
                        this.process1.StartInfo.Arguments = path;
                        this.process1.Start();
                    }
                    else if (type == (int)TitleClass.titleType.FLOPPY_DISK)
                    {  // ボリューム
                        if (MessageBox.Show("ボリュームを開こうとしました。パス名が有効なパスで実際にメディアが適切なドライブに挿入されている"
                            + "必要があります。\r\nこのボリュームを開きますか?", "確認",
                            MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                        {
                            this.process1.StartInfo.FileName = path;
                            this.process1.StartInfo.Arguments = "";
                            this.process1.Start();
                        }
                    }
                    else
                    {
                        // On tab 0, an info field that begins with #== asks for a command. With a
                        // command, the path is quoted between Parameter1 and Parameter2; example:
                        // Parameter1 "-a " and Parameter2 " -b" give -a "path" -b. Without a
                        // command, the path itself runs with Parameter2 as its arguments.
                        string info = this.tabControl1.SelectedIndex == 0 ? this.CurrentRecord.info : "";
                        if (this.tabControl1.SelectedIndex == 0 && info.IndexOf("#==") == 0)
                        {
                            DialogRunWith2 dlg = new DialogRunWith2();
                            if (dlg.ShowDialog() == DialogResult.OK)
                            {
                                if (dlg.Command != "")
                                {
                                    this.process1.StartInfo.FileName = dlg.Command;
                                    this.process1.StartInfo.Arguments = dlg.Parameter1 + "\"" + path + "\"" + dlg.Parameter2;
                                }
                                else
                                {
                                    process1.StartInfo.FileName = path;
                                    process1.StartInfo.Arguments = dlg.Parameter2;
                                }
                                // The dialog's working directory replaces the path's parent only
                                // when it is not empty.
                                if (dlg.WorkingDirectory != "")
                                {
                                    this.process1.StartInfo.WorkingDirectory = dlg.WorkingDirectory;
                                }
                                process1.Start();
                            }
                        }
                        else
                        {
                            process1.StartInfo.FileName = path;
                            process1.StartInfo.Arguments = "";
                            process1.Start();
                        }
                    }

                    // 履歴登録
                    if (this.tabControl1.SelectedIndex == 0)
                    {
                        // History is added only on tab 0, and after all launch branches. So it is
                        // recorded even when the volume prompt or the run-with dialog was
                        // declined.
                        Document.history.Add(this.CurrentRecord.caption, this.CurrentRecord.author,
                            this.CurrentRecord.category, path, this.CurrentRecord.info);
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("致命的エラーを検出。" + ex.Message, "エラー");
            }
        }
	}
}
