/*
 * Drives the main form's edit commands. Each test seeds rows with the fixture's StartWith, whose
 * arrays hold key, caption, path, group and category. It then picks tree nodes and list rows and
 * clicks a menu item or button inside Run. The callback fills the dialog that opens. Afterwards
 * the test checks rows with Count, the message boxes Run collected, and the tree and list. Dialog
 * controls are reached by name through Get and pressed through their handlers, so no real input is
 * needed.
 */
using System;
using System.IO;
using System.Windows.Forms;
using Tits;
using Xunit;
using static UiDriver;

/// <summary>
/// The edit jobs beyond TitsTests' insert/update/delete: drop, URL with template, new node,
/// deleting several, duplicate, batch duplicate, batch update and modify path.
/// </summary>
public class EditJobsTests : TitsFixture
{
    /// <summary>
    /// Only adds to the selection: rows already selected stay selected, and the indexes are list
    /// positions, not keys.
    /// </summary>
    private void Select(params int[] rows)
    {
        foreach (int i in rows) List.Items[i].Selected = true;
    }

    /// <summary>
    /// Invokes the list's drop handler by name with a FileDrop data object, zero key state and
    /// position, and Copy as both the allowed and the chosen effect.
    /// </summary>
    private void Drop(params string[] paths)
    {
        Call(form, "listView1_DragDrop", List, new DragEventArgs(new DataObject(DataFormats.FileDrop, paths), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy));
    }

    [Fact]
    public void DroppedFilesAndFoldersTakeTheSelectedNodesCategoryAndGroup()
    {
        // One row, key 1, in group G of category C, so the tree starts as C with the single child
        // G.
        StartWith(new object[] { 1, "Old", "/x/old", "G", "C" });
        string file = Path.Combine(dir, "song.mp3"), folder = Path.Combine(dir, "album");
        File.WriteAllText(file, "");
        Directory.CreateDirectory(folder);

        // The selected group node supplies category C and group G. The file comes in as type 0
        // with its extension dropped from the caption, the folder as type 1, and the list then
        // shows the old row plus both new ones.
        Tree.SelectedNode = Tree.Nodes[0].Nodes[0];
        Drop(file, folder);
        Assert.Equal(1, Count("caption='song' AND type=0 AND category='C' AND author='G' AND path='" + file + "'"));
        Assert.Equal(1, Count("caption='album' AND type=1 AND category='C' AND author='G'"));
        Assert.Equal("G", Tree.SelectedNode.Text);
        Assert.Equal(3, List.Items.Count);
        Assert.Equal("登録完了。", Status);

        Tree.SelectedNode = Tree.Nodes[0];   // a category: its name, group 不明
        Drop(file);
        Assert.Equal(1, Count("category='C' AND author='不明'"));

        Tree.SelectedNode = null;            // nothing selected: その他 and 不明
        Drop(file);
        Assert.Equal(1, Count("category='その他' AND author='不明'"));
        // After a drop into a new category and group, the tree selects that new group under its
        // new category.
        Assert.Equal("不明", Tree.SelectedNode.Text);
        Assert.Equal("その他", Tree.SelectedNode.Parent.Text);
    }

    [Fact]
    public void AUrlIsInsertedAndItsTemplateSavedAndLoaded()
    {
        StartWith(new object[] { 1, "Old", "/x/old", "G", "C" });
        Document.titles.Execute("INSERT INTO categories VALUES ('Music'), ('Web')");
        // Presses OK through the OKCancel control's click handler rather than the fixture's OK
        // helper.
        Action<Form> ok = f => Call(Get<OKCancel>(f, "okCancel1"), "btnOK_Click", null, EventArgs.Empty);
        Run(() => F<ToolStripMenuItem>("mnuInsertURL").PerformClick(), f =>
        {
            Assert.Equal("URL", Get<ComboBox>(f, "cmbType").Text);
            Get<TextBox>(f, "txtTitle").Text = "Example";
            Get<TextBox>(f, "txtURL").Text = "http://example.com/";
            // With Music and Web inserted, index 1 is the entry the row check below expects as
            // Web.
            Get<ComboBox>(f, "cmbCategory").SelectedIndex = 1;
            Get<ComboBox>(f, "cmbAuthor").Text = "Sites";
            Get<TextBox>(f, "txtInfo").Text = "memo";
            Get<NumericUpDown>(f, "spinTag").Text = "5";   // typed, one key
            // Its message box opens from the dialog's own loop, where Run answers it.
            f.BeginInvoke((Action)(() => { Call(f, "btnTempSave_LinkClicked", null, null); ok(f); }));
        });
        // The save reports through a message box whose text names the template.
        Assert.Contains("テンプレート", Messages[0]);
        Assert.Equal(1, Count("caption='Example' AND path='http://example.com/' AND category='Web' AND author='Sites' AND info='memo' AND type=3 AND tag=5"));
        Assert.Equal("Sites", Tree.SelectedNode.Text);

        // A second insert loads the saved template. Title, category, group and info all come back,
        // so only the URL has to change for the second row.
        Run(() => F<ToolStripMenuItem>("mnuInsertURL").PerformClick(), f =>
        {
            Call(f, "btnTempLoad_LinkClicked", null, null);
            Assert.Equal("Web", Get<ComboBox>(f, "cmbCategory").Text);
            Get<TextBox>(f, "txtURL").Text = "http://example.org/";
            ok(f);
        });
        Assert.Equal(1, Count("caption='Example' AND path='http://example.org/' AND category='Web' AND author='Sites' AND info='memo' AND type=3"));
        Assert.Equal(2, List.Items.Count);

        Document.titles.Execute("DELETE FROM categories WHERE category='Web'");   // the template's index is now past the list
        Exception error = null;
        string title = null;
        Run(() => F<ToolStripMenuItem>("mnuInsertURL").PerformClick(), f =>
        {
            // Record.Exception keeps any throw from the load, so the test can require none. It
            // still requires the title to be filled even though the saved category index no longer
            // fits.
            error = Record.Exception(() => Call(f, "btnTempLoad_LinkClicked", null, null));
            title = Get<TextBox>(f, "txtTitle").Text;
            // Cancel closes the dialog without inserting anything.
            f.DialogResult = DialogResult.Cancel;
        });
        Assert.Null(error);
        Assert.Equal("Example", title);
    }

    [Fact]
    public void ANewNodeIsMadeByInsertingItsFirstItem()
    {
        StartWith(new object[] { 1, "Old", "/x/old", "G", "C" });
        // The first answer goes to the message box raised before the insert dialog opens. The
        // dialog callback then fills in the item that makes the new group exist.
        Run(() => F<ToolStripMenuItem>("mnuTreeNodeNew").PerformClick(), Answer(DialogResult.Yes), f =>
        {
            Get<TextBox>(f, "txtTitle").Text = "First";
            Get<BrowseFile>(f, "filePath").FileName = "/x/first";
            Get<ComboBox>(f, "cmbCategory").Text = "C";
            Get<ComboBox>(f, "cmbAuthor").Text = "NewGroup";
            Get<NumericUpDown>(f, "spinTag").Text = "7";   // typed, one key
            OK(f);
        });
        Assert.Contains("空のノードは作成できません", Messages[0]);
        // The new group is added beside G under the existing category C.
        Assert.Equal(new[] { "G", "NewGroup" }, new[] { Tree.Nodes[0].Nodes[0].Text, Tree.Nodes[0].Nodes[1].Text });
        Assert.Equal("NewGroup", Tree.SelectedNode.Text);
        Assert.Equal(1, Count("caption='First' AND tag=7"));
        // Sub-item 1 of a list row holds the caption.
        Assert.Equal("First", List.Items[0].SubItems[1].Text);
    }

    [Fact]
    public void DeletingSeveralItemsGoesToTheBatchDialogInDeleteMode()
    {
        // Three rows in one group, keys 1 to 3; only the first two are selected below.
        StartWith(new object[] { 1, "A", "/a", "G", "C" }, new object[] { 2, "B", "/b", "G", "C" }, new object[] { 3, "D", "/d", "G", "C" });
        Tree.SelectedNode = Tree.Nodes[0].Nodes[0];
        Select(0, 1);
        // Answering No to the offer of the batch dialog leaves every row in place.
        Run(() => F<ToolStripMenuItem>("mnuEditDelete1").PerformClick(), Answer(DialogResult.No));
        Assert.Contains("「一括更新・削除」ダイアログを開きますか", Messages[0]);
        Assert.Equal(3, Count("1=1"));

        Select(0, 1);
        Run(() => F<ToolStripMenuItem>("mnuEditDelete1").PerformClick(), Answer(DialogResult.Yes), f =>
        {
            DialogUpdate2 d = (DialogUpdate2)f;
            Assert.True(d.DeleteMode);
            // The range runs from the lowest to the highest selected key, 1 to 2, and the category
            // and group come from the selected node. The built SQL is checked verbatim.
            Assert.Equal(new object[] { 1, 2, "C", "G" }, new object[] { d.PKeyBegin, d.PKeyEnd, d.Category, d.Author });
            Assert.Equal("DELETE FROM titles WHERE n BETWEEN 1 AND 2 AND category='C' AND author='G'", d.SQL);
            OK(f);
        });
        Assert.Equal("コマンドの実行が終了しました。", Messages[1]);
        // Key 3 lies outside the range, so it alone survives, and the refreshed list shows just
        // that row.
        Assert.Equal(1, Count("n=3"));
        Assert.Equal(1, Count("1=1"));
        Assert.Single(List.Items);
    }

    [Fact]
    public void AnItemIsDuplicatedIntoAnotherCategoryAndGroupButNotIntoAnEmptyGroup()
    {
        StartWith(new object[] { 1, "A", "/a", "G", "C" });
        // With no list item selected, the duplicate command opens no dialog and raises no message.
        Run(() => Click(form, "mnuEditDup_Click"));   // no item selected, as on the query grid: nothing happens
        Tree.SelectedNode = Tree.Nodes[0].Nodes[0];
        Select(0);
        Run(() => F<ToolStripButton>("btnDup").PerformClick(), f =>
        {
            // The duplicate dialog starts with the current item's group.
            Assert.Equal("G", ((DialogDuplicate)f).Author);
            Get<ComboBox>(f, "cmbCategory").Text = "C2";
            Get<ComboBox>(f, "cmbAuthor").Text = "G2";
            OK(f);
        });
        // The copy gets a new key above 1 and the original stays in C/G. The tree then moves to
        // the copy's new group.
        Assert.Equal(1, Count("n>1 AND caption='A' AND path='/a' AND category='C2' AND author='G2'"));
        Assert.Equal(1, Count("n=1 AND category='C' AND author='G'"));
        Assert.Equal("G2", Tree.SelectedNode.Text);

        Select(0);
        Run(() => F<ToolStripMenuItem>("mnuDuplicate").PerformClick(), f =>
        {
            // A blank group is refused with a message, and the row count stays at 2.
            Get<ComboBox>(f, "cmbAuthor").Text = "";
            OK(f);
        });
        Assert.Contains("グループ名が空欄です", Messages[0]);
        Assert.Equal(2, Count("1=1"));
        Assert.Equal("C2/G2", form.CurrentRecord.category + "/" + form.CurrentRecord.author);   // what update and copy use
    }

    [Fact]
    public void BatchDuplicateOverAKeyRangeReportsTheKeysThatFailed()
    {
        // Keys 1, 2 and 4 exist, so the range 1 to 4 below meets missing key 3. Its copy fails and
        // the partial-failure message appears, while the other three rows are copied.
        StartWith(new object[] { 1, "A", "/a", "G", "C" }, new object[] { 2, "B", "/b", "G", "C" }, new object[] { 4, "D", "/d", "G", "C" });
        Run(() => F<ToolStripButton>("btnDuplicate").PerformClick(), f =>
        {
            Get<NumericUpDown>(f, "spinFrom").Text = "1";   // typed, one key each
            Get<NumericUpDown>(f, "spinTo").Text = "4";
            Get<ComboBox>(f, "cmbCategory").Text = "C2";
            Get<ComboBox>(f, "cmbAuthor").Text = "G2";
            OK(f);
        });
        Assert.Equal("一部の項目の複製に失敗しました。", Messages[0]);
        Assert.Equal(3, Count("category='C2' AND author='G2'"));

        Tree.SelectedNode = Tree.Nodes[0].Nodes[0];
        Select(0, 1);   // the selection gives the range 1..2
        Run(() => F<ToolStripMenuItem>("mnuDuplicateBatch").PerformClick(), f =>
        {
            Get<ComboBox>(f, "cmbCategory").Text = "C3";
            Get<ComboBox>(f, "cmbAuthor").Text = "G3";
            OK(f);
        });
        Assert.StartsWith("複製が完了しました。", Messages[0]);
        // Only keys 1 and 2, captions A and B, get copies in C3/G3.
        Assert.Equal(2, Count("category='C3' AND author='G3' AND caption IN ('A', 'B')"));
    }

    [Fact]
    public void BatchUpdateSetsAColumnOverTheSelectedKeysOfTheGroup()
    {
        StartWith(new object[] { 1, "A", "/a", "G", "C" }, new object[] { 2, "B", "/b", "H", "C" }, new object[] { 3, "D", "/d", "G", "C" },
            new object[] { 4, "E", "/e", "G", "C" });
        Tree.SelectedNode = Tree.Nodes[0].Nodes[0];
        // The range 1 to 3 also covers key 2, but that row is in group H and keeps its caption.
        // Key 4 is outside the selected range and unchanged too.
        Select(0, 1);   // keys 1 and 3 of group G
        Run(() => F<ToolStripButton>("btnUpdateBatch").PerformClick(), f =>
        {
            Assert.False(((DialogUpdate2)f).DeleteMode);
            // Field index 0 is the caption column, as the row checks below show.
            Get<ComboBox>(f, "cmbField").SelectedIndex = 0;
            Get<TextBox>(f, "txtValue").Text = "It's new";
            OK(f);
        });
        Assert.Equal("コマンドの実行が終了しました。", Messages[0]);
        // The value's apostrophe is stored as typed; only the query text used by Count doubles it.
        Assert.Equal(2, Count("caption='It''s new' AND n IN (1, 3)"));
        Assert.Equal(1, Count("caption='B'"));
        Assert.Equal(1, Count("caption='E'"));
        // After the update the list is refreshed, and row 1, key 3, shows the new caption.
        Assert.Equal("It's new", List.Items[1].SubItems[1].Text);
    }

    [Fact]
    public void ModifyPathReplacesThePathOrThumbnailPrefixOfOneGroup()
    {
        // Two rows in group G and one in H share the same path prefix, so the group limit is
        // visible.
        StartWith(new object[] { 1, "A", "/old/dir/a.txt", "G", "C" }, new object[] { 2, "B", "/old/dir/b.txt", "G", "C" },
            new object[] { 3, "D", "/old/dir/d.txt", "H", "C" });
        // Every row gets the same thumbnail, so a change to one group's images can be told apart.
        Document.titles.Execute("UPDATE titles SET image='/thumbs/x.jpg'");
        Tree.SelectedNode = Tree.Nodes[0].Nodes[0];
        Select(0);
        Run(() => F<ToolStripMenuItem>("mnuEditModifyPath").PerformClick(), f =>
        {
            // The old prefix is prefilled with the folder of the selected item's path.
            Assert.Equal("/old/dir", Get<TextBox>(f, "txtOld").Text);
            Get<ComboBox>(f, "cmbCategory").SelectedIndex = 0;
            Assert.Equal("G", Get<ComboBox>(f, "cmbAuthor").Text);
            Get<TextBox>(f, "txtOld").Text = "/old";
            Get<TextBox>(f, "txtNew").Text = "/new";
            OK(f);
        });
        Assert.StartsWith("パス名の変更に成功しました。", Messages[0]);
        Assert.Equal(2, Count("path LIKE '/new/dir/%' AND author='G'"));
        // H's path keeps the old prefix, and with the thumbnail box clear no image changes.
        Assert.Equal(1, Count("path='/old/dir/d.txt'"));
        Assert.Equal(3, Count("image='/thumbs/x.jpg'"));

        Run(() => F<ToolStripMenuItem>("mnuEditModifyPath").PerformClick(), f =>
        {
            // No selection change here: the group stays the one the selection prefilled, G.
            Get<ComboBox>(f, "cmbCategory").SelectedIndex = 0;
            Get<TextBox>(f, "txtOld").Text = "/thumbs";
            Get<TextBox>(f, "txtNew").Text = "/pics";
            // The checkbox moves the replacement from the path column to the image column. Group
            // G's images change and H's does not.
            Get<CheckBox>(f, "chkThumbnail").Checked = true;
            OK(f);
        });
        Assert.Equal(2, Count("image='/pics/x.jpg' AND author='G' AND path LIKE '/new/dir/%'"));
        Assert.Equal(1, Count("image='/thumbs/x.jpg' AND author='H'"));
    }
}
