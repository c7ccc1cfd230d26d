using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using Tits.Properties;

namespace Tits
{
	partial class MainForm
	{
		private System.ComponentModel.IContainer components = null;
		private System.Windows.Forms.MenuStrip menuStrip1;
		private System.Windows.Forms.StatusStrip statusStrip1;
		private System.Windows.Forms.ToolStrip toolStrip1;
		private System.Windows.Forms.SplitContainer splitContainer1;
		private System.Windows.Forms.ToolStripMenuItem mnuFile;
		private System.Windows.Forms.ToolStripMenuItem mnuFileOpen;
		private System.Windows.Forms.ToolStripSeparator toolStripMenuItem1;
		private System.Windows.Forms.ToolStripMenuItem mnuFileExit;
		private System.Windows.Forms.ToolStripMenuItem mnuEdit;
		private System.Windows.Forms.ToolStripMenuItem mnuEditInsert;
		private System.Windows.Forms.ToolStripMenuItem mnuEditUpdate;
		private System.Windows.Forms.ToolStripMenuItem mnuEditDelete;
		private System.Windows.Forms.ToolStripSeparator toolStripMenuItem2;
		private System.Windows.Forms.ToolStripMenuItem mnuEditCopy;
		private System.Windows.Forms.ToolStripMenuItem mnuQuery;
		private System.Windows.Forms.ToolStripMenuItem mnuQueryTitle;
		private System.Windows.Forms.ToolStripMenuItem mnuQueryDetail;
		private System.Windows.Forms.ToolStripMenuItem mnuView;
		private System.Windows.Forms.ToolStripMenuItem mnuViewDetail;
		private System.Windows.Forms.ToolStripMenuItem mnuViewLargeIcon;
		private System.Windows.Forms.ToolStripMenuItem mnuViewTile;
		private System.Windows.Forms.ToolStripMenuItem mnuTool;
		private System.Windows.Forms.ToolStripMenuItem mnuToolOption;
		private System.Windows.Forms.ToolStripMenuItem mnuHelp;
		private System.Windows.Forms.ToolStripMenuItem mnuHelpOpen;
		private System.Windows.Forms.ToolStripSeparator toolStripMenuItem3;
		private System.Windows.Forms.ToolStripMenuItem mnuAbout;
		private System.Windows.Forms.ToolStripSeparator toolStripMenuItem4;
		private System.Windows.Forms.ToolStripMenuItem mnuViewResult;
		private System.Windows.Forms.ToolStripMenuItem mnuViewContent;
		private System.Windows.Forms.ToolStripButton btnInsert;
		private System.Windows.Forms.ToolStripButton btnUpdate;
		private System.Windows.Forms.ToolStripButton btnDelete;
		private System.Windows.Forms.ToolStripButton btnQuery;
		private System.Windows.Forms.TreeView treeView1;
		private System.Windows.Forms.TabControl tabControl1;
		private System.Windows.Forms.TabPage tabPage1;
		private System.Windows.Forms.ListView listView1;
		private System.Windows.Forms.TabPage tabPage2;
		private System.Windows.Forms.DataGridView dataGridView1;
		private System.Windows.Forms.ToolStripMenuItem mnuViewProperty;
		private System.Windows.Forms.ToolStripStatusLabel statusLabel1;
		private System.Windows.Forms.ContextMenuStrip mnuTreeNode;
		private System.Windows.Forms.ContextMenuStrip contextMenuStrip2;
		private System.Windows.Forms.ContextMenuStrip contextMenuStrip3;
		internal System.Windows.Forms.ImageList imageList1;
		private System.Windows.Forms.ImageList imageList2;
		private System.Windows.Forms.ColumnHeader n;
		private System.Windows.Forms.ColumnHeader cTitle;
		private System.Windows.Forms.ColumnHeader cPath;
		private System.Windows.Forms.ColumnHeader cImage;
		private System.Windows.Forms.ColumnHeader columnHeader2;
		private System.Windows.Forms.ColumnHeader columnHeader3;
		private System.Windows.Forms.ColumnHeader columnHeader4;
		private System.Windows.Forms.ColumnHeader columnHeader5;
		private System.Windows.Forms.ToolStripMenuItem mnuFile1;
		private System.Windows.Forms.ToolStripMenuItem mnuFileOpen1;
		private System.Windows.Forms.ToolStripSeparator toolStripMenuItem5;
		private System.Windows.Forms.ToolStripMenuItem mnuExit;
		private System.Windows.Forms.ToolStripMenuItem mnuEdit1;
		private System.Windows.Forms.ToolStripMenuItem mnuEditUpdate1;
		private System.Windows.Forms.ToolStripMenuItem mnuEditDelete1;
		private System.Windows.Forms.ToolStripSeparator toolStripMenuItem6;
		private System.Windows.Forms.ToolStripMenuItem mnuEditCopy1;
		private System.Windows.Forms.ToolStripMenuItem mnuView1;
		private System.Windows.Forms.ToolStripMenuItem mnuViewIcon;
		private System.Windows.Forms.ToolStripMenuItem mnuViewDetail1;
		private System.Windows.Forms.ToolStripSeparator toolStripMenuItem7;
		private System.Windows.Forms.ColumnHeader columnHeader1;
		private System.Windows.Forms.ToolStripButton btnInsert1;
		private System.Windows.Forms.ToolStripButton btnUpdate1;
		private System.Windows.Forms.ToolStripButton btnDelete1;
		private System.Windows.Forms.ToolStripButton btnQuery1;
		private System.Windows.Forms.ToolStripMenuItem mnuQuery1;
		private System.Windows.Forms.ToolStripMenuItem mnuProperty1;
		private System.Windows.Forms.ToolStripMenuItem mnuViewUpdate;
		private System.Windows.Forms.ToolStripMenuItem mnuTool1;
		private System.Windows.Forms.ToolStripMenuItem mnuOption1;
		private System.Windows.Forms.ToolStripStatusLabel statusLabel2;
		private System.Windows.Forms.ImageList imageList3;
		private System.Windows.Forms.ToolStripMenuItem mnuSection1;
		private System.Windows.Forms.ToolStripMenuItem mnuSection2;
		private System.Windows.Forms.ToolStripSeparator toolStripMenuItem8;
		private System.Windows.Forms.ToolStripMenuItem mnuHelp1;
		private System.Windows.Forms.ToolStripMenuItem mnuHelpContent;
		private System.Windows.Forms.ToolStripSeparator toolStripMenuItem9;
		private System.Windows.Forms.ToolStripMenuItem mnuAbout1;
		private System.Windows.Forms.ToolStripMenuItem mnuListViewUpdate;
		private System.Windows.Forms.ToolStripMenuItem mnuListViewDelete;
		private System.Windows.Forms.ToolStripMenuItem mnuListViewCopy;
		private System.Windows.Forms.ToolStripSeparator toolStripMenuItem10;
		private System.Windows.Forms.ToolStripMenuItem mnuListViewIcon;
		private System.Windows.Forms.ToolStripMenuItem mnuListViewDetail;
		private System.Windows.Forms.ToolStripSeparator toolStripMenuItem11;
		private System.Windows.Forms.ToolStripMenuItem mnuListViewOpen;
		private System.Windows.Forms.ToolStripMenuItem mnuListViewEdit;
		private System.Windows.Forms.ToolStripMenuItem mnuListViewRunWith;
		private System.Windows.Forms.ToolStripMenuItem mnuListViewExec;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
		private System.Windows.Forms.ToolStripButton btnRun;
		private System.Windows.Forms.ToolStripButton btnRunWith;
		private System.Windows.Forms.ToolStripButton btnEdit;
		private System.Windows.Forms.ToolStripButton btnRunWith2;
		private System.Windows.Forms.ToolStripMenuItem mnuDataGridSave;
		private System.Windows.Forms.ToolStripMenuItem mnuDataGridCopy;
		private System.Diagnostics.Process process1;
		private System.Windows.Forms.ToolStripMenuItem mnuToolUpdate;
		private System.Windows.Forms.ToolStripMenuItem mnuHelpDB;
		private System.Windows.Forms.ToolStripSeparator toolStripMenuItem12;
		private System.Windows.Forms.ToolStripMenuItem mnuGridOpen;
		private System.Windows.Forms.ToolStripMenuItem mnuGridEdit;
		private System.Windows.Forms.ToolStripMenuItem mnuGridRunWith;
		private System.Windows.Forms.ToolStripMenuItem mnuExport;
		private System.Windows.Forms.ToolStripMenuItem mnuInsert2;
		private System.Windows.Forms.ToolStripMenuItem mnuInsertFile;
		private System.Windows.Forms.ToolStripMenuItem mnuInsertURL;
		private System.Windows.Forms.ColumnHeader columnHeader6;
		private System.Windows.Forms.ToolStripMenuItem mnuToolRegister;
		private System.Windows.Forms.ToolStripSeparator toolStripMenuItem13;
		private System.Windows.Forms.ToolStripMenuItem mnuOpenPlace;
		private System.Windows.Forms.ToolStripMenuItem mnuInformation;
		private System.Windows.Forms.ToolStripMenuItem mnuListViewProperty;
		private System.Windows.Forms.SaveFileDialog saveFileDialog1;
		private System.Windows.Forms.ToolStripMenuItem mnuFileBakcup;
		private System.Windows.Forms.HelpProvider helpProvider1;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator2;
		private System.Windows.Forms.ToolStripButton btnRefresh;
		private System.Windows.Forms.ToolStripButton btnViewIcon;
		private System.Windows.Forms.ToolStripButton btnViewDetail;
		private System.Windows.Forms.ToolStripMenuItem mnuCheckPath;
		private System.Windows.Forms.ToolStripMenuItem mnuCheckExist;
		private System.Windows.Forms.ToolStripMenuItem mnuCheckNotReistered;
		private System.Windows.Forms.ToolStripMenuItem mnuTreeView_Rename;
		private System.Windows.Forms.ToolStripMenuItem mnuTreeView_Move;
		private System.Windows.Forms.ToolStripMenuItem mnuToolRenameAll;
		private System.Windows.Forms.ToolStripMenuItem mnuViewHistory;
		private System.Windows.Forms.ToolStripMenuItem mnuChangeNodeIcon;
		private System.Windows.Forms.ToolStripMenuItem mnuRecoverIcon;
		private System.Windows.Forms.ToolStripMenuItem mnuEditDup;
		private System.Windows.Forms.ToolStripMenuItem mnuDuplicate;
		private System.Windows.Forms.ToolStripButton btnBackTreeNode;
		private System.Windows.Forms.ToolStripButton btnCollapse;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator3;
		private System.Windows.Forms.ToolStripButton btnAddBatch;
		private System.Windows.Forms.ToolStripButton btnUpdateBatch;
		private System.Windows.Forms.ToolStripButton btnDuplicate;
		private System.Windows.Forms.ToolStripMenuItem mnuDuplicateBatch;
		private System.Windows.Forms.ToolStripSeparator toolStripMenuItem14;
		private System.Windows.Forms.ToolStripButton btnDup;
		private System.Windows.Forms.ToolStripMenuItem mnuGridOpenPlace;
		private System.Windows.Forms.ToolStripMenuItem mnuToolGVVC;
		private System.Windows.Forms.ToolStripMenuItem mnuToolAccess2007;
		private System.Windows.Forms.ToolStripMenuItem mnuSyncNode;
		private System.Windows.Forms.ToolStripMenuItem mnuQuickLaunch;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator4;
		private System.Windows.Forms.ToolStripButton btnOpenPlace;
		private System.Windows.Forms.ToolStripMenuItem mnuWeb;
		private System.Windows.Forms.ToolStripMenuItem mnuWebStartPause;
		private System.Windows.Forms.ToolStripMenuItem mnuWebPreferrence;
		private System.Windows.Forms.ToolStripButton btnWeb;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator5;
		private System.Windows.Forms.ToolStripMenuItem mnuGetDirInfo;
		private System.Windows.Forms.OpenFileDialog openFileDialog1;
		private System.Diagnostics.Process TitsHttp;
		private System.Windows.Forms.ToolStripMenuItem mnuEditModifyPath;
		private System.Windows.Forms.ToolStripMenuItem mnuTreeNodePosition;
		private System.Windows.Forms.ToolStripMenuItem mnuToolCopy;
		private System.Windows.Forms.ToolStripMenuItem mnuOpenWithHidemaru;
		private System.Windows.Forms.ToolStripMenuItem mnuOpenAsPlaylist;
		private System.Windows.Forms.ToolStripMenuItem mnuPlaylist;
		private System.Windows.Forms.ToolStripMenuItem mnuOpenLastPlaylist;
		private System.Windows.Forms.ToolStripMenuItem mnuSavePlaylist;
		private System.Windows.Forms.ContextMenuStrip contextMenuStrip1;
		private System.Windows.Forms.ToolStripMenuItem mnuStatusBarInfo;
		private System.Windows.Forms.ToolStripMenuItem mnuStatusBarClear;
		private System.Windows.Forms.ContextMenuStrip contextMenuStrip4;
		private System.Windows.Forms.ToolStripMenuItem mnuToolBarQuickLaunch;
		private System.Windows.Forms.ToolStripMenuItem mnuDeleteNode;
		private System.Windows.Forms.ToolStripMenuItem mnuTreeNodeNew;
		private System.Windows.Forms.ToolStripSeparator toolStripMenuItem15;

		private void InitializeComponent()
		{
			components = new Container();
			ToolStripMenuItem[] legacy = {
				mnuFile = new ToolStripMenuItem("ファイル(&F)", null,
					mnuFileOpen = new ToolStripMenuItem("開く(&O)...", Resources.OPEN, mnuFileOpen_Click),
					toolStripMenuItem1 = new ToolStripSeparator(),
					mnuFileExit = new ToolStripMenuItem("終了(&X)", Resources.EXIT, mnuFileExit_Click)),
				mnuEdit = new ToolStripMenuItem("編集(&E)", null,
					mnuEditInsert = new ToolStripMenuItem("挿入(&I)...", Resources.INSERT, mnuEditInsert_Click),
					mnuEditUpdate = new ToolStripMenuItem("更新(&U)...", Resources.UPDATE, mnuEditUpdate_Click),
					mnuEditDelete = new ToolStripMenuItem("削除(&D)", Resources.DELETE, mnuEditDelete_Click),
					toolStripMenuItem2 = new ToolStripSeparator(),
					mnuEditCopy = new ToolStripMenuItem("コピー(&C)", Resources.COPY, mnuEditCopy1_Click)),
				mnuQuery = new ToolStripMenuItem("検索(&S)", null,
					mnuQueryTitle = new ToolStripMenuItem("タイトル(&T)...", Resources.FIND, mnuQuery1_Click),
					mnuQueryDetail = new ToolStripMenuItem("詳細(&D)...", null, mnuQuery1_Click)),
				mnuView = new ToolStripMenuItem("表示(&V)", null,
					mnuViewDetail = new ToolStripMenuItem("詳細(&D)", Resources.VW_DTLS, mnuViewDetail1_Click),
					mnuViewLargeIcon = new ToolStripMenuItem("アイコン(&I)", Resources.VW_LRGIC, mnuViewIcon_Click),
					mnuViewTile = new ToolStripMenuItem("並べて表示(&T)"),
					toolStripMenuItem4 = new ToolStripSeparator(),
					mnuViewResult = new ToolStripMenuItem("検索結果(&R)"),
					mnuViewContent = new ToolStripMenuItem("内容(&C)"),
					mnuViewProperty = new ToolStripMenuItem("プロパティ(&P)...", Resources.PROP, mnuProperty1_Click)),
				mnuTool = new ToolStripMenuItem("ツール(&T)", null,
					mnuToolOption = new ToolStripMenuItem("オプション(&O)...", null, mnuOption1_Click)),
				mnuHelp = new ToolStripMenuItem("ヘルプ(&H)", null,
					mnuHelpOpen = new ToolStripMenuItem("内容目次(&C)", Resources.HELP, mnuHelpContent_Click),
					toolStripMenuItem3 = new ToolStripSeparator(),
					mnuAbout = new ToolStripMenuItem("TITSのバージョン情報(&A)", null, mnuAbout1_Click)),
			};
			menuStrip1 = new MenuStrip();
			menuStrip1.Items.AddRange(legacy);
			menuStrip1.Items.AddRange(new ToolStripItem[] {
				mnuFile1 = new ToolStripMenuItem("ファイル(&F)", null,
					mnuFileOpen1 = new ToolStripMenuItem("開く(&O)...", Resources.OPEN, mnuFileOpen_Click, Keys.Control | Keys.O),
					mnuExport = new ToolStripMenuItem("エクスポート・インポート(&E)...", Resources.Export, mnuExport_Click),
					mnuFileBakcup = new ToolStripMenuItem("バックアップ・リストア(&B)...", Resources.SAVE, mnuFileBakcup_Click),
					mnuPlaylist = new ToolStripMenuItem("プレイリスト(&P)", null,
						mnuOpenLastPlaylist = new ToolStripMenuItem("最後のプレイリストを開く(&O)", null, mnuOpenLastPlaylist_Click),
						mnuSavePlaylist = new ToolStripMenuItem("プレイリストの保存(&S)...", null, mnuSavePlaylist_Click)),
					toolStripMenuItem5 = new ToolStripSeparator(),
					mnuExit = new ToolStripMenuItem("終了(&X)", Resources.EXIT, mnuFileExit_Click)),
				mnuEdit1 = new ToolStripMenuItem("編集(&E)", null,
					mnuInsert2 = new ToolStripMenuItem("挿入(&I)", Resources.INSERT,
						mnuInsertFile = new ToolStripMenuItem("ファイル・ディレクトリ(&F)...", null, mnuEditInsert_Click, Keys.Control | Keys.I),
						mnuInsertURL = new ToolStripMenuItem("URL(&U)...", null, mnuInsertURL_Click)),
					mnuEditUpdate1 = new ToolStripMenuItem("更新(&U)...", Resources.UPDATE, mnuEditUpdate_Click),
					mnuEditDelete1 = new ToolStripMenuItem("項目の削除(&D)", Resources.DELETE, mnuEditDelete_Click),
					mnuEditDup = new ToolStripMenuItem("複製(&P)...", Resources.Dup, mnuEditDup_Click),
					mnuEditModifyPath = new ToolStripMenuItem("ディレクトリの変更(&M)...", null, mnuEditModifyPath_Click),
					toolStripMenuItem6 = new ToolStripSeparator(),
					mnuEditCopy1 = new ToolStripMenuItem("コピー(&C)", Resources.COPY, mnuEditCopy1_Click)),
				mnuView1 = new ToolStripMenuItem("表示(&V)", null,
					mnuViewIcon = new ToolStripMenuItem("アイコン(&I)", Resources.VW_LRGIC, mnuViewIcon_Click),
					mnuViewDetail1 = new ToolStripMenuItem("詳細(&D)", Resources.VW_DTLS, mnuViewDetail1_Click),
					toolStripMenuItem7 = new ToolStripSeparator(),
					mnuQuery1 = new ToolStripMenuItem("検索(&S)...", Resources.FIND, mnuQuery1_Click, Keys.Control | Keys.F),
					mnuProperty1 = new ToolStripMenuItem("プロパティ(&P)...", Resources.PROP, mnuProperty1_Click),
					mnuViewHistory = new ToolStripMenuItem("履歴(&H)...", null, mnuViewHistory_Click),
					mnuViewUpdate = new ToolStripMenuItem("表示更新(&R)", Resources.Refresh, mnuViewUpdate_Click, Keys.F5)),
				mnuTool1 = new ToolStripMenuItem("ツール(&T)", null,
					mnuSection1 = new ToolStripMenuItem("分類(&C)...", null, mnuSection1_Click),
					mnuSection2 = new ToolStripMenuItem("タグ(&T)...", null, mnuSection2_Click),
					toolStripMenuItem8 = new ToolStripSeparator(),
					mnuToolUpdate = new ToolStripMenuItem("一括更新・削除(&U)...", Resources.UpdateAll, mnuToolUpdate_Click),
					mnuDuplicateBatch = new ToolStripMenuItem("連続複製(&D)...", Resources.Duplicate, mnuDuplicateBatch_Click),
					mnuToolRegister = new ToolStripMenuItem("登録(&R)...", Resources.Add, mnuToolRegister_Click),
					mnuCheckPath = new ToolStripMenuItem("パスのチェック(&P)", null,
						mnuCheckExist = new ToolStripMenuItem("存在チェック(&E)", null, mnuCheckExist_Click),
						mnuCheckNotReistered = new ToolStripMenuItem("未登録ファイルを探す(&N)...", null, mnuCheckNotRegistered_Click)),
					mnuGetDirInfo = new ToolStripMenuItem("(サブ)ディレクトリ一覧の取得(&G)...", null, mnuGetDirInfo_Click),
					mnuToolCopy = new ToolStripMenuItem("コピー(&Y)...", Resources.COPY, mnuToolCopy_Click),
					toolStripMenuItem14 = new ToolStripSeparator(),
					mnuToolRenameAll = new ToolStripMenuItem("RenameAll起動", null, mnuToolRenameAll_Click),
					mnuToolGVVC = new ToolStripMenuItem("GVVC起動", null, mnuToolGVVC_Click),
					mnuToolAccess2007 = new ToolStripMenuItem("データベース(Access2007)起動", null, mnuToolAccess2007_Click),
					mnuWeb = new ToolStripMenuItem("Web(&W)", null,
						mnuWebStartPause = new ToolStripMenuItem("リスナスタート", Resources.ListenerStart, mnuWebStartPause_Click),
						mnuWebPreferrence = new ToolStripMenuItem("リスナ設定(&P)...", null, mnuWebPreferrence_Click)),
					mnuQuickLaunch = new ToolStripMenuItem("クィック起動(&Q)...", null, mnuQuickLaunch_Click),
					mnuOption1 = new ToolStripMenuItem("オプション(&O)...", null, mnuOption1_Click)),
				mnuHelp1 = new ToolStripMenuItem("ヘルプ(&H)", null,
					mnuHelpContent = new ToolStripMenuItem("内容目次(&C)", Resources.HELP, mnuHelpContent_Click, Keys.F1),
					mnuHelpDB = new ToolStripMenuItem("制御DB・データベース情報(&D)", null, mnuHelpDB_Click),
					toolStripMenuItem9 = new ToolStripSeparator(),
					mnuAbout1 = new ToolStripMenuItem("TITSのバージョン情報(&A)", null, mnuAbout1_Click)),
			});
			mnuFile1.DropDownOpening += mnuFile1_DropDownOpening;
			mnuEdit1.DropDownOpening += mnuEdit1_DropDownOpening;
			mnuView1.DropDownOpening += mnuView1_DropDownOpening;
			mnuTool1.DropDownOpening += mnuTool1_DropDownOpening;

			toolStrip1 = new ToolStrip();
			toolStrip1.Items.AddRange(new ToolStripItem[] {
				btnInsert = new ToolStripButton("挿入", Resources.INSERT, mnuEditInsert_Click),
				btnUpdate = new ToolStripButton("更新", Resources.UPDATE, mnuEditUpdate_Click),
				btnDelete = new ToolStripButton("削除", Resources.DELETE, mnuEditDelete_Click),
				btnQuery = new ToolStripButton("検索", Resources.FIND, mnuQuery1_Click),
				btnInsert1 = new ToolStripButton("挿入", Resources.INSERT, mnuEditInsert_Click),
				btnUpdate1 = new ToolStripButton("更新", Resources.UPDATE, mnuEditUpdate_Click),
				btnDelete1 = new ToolStripButton("削除", Resources.DELETE, mnuEditDelete_Click),
				btnDup = new ToolStripButton("複製", Resources.Dup, mnuEditDup_Click),
				toolStripSeparator1 = new ToolStripSeparator(),
				btnRun = new ToolStripButton("開く", Resources.Run, mnuListViewOpen_Click),
				btnRunWith = new ToolStripButton("実行ファイルを指定して実行", Resources.RunWith, mnuListViewRunWith_Click),
				btnRunWith2 = new ToolStripButton("コマンドを指定して実行", Resources.RunWith2, mnuListViewExec_Click),
				btnEdit = new ToolStripButton("編集", Resources.Edit, mnuListViewEdit_Click),
				toolStripSeparator4 = new ToolStripSeparator(),
				btnOpenPlace = new ToolStripButton("格納場所を開く", Resources.Place, mnuOpenPlace_Click),
				btnQuery1 = new ToolStripButton("検索", Resources.FIND, mnuQuery1_Click),
				toolStripSeparator2 = new ToolStripSeparator(),
				btnRefresh = new ToolStripButton("表示更新", Resources.Refresh, mnuViewUpdate_Click),
				btnViewIcon = new ToolStripButton("アイコン", Resources.VW_LRGIC, mnuViewIcon_Click),
				btnViewDetail = new ToolStripButton("詳細", Resources.VW_DTLS, mnuViewDetail1_Click),
				btnBackTreeNode = new ToolStripButton("前のノードに戻る", Resources.Back, btnBackTreeNode_Click),
				btnCollapse = new ToolStripButton("ツリーを閉じる", Resources.Collapse, btnCollapse_Click),
				toolStripSeparator3 = new ToolStripSeparator(),
				btnAddBatch = new ToolStripButton("登録", Resources.Add, mnuToolRegister_Click),
				btnUpdateBatch = new ToolStripButton("一括更新・削除", Resources.UpdateAll, mnuToolUpdate_Click),
				btnDuplicate = new ToolStripButton("連続複製", Resources.Duplicate, mnuDuplicateBatch_Click),
				btnWeb = new ToolStripButton("リスナスタート", Resources.ListenerStart, mnuWebStartPause_Click),
				toolStripSeparator5 = new ToolStripSeparator(),
			});
			foreach (ToolStripItem item in toolStrip1.Items)
			{
				item.DisplayStyle = ToolStripItemDisplayStyle.Image;
				item.Enabled = item == btnViewDetail;
			}
			foreach (ToolStripItem item in new ToolStripItem[] { mnuFile, mnuEdit, mnuQuery, mnuView, mnuTool, mnuHelp, btnInsert, btnUpdate, btnDelete, btnQuery })
			{
				item.Visible = false;
			}
			mnuWebStartPause.Enabled = false;
			toolStrip1.ContextMenuStrip = contextMenuStrip4 = new ContextMenuStrip(components);
			contextMenuStrip4.Items.Add(mnuToolBarQuickLaunch = new ToolStripMenuItem("クィック起動(&Q)...", null, mnuQuickLaunch_Click));

			imageList1 = new ImageList(components) { ColorDepth = ColorDepth.Depth32Bit };
			imageList1.Images.AddRange(new Image[] { Resources.node_c, Resources.node_o, Resources.node_a, Resources.node_c1, Resources.node_c2, Resources.node_c3, Resources.node_c4, Resources.heart, Resources.sunglass });
			imageList2 = new ImageList(components) { ColorDepth = ColorDepth.Depth32Bit };
			imageList3 = new ImageList(components) { ColorDepth = ColorDepth.Depth32Bit };
			imageList3.Images.Add("Authors", Resources.Authors);
			imageList3.Images.Add("FOLDER", Resources.FOLDER);
			imageList3.Images.Add("FD", Resources.FD);
			imageList3.Images.Add("URL", Resources.URL);
			foreach (string key in new[] { "jpeg", "bmp", "mpeg", "mp3", "exe", "Default" })
			{
				imageList3.Images.Add(key, (Image)Resources.ResourceManager.GetObject(key));
			}

			mnuTreeNode = new ContextMenuStrip(components);
			mnuTreeNode.Items.AddRange(new ToolStripItem[] {
				mnuTreeView_Rename = new ToolStripMenuItem("名前の変更(&R)", null, mnuTreeView_Rename_Click, Keys.F2),
				mnuTreeView_Move = new ToolStripMenuItem("ノードの移動(&M)...", null, mnuTreeView_Move_Click),
				mnuChangeNodeIcon = new ToolStripMenuItem("アイコンの変更(&I)...", null, mnuChangeNodeIcon_Click),
				mnuRecoverIcon = new ToolStripMenuItem("アイコンを元に戻す(&O)", null, mnuRecoverIcon_Click),
				mnuTreeNodePosition = new ToolStripMenuItem("ノードの位置(&P)...", null, mnuTreeNodePosition_Click),
				toolStripMenuItem15 = new ToolStripSeparator(),
				mnuTreeNodeNew = new ToolStripMenuItem("新規ノードの作成(&N)...", null, mnuTreeNodeNew_Click),
				mnuDeleteNode = new ToolStripMenuItem("このノードの登録を解除する(&D)", null, mnuDeleteNode_Click),
			});
			mnuTreeNode.Opening += mnuTreeNode_Opening;
			treeView1 = new TreeView { Dock = DockStyle.Fill, ImageList = imageList1, LabelEdit = true, HideSelection = false, ContextMenuStrip = mnuTreeNode };
			treeView1.AfterSelect += treeView1_AfterSelect;
			treeView1.BeforeLabelEdit += treeView1_BeforeLabelEdit;
			treeView1.AfterLabelEdit += treeView1_AfterLabelEdit;

			contextMenuStrip2 = new ContextMenuStrip(components);
			contextMenuStrip2.Items.AddRange(new ToolStripItem[] {
				mnuListViewOpen = new ToolStripMenuItem("開く(&O)", Resources.Run, mnuListViewOpen_Click),
				mnuListViewEdit = new ToolStripMenuItem("編集(&E)...", Resources.Edit, mnuListViewEdit_Click),
				mnuListViewRunWith = new ToolStripMenuItem("実行ファイルを指定して実行(&W)...", Resources.RunWith, mnuListViewRunWith_Click),
				mnuListViewExec = new ToolStripMenuItem("コマンドを指定して実行(&X)...", Resources.RunWith2, mnuListViewExec_Click),
				mnuOpenWithHidemaru = new ToolStripMenuItem("秀丸で開く(&H)", null, mnuOpenWithHidemaru_Click),
				mnuOpenAsPlaylist = new ToolStripMenuItem("プレイリストとして開く(&L)", null, mnuOpenAsPlaylist_Click),
				toolStripMenuItem11 = new ToolStripSeparator(),
				mnuListViewUpdate = new ToolStripMenuItem("更新(&U)...", Resources.UPDATE, mnuEditUpdate_Click),
				mnuListViewDelete = new ToolStripMenuItem("削除(&D)", Resources.DELETE, mnuEditDelete_Click),
				mnuDuplicate = new ToolStripMenuItem("複製(&P)...", Resources.Dup, mnuEditDup_Click),
				mnuListViewCopy = new ToolStripMenuItem("コピー(&C)", Resources.COPY, mnuEditCopy1_Click),
				toolStripMenuItem10 = new ToolStripSeparator(),
				mnuListViewIcon = new ToolStripMenuItem("アイコン(&I)", Resources.VW_LRGIC, mnuViewIcon_Click),
				mnuListViewDetail = new ToolStripMenuItem("詳細(&T)", Resources.VW_DTLS, mnuViewDetail1_Click),
				toolStripMenuItem13 = new ToolStripSeparator(),
				mnuOpenPlace = new ToolStripMenuItem("格納場所を開く(&F)", Resources.Place, mnuOpenPlace_Click),
				mnuInformation = new ToolStripMenuItem("情報(&N)...", Resources.Info, mnuInformation_Click),
				mnuListViewProperty = new ToolStripMenuItem("プロパティ(&R)...", Resources.PROP, mnuListViewProperty_Click),
			});
			contextMenuStrip2.Opening += contextMenuStrip2_Opening;
			listView1 = new ListView { Dock = DockStyle.Fill, View = View.Details, FullRowSelect = true, HideSelection = false, AllowDrop = true,
				LargeImageList = imageList2, SmallImageList = imageList3, ContextMenuStrip = contextMenuStrip2 };
			listView1.Columns.AddRange(new ColumnHeader[] {
				n = new ColumnHeader { Text = "主キー", Width = 56 },
				cTitle = new ColumnHeader { Text = "タイトル", Width = 200 },
				cPath = new ColumnHeader { Text = "パス", Width = 200 },
				cImage = new ColumnHeader { Text = "サムネイル" },
				columnHeader2 = new ColumnHeader { Text = "グループ" },
				columnHeader3 = new ColumnHeader { Text = "分類" },
				columnHeader4 = new ColumnHeader { Text = "情報" },
				columnHeader5 = new ColumnHeader { Text = "区分", Width = 40 },
				columnHeader1 = new ColumnHeader { Text = "タグ", Width = 40 },
				columnHeader6 = new ColumnHeader { Text = "タイムスタンプ" },
			});
			listView1.SelectedIndexChanged += listView1_SelectedIndexChanged;
			listView1.DoubleClick += listView1_DoubleClick;
			listView1.MouseClick += listView1_MouseClick;
			listView1.MouseDown += listView1_MouseDown;
			listView1.DragEnter += listView1_DragEnter;
			listView1.DragOver += listView1_DragOver;
			listView1.DragDrop += listView1_DragDrop;

			contextMenuStrip3 = new ContextMenuStrip(components);
			contextMenuStrip3.Items.AddRange(new ToolStripItem[] {
				mnuGridOpen = new ToolStripMenuItem("開く(&O)", Resources.Run, mnuGridOpen_Click),
				mnuGridEdit = new ToolStripMenuItem("編集(&E)", Resources.Edit, mnuGridEdit_Click),
				mnuGridRunWith = new ToolStripMenuItem("実行ファイルを指定して実行(&W)...", Resources.RunWith, mnuGridRunWith_Click),
				mnuGridOpenPlace = new ToolStripMenuItem("格納場所を開く(&F)", Resources.Place, mnuGridOpenPlace_Click),
				toolStripMenuItem12 = new ToolStripSeparator(),
				mnuDataGridCopy = new ToolStripMenuItem("コピー(&C)", Resources.COPY, mnuDataGridCopy_Click),
				mnuDataGridSave = new ToolStripMenuItem("保存(&S)...", Resources.SAVE, mnuDataGridSave_Click),
				mnuSyncNode = new ToolStripMenuItem("ツリーとの同期(&T)", null, mnuSyncNode_Click),
			});
			contextMenuStrip3.Opening += contextMenuStrip3_Opening;
			dataGridView1 = new DataGridView { Dock = DockStyle.Fill, ReadOnly = true, AllowUserToDeleteRows = false,
				SelectionMode = DataGridViewSelectionMode.FullRowSelect, ContextMenuStrip = contextMenuStrip3 };
			dataGridView1.DoubleClick += dataGridView1_DoubleClick;

			tabControl1 = new TabControl { Dock = DockStyle.Fill };
			tabControl1.TabPages.Add(tabPage1 = new TabPage("一覧"));
			tabControl1.TabPages.Add(tabPage2 = new TabPage("検索結果"));
			tabPage1.Controls.Add(listView1);
			tabPage2.Controls.Add(dataGridView1);
			tabControl1.SelectedIndexChanged += tabControl1_SelectedIndexChanged;
			splitContainer1 = new SplitContainer { Dock = DockStyle.Fill };
			splitContainer1.Panel1.Controls.Add(treeView1);
			splitContainer1.Panel2.Controls.Add(tabControl1);

			contextMenuStrip1 = new ContextMenuStrip(components);
			contextMenuStrip1.Items.AddRange(new ToolStripItem[] {
				mnuStatusBarInfo = new ToolStripMenuItem("情報(&N)...", Resources.Info, mnuStatusBarInfo_Click),
				mnuStatusBarClear = new ToolStripMenuItem("消去(&C)", null, mnuStatusBarClear_Click),
			});
			contextMenuStrip1.Opening += contextMenuStrip1_Opening;
			statusStrip1 = new StatusStrip { ContextMenuStrip = contextMenuStrip1 };
			statusStrip1.Items.AddRange(new ToolStripItem[] {
				statusLabel1 = new ToolStripStatusLabel(),
				statusLabel2 = new ToolStripStatusLabel { Spring = true, TextAlign = ContentAlignment.MiddleLeft, ImageAlign = ContentAlignment.MiddleLeft },
			});
			statusLabel2.Click += statusLabel2_Click;

			openFileDialog1 = new OpenFileDialog { Filter = "データベース (*.mdb)|*.mdb|すべてのファイル (*.*)|*.*" };
			saveFileDialog1 = new SaveFileDialog { Filter = "すべてのファイル (*.*)|*.*" };
			helpProvider1 = new HelpProvider { HelpNamespace = Resources.HelpChm };
			process1 = new Process();
			TitsHttp = new Process { EnableRaisingEvents = true, SynchronizingObject = this };
			TitsHttp.Exited += TitsHttp_Exited;

			Controls.Add(splitContainer1);
			Controls.Add(toolStrip1);
			Controls.Add(menuStrip1);
			Controls.Add(statusStrip1);
			MainMenuStrip = menuStrip1;
			Icon = Resources.Tits;
			Text = "TITS";
			Load += MainForm_Load;
			FormClosing += MainForm_FormClosing;
			Resize += MainForm_Resize;
		}
	}
}
