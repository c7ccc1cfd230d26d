/*
 * Sets up the on-disk world the HTTP tests run against, and a live server over it. Catalogue lays
 * out sample files in a fresh temp folder and fills a copy of the template database with titles
 * that point at them. Server copies the exe beside a Tits.ini naming that database, writes user
 * settings where Mono looks for them, starts the exe and polls until it answers. HomeServer does
 * the same with a home directory. Disposal runs in reverse: the process is stopped before the
 * folder is deleted.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Net.Sockets;
using System.Reflection;
using System.Security.Cryptography;
using System.Text;
using System.Threading;
using Mono.Data.Sqlite;

// A database made from the template, holding a title of each type, and their files, in a temp folder.
public class Catalogue : IDisposable
{
    /// <summary>
    /// The build output folder comes from assembly metadata keyed "SuiteOut". First throws if the
    /// attribute is missing.
    /// </summary>
    public static readonly string SuiteOut = typeof(Catalogue).Assembly.GetCustomAttributes<AssemblyMetadataAttribute>().First(a => a.Key == "SuiteOut").Value;
    /// <summary>
    /// A new GUID in "N" form gives each fixture its own folder, so tests can run side by side.
    /// </summary>
    public readonly string Dir = Path.Combine(Path.GetTempPath(), "thttp" + Guid.NewGuid().ToString("N"));
    public string Db { get { return P("tits.mdb"); } }

    /// <summary>
    /// The imgs folder has a thumb subfolder holding only 1.jpg, so ShowDirectory shows a grid in
    /// which 2.jpg and 3.jpg get the placeholder image. The plain folder has no thumb subfolder and
    /// is shown as a list.
    /// </summary>
    public Catalogue()
    {
        foreach (string d in new[] { "imgs/thumb", "plain", "home/cgi-bin", "app" }) Directory.CreateDirectory(P(d));
        foreach (string f in new[] { "a.jpg", "imgs/1.jpg", "imgs/2.jpg", "imgs/3.jpg", "imgs/thumb/1.jpg", "plain/x.jpg", "plain/y.jpg", "plain/x&y=z.jpg" })
        {
            using (Bitmap b = new Bitmap(8, 6)) b.Save(P(f), ImageFormat.Jpeg);
        }
        // Written in Shift_JIS because ShowTextFile reads it that way, and "<b> & z" lets a test
        // check the HtmlText escaping.
        File.WriteAllText(P("t.txt"), "日本語 <b> & z", Encoding.GetEncoding("Shift_JIS"));
        // Mono hands no document to a desktop opener (GAPS.md): these two are scripts, so that their
        // run shows that Process.Start was given their path.
        Script("h.html", "touch " + P("h.ran"));
        Script("other.zip", "touch " + P("other.ran"));
        File.WriteAllText(P("other.bin"), "x");
        Script("home/cgi-bin/hello.cgi", "printf 'Content-Type: text/html\\r\\n\\r\\n<p>cgi %s</p>' \"$1\"");
        Process.Start("ln", "-s /bin/echo " + P("home/cgi-bin/echo.cgi")).WaitForExit();   // no interpreter line
        File.WriteAllText(P("home/index.html"), "<p>own home</p>");
        // The template database is copied first so that the tables exist before the inserts below.
        File.Copy(Path.Combine(SuiteOut, "TITS2.mdb"), Db);
        object[][] rows =
        {
            new object[] { 1, "赤い画像", P("a.jpg"), "山田", "写真", "red info", 0, 20240105 },
            new object[] { 2, "テキスト", P("t.txt"), "鈴木", "文書", "text info", 0, 20240210 },
            new object[] { 3, "ウェブ", P("h.html"), "鈴木", "文書", "", 0, 20240315 },
            new object[] { 4, "画像集", P("imgs"), "山田", "写真", "", 1, 20240420 },
            new object[] { 5, "普通の集", P("plain"), "山田", "写真", "", 1, 20240525 },
            new object[] { 6, "サイト", "http://example.invalid/", "佐藤", "文書", "", 3, 20240630 },
            new object[] { 7, "その他", P("other.zip"), "佐藤", "文書", "", 0, 20240705 },
            new object[] { 8, "開けない", P("other.bin"), "佐藤", "文書", "", 0, 20240805 },
            new object[] { 9, "消えた", P("gone.jpg"), "佐藤", "雑", "", 0, 20241005 },
            new object[] { 10, "鼠の絵", P("plain/y.jpg"), "トム&ジェリー", "写真", "", 0, 20241105 },
        };
        using (SqliteConnection c = new SqliteConnection("Data Source=" + Db))
        {
            c.Open();
            SqliteCommand cmd = c.CreateCommand();
            cmd.CommandText = "INSERT INTO categories VALUES ('写真'), ('文書')";
            cmd.ExecuteNonQuery();
            // The column list is written out so that the eight values of each row bind in order to
            // the positional "?" parameters.
            cmd.CommandText = "INSERT INTO titles (n, caption, path, author, category, info, type, tstamp) VALUES (?, ?, ?, ?, ?, ?, ?, ?)";
            foreach (object[] row in rows)
            {
                // Parameters are cleared for each row; otherwise each row would add eight more to
                // the last row's.
                cmd.Parameters.Clear();
                foreach (object v in row) cmd.Parameters.Add(new SqliteParameter { Value = v });
                cmd.ExecuteNonQuery();
            }
            cmd.Parameters.Clear();
            // tag is set afterwards because the insert's column list leaves it out.
            cmd.CommandText = "UPDATE titles SET tag = 5 WHERE n IN (2, 4)";
            cmd.ExecuteNonQuery();
        }
    }

    /// <summary>
    /// Resolves a name relative to the fixture folder; "/" in names such as "imgs/1.jpg" works as a
    /// separator on the Unix hosts these tests run on.
    /// </summary>
    public string P(string name)
    {
        return Path.Combine(Dir, name);
    }

    /// <summary>
    /// The script is marked executable, with the wait, before it is returned, so a test cannot run
    /// it too early.
    /// </summary>
    private void Script(string name, string line)
    {
        File.WriteAllText(P(name), "#!/bin/sh\n" + line + "\n");
        Process.Start("chmod", "+x " + P(name)).WaitForExit();
    }

    /// <summary>
    /// Binding to port 0 lets the OS pick an unused loopback port, which is read and then released
    /// for the server to take.
    /// </summary>
    public static int FreePort()
    {
        TcpListener l = new TcpListener(IPAddress.Loopback, 0);
        l.Start();
        int port = ((IPEndPoint)l.LocalEndpoint).Port;
        l.Stop();
        return port;
    }

    /// <summary>
    /// Encodes the way the pages do, with Encoding.Default and Base64, so tests can build the same
    /// command arguments.
    /// </summary>
    public static string B64(string s)
    {
        return Convert.ToBase64String(Encoding.Default.GetBytes(s));
    }

    /// <summary>Waits (by default up to 5 s) for what another process does.</summary>
    public static bool Until(Func<bool> done, int tries = 100)
    {
        // 100 tries with a 50 ms pause gives the documented 5 s default; the method returns false
        // if done never holds.
        for (int i = 0; i < tries; i++)
        {
            if (done()) return true;
            Thread.Sleep(50);
        }
        return false;
    }

    /// <summary>
    /// Deletes the whole fixture folder recursively. Server overrides this and stops the process
    /// first, because the exe runs from inside this folder.
    /// </summary>
    public virtual void Dispose()
    {
        Directory.Delete(Dir, true);
    }
}

// TitsHttp.exe started as Tits starts it, from a folder of its own with Tits.ini beside it, and
// stopped as Tits stops it, by killing the process. Its settings start the service at launch.
public class Server : Catalogue
{
    /// <summary>
    /// The proxy is turned off so that requests to localhost go straight to the server under test.
    /// </summary>
    public readonly HttpClient Client = new HttpClient(new HttpClientHandler { UseProxy = false }) { Timeout = TimeSpan.FromSeconds(20) };
    public readonly string Url;
    private readonly Process process;

    public Server() : this(false) { }

    /// <summary>
    /// withHome chooses whether the HomeDirectory setting points at the fixture's home folder or
    /// stays empty.
    /// </summary>
    protected Server(bool withHome)
    {
        string home = withHome ? P("home") : "";
        int port = FreePort();
        Url = "http://localhost:" + port + "/";
        string exe = P("app/TitsHttp.exe");
        File.Copy(Path.Combine(SuiteOut, "TitsHttp.exe"), exe);
        File.Copy(Path.Combine(SuiteOut, "Null.jpg"), P("app/Null.jpg"));
        File.WriteAllText(P("app/Tits.ini"), "DBPath=" + Db);
        // Mono keeps user settings in $XDG_DATA_HOME/<company>/<exe>_Url_<SHA-1 of the exe's URL>/user.config.
        string hash = string.Concat(SHA1.Create().ComputeHash(Encoding.UTF8.GetBytes("file://" + exe)).Select(b => b.ToString("x2")));
        // The folder name has to match the hash Mono computes from the exe's file URL, or the
        // settings below would be ignored.
        string config = P("share/TitsHttp/TitsHttp.exe_Url_" + hash);
        Directory.CreateDirectory(config);
        // AutoStart True with the free port makes the exe start serving at launch, without anyone
        // pressing a button.
        File.WriteAllText(Path.Combine(config, "user.config"), "<configuration><configSections><sectionGroup name=\"userSettings\" type=\"System.Configuration.UserSettingsGroup, System\">"
            + "<section name=\"TitsHttp.Properties.Settings\" type=\"System.Configuration.ClientSettingsSection, System\" /></sectionGroup></configSections>"
            + "<userSettings><TitsHttp.Properties.Settings><setting name=\"AutoStart\" serializeAs=\"String\"><value>True</value></setting>"
            + "<setting name=\"Port\" serializeAs=\"String\"><value>" + port + "</value></setting>"
            + "<setting name=\"HomeDirectory\" serializeAs=\"String\"><value>" + home + "</value></setting></TitsHttp.Properties.Settings></userSettings></configuration>");
        // UseShellExecute false is required so that the environment variables set below reach the
        // child process.
        ProcessStartInfo psi = new ProcessStartInfo("mono", "TitsHttp.exe") { WorkingDirectory = P("app"), UseShellExecute = false };
        psi.EnvironmentVariables["XDG_DATA_HOME"] = P("share");
        psi.EnvironmentVariables["MONO_IOMAP"] = "all";
        process = Process.Start(psi);
        // Polls config.cmd for up to 200 × 100 ms = 20 s. If the server never answers, the
        // constructor returns anyway, and the first request in the test fails.
        for (int i = 0; i < 200 && !Answers(Url + "config.cmd"); i++) Thread.Sleep(100);
    }

    public bool Answers(string url)
    {
        // A refused connection surfaces through Result as AggregateException and counts as not
        // answering, the same as a non-success status.
        try { return Client.GetAsync(url).Result.IsSuccessStatusCode; }
        catch (AggregateException) { return false; }
    }

    public string Get(string path)
    {
        // GetStringAsync fails on a non-success status, and that failure reaches the test through
        // Result.
        return Client.GetStringAsync(Url + path).Result;
    }

    public override void Dispose()
    {
        // Stops the server first and waits for it to exit, so its files are released before
        // base.Dispose deletes the folder.
        if (!process.HasExited) process.Kill();
        process.WaitForExit();
        Client.Dispose();
        base.Dispose();
    }
}

// The same, with a home directory that serves its own files and CGI scripts.
public class HomeServer : Server
{
    /// <summary>
    /// Passes true, so the server serves the fixture's home folder, with its own index.html and
    /// cgi-bin scripts.
    /// </summary>
    public HomeServer() : base(true) { }
}
