/*
 * Exercises the main form's file transfer, backup, launcher, web listener, help and about
 * commands. A local StartWith copies the TITS2.mdb database, inserts TitleRecord values through
 * TitleClass and starts connected. Transfer and RunCommand fill the export/import and run-command
 * dialogs and press OK. Launches are checked through the StartInfo left on the form's process1 or
 * TitsHttp process, and results through Count, Scalar and the collected Messages. Dispose also
 * deletes the playlist that the playlist test writes under the user data folder.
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

/// <summary>Export/import and backup/restore, the launchers, the web listener, help, database information and about.</summary>
public class LaunchAndBackupTests : TitsFixture, IDisposable
{
    /// <summary>
    /// Where the playlist commands write, deleted again in Dispose.
    /// </summary>
    readonly string playlist = Path.Combine(Application.UserAppDataPath, "Playlist.m3u");
    /// <summary>
    /// Exported and imported titles files are read and written in this encoding, as the form writes
    /// them.
    /// </summary>
    static readonly Encoding sjis = Encoding.GetEncoding("Shift_JIS");

    /// <summary>
    /// Because the class lists IDisposable again, the interface maps to this public method, which
    /// hides the base one. It deletes the playlist and then runs the base cleanup.
    /// </summary>
    public new void Dispose()
    {
        File.Delete(playlist);
        base.Dispose();
    }

    /// <summary>
    /// Every launcher shares process1, so Started shows only what the last launch set.
    /// </summary>
    ProcessStartInfo Started { get { return F<Process>("process1").StartInfo; } }
    ProcessStartInfo Listener { get { return F<Process>("TitsHttp").StartInfo; } }
    ToolStripMenuItem Menu(string name) { return F<ToolStripMenuItem>(name); }
    ToolStripButton Button(string name) { return F<ToolStripButton>(name); }
    static void Press(Form f) { Call(Get<OKCancel>(f, "okCancel1"), "btnOK_Click", null, EventArgs.Empty); }
    /// <summary>
    /// The folder of the running program, where the form looks for companion programs.
    /// </summary>
    static string Beside(string name) { return Path.Combine(Application.StartupPath, name); }

    /// <summary>Fills in the run-a-command dialog that the button opens, for /bin/true, and presses OK.</summary>
    void RunCommand(string button, string parameter1, string parameter2 = "", string workingDirectory = "")
    {
        Run(() => Button(button).PerformClick(), f =>
        {
            Get<TextBox>(f, "txtCommand").Text = "/bin/true";
            Get<TextBox>(f, "txtParameter1").Text = parameter1;
            Get<TextBox>(f, "txtParameter2").Text = parameter2;
            Get<TextBox>(f, "txtWorkingDirectory").Text = workingDirectory;
            Press(f);
        });
    }

    /// <summary>
    /// Records default to category C, group G and type 0; only the category can be changed.
    /// </summary>
    static TitleClass.TitleRecord Rec(int n, string caption, string path, int type = 0, string info = "", string category = "C")
    {
        return new TitleClass.TitleRecord { n = n, caption = caption, path = path, type = type, info = info, author = "G", category = category };
    }

    /// <summary>Starts connected to a database holding the records, showing the first group.</summary>
    void StartWith(params TitleClass.TitleRecord[] records)
    {
        // The records are written through a separate TitleClass and closed before Start.
        // AutoConnect makes the form open the same Db when it starts.
        File.Copy("TITS2.mdb", Db);
        TitleClass titles = new TitleClass(Db, false);
        titles.Open();
        foreach (TitleClass.TitleRecord r in records) titles.Insert(r);
        titles.Close();
        Document.settings.AutoConnect = true;
        Start();
        // With no records the tree is empty, so there is no group to select.
        if (Tree.Nodes.Count > 0) Tree.SelectedNode = Tree.Nodes[0].Nodes[0];
    }

    void Select(params string[] captions)
    {
        // Sets every row's selection, so rows whose caption is not listed are deselected; it
        // differs from a helper that only adds.
        foreach (ListViewItem item in List.Items) item.Selected = captions.Contains(item.SubItems[1].Text);
    }

    object Scalar(string sql)
    {
        // Runs on the form's own connection. Statements that return no rows come back as null.
        Document.titles.CommandObject.CommandText = sql;
        return Document.titles.CommandObject.ExecuteScalar();
    }

    /// <summary>File/Export・Import with the dialog filled in and OK pressed.</summary>
    void Transfer(bool import, string table, string file, string criteria = "", bool overwrite = false)
    {
        // Export and import share one dialog, opened from the export menu item; the radio button
        // sets the direction.
        Run(() => Menu("mnuExport").PerformClick(), f =>
        {
            Get<RadioButton>(f, import ? "rbImport" : "rbExport").Checked = true;
            Get<ComboBox>(f, "cmbTable").SelectedItem = table;
            Get<BrowseFile>(f, "fileName").FileName = file;
            Get<TextBox>(f, "txtCriteria").Text = criteria;
            Get<CheckBox>(f, "chkOverwrite").Checked = overwrite;
            Press(f);
        });
    }

    [Fact]
    public void TitlesAreExportedByCriteriaAndImportedWithAndWithoutOverwrite()
    {
        StartWith(Rec(1, "A", "/a"), Rec(2, "B", "/b", 1, "i", "D"));
        string file = Path.Combine(dir, "titles.txt");
        // The criteria go into the export's filter, so only key 2, in category D, is written.
        Transfer(false, "titles", file, "category = 'D'");
        Assert.Equal(new[] { "エクスポートに成功しました。" }, Messages);
        string[] lines = File.ReadAllLines(file, sjis);
        Assert.Single(lines);
        // Fields run key, caption, path, an empty field, group, category, info, type and 0, each
        // tab-separated.
        Assert.StartsWith("2\tB\t/b\t\tG\tD\ti\t1\t0\t", lines[0]);

        string more = Path.Combine(dir, "more.txt");
        File.WriteAllText(more, "0\t新規\t/n\t\tG\tC\t\t0\t0\t20240101\r\n7\tSeven\t/s\t\tG\tC\t\t0\t0\t20240101\r\n", sjis);
        Transfer(true, "titles", more);
        Assert.Equal(new[] { "インポートに成功しました。" }, Messages);
        Assert.Equal(1, Count("n=3 AND caption='新規'"));   // key 0 takes the next key
        // The two seeded rows plus both imported lines make 4.
        Assert.Equal(4, Count("1=1"));

        // With overwrite the table is replaced by the one-line file from the first export. That
        // leaves key 2 alone and only category D in the reloaded tree.
        Transfer(true, "titles", file, overwrite: true);
        Assert.Equal("インポートに成功しました。", Messages[0]);   // then the shown group is gone
        Assert.Equal(1, Count("1=1"));
        Assert.Equal(1, Count("n=2 AND caption='B' AND info='i' AND type=1"));
        Assert.Equal(new[] { "D" }, Tree.Nodes.Cast<TreeNode>().Select(n => n.Text));   // the view is read anew
    }

    [Fact]
    public void CategoriesTypesAndProgramsGoOutAndComeBack()
    {
        StartWith();
        // The doubled quote inserts O'Neil; the export writes the same doubled form inside an
        // INSERT statement.
        Scalar("INSERT INTO categories VALUES('O''Neil')");
        Scalar("INSERT INTO programs VALUES('ed', '/usr/bin/ed', '-s')");
        foreach (string table in new[] { "categories", "types", "programs" })
        {
            Transfer(false, table, Path.Combine(dir, table + ".txt"));
            Assert.Equal(new[] { "エクスポートに成功しました。" }, Messages);
        }
        Assert.Equal("INSERT INTO categories VALUES('O''Neil');", File.ReadAllText(Path.Combine(dir, "categories.txt")).Trim());
        Scalar("DELETE FROM categories");
        // A fresh database has 4 types, so the count of 4 after import shows the added code 9 is
        // gone.
        Scalar("INSERT INTO types VALUES(9, 'x')");
        Scalar("DELETE FROM programs");
        foreach (string table in new[] { "categories", "types", "programs" })
        {
            Transfer(true, table, Path.Combine(dir, table + ".txt"));
            Assert.Equal(new[] { "インポートに成功しました。" }, Messages);
        }
        Assert.Equal("O'Neil", Scalar("SELECT category FROM categories"));
        Assert.Equal(4, (int)Scalar("SELECT count(*) FROM types"));
        Assert.Equal("ボリューム", Scalar("SELECT info FROM types WHERE code=2"));
        // Program fields come back joined as name|path|param.
        Assert.Equal("ed|/usr/bin/ed|-s", Scalar("SELECT name || '|' || path || '|' || param FROM programs"));
    }

    [Fact]
    public void ExportAndImportReportWhatFailsAndKeepTheLinesReadBeforeABadOne()
    {
        StartWith(Rec(1, "A", "/a"));
        // An unknown column makes the export query fail, and the message carries the database's
        // error after the fixed text.
        Transfer(false, "titles", Path.Combine(dir, "t.txt"), "nosuchcolumn = 1");
        Assert.StartsWith("エクスポートに失敗しました。", Messages.Single());
        Assert.True(Messages[0].Length > "エクスポートに失敗しました。".Length);   // with the database's message

        string bad = Path.Combine(dir, "bad.txt");
        // The middle line's key is not a number. The line before it is kept, while the line after
        // it is never imported.
        File.WriteAllText(bad, "5\tOK\t/ok\t\tG\tC\t\t0\t0\t0\r\nx\tBad\t/b\t\tG\tC\t\t0\t0\t0\r\n6\tLate\t/l\t\tG\tC\t\t0\t0\t0\r\n", sjis);
        Transfer(true, "titles", bad);
        Assert.Equal(new[] { "インポートに失敗しました。" }, Messages);
        Assert.Equal(1, Count("n=5"));
        Assert.Equal(0, Count("n=6"));

        File.WriteAllText(bad, "1\tAgain\t/a\t\tG\tC\t\t0\t0\t0\r\n", sjis);   // a key already there
        Transfer(true, "titles", bad);
        Assert.StartsWith("インポートに失敗しました。", Messages.Single());
        // The failure message includes the INSERT statement that hit the duplicate key.
        Assert.Contains("INSERT INTO titles", Messages[0]);

        // A file that cannot be opened (the dialog turns away only a missing one) empties no table.
        string none = Path.Combine(dir, "none.txt");
        Assert.ThrowsAny<IOException>(() => new BackupClass().Restore("titles", none, true));
        Assert.ThrowsAny<IOException>(() => new BackupClass().Restore("types", none, false));
        // Key 1 and the imported key 5 are still there, and the types table keeps its 4 rows.
        Assert.Equal(2, Count("1=1"));
        Assert.Equal(4, (int)Scalar("SELECT count(*) FROM types"));
    }

    [Fact]
    public void BackupCopiesTheDatabaseFileAndRestoreCopiesItBack()
    {
        StartWith(Rec(1, "A", "/a"));
        string copy = Path.Combine(dir, "backup.mdb");
        Run(() => Menu("mnuFileBakcup").PerformClick(), f =>
        {
            Get<BrowseFile>(f, "fileDB").FileName = copy;
            Press(f);
        });
        Assert.Equal(new[] { "バックアップが完了しました。" }, Messages);
        // Adding a row to the copy makes it differ from the live file, so the byte comparison
        // after restore proves the copy came back.
        TitleClass backup = new TitleClass(copy, false);
        backup.Open();
        backup.Insert(Rec(2, "B", "/b"));
        backup.Close();

        Run(() => Menu("mnuFileBakcup").PerformClick(), f =>
        {
            Get<RadioButton>(f, "rbRestore").Checked = true;
            Get<BrowseFile>(f, "fileDB").FileName = copy;
            Press(f);
        });
        Assert.Equal(new[] { "リストアが完了しました。データベースが変更されたので再起動が必要です。" }, Messages);
        // After restore the database file is byte-for-byte the backup.
        Assert.Equal(File.ReadAllBytes(copy), File.ReadAllBytes(Db));
    }

    [Fact]
    public void OpenSendsPictureFoldersAndJpegsToGvvbAndHashItemsThroughTheRunWithDialog()
    {
        string pics = Path.Combine(dir, "pics");
        Directory.CreateDirectory(pics);
        File.WriteAllText(Path.Combine(pics, "a.jpg"), "");
        string data = Path.Combine(dir, "x.dat");
        // A folder of type 1, a jpeg file and a record whose info sends btnRun to the run-command
        // dialog, which RunCommand fills below.
        StartWith(Rec(1, "Pics", pics, 1), Rec(2, "Jpeg", Path.Combine(pics, "a.jpg")), Rec(3, "Hash", data, 0, "#== run"));
        Assert.Equal(Beside("Gvvb.exe"), form.Gv);
        form.Gv = "/bin/true";   // Gvvb.exe is not beside the test host
        foreach (string caption in new[] { "Pics", "Jpeg" })
        {
            Select(caption);
            Run(() => Button("btnRun").PerformClick());
            Assert.Empty(Messages);
            // Both the folder and the jpeg go to Gv with the bare path as the whole argument
            // string.
            Assert.Equal(new[] { "/bin/true", caption == "Pics" ? pics : Path.Combine(pics, "a.jpg") }, new[] { Started.FileName, Started.Arguments });
        }

        Select("Hash");
        RunCommand("btnRun", "-a ", " -z", pics);
        Assert.Empty(Messages);
        // The parameters typed with extra spaces still give single spaces around the quoted path,
        // the same result as the unspaced parameters in the next test.
        Assert.Equal(new[] { "/bin/true", "-a \"" + data + "\" -z", pics }, new[] { Started.FileName, Started.Arguments, Started.WorkingDirectory });
    }

    [Fact]
    public void RunWithAChosenProgramHandsItThePathAndRemembersTheProgram()
    {
        StartWith(Rec(1, "A", Path.Combine(dir, "a.txt")));
        Select("A");
        Run(() => Button("btnRunWith").PerformClick(), f =>
        {
            Get<ComboBox>(f, "cmbPath").Text = "/bin/true";
            Press(f);
        });
        Assert.Empty(Messages);
        // The working directory is the program's folder. The program is stored in programs under
        // its file name without the folder.
        Assert.Equal(new[] { "/bin/true", Path.Combine(dir, "a.txt"), "/bin" }, new[] { Started.FileName, Started.Arguments, Started.WorkingDirectory });
        Assert.Equal("true", Scalar("SELECT name FROM programs WHERE path='/bin/true'"));
    }

    [Fact]
    public void RunACommandStartsItWithTheParametersAroundTheQuotedPath()
    {
        string path = Path.Combine(dir, "my file.txt");
        StartWith(Rec(1, "A", path));
        Select("A");
        RunCommand("btnRunWith2", "-a", "-z", dir);
        Assert.Empty(Messages);
        Assert.Equal(new[] { "/bin/true", "-a \"" + path + "\" -z", dir }, new[] { Started.FileName, Started.Arguments, Started.WorkingDirectory });
    }

    [Fact]
    public void OpenPlaceEditAndTheEditorReachTheirProgramsWithOnlyTheirOwnArgumentsAndVerb()
    {
        // A copy of /bin/true named Hidemaru.exe under a redirected ProgramFiles makes the
        // Hidemaru menu item available. The finally block puts the variable back.
        string programFiles = Environment.GetEnvironmentVariable("ProgramFiles");
        Directory.CreateDirectory(Path.Combine(dir, "Hidemaru"));
        File.Copy("/bin/true", Path.Combine(dir, "Hidemaru", "Hidemaru.exe"));
        Environment.SetEnvironmentVariable("ProgramFiles", dir);
        try
        {
            string path = Path.Combine(dir, "note.txt");
            File.WriteAllText(path, "");
            StartWith(Rec(1, "Note", path));
            Select("Note");
            // Every launcher shares process1: each one after another starts with its own arguments and verb.
            RunCommand("btnRunWith2", "-x");
            Run(() => Button("btnOpenPlace").PerformClick());   // Mono hands no folder to a desktop opener
            Assert.Equal(new[] { dir, "", "" }, new[] { Started.FileName, Started.Arguments, Started.Verb });
            // Running the command again leaves -x on process1, so the edit launch must clear it
            // for the check to pass.
            RunCommand("btnRunWith2", "-x");
            Run(() => Button("btnEdit").PerformClick());
            Assert.Equal(new[] { path, "", "edit" }, new[] { Started.FileName, Started.Arguments, Started.Verb });

            Assert.True(Menu("mnuOpenWithHidemaru").Available);
            Run(() => Menu("mnuOpenWithHidemaru").PerformClick());
            Assert.Empty(Messages);
            // The Hidemaru path is joined with backslashes under ProgramFiles, and the document
            // path is quoted.
            Assert.Equal(new[] { dir + "\\Hidemaru\\Hidemaru.exe", "\"" + path + "\"", "" }, new[] { Started.FileName, Started.Arguments, Started.Verb });
        }
        finally
        {
            Environment.SetEnvironmentVariable("ProgramFiles", programFiles);
        }
    }

    [Fact]
    public void SelectedItemsBecomeAPlaylistThatOpensAgainAndIsSaved()
    {
        StartWith(Rec(1, "A", "/m/a.mp3"), Rec(2, "B", "/m/b.mp3"), Rec(3, "C", "/m/c.mp3"));
        // Ensures the first command finds no playlist and reports that.
        File.Delete(playlist);
        Run(() => Menu("mnuOpenLastPlaylist").PerformClick());
        Assert.Equal(new[] { "プレイリストは存在しません。" }, Messages);

        Select("A", "C");
        Run(() => Menu("mnuOpenAsPlaylist").PerformClick());   // Mono hands no document to a player
        // Selected paths are written in list order, each ending in CRLF.
        Assert.Equal("/m/a.mp3\r\n/m/c.mp3\r\n", File.ReadAllText(playlist));
        // The form builds the started path with a backslash separator.
        string started = Application.UserAppDataPath + "\\Playlist.m3u";
        Assert.Equal(started, Started.FileName);
        // Clearing the name shows that reopening the last playlist sets it again.
        Started.FileName = "";
        Run(() => Menu("mnuOpenLastPlaylist").PerformClick());
        Assert.Equal(started, Started.FileName);

        string saved = Path.Combine(dir, "saved.m3u");
        F<SaveFileDialog>("saveFileDialog1").InitialDirectory = dir;   // Mono's default, the desktop, may not exist
        // ChooseFile answers the save dialog with the target path.
        Run(() => Menu("mnuSavePlaylist").PerformClick(), ChooseFile(saved));
        Assert.Equal(new[] { "プレイリストを" + saved + "に保存しました。" }, Messages);
        // The saved playlist is a copy of the current one.
        Assert.Equal(File.ReadAllText(playlist), File.ReadAllText(saved));
    }

    [Fact]
    public void ToolMenuStartsAccess2007WithTheQuotedDatabaseAndGvvcAndRenameAllBesideTits()
    {
        StartWith();
        Assert.False(Menu("mnuToolGVVC").Available);   // only shown when the program is beside Tits
        // The confirmation is answered Yes, and the database path is handed over quoted.
        Run(() => Menu("mnuToolAccess2007").PerformClick(), Answer(DialogResult.Yes));
        Assert.Equal(new[] { Beside("Access2007.exe"), "\"" + Db + "\"" }, new[] { Started.FileName, Started.Arguments });
        // PerformClick still runs the hidden item's command, which starts GVVC.exe with no
        // arguments.
        Run(() => Menu("mnuToolGVVC").PerformClick());
        Assert.Equal(new[] { Beside("GVVC.exe"), "" }, new[] { Started.FileName, Started.Arguments });
        Run(() => Menu("mnuToolRenameAll").PerformClick());
        // Rename-all only reports the missing-files message.
        Assert.Equal(new[] { "必要なファイルがインストールされていません。" }, Messages);
    }

    [Fact]
    public void ListenerStartsTitsHttpBesideTitsAsThePreferenceSays()
    {
        StartWith();
        // With the preference off, the listener is set to start in a normal window.
        Document.settings.WebMinimized = false;
        Run(() => Menu("mnuWebStartPause").PerformClick());
        Assert.Equal(new[] { Beside("TitsHttp.exe"), Application.StartupPath }, new[] { Listener.FileName, Listener.WorkingDirectory });
        Assert.Equal(ProcessWindowStyle.Normal, Listener.WindowStyle);
        // Not beside the test host: the start fails, and menu and button stay ready to start.
        Assert.StartsWith("すでにリスナは停止しています。", Messages.Single());
        Assert.Equal(new[] { "リスナスタート", "リスナスタート" }, new[] { Menu("mnuWebStartPause").Text, Button("btnWeb").Text });
    }

    [Fact]
    public void ListenerStopsFromTheToolbarAndMenuAndButtonFollowItWhenItEnds()
    {
        StartWith(Rec(1, "A", "/a"));
        Process listener = F<Process>("TitsHttp");
        foreach (string seconds in new[] { "0.2", "30" })   // ending by itself, then stopped
        {
            // A sleeping process runs under the TitsHttp process object, so its exit drives the
            // form's handling: the short sleep ends by itself, the long one is stopped by the
            // button.
            listener.StartInfo = new ProcessStartInfo("/bin/sleep", seconds) { UseShellExecute = false };
            listener.Start();
            Menu("mnuWebStartPause").Text = Button("btnWeb").Text = "リスナ停止";   // as after a start
            if (seconds == "30") Run(() => Button("btnWeb").PerformClick());
            Assert.True(listener.WaitForExit(5000));
            // Texts are reset from the exit handling, so events are pumped for up to two seconds
            // until the button reads ready again.
            for (int i = 0; i < 100 && Button("btnWeb").Text != "リスナスタート"; i++)
            {
                Application.DoEvents();
                System.Threading.Thread.Sleep(20);
            }
            // Neither ending raises a message, and both texts return to the start label.
            Assert.Empty(Messages);
            Assert.Equal(new[] { "リスナスタート", "リスナスタート" }, new[] { Menu("mnuWebStartPause").Text, Button("btnWeb").Text });
        }
    }

    [Fact]
    public void ListenerPreferencesAreKeptAndAutoStartTriesTheListenerAtTheNextStart()
    {
        StartWith(Rec(1, "A", "/a"));
        Run(() => Menu("mnuWebPreferrence").PerformClick(), f =>
        {
            Get<CheckBox>(f, "chkAutoStart").Checked = true;
            Get<CheckBox>(f, "chkMinimized").Checked = false;
            Press(f);
        });
        // Saving preferences starts nothing by itself.
        Assert.Equal("", Listener.FileName);   // nothing started yet
        Close();
        // Settings are read back anew, so the checked values show they were stored.
        NewSettings();
        Assert.True(Document.settings.WebAutoStart);
        Assert.False(Document.settings.WebMinimized);
        Document.titles = null;
        Start();
        Assert.Equal(Beside("TitsHttp.exe"), Listener.FileName);
        Assert.Empty(Messages);   // a listener that does not start is passed over
    }

    [Fact]
    public void HelpContentsOpenTheHelpFile()
    {
        StartWith();
        string viewer = Environment.GetEnvironmentVariable("MONO_HELP_VIEWER");
        Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", "touch");   // Mono's help viewer is named by this variable
        try
        {
            Run(() => Menu("mnuHelpContent").PerformClick());
            string chm = Path.Combine(dir, "Tits.chm");
            // The viewer runs in its own process, so this waits up to five seconds, 250 tries of
            // 20 ms, for touch to create the file.
            for (int i = 0; i < 250 && !File.Exists(chm); i++) System.Threading.Thread.Sleep(20);
            Assert.True(File.Exists(chm));
        }
        finally
        {
            Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", viewer);
        }
    }

    [Fact]
    public void DatabaseInformationAndTheAboutBoxShow()
    {
        StartWith(Rec(1, "A", "/a"), Rec(2, "B", "/b", 0, "", "D"));
        // The information form opens without blocking, so it is found among the open forms and
        // closed after its text is read.
        Menu("mnuHelpDB").PerformClick();
        FormDBInfo info = Application.OpenForms.OfType<FormDBInfo>().Single();
        string text = Controls(info).OfType<TextBox>().Single().Text;
        info.Close();
        Assert.Contains("接続中: " + Db, text);
        Assert.Contains("テーブル titles: 2 行", text);
        // Two rows in categories C and D give two categories.
        Assert.Contains("分類: 2", text);

        Form about = null;
        string shown = null;
        Run(() => Menu("mnuAbout1").PerformClick(), f =>
        {
            about = f;
            shown = string.Join("\n", Controls(f).OfType<Label>().Select(l => l.Text));
            // Setting the result closes the modal about box.
            f.DialogResult = DialogResult.OK;
        });
        Assert.IsType<AboutBox1>(about);
        // The about box labels show the application's version.
        Assert.Contains("バージョン " + Application.ProductVersion, shown);
    }
}
