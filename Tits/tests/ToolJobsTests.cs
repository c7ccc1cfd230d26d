/*
 * Exercises the Tits tool features through the main window: the open history, quick-launch
 * buttons, bulk registration, the path and folder checks, the information window, the table
 * editors and options. Programs to launch are small managed executables built at run time in the
 * test folder. Their launch is checked through the start info of the window's process component.
 * Restart closes the window, reloads the saved settings and starts again with auto connect, so a
 * test can check what persists. Most tests select a row with SelectRow before the menu command
 * that acts on it.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Reflection.Emit;
using System.Windows.Forms;
using Tits;
using Xunit;
using static UiDriver;

/// <summary>History, quick launch, register and path checks, the information window, the table editors and options.</summary>
public class ToolJobsTests : TitsFixture, IDisposable
{
    /// <summary>
    /// The quick-launch file sits in the per-user folder, outside the test folder, so each test
    /// must remove it to keep the next test from reading its buttons.
    /// </summary>
    readonly string quickLaunch = Path.Combine(Application.UserAppDataPath, "QuickLaunch.xml");

    public new void Dispose()
    {
        // The file goes before the base disposal runs.
        File.Delete(quickLaunch);
        base.Dispose();
    }

    /// <summary>A managed program that exits at once: Mono starts it, as Tits's launchers need.</summary>
    string Exe(string name)
    {
        AssemblyName an = new AssemblyName(name);
        // With Save access and dir as the target, the assembly is written into the test folder and
        // never loaded into the test.
        AssemblyBuilder ab = AppDomain.CurrentDomain.DefineDynamicAssembly(an, AssemblyBuilderAccess.Save, dir);
        TypeBuilder tb = ab.DefineDynamicModule(name, name + ".exe").DefineType("P");
        MethodBuilder main = tb.DefineMethod("Main", MethodAttributes.Public | MethodAttributes.Static, typeof(void), Type.EmptyTypes);
        // The entry point only returns, so a started tool exits at once.
        main.GetILGenerator().Emit(OpCodes.Ret);
        tb.CreateType();
        ab.SetEntryPoint(main, PEFileKinds.ConsoleApplication);
        ab.Save(name + ".exe");
        return Path.Combine(dir, name + ".exe");
    }

    /// <summary>
    /// The start info of the window's process component shows which file a launch asked for and in
    /// which folder.
    /// </summary>
    ProcessStartInfo Started { get { return F<Process>("process1").StartInfo; } }
    ToolStripMenuItem Menu(string name) { return F<ToolStripMenuItem>(name); }
    /// <summary>
    /// Press clicks OK by invoking the control's handler directly instead of clicking the button.
    /// </summary>
    static void Press(Form f, string field) { Call(Get<OKCancel>(f, field), "btnOK_Click", null, EventArgs.Empty); }
    /// <summary>
    /// Button finds a button by its caption and throws if no button on the form has it.
    /// </summary>
    static Button Button(Form f, string text) { return Controls(f).OfType<Button>().First(b => b.Text == text); }

    object Scalar(string sql)
    {
        // The connection's shared command object is reused, so its CommandText stays changed after
        // the call.
        Document.titles.CommandObject.CommandText = sql;
        return Document.titles.CommandObject.ExecuteScalar();
    }

    /// <summary>Selects the first group of the first category (reading the list anew) and the list's row.</summary>
    void SelectRow(int row)
    {
        // Clearing the selection first makes the next assignment a real change, so the list is
        // read again even if the node was already selected.
        Tree.SelectedNode = null;
        Tree.SelectedNode = Tree.Nodes[0].Nodes[0];
        List.Items[row].Selected = true;
    }

    void Restart()
    {
        Close();
        NewSettings();
        // Auto connect lets the new start connect by itself, and clearing titles makes that
        // connection a new one.
        Document.settings.AutoConnect = true;
        Document.titles = null;
        Start();
    }

    [Fact]
    public void OpeningAnItemAddsItToTheHistoryWhichIsKeptOpensTheItemAndSyncsTheTree()
    {
        string exe = Exe("tool");
        StartWith(new object[] { 1, "Tool", exe, "G", "C" }, new object[] { 2, "Other", "/x/o", "G2", "C2" });
        SelectRow(0);
        Run(() => Menu("mnuListViewOpen").PerformClick());
        // No message means the open went through without a prompt.
        Assert.Empty(Messages);
        Assert.Equal(exe, Started.FileName);
        // The history entry keeps caption, group, category and path, so it can open the item
        // without the list.
        Assert.Equal(new[] { "Tool", "G", "C", exe }, new[] { Document.history.Items[0].caption, Document.history.Items[0].author,
            Document.history.Items[0].category, Document.history.Items[0].path });

        Restart();   // nothing is selected in the main list now
        Assert.Null(Tree.SelectedNode);
        string[] listed = null;
        Run(() => Menu("mnuViewHistory").PerformClick(), f =>
        {
            ListView list = Get<ListView>(f, "listView1");
            listed = list.Items.Cast<ListViewItem>().Select(i => i.SubItems[3].Text).ToArray();
            list.Items[0].Selected = true;
            // Sync selects the entry's category and group in the tree, here C and then G.
            Call(f, "btnSync_Click", null, EventArgs.Empty);
            OK(f);
        });
        Assert.Equal(new[] { exe }, listed);
        Assert.Equal("C\\G", Tree.SelectedNode.FullPath);
        Assert.Empty(Messages);
        Assert.Equal(exe, Started.FileName);
        // The tool starts in the folder that holds it.
        Assert.Equal(dir, Started.WorkingDirectory);
    }

    [Fact]
    public void AVolumeDeclinedFromTheHistoryStartsNothing()
    {
        string exe = Exe("tool");
        StartWith(new object[] { 1, "Tool", exe, "G", "C" }, new object[] { 2, "Disc", "/media/disc", "G", "C" });
        // Type 2 marks the second row as a volume, and opening it asks for confirmation.
        Scalar("UPDATE titles SET type=2 WHERE n=2");
        SelectRow(0);
        Run(() => Menu("mnuListViewOpen").PerformClick());
        // The id of the process started first lets the test show later that no new start took
        // place.
        int started = F<Process>("process1").Id;
        SelectRow(1);   // the volume check reads the selected record
        Run(() => Menu("mnuViewHistory").PerformClick(), f =>
        {
            Get<ListView>(f, "listView1").Items[0].Selected = true;
            OK(f);
        }, Answer(DialogResult.No));
        // The only message is the volume question, and answering No starts nothing.
        Assert.Contains("このボリュームを開きますか?", Messages.Single());
        Assert.Equal(started, F<Process>("process1").Id);   // the tool is not started again
    }

    [Fact]
    public void QuickLaunchProgramsGetToolbarButtonsThatStartThemAndAreReadBackAtTheNextStart()
    {
        string exe = Exe("quick");
        StartWith();
        ToolStrip bar = F<ToolStrip>("toolStrip1");
        // startIndex is where the quick-launch buttons begin, so a fresh start has no button at or
        // after it.
        int first = F<int>("startIndex");
        Assert.Equal(first, bar.Items.Count);
        Run(() => Menu("mnuQuickLaunch").PerformClick(), f =>
        {
            Get<TextBox>(f, "txtName").Text = "Tool";
            Get<BrowseFile>(f, "filePath").FileName = exe;
            Call(f, "btnAdd_Click", null, EventArgs.Empty);
            // A second entry is added and then deleted, to check that the deletion leaves only the
            // first entry.
            Get<BrowseFile>(f, "filePath").FileName = Db;
            Call(f, "btnAdd_Click", null, EventArgs.Empty);
            Get<ListView>(f, "listView1").Items[1].Selected = true;
            Call(f, "btnDelete_Click", null, EventArgs.Empty);
            OK(f);
        });
        // One button is added for the remaining entry. Its tooltip is the entry name and its Name
        // is the program path.
        Assert.Equal(first + 1, bar.Items.Count);
        Assert.Equal("Tool", bar.Items[first].ToolTipText);
        Run(() => bar.Items[first].PerformClick());
        Assert.Empty(Messages);
        Assert.Equal(exe, Started.FileName);
        Assert.Equal(dir, Started.WorkingDirectory);

        Restart();
        // The entries are written to the quick-launch file and turned into buttons again at the
        // next start.
        Assert.True(File.Exists(quickLaunch));
        bar = F<ToolStrip>("toolStrip1");
        Assert.Equal(first + 1, bar.Items.Count);
        Assert.Equal(new[] { "Tool", exe }, new[] { bar.Items[first].ToolTipText, bar.Items[first].Name });
    }

    [Fact]
    public void RegisterWritesCommaAndTabSeparatedLinesAndReportsALineThatFails()
    {
        StartWith();
        // The fields are n, caption, path, one empty field, group, category, info, type, one more
        // field and the time stamp.
        string line = "10,A,/p/a,,G,C,note,0,0,20240101";
        Run(() => Menu("mnuToolRegister").PerformClick(), f =>
        {
            // The blank line between the two records is skipped, and the second record uses tabs
            // instead of commas.
            Get<TextBox>(f, "txtCSV").Text = line + "\r\n\r\n11\tB\t/p/b\t\tG\tC\t\t1\t0\t20240102";
            OK(f);
        });
        Assert.Contains("登録が完了しました", Messages[0]);
        Assert.Equal(1, Count("n=10 AND caption='A' AND path='/p/a' AND author='G' AND category='C' AND info='note' AND type=0"));
        // Type 1 and the time stamp of the tab-separated line are stored as well.
        Assert.Equal(1, Count("n=11 AND caption='B' AND type=1 AND tstamp=20240102"));

        // The second line reuses key 10, so it fails.
        Run(() => Menu("mnuToolRegister").PerformClick(), f => { Get<TextBox>(f, "txtCSV").Text = "12,D,/p/d,,G,C,,0,0,20240103\r\n" + line; OK(f); });
        Assert.Contains("登録に失敗しました", Messages[0]);   // the second line's key is taken
        // Key 12 from the first line is still stored, so the earlier lines of a failed run stay in
        // the table: 2 + 1 = 3 rows.
        Assert.Equal(3, Count("1=1"));
    }

    [Fact]
    public void ExistenceCheckListsTheItemsWhosePathIsGone()
    {
        string exe = Exe("here");
        StartWith(new object[] { 1, "File", exe, "G", "C" }, new object[] { 2, "Dir", dir, "G", "C" },
            new object[] { 3, "Gone", Path.Combine(dir, "gone.txt"), "G", "C" });
        string[] row = null;
        string summary = null;
        // The check first asks for confirmation, which is answered Yes, and then the result dialog
        // is read.
        Run(() => Menu("mnuCheckExist").PerformClick(), Answer(DialogResult.Yes), f =>
        {
            ListView list = Get<ListView>(f, "listView1");
            row = list.Items.Cast<ListViewItem>().SelectMany(i => i.SubItems.Cast<ListViewItem.ListViewSubItem>().Select(s => s.Text)).ToArray();
            summary = Get<System.Windows.Forms.Label>(f, "label1").Text;
            f.DialogResult = DialogResult.OK;
        });
        // Only the missing file is listed, with n, caption, path, category and group. The existing
        // file and the folder are left out.
        Assert.Equal(new[] { "3", "Gone", Path.Combine(dir, "gone.txt"), "C", "G" }, row);
        // The summary counts 1 missing path out of the 3 checked.
        Assert.Equal("3 件中 1 件のパスが存在しません。", summary);
    }

    [Fact]
    public void UnregisteredFilesOfAFolderAndItsSubfoldersAreListed()
    {
        string data = Path.Combine(dir, "data");
        Directory.CreateDirectory(Path.Combine(data, "sub"));
        // a.txt is registered in the database, while b.txt and sub/c.txt are not.
        foreach (string name in new[] { "a.txt", "b.txt", "sub/c.txt" }) File.WriteAllText(Path.Combine(data, name), name);
        StartWith(new object[] { 1, "A", Path.Combine(data, "a.txt"), "G", "C" });
        string[] found = null;
        Run(() => Menu("mnuCheckNotReistered").PerformClick(), f =>
        {
            Get<TextBox>(f, "txtFolder").Text = data;
            Get<CheckBox>(f, "chkSubDirectory").Checked = true;
            Call(f, "btnCheck_Click", null, EventArgs.Empty);
            // The order of the listing is not checked, so the test sorts the names before
            // comparing.
            found = Get<ListBox>(f, "listBox1").Items.Cast<string>().OrderBy(s => s).ToArray();
            f.DialogResult = DialogResult.OK;
        });
        Assert.Equal(new[] { Path.Combine(data, "b.txt"), Path.Combine(data, "sub/c.txt") }, found);
    }

    [Fact]
    public void FolderListingGoesIntoTheInfoOfADirectoryItem()
    {
        string data = Path.Combine(dir, "data");
        Directory.CreateDirectory(Path.Combine(data, "sub"));
        foreach (string name in new[] { "a.txt", "sub/c.txt" }) File.WriteAllText(Path.Combine(data, name), name);
        StartWith(new object[] { 1, "Data", data, "G", "C" });
        // Type 1 marks the item as a directory, which the folder listing needs.
        Document.titles.Execute("UPDATE titles SET type=1");
        SelectRow(0);
        Run(() => Menu("mnuGetDirInfo").PerformClick(), f =>
        {
            // The dialog starts from the selected item's path.
            Assert.Equal(data, Get<TextBox>(f, "txtDirectory").Text);
            Get<CheckBox>(f, "chkSubDirectory").Checked = true;
            Press(f, "okCancel1");
        });
        Assert.Contains("情報フィールドが更新されました", Messages[0]);
        string info = (string)Scalar("SELECT info FROM titles WHERE n=1");
        // Each file path is followed by CRLF, including the last one.
        Assert.EndsWith("\r\n", info);
        Assert.Equal(new[] { Path.Combine(data, "a.txt"), Path.Combine(data, "sub/c.txt") },
            info.Split(new[] { "\r\n" }, StringSplitOptions.RemoveEmptyEntries).OrderBy(s => s));
    }

    [Fact]
    public void InformationWindowShowsEditsAndSavesAnItemsInfo()
    {
        StartWith(new object[] { 1, "Item", "/x/item", "G", "C" }, new object[] { 2, "Next", "/x/next", "G", "C" });
        Document.titles.UpdateInfo(1, "old note");
        SelectRow(0);
        // The information window is modeless, so the test clicks without Run and disposes the
        // window itself.
        Menu("mnuInformation").PerformClick();
        FormInfomation window = F<FormInfomation>("infoWindow");
        try
        {
            Assert.True(window.Visible);
            Assert.Equal("old note", window.Content);
            Assert.Equal("Itemの情報", window.Title);
            window.Content = "new note";
            // Picking another row does not move the window to it: saving still writes to record 1
            // and leaves record 2's info empty.
            SelectRow(1);   // the window stays open while another item is picked
            Run(() => Button(window, "保存").PerformClick());
            Assert.Contains("レコード'1'の情報を更新しました", Messages[0]);
            Assert.Equal(1, Count("n=1 AND info='new note'"));
            Assert.Equal(1, Count("n=2 AND info=''"));
        }
        finally
        {
            window.Dispose();
        }
    }

    [Fact]
    public void CategoriesEditorAddsAndDeletesRows()
    {
        StartWith();
        string[] shown = null;
        Run(() => Menu("mnuSection1").PerformClick(), f =>
        {
            // The editor has a single text box for the category name.
            TextBox box = Controls(f).OfType<TextBox>().Single();
            foreach (string name in new[] { "Video", "Junk" })
            {
                box.Text = name;
                Button(f, "追加").PerformClick();
            }
            Controls(f).OfType<ListView>().Single().Items[1].Selected = true;
            // The delete click is queued so that this handler returns first. The confirmation that
            // the click raises is then answered Yes by the next handler.
            f.BeginInvoke(new Action(() => Button(f, "削除").PerformClick()));
        }, Answer(DialogResult.Yes), f =>
        {
            shown = Controls(f).OfType<ListView>().Single().Items.Cast<ListViewItem>().Select(i => i.Text).ToArray();
            f.DialogResult = DialogResult.OK;
        });
        Assert.Equal(new[] { "Video" }, shown);
        // The table holds only Video afterwards, so the deletion reached the database.
        Assert.Equal("Video", Scalar("SELECT group_concat(category) FROM categories"));
    }

    [Fact]
    public void TypesEditorAddsANumberedType()
    {
        StartWith();
        int shown = 0;
        Run(() => Menu("mnuSection2").PerformClick(), f =>
        {
            TextBox[] boxes = Controls(f).OfType<TextBox>().ToArray();
            boxes[0].Text = "4";
            boxes[1].Text = "Video";
            Button(f, "追加").PerformClick();
            shown = Controls(f).OfType<ListView>().Single().Items.Count;
            f.DialogResult = DialogResult.OK;
        });
        // The list holds 5 rows after the add, the new one included.
        Assert.Equal(5, shown);
        // The code typed in the text box is stored as an integer, not as text.
        Assert.Equal("integer", Scalar("SELECT typeof(code) FROM types WHERE info='Video'"));
    }

    [Fact]
    public void OptionsIconSizeIsAppliedToTheListAndKeptForTheNextStart()
    {
        StartWith();
        Run(() => Menu("mnuOption1").PerformClick(), f =>
        {
            // The combo box holds short values, so the selection must be a short 64.
            Get<ComboBox>(f, "cmbIconSize").SelectedItem = (short)64;
            Press(f, "okCancel1");
        });
        Assert.Equal(new Size(64, 64), F<ImageList>("imageList2").ImageSize);
        Restart();
        // The size is saved in the settings and applied to the list's image list again at the next
        // start.
        Assert.Equal(64, Document.settings.IconSize);
        Assert.Equal(new Size(64, 64), F<ImageList>("imageList2").ImageSize);
    }
}
