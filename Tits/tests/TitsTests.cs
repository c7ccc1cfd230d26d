/*
 * Drives the main Tits window end to end against a real database file. Each test prepares the
 * database and the settings, starts the window through the fixture and then acts on its menus,
 * dialogs, tree and list. Each test then checks the rows in the database, the window state and the
 * messages the window showed. The fixture's Start, Run and Answer calls set up any dialog or
 * message-box handling before the action that raises it.
 */
using System;
using System.IO;
using System.Windows.Forms;
using Tits;
using Xunit;
using static UiDriver;

public class TitsTests : TitsFixture
{
    [Fact]
    public void FirstStartCopiesTheTemplateAndWritesTitsIni()
    {
        // Without the settings file the start behaves as a first start and falls back to the
        // database template.
        File.Delete(ini);
        // Declining the prompt means nothing is copied from an earlier install, so the template
        // copy is all the test sees.
        Start(Answer(DialogResult.No));   // no earlier version to copy from
        Assert.Contains("データベースファイルが見つかりません", Messages[0]);
        Assert.True(File.Exists(Db));
        // The written path must lie under the per-user application data folder, so a later start
        // finds the same database.
        Assert.StartsWith("DBPath=" + Application.UserAppDataPath, File.ReadAllText(ini));
        // Until a connection is made, the tree stays disabled and the status label invites a
        // click.
        Assert.False(Tree.Enabled);
        Assert.Equal("ここをクリックしてデータベースに接続してください。", Status);
    }

    [Fact]
    public void OpenDialogConnectsAndAutoConnectWorksAtTheNextStart()
    {
        // The database has to exist at Db beforehand, because the open dialog offers that path and
        // connecting needs a real file.
        File.Copy("TITS2.mdb", Db);
        Start();
        // Nothing is connected before the status label is clicked.
        Assert.Null(Document.titles);
        Run(() => F<ToolStripStatusLabel>("statusLabel2").PerformClick(), f =>
        {
            // The dialog comes up already holding the configured path.
            Assert.Equal(Db, ((DialogOpen)f).DbPath);
            Get<CheckBox>(f, "chkAutoConnect").Checked = true;
            OK(f);
        });
        Assert.Contains("コンテンツが登録されていません", Messages[0]);
        // A live command object shows that the click really opened the connection, beyond merely
        // setting a path.
        Assert.NotNull(Document.titles.CommandObject);
        Assert.True(Tree.Enabled);
        Assert.Equal(Db + "に接続しました。", Status);
        Close();

        NewSettings();   // the next start reads the saved settings
        Assert.True(Document.settings.AutoConnect);
        // Dropping the connection makes the assertions below prove that the next start connected
        // by itself.
        Document.titles = null;
        Start();
        // Exactly one message means the start connected without asking through the open dialog.
        Assert.Contains("コンテンツが登録されていません", Assert.Single(Messages));
        Assert.Equal(Db, Document.titles.DbPath);
        Assert.Equal(Db + "に接続しました。", Status);
    }

    [Fact]
    public void AnAutoConnectThatCannotOpenTheDatabaseStillReadiesTheWindow()
    {
        // SQLite opens no path over 512 bytes: a database in deep folders that the connection cannot open.
        string deep = Path.Combine(dir, new string('d', 200), new string('e', 200), new string('f', 150));
        // The folder really exists, so only the path length can make the open fail.
        Directory.CreateDirectory(deep);
        Document.settings.DBPath = Path.Combine(deep, "TITS2.mdb");
        File.Copy("TITS2.mdb", Document.settings.DBPath);
        Document.settings.AutoConnect = true;
        // Deleting the settings file shows that the start writes it again even when the connection
        // fails.
        File.Delete(ini);
        Start();
        Assert.Equal("データベースに接続できません。", Assert.Single(Messages));
        Assert.True(File.Exists(ini));
        // The tool menu still works after a failed connection, and the copy utility opens as a
        // window that stays visible.
        Run(() => F<ToolStripMenuItem>("mnuToolCopy").PerformClick());
        Assert.True(F<Form>("frmCopyUty").Visible);
        // The window outlives Run, so the test disposes it itself.
        F<Form>("frmCopyUty").Dispose();
    }

    [Fact]
    public void TreeShowsCategoriesAndGroupsAndTheListAGroupsItemsInDetailsAndIcons()
    {
        // Each row gives n, caption, path, group and category in that order. The tree groups rows
        // by category and then by group.
        StartWith(new object[] { 5, "Song", "/m/a.mp3", "Band", "Music" }, new object[] { 6, "Song2", "/m/b.mp3", "Band", "Music" },
            new object[] { 7, "Doc", "/d/a.txt", "Me", "Text" });
        Assert.Equal(new[] { "Music", "Text" }, new[] { Tree.Nodes[0].Text, Tree.Nodes[1].Text });
        Assert.Equal("Band", Tree.Nodes[0].Nodes[0].Text);

        // A category node lists its groups, with the group name in the second column.
        Tree.SelectedNode = Tree.Nodes[0];
        Assert.Equal("Band", List.Items[0].SubItems[1].Text);
        // A group node lists its items, here the two Band rows.
        Tree.SelectedNode = Tree.Nodes[0].Nodes[0];
        Assert.Equal(2, List.Items.Count);
        ListViewItem item = List.Items[1];
        // The details view shows nine columns. The test writes only some fields, so the others
        // show empty or 0.
        Assert.Equal(new[] { "6", "Song2", "/m/b.mp3", "", "Band", "Music", "", "0", "0" },
            new[] { item.Text, item.SubItems[1].Text, item.SubItems[2].Text, item.SubItems[3].Text, item.SubItems[4].Text,
                item.SubItems[5].Text, item.SubItems[6].Text, item.SubItems[7].Text, item.SubItems[8].Text });
        // The icon key comes from the file extension.
        Assert.Equal("mp3", item.ImageKey);

        F<ToolStripButton>("btnViewIcon").PerformClick();
        Assert.Equal(View.LargeIcon, List.View);
        // In icon view the caption becomes the item text, and the details view puts n back in
        // front.
        Assert.Equal("Song2", List.Items[1].Text);
        F<ToolStripMenuItem>("mnuViewDetail1").PerformClick();
        Assert.Equal("6", List.Items[1].Text);
    }

    [Fact]
    public void InsertUpdateAndDeleteReachTheDatabaseTheTreeAndTheList()
    {
        StartWith(new object[] { 1, "Old", "/x/old", "G0", "C0" });
        Run(() => F<ToolStripButton>("btnInsert1").PerformClick(), f =>
        {
            Get<TextBox>(f, "txtTitle").Text = "New";
            Get<BrowseFile>(f, "filePath").FileName = "/x/new.txt";
            Get<ComboBox>(f, "cmbCategory").Text = "C1";
            Get<ComboBox>(f, "cmbAuthor").Text = "G1";
            OK(f);
        });
        // Count runs the condition on the titles table, so 1 means the insert reached the database
        // with every field.
        Assert.Equal(1, Count("caption='New' AND category='C1' AND author='G1'"));
        // After the insert the tree moves to the new group, which is why the new item is at index
        // 0 of the list.
        Assert.Equal("G1", Tree.SelectedNode.Text);
        Assert.Equal("New", List.Items[0].SubItems[1].Text);

        List.Items[0].Selected = true;
        Run(() => F<ToolStripButton>("btnUpdate1").PerformClick(), f =>
        {
            // The update dialog is filled from the selected row.
            Assert.Equal("/x/new.txt", Get<BrowseFile>(f, "filePath").FileName);
            Get<TextBox>(f, "txtTitle").Text = "Renamed";
            OK(f);
        });
        Assert.Equal(1, Count("caption='Renamed' AND path='/x/new.txt'"));
        Assert.Equal("Renamed", List.Items[0].SubItems[1].Text);

        List.Items[0].Selected = true;
        Run(() => F<ToolStripMenuItem>("mnuListViewDelete").PerformClick(), Answer(DialogResult.Yes));
        Assert.Equal(0, Count("caption='Renamed'"));
        // Deleting the only C1 item also removes its category node, so only C0 remains.
        Assert.Single(Tree.Nodes);
        Assert.Equal("削除に成功しました。", Status);
    }

    [Fact]
    public void AnEmptyGroupOrPathIsRefused()
    {
        StartWith();
        string error = null;
        Run(() => F<ToolStripMenuItem>("mnuInsertFile").PerformClick(), f =>
        {
            Get<TextBox>(f, "txtTitle").Text = "T";
            Get<BrowseFile>(f, "filePath").FileName = "/x/t";
            Get<ComboBox>(f, "cmbCategory").Text = "C";
            OK(f);
            // The refusal appears as the error provider's text on the group box.
            error = Get<ErrorProvider>(f, "errors").GetError(Get<ComboBox>(f, "cmbAuthor"));
            // A refused OK leaves the dialog open, and cancelling it lets Run return.
            if (f.DialogResult == DialogResult.None) f.DialogResult = DialogResult.Cancel;
        });
        Assert.Equal("グループが空欄です。", error);
        // The same rule holds below the dialog: an insert with no path returns -1 and stores
        // nothing.
        Assert.Equal(-1, Document.titles.Insert(new TitleClass.TitleRecord { n = 9, caption = "T", author = "G", category = "C" }));
        Assert.Equal(0, Count("1=1"));
    }
}
