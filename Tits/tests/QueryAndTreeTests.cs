/*
 * These tests drive the main window through its menus, buttons and event handlers, then check the
 * grid, list, tree, status bar, clipboard, launch settings and database. Each test seeds the
 * database with `StartWith` (usually via `StartWithItems`), which also starts the form. A callback
 * passed to `Run` fills in and confirms the dialog that the click opens. `Restart` closes and
 * reopens the form while leaving the files on disk, so a test can check what the program kept.
 * `Count` reads the rows behind each change straight from the database.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using Tits;
using Xunit;
using static UiDriver;

/// <summary>The query grid, the list's copy/properties/status bar, and the tree's jobs.</summary>
public class QueryAndTreeTests : TitsFixture
{
    /// <summary>
    /// Looked up by name on the current `form` each time, so it still finds the grid after
    /// `Restart` has built a new form.
    /// </summary>
    DataGridView Grid { get { return F<DataGridView>("dataGridView1"); } }
    // Insert stamps each item with the day it is registered.
    static readonly string Today = DateTime.Today.ToString("yyyyMMdd");
    /// <summary>
    /// The open commands are checked only through this `StartInfo`: its `FileName`, `Arguments`,
    /// `WorkingDirectory` and `Verb` after each click.
    /// </summary>
    ProcessStartInfo StartInfo { get { return F<Process>("process1").StartInfo; } }

    /// <summary>
    /// Three items in two categories, with the group "Docs" under both "Text" and "Pictures". Tests
    /// use this to check that a change touches only one category. Item 2 points at a folder and has
    /// a Japanese caption, which the Shift_JIS save must carry.
    /// </summary>
    void StartWithItems()
    {
        StartWith(new object[] { 1, "Readme", Path.Combine(dir, "readme.txt"), "Docs", "Text" },
            new object[] { 2, "写真", Path.Combine(dir, "pics"), "Album", "Pictures" },
            new object[] { 3, "Other", Path.Combine(dir, "other.txt"), "Docs", "Pictures" });
    }

    /// <summary>
    /// The criteria is a condition such as "n=2", optionally followed by ORDER BY. It is typed into
    /// the query dialog and confirmed with the fixture's `OK`, whose control is named "okCancel".
    /// </summary>
    void Query(string criteria)
    {
        Run(() => F<ToolStripButton>("btnQuery1").PerformClick(), f =>
        {
            Get<ComboBox>(f, "cmbCriteria").Text = criteria;
            OK(f);
        });
    }

    /// <summary>
    /// Clearing first leaves only this row selected. Selected is set after `CurrentCell`, so the
    /// row ends up selected whatever moving the current cell did to the selection.
    /// </summary>
    void SelectRow(int row)
    {
        Grid.ClearSelection();
        Grid.CurrentCell = Grid.Rows[row].Cells[1];
        Grid.Rows[row].Selected = true;
    }

    /// <summary>
    /// Returns the category node when no author is given, and null when either level is missing.
    /// For example, `Node("Pictures", "Docs")` finds the Docs under Pictures, not the one under
    /// Text.
    /// </summary>
    TreeNode Node(string category, string author = null)
    {
        TreeNode cat = Tree.Nodes.Cast<TreeNode>().FirstOrDefault(n => n.Text == category);
        return author == null || cat == null ? cat : cat.Nodes.Cast<TreeNode>().FirstOrDefault(n => n.Text == author);
    }

    /// <summary>
    /// Same as the fixture's `OK`, but for the dialogs whose `OKCancel` control is named
    /// "okCancel1": run-with, move, icon and position.
    /// </summary>
    static void OK1(Form dialog)
    {
        Call(Get<OKCancel>(dialog, "okCancel1"), "btnOK_Click", null, EventArgs.Empty);
    }

    /// <summary>
    /// Fresh settings and a null `Document.titles` keep the next start from reusing the old
    /// objects, while the ini file, node marks and query history stay on disk.
    /// </summary>
    void Restart()
    {
        Close();
        NewSettings();
        Document.titles = null;
        Start();
    }

    [Fact]
    public void AQueryFillsTheGridAndTheLastQueriesAreOfferedAtTheNextStart()
    {
        StartWithItems();
        Query("category='Pictures'");
        Query("caption LIKE 'Read%'");
        // Tab 1 holds the grid; only "Read%" matches, so the second query replaced the first one's
        // results.
        Assert.Equal(1, F<TabControl>("tabControl1").SelectedIndex);
        Assert.Equal("Readme", Grid.Rows[0].Cells[1].Value);
        // The placeholder row a grid can show for adding rows is excluded from the count.
        Assert.Equal(1, Grid.Rows.Cast<DataGridViewRow>().Count(r => !r.IsNewRow));
        Assert.True(F<ToolStripButton>("btnOpenPlace").Enabled);

        Restart();
        string[] offered = null;
        // The query menu item opens the same dialog; its criteria list holds the queries kept from
        // before the restart.
        Run(() => F<ToolStripMenuItem>("mnuQuery1").PerformClick(), f =>
        {
            offered = Get<ComboBox>(f, "cmbCriteria").Items.Cast<string>().ToArray();
            // Cancel closes the dialog without running a query, so only the offered list is read.
            f.DialogResult = DialogResult.Cancel;
        });
        // The most recent query comes first.
        Assert.Equal(new[] { "caption LIKE 'Read%'", "category='Pictures'" }, offered);
    }

    [Fact]
    public void ABadQueryIsReportedAndLeavesTheItemButtonsOff()
    {
        StartWithItems();
        // The unknown column makes the query fail. The failure should raise exactly one message
        // and leave the item buttons disabled.
        Query("nosuchcolumn=1");
        Assert.Single(Messages);
        Assert.False(F<ToolStripButton>("btnRun").Enabled);
        Assert.False(F<ToolStripButton>("btnDelete1").Enabled);
    }

    [Fact]
    public void SyncingFromAGridRowSelectsItsGroupAndShowsTheList()
    {
        StartWithItems();
        Query("1=1 ORDER BY n");
        // With ORDER BY n, row 2 is item 3 ("Other"), filed under Pictures/Docs.
        SelectRow(2);
        F<ToolStripMenuItem>("mnuSyncNode").PerformClick();
        Assert.Same(Node("Pictures", "Docs"), Tree.SelectedNode);
        Assert.Equal(0, F<TabControl>("tabControl1").SelectedIndex);
        Assert.Equal("Other", List.Items[0].SubItems[1].Text);

        Grid.ClearSelection();
        Grid.Rows[Grid.Rows.Count - 1].Selected = true;   // the new-row placeholder under the last row holds no item
        // Syncing from the placeholder should do nothing: no message, and the previous tree
        // selection stays.
        Run(() => F<ToolStripMenuItem>("mnuSyncNode").PerformClick());
        Assert.Empty(Messages);
        Assert.Same(Node("Pictures", "Docs"), Tree.SelectedNode);
    }

    [Fact]
    public void GridCellsAreCopiedFromTheGridMenuAndTheEditMenu()
    {
        StartWithItems();
        Query("n=2");
        SelectRow(0);
        F<ToolStripMenuItem>("mnuDataGridCopy").PerformClick();
        // Trailing line breaks are trimmed so the ten cells of item 2 split cleanly on tabs.
        string[] cells = Clipboard.GetText().TrimEnd('\r', '\n').Split('\t');
        Assert.Equal(10, cells.Length);   // one row: ten cells on one line
        Assert.Contains("写真", cells);
        Assert.Contains(Path.Combine(dir, "pics"), cells);

        // Clearing first means the text read next can only come from the Edit menu's copy.
        Clipboard.Clear();
        F<ToolStripMenuItem>("mnuEditCopy1").PerformClick();
        string[] line = Clipboard.GetText().TrimEnd('\n').Split('\t');
        Assert.Equal(10, line.Length);
        Assert.Contains("Album", line);
    }

    [Fact]
    public void TheGridIsSavedAsShiftJisLinesOfTenColumns()
    {
        StartWithItems();
        Query("1=1 ORDER BY n");
        string file = Path.Combine(dir, "grid.txt");
        // `ChooseFile` answers the save dialog with this path; a completion message follows.
        Run(() => F<ToolStripMenuItem>("mnuDataGridSave").PerformClick(), ChooseFile(file));
        Assert.Equal("ファイル保存が完了しました。", Messages.Last());
        // Shift_JIS is needed to read the Japanese caption back intact.
        string[] lines = File.ReadAllLines(file, Encoding.GetEncoding("Shift_JIS"));
        Assert.Equal(3, lines.Length);
        // Lines follow ORDER BY n, so index 1 is item 2. The columns are n, caption, path,
        // thumbnail, author, category, info, two zeros and the timestamp, each followed by a tab,
        // including the last.
        Assert.Equal("2\t写真\t" + Path.Combine(dir, "pics") + "\t\tAlbum\tPictures\t\t0\t0\t" + Today + "\t", lines[1]);
    }

    [Fact]
    public void OpenEditRunWithAndOpenPlaceFromTheGridReachTheRowsPath()
    {
        StartWithItems();
        string doc = Path.Combine(dir, "readme.txt");
        // The document is created so the path taken from the row exists on disk.
        File.WriteAllText(doc, "x");
        Query("n=1");
        SelectRow(0);

        // A plain file opened from the grid goes to the shell (there is no list record to read).
        Run(() => F<ToolStripMenuItem>("mnuGridOpen").PerformClick());
        // The working directory is the file's own folder.
        Assert.Equal(doc, StartInfo.FileName);
        Assert.Equal("", StartInfo.Arguments);
        Assert.Equal(dir, StartInfo.WorkingDirectory);

        Run(() => F<ToolStripMenuItem>("mnuGridEdit").PerformClick());
        Assert.Equal("edit", StartInfo.Verb);
        Assert.Equal(doc, StartInfo.FileName);

        // viewer.exe is never created; only the `StartInfo` it leaves behind is checked.
        string viewer = Path.Combine(dir, "bin", "viewer.exe");
        Run(() => F<ToolStripMenuItem>("mnuGridRunWith").PerformClick(), f =>
        {
            Get<ComboBox>(f, "cmbPath").Text = viewer;
            OK1(f);
        });
        // The chosen program becomes `FileName`, the row's path becomes `Arguments`, and the
        // working directory becomes the program's folder. `Verb` is back to empty after the
        // earlier "edit".
        Assert.Equal(viewer, StartInfo.FileName);
        Assert.Equal(doc, StartInfo.Arguments);
        Assert.Equal(Path.Combine(dir, "bin"), StartInfo.WorkingDirectory);
        Assert.Equal("", StartInfo.Verb);

        // Open place launches the folder that holds the row's file.
        Run(() => F<ToolStripMenuItem>("mnuGridOpenPlace").PerformClick());
        Assert.Equal(dir, StartInfo.FileName);
        // The toolbar's button, which the query enables, does the same (the list has no selection).
        StartInfo.FileName = "";
        Run(() => F<ToolStripButton>("btnOpenPlace").PerformClick());
        Assert.Equal(dir, StartInfo.FileName);
    }

    [Fact]
    public void AListRowIsCopiedAsOneTabSeparatedLine()
    {
        StartWithItems();
        Tree.SelectedNode = Node("Pictures", "Album");
        List.Items[0].Selected = true;
        F<ToolStripMenuItem>("mnuListViewCopy").PerformClick();
        // The same ten values as a saved grid line, but with no tab after the timestamp.
        Assert.Equal("2\t写真\t" + Path.Combine(dir, "pics") + "\t\tAlbum\tPictures\t\t0\t0\t" + Today, Clipboard.GetText());
    }

    [Fact]
    public void ThePropertiesDialogListsTheSelectedItem()
    {
        StartWithItems();
        Tree.SelectedNode = Node("Text", "Docs");
        List.Items[0].Selected = true;
        List.Focus();
        string[] rows = null;
        Run(() => F<ToolStripMenuItem>("mnuListViewProperty").PerformClick(), f =>
        {
            // Each row is read as its label and value, joined by "=" for comparison.
            rows = Get<ListView>(f, "listView1").Items.Cast<ListViewItem>().Select(i => i.Text + "=" + i.SubItems[1].Text).ToArray();
            f.DialogResult = DialogResult.OK;
        });
        Assert.NotNull(rows);
        // The category and group labels come in the opposite order from the grid columns, and
        // empty thumbnail and info appear as empty values.
        Assert.Equal(new[] { "主キー=1", "タイトル=Readme", "パス=" + Path.Combine(dir, "readme.txt"), "サムネイル=", "分類=Text",
            "グループ=Docs", "情報=", "オブジェクト区分=0", "タグ=0", "タイムスタンプ=" + Today }, rows);
    }

    [Fact]
    public void TheStatusBarShowsTheItemsInfoAndIsCleared()
    {
        StartWithItems();
        // Item 1 gets an info text so the status bar has something to show when it is selected.
        Document.titles.UpdateInfo(1, "メモ");
        Tree.SelectedNode = Node("Text", "Docs");
        List.Items[0].Selected = true;
        Assert.Equal("メモ", Status);
        F<ToolStripMenuItem>("mnuStatusBarInfo").PerformClick();
        FormInfomation info = F<FormInfomation>("infoWindow");
        // The finally block disposes the info window even when an assertion fails, so it does not
        // outlive the test.
        try
        {
            Assert.True(info.Visible);
            Assert.Equal("メモ", info.Content);
            // The title is the item's caption followed by a fixed suffix.
            Assert.Equal("Readmeの情報", info.Title);
        }
        finally
        {
            info.Dispose();
        }
        F<ToolStripMenuItem>("mnuStatusBarClear").PerformClick();
        // Clearing empties both status labels.
        Assert.Equal("", Status);
        Assert.Equal("", F<ToolStripStatusLabel>("statusLabel1").Text);
    }

    [Fact]
    public void RenamingACategoryOrAGroupWritesTheDatabase()
    {
        StartWithItems();
        Tree.SelectedNode = Node("Text");
        // The label-edit handler is called directly, with the new name in the event args.
        Call(form, "treeView1_AfterLabelEdit", Tree, new NodeLabelEditEventArgs(Tree.SelectedNode, "Notes"));
        Assert.Equal(1, Count("category='Notes' AND author='Docs'"));
        // No row keeps the old category name.
        Assert.Equal(0, Count("category='Text'"));

        // The group is renamed only under its own category.
        Tree.SelectedNode = Node("Pictures", "Docs");
        Call(form, "treeView1_AfterLabelEdit", Tree, new NodeLabelEditEventArgs(Tree.SelectedNode, "Papers"));
        Assert.Equal(1, Count("category='Pictures' AND author='Papers'"));
        Assert.Equal(1, Count("category='Notes' AND author='Docs'"));

        NodeLabelEditEventArgs empty = new NodeLabelEditEventArgs(Tree.SelectedNode, "");
        Tree.SelectedNode.BeginEdit();   // a refused name cancels the edit under way
        // An empty name is refused with one message and no database change.
        Run(() => Call(form, "treeView1_AfterLabelEdit", Tree, empty));
        Assert.Equal("変更中にエラーが見つかりました。", Messages.Single());
        Assert.Equal(1, Count("author='Papers'"));
    }

    [Fact]
    public void TheUncategorisedNodeListsItsItemsAndIsRenamedWithItsGroup()
    {
        StartWith(new object[] { 1, "Loose", "/x/loose", "Misc", "C" }, new object[] { 2, "Spare", "/x/spare", "Spare", "C" });
        // Every row's category is emptied, so the refreshed tree puts both groups under the "不明"
        // node.
        Document.titles.Execute("UPDATE titles SET category=''");   // as an import may leave it
        F<ToolStripButton>("btnRefresh").PerformClick();
        Tree.SelectedNode = Node("不明", "Misc");
        Assert.Equal("Loose", List.Items[0].SubItems[1].Text);
        // Selecting an item of the empty category should not raise a message.
        Run(() => List.Items[0].Selected = true);
        Assert.Empty(Messages);
        Tree.SelectedNode = Node("不明", "Spare");
        // Moving Spare out leaves Misc alone under the empty category.
        Run(() => F<ToolStripMenuItem>("mnuTreeView_Move").PerformClick(), f => { Get<ComboBox>(f, "cmbCategory").Text = "Text"; OK1(f); });
        Assert.Equal(1, Count("category='Text' AND author='Spare'"));
        Tree.SelectedNode = Node("不明", "Misc");

        Call(form, "treeView1_AfterLabelEdit", Tree, new NodeLabelEditEventArgs(Tree.SelectedNode, "Odds"));
        Tree.SelectedNode = Node("不明");
        // Renaming the empty-category node writes its new name to the rows renamed a moment
        // before, giving category Other with group Odds.
        Call(form, "treeView1_AfterLabelEdit", Tree, new NodeLabelEditEventArgs(Tree.SelectedNode, "Other"));
        Assert.Equal(1, Count("category='Other' AND author='Odds'"));
    }

    [Fact]
    public void AGroupMovesToAnotherCategory()
    {
        StartWithItems();
        Tree.SelectedNode = Node("Pictures", "Album");
        Run(() => F<ToolStripMenuItem>("mnuTreeView_Move").PerformClick(), f =>
        {
            Get<ComboBox>(f, "cmbCategory").Text = "Text";
            OK1(f);
        });
        Assert.Equal(1, Count("category='Text' AND author='Album'"));
        Assert.NotNull(Node("Text", "Album"));
        // The tree is rebuilt, so Album now exists under Text and no longer under Pictures.
        Assert.Null(Node("Pictures", "Album"));
    }

    [Fact]
    public void ANodesIconIsKeptAcrossRestartsUntilRecovered()
    {
        StartWithItems();
        Tree.SelectedNode = Node("Pictures", "Album");
        Run(() => F<ToolStripMenuItem>("mnuChangeNodeIcon").PerformClick(), f =>
        {
            // Icon 7 is picked from the dialog's list.
            Get<ListView>(f, "listView1").Items[7].Selected = true;
            OK1(f);
        });
        Assert.Equal(7, Tree.SelectedNode.ImageIndex);

        Restart();
        string marks = Path.Combine(Application.UserAppDataPath, "NodeMarks.txt");
        // The kept icon is written as "category/group", a tab, then the index. Only changed nodes
        // appear, and the others show icon 1.
        Assert.Equal(new[] { "Pictures/Album\t7" }, File.ReadAllLines(marks));
        Assert.Equal(7, Node("Pictures", "Album").ImageIndex);
        Assert.Equal(1, Node("Pictures", "Docs").ImageIndex);

        Tree.SelectedNode = Node("Pictures", "Album");
        F<ToolStripMenuItem>("mnuRecoverIcon").PerformClick();
        Assert.Equal(1, Tree.SelectedNode.ImageIndex);
        Restart();
        // After recovery and a restart, the marks file exists but is empty.
        Assert.Empty(File.ReadAllLines(marks));
        Assert.Equal(1, Node("Pictures", "Album").ImageIndex);
    }

    [Fact]
    public void NodePositionGoesToTheGroupPickedInTheCategory()
    {
        StartWithItems();
        Tree.SelectedNode = Node("Pictures");
        string[] offered = null;
        Run(() => F<ToolStripMenuItem>("mnuTreeNodePosition").PerformClick(), f =>
        {
            ListBox box = Get<ListBox>(f, "listBox1");
            offered = box.Items.Cast<string>().ToArray();
            box.SelectedItem = "Docs";
            OK1(f);
        });
        // The dialog offers the groups of the selected category, Album then Docs.
        Assert.Equal(new[] { "Album", "Docs" }, offered);
        Assert.Same(Node("Pictures", "Docs"), Tree.SelectedNode);
    }

    [Fact]
    public void DeletingAGroupOrACategoryUnregistersItsItemsAndLeavesTheTree()
    {
        StartWithItems();
        Tree.SelectedNode = Node("Pictures", "Docs");
        // `Answer` says Yes to the confirmation that the delete asks for.
        Run(() => F<ToolStripMenuItem>("mnuDeleteNode").PerformClick(), Answer(DialogResult.Yes));
        Assert.Equal("ノードの削除に成功しました。", Messages.Last());
        Assert.Equal(0, Count("category='Pictures' AND author='Docs'"));
        Assert.Null(Node("Pictures", "Docs"));
        // Only the rows of that category and group pair go; Album under Pictures stays.
        Assert.NotNull(Node("Pictures", "Album"));

        Tree.SelectedNode = Node("Pictures");
        Run(() => F<ToolStripMenuItem>("mnuDeleteNode").PerformClick(), Answer(DialogResult.Yes));
        Assert.Equal(0, Count("category='Pictures'"));
        Assert.Null(Node("Pictures"));
        // Deleting the whole category moves the selection to the remaining Text/Docs, and only
        // item 1 is left.
        Assert.Same(Node("Text", "Docs"), Tree.SelectedNode);
        Assert.Equal(1, Count("1=1"));
    }

    [Fact]
    public void BackCollapseAndViewUpdateWorkOnTheTree()
    {
        StartWithItems();
        Tree.SelectedNode = Node("Text", "Docs");
        Query("n=2");
        SelectRow(0);
        F<ToolStripMenuItem>("mnuSyncNode").PerformClick();
        // Item 2 belongs to Pictures/Album, so syncing moves the selection there; Back returns to
        // the previous node.
        Assert.Same(Node("Pictures", "Album"), Tree.SelectedNode);
        F<ToolStripButton>("btnBackTreeNode").PerformClick();
        Assert.Same(Node("Text", "Docs"), Tree.SelectedNode);

        // Rows inserted straight into the table appear only after refresh.
        Document.titles.Insert(new TitleClass.TitleRecord { n = 9, caption = "New", path = "/x/new", author = "Docs", category = "Text" });
        Document.titles.Insert(new TitleClass.TitleRecord { n = 10, caption = "Tune", path = "/x/t.mp3", author = "Band", category = "Music" });
        F<ToolStripButton>("btnRefresh").PerformClick();
        Assert.NotNull(Node("Music", "Band"));
        Assert.Equal("Docs", Tree.SelectedNode.Text);
        // The refresh keeps Docs selected and relists it with the new item after Readme.
        Assert.Equal(new[] { "Readme", "New" }, List.Items.Cast<ListViewItem>().Select(i => i.SubItems[1].Text).ToArray());

        Tree.ExpandAll();
        F<ToolStripButton>("btnCollapse").PerformClick();
        // Only top-level nodes are checked; none may stay expanded after collapse.
        Assert.DoesNotContain(Tree.Nodes.Cast<TreeNode>(), n => n.IsExpanded);
    }
}
