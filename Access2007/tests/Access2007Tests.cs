/*
 * xUnit tests that drive Form1 and its dialogs by invoking their private event handlers through
 * the UiDriver helpers, then read private controls and the connection field to check the results.
 * Each test gets its own temporary folder holding an empty a.mdb file. The constructor also resets
 * the Provider setting and deletes History.txt, so provider choices and history from earlier tests
 * do not leak in. Start sets the static Form1.dbPath before the form is built, the same order
 * Program.Main uses, and disposes any form left from an earlier Start in the same test.
 */
using System;
using System.Data;
using System.IO;
using System.Text;
using System.Windows.Forms;
using Access2007;
using Xunit;
using static UiDriver;

public class Access2007Tests : IDisposable
{
    private readonly string dir = Path.Combine(Path.GetTempPath(), "acc" + Guid.NewGuid().ToString("N"));
    private readonly string db;
    private Form1 form;

    public Access2007Tests()
    {
        Directory.CreateDirectory(dir);
        db = Path.Combine(dir, "a.mdb");
        File.WriteAllBytes(db, new byte[0]);   // an empty SQLite database
        Access2007.Properties.Settings.Default.Provider = "Microsoft.JET.OLEDB.4.0";
        File.Delete(Path.Combine(Application.UserAppDataPath, "History.txt"));
    }

    public void Dispose()
    {
        if (form != null) form.Dispose();
        Directory.Delete(dir, true);
    }

    private Form1 Start(string path)
    {
        if (form != null) form.Dispose();
        Form1.dbPath = path;
        form = new Form1();
        form.Show();
        return form;
    }

    private string Screen { get { return Get<TextBox>(form, "textBox1").Text; } }
    private string Status { get { return Get<ToolStripStatusLabel>(form, "sLabel1").Text; } }
    /// <summary>
    /// The history window is the HistoryForm held in the form's history field, and its own textBox1
    /// holds the recorded commands, one per line.
    /// </summary>
    private TextBox History { get { return Get<TextBox>(Get<HistoryForm>(form, "history"), "textBox1"); } }

    private void Command(string sql)
    {
        Get<TextBox>(form, "txtCommand").Text = sql;
        // Pressing Return in the command box is simulated by invoking txtCommand_KeyDown with
        // Keys.Return, so the test runs the same path as typing; the assertions that follow read
        // Messages for what it showed.
        Run(() => Call(form, "txtCommand_KeyDown", form, new KeyEventArgs(Keys.Return)));
    }

    private ConnectionState State { get { return Get<ConnectionState>(Get<object>(form, "access"), "State"); } }

    [Fact]
    public void ConnectsByArgumentThroughTheOpenMenuAndCloses()
    {
        Start(db);
        Assert.Equal(db + "に接続中。", Status);
        Click(form, "mnuCloseAccess_Click");
        Assert.Equal(ConnectionState.Closed, State);
        Assert.Equal("接続されていません。", Status);

        Run(() => Click(form, "mnuOpenAccess_Click"), ChooseFile(db));
        Assert.Equal(ConnectionState.Open, State);
        Assert.Equal(db + "に接続中。", Status);
        Assert.Equal(db, Access2007.Properties.Settings.Default.DbPath);

        // A path that does not exist leaves the connection Closed and the command box disabled,
        // without failing the start.
        Start(Path.Combine(dir, "missing.mdb"));
        Assert.Equal(ConnectionState.Closed, State);
        Assert.False(Get<TextBox>(form, "txtCommand").Enabled);
    }

    [Fact]
    public void CommandBoxPrintsRowsReportsCountsAndRecordsOnlySuccess()
    {
        Start(db);
        Command("CREATE TABLE t (id INTEGER, name TEXT)");
        Command("INSERT INTO t VALUES (1, 'A')");
        Assert.Contains("1行のレコード", Messages[0]);
        Get<TextBox>(form, "txtCommand").Text = "SELECT * FROM t";
        Click(form, "mnuQuery_Click");   // F5
        // Output is a header line of each column name followed by '=', then one line per row with
        // every value followed by a tab: columns id and name with the row (1, 'A') give "id=name="
        // CRLF "1", tab, "A", tab, CRLF.
        Assert.EndsWith("id=name=\r\n1\tA\t\r\n", Screen);

        Command("SELECT * FROM nosuch");
        Assert.Contains("nosuch", Messages[0]);
        // The failed SELECT on nosuch is absent: only commands that succeeded are recorded,
        // including the one run from the menu, joined by CRLF with no trailing line break.
        Assert.Equal("CREATE TABLE t (id INTEGER, name TEXT)\r\nINSERT INTO t VALUES (1, 'A')\r\nSELECT * FROM t", History.Text);
    }

    [Fact]
    public void RunsAShiftJisSqlFile()
    {
        Start(db);
        Command("CREATE TABLE t (id INTEGER, name TEXT)");
        string sql = Path.Combine(dir, "x.sql");
        // The file is written in Shift_JIS, so the Japanese value comes back intact only if the
        // SQL file is read with that encoding.
        File.WriteAllText(sql, "INSERT INTO t VALUES (2, '日本語')", Encoding.GetEncoding("Shift_JIS"));
        Run(() => Click(form, "mnuSQL_Click"), ChooseFile(sql));
        Assert.Contains("INSERT INTO t VALUES (2, '日本語')\r\n" + sql + "を実行しました。", Screen);
        Command("SELECT name FROM t");
        Assert.EndsWith("日本語\t\r\n", Screen);
    }

    [Fact]
    public void ChosenProviderIsSavedAndReconnectsAndAnUnknownOneFails()
    {
        Start(db);
        Run(() => Click(form, "mnuProvider_Click"), f => { ((DialogProvider)f).Provider = "Microsoft.ACE.OLEDB.12.0"; f.DialogResult = DialogResult.OK; });
        Assert.Equal("Microsoft.ACE.OLEDB.12.0", Access2007.Properties.Settings.Default.Provider);
        Assert.Equal("再接続しました。", Get<ToolStripStatusLabel>(form, "statusLabel1").Text);
        Assert.Equal(ConnectionState.Open, State);

        Run(() => Click(form, "mnuProvider_Click"), f => { ((DialogProvider)f).Provider = "Other.OLEDB.1.0"; f.DialogResult = DialogResult.OK; });
        // An unknown provider makes the reconnect fail: the message starts with 例外を検出, the
        // connection is left Closed, and the open menu is enabled again so a file can still be
        // chosen.
        Assert.StartsWith("例外を検出。", Messages[0]);
        Assert.Equal(ConnectionState.Closed, State);
        Assert.Equal("接続されていません。", Status);
        Assert.True(Get<ToolStripMenuItem>(form, "mnuOpenAccess").Enabled);

        // chosen while closed, the provider serves the next open
        Run(() => Click(form, "mnuProvider_Click"), f => { ((DialogProvider)f).Provider = "Microsoft.ACE.OLEDB.12.0"; f.DialogResult = DialogResult.OK; });
        Run(() => Click(form, "mnuOpenAccess_Click"), ChooseFile(db));
        Assert.Equal(ConnectionState.Open, State);
    }

    [Fact]
    public void HistoryIsKeptAcrossStartsAndEdited()
    {
        Start(db);
        Command("CREATE TABLE t (id INTEGER)");
        Click(form, "mnuHistory_Click");
        HistoryForm history = Get<HistoryForm>(form, "history");
        Click(history, "mnuClose_Click");
        Assert.False(history.Visible);
        // By now the history is in History.txt under the user's application data folder, read back
        // here as Shift_JIS text with no trailing line break.
        Assert.Equal("CREATE TABLE t (id INTEGER)", File.ReadAllText(Path.Combine(Application.UserAppDataPath, "History.txt"), Encoding.GetEncoding("Shift_JIS")));

        Start(db);
        Command("SELECT id FROM t");
        Click(form, "mnuHistory_Click");
        history = Get<HistoryForm>(form, "history");
        Assert.Equal("CREATE TABLE t (id INTEGER)\r\nSELECT id FROM t", History.Text);

        History.Select(0, 0);
        // With nothing selected, choosing a command is refused with a prompt to select one.
        Run(() => Click(history, "mnuSelect_Click"));
        Assert.Equal("SQLコマンドを選択してください。", Messages[0]);
        History.Select(0, 5);
        Click(history, "mnuSelect_Click");
        Assert.Equal("CREAT", Get<TextBox>(form, "txtCommand").Text);
        // Remove deletes only the selected text: taking CREAT out of the first line leaves it
        // starting with "E TABLE".
        Click(history, "mnuRemove_Click");
        Assert.StartsWith("E TABLE", History.Text);
        Click(history, "mnuRemoveAll_Click");
        Assert.Equal("", History.Text);
    }

    [Fact]
    public void ClearsScreenAndCommandAndExits()
    {
        Start(db);
        Get<TextBox>(form, "txtCommand").Text = "SELECT 1";
        Click(form, "mnuClearSQL_Click");
        Assert.Equal("", Get<TextBox>(form, "txtCommand").Text);
        Click(form, "mnuScreenClear_Click");
        Assert.Equal("", Screen);
        Click(form, "mnuAppExit_Click");
        Assert.Equal(ConnectionState.Closed, State);
        Assert.True(form.IsDisposed);
    }
}
