using System;
using System.IO;
using System.Windows.Forms;
using Tits;
using Xunit;
using static UiDriver;

/// <summary>
/// Starts MainForm in-process as the program does, in a temp folder holding the template, and cleans up.
/// </summary>
public abstract class TitsFixture : IDisposable
{
    protected readonly string dir = Path.Combine(Path.GetTempPath(), "tits" + Guid.NewGuid().ToString("N"));
    protected readonly string cwd = Environment.CurrentDirectory;
    // Tits writes Tits.ini beside the program, here the test host's folder: it goes again after each test.
    protected readonly string ini = Path.Combine(Application.StartupPath, "Tits.ini");
    protected readonly bool hadIni;
    protected MainForm form;

    protected TitsFixture()
    {
        // The template TITS2.mdb is looked up in the current folder; the database goes to dir/user.
        Directory.CreateDirectory(Path.Combine(dir, "user"));
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TITS2.mdb"), Path.Combine(dir, "TITS2.mdb"));
        Environment.CurrentDirectory = dir;
        hadIni = File.Exists(ini);
        Tits.Properties.Settings.Default.Reset();
        NewSettings();
        Document.titles = null;
    }

    public void Dispose()
    {
        Close();
        Tits.Properties.Settings.Default.Reset();
        foreach (string name in new[] { "NodeMarks.txt", "ViewHistory.xml" })
        {
            File.Delete(Path.Combine(Application.UserAppDataPath, name));
        }
        if (!hadIni) File.Delete(ini);
        Environment.CurrentDirectory = cwd;
        Directory.Delete(dir, true);
    }

    protected string Db { get { return Path.Combine(dir, "user", "TITS2.mdb"); } }

    protected static void NewSettings()
    {
        Document.settings = new SettingClass();
        Document.settings.DBPath = Path.Combine(Environment.CurrentDirectory, "user", "TITS2.mdb");
    }

    protected void Start(params Action<Form>[] answers)
    {
        form = new MainForm();
        Run(() => form.Show(), answers);
    }

    protected void Close()
    {
        if (form == null) return;
        Run(() => form.Close());
        form.Dispose();
        form = null;
    }

    protected T F<T>(string name) { return Get<T>(form, name); }
    protected TreeView Tree { get { return F<TreeView>("treeView1"); } }
    protected ListView List { get { return F<ListView>("listView1"); } }
    protected string Status { get { return F<ToolStripStatusLabel>("statusLabel2").Text; } }

    protected static void OK(Form dialog)
    {
        Call(Get<OKCancel>(dialog, "okCancel"), "btnOK_Click", null, EventArgs.Empty);
    }

    /// <summary>Starts connected to dir/user/TITS2.mdb holding the given rows (n, caption, path, author, category).</summary>
    protected void StartWith(params object[][] rows)
    {
        File.Copy("TITS2.mdb", Db);
        TitleClass titles = new TitleClass(Db, false);
        titles.Open();
        foreach (object[] r in rows)
        {
            titles.Insert(new TitleClass.TitleRecord { n = (int)r[0], caption = (string)r[1], path = (string)r[2], author = (string)r[3], category = (string)r[4] });
        }
        titles.Close();
        Document.settings.AutoConnect = true;
        Start();
    }

    protected int Count(string where)
    {
        Document.titles.CommandObject.CommandText = "SELECT count(*) FROM titles WHERE " + where;
        return (int)Document.titles.CommandObject.ExecuteScalar();
    }
}
