/*
 * The tests drive MainForm and its preference dialog inside this process. The constructor sets the
 * settings the form reads to fixed values before each test, and Dispose closes any form a test
 * opened and resets Settings. Handlers are called by name through UiDriver, whose Run hands each
 * modal window to the next answer in turn. Whether the service is running is checked from outside,
 * by downloading a page.
 */
using System;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Windows.Forms;
using TitsHttp;
using TitsHttp.Properties;
using Xunit;
using static UiDriver;

// The main window and its preference dialog, through their handlers in this process.
public class WindowTests : IDisposable
{
    private MainForm form;

    public WindowTests()
    {
        Settings.Default.AutoStart = false;
        Settings.Default.Port = 8088;
        Settings.Default.HomeDirectory = "";
        Settings.Default.UseIconTray = false;
    }

    public void Dispose()
    {
        if (form != null) form.Close();
        Settings.Default.Reset();
    }

    /// <summary>
    /// Fills in the given port, the home directory /srv/home and both check boxes, then presses OK,
    /// or Close when ok is false.
    /// </summary>
    private static Action<Form> Enter(string port, bool ok = true)
    {
        return f =>
        {
            Get<TextBox>(f, "txtPort").Text = port;
            Get<TextBox>(f, "txtDirectory").Text = "/srv/home";
            Get<CheckBox>(f, "chkAuto").Checked = Get<CheckBox>(f, "chkIconTray").Checked = true;
            // Clicked once this answer is done: the click may open message boxes of its own.
            f.BeginInvoke(new MethodInvoker(Get<Button>(f, ok ? "btnOK" : "btnClose").PerformClick));
        };
    }

    // Whether the service answers on url; a stopped one refuses the connection.
    private static bool Answers(string url)
    {
        try
        {
            using (WebClient client = new WebClient { Proxy = null }) client.DownloadString(url);
            return true;
        }
        catch (WebException)
        {
            return false;
        }
    }

    [Fact]
    public void StartsAtLaunchWhereSetAndStopsAndStartsFromTheWindow()
    {
        using (Catalogue c = new Catalogue())
        {
            // TitsHttp reads Tits.ini beside itself, here the test host, as Tits writes it there.
            string ini = System.IO.Path.Combine(Application.StartupPath, "Tits.ini");
            // Any existing ini is kept here so that the finally block can restore it afterwards.
            string before = System.IO.File.Exists(ini) ? System.IO.File.ReadAllText(ini) : null;
            System.IO.File.WriteAllText(ini, "DBPath=" + c.Db);
            try
            {
                Settings.Default.AutoStart = true;
                // A free port keeps this service from clashing with another listener on the
                // machine.
                Settings.Default.Port = Catalogue.FreePort();
                string url = "http://localhost:" + Settings.Default.Port + "/index.cmd";
                form = new MainForm();
                form.Show();
                // With AutoStart on, the service already answers right after Show, before any
                // button is clicked.
                Assert.True(Answers(url));
                for (int i = 0; i < 3; i++)
                {
                    // The service stops only once it waits for a request: click again until it has.
                    Assert.True(Catalogue.Until(() => { Click(form, "btnStop_Click"); return !Answers(url); }), "停止 " + i);
                    Click(form, "btnStart_Click");
                    Assert.True(Answers(url), "開始 " + i);
                }
            }
            finally
            {
                if (before == null) System.IO.File.Delete(ini);
                else System.IO.File.WriteAllText(ini, before);
            }
        }
    }

    [Fact]
    public void PreferencesRefuseAPortInUseTakeAnEmptyOrBadPortAs8088AndAreKept()
    {
        form = new MainForm();
        form.Show();
        // Port 0 lets the system choose a free port, which stays taken until busy.Stop.
        TcpListener busy = new TcpListener(IPAddress.Loopback, 0);
        busy.Start();
        int port = ((IPEndPoint)busy.LocalEndpoint).Port;
        // The busy port is refused with a message box, which is answered OK. The dialog then opens
        // again and gets an empty port, and that message box is closed by Run because no answers
        // remain.
        Run(() => Click(form, "btnPreference_Click"), Enter(port.ToString()), Answer(DialogResult.OK), Enter(""));
        busy.Stop();
        Assert.Equal(new[] { "指定したポート番号は使用されています。", "ポートが空欄です。ポート番号8088を仮定します。" }, Messages);
        Assert.Equal(8088, Settings.Default.Port);
        Assert.Equal("/srv/home", Settings.Default.HomeDirectory);
        Assert.True(Settings.Default.AutoStart && Settings.Default.UseIconTray);

        // A port that is not a number is replaced by 8088, with its own message.
        Run(() => Click(form, "btnPreference_Click"), Enter("x"));
        Assert.Equal("ポート番号が不正です。ポート番号8088を仮定します。", Messages.Single());
        Assert.Equal(8088, Settings.Default.Port);

        string shown = null;
        // This dialog is read before being closed with Close, so it shows the kept values and
        // leaves Port unchanged.
        Run(() => Click(form, "btnPreference_Click"), f => { shown = ((DialogPreference)f).Port + " " + ((DialogPreference)f).HomeDirectory; Enter("9000", false)(f); });
        Assert.Equal("8088 /srv/home", shown);
        Assert.Equal(8088, Settings.Default.Port);
    }

    [Fact]
    public void MinimisedToTheTrayAndBackByDoubleClick()
    {
        // Only a window manager minimises a window: one runs on this display for the test.
        using (System.Diagnostics.Process wm = System.Diagnostics.Process.Start("openbox", "--sm-disable"))
        {
            try
            {
                Settings.Default.UseIconTray = true;
                form = new MainForm();
                form.Show();
                NotifyIcon icon = Get<NotifyIcon>(form, "notifyIcon1");
                // Minimising is retried, with events pumped, until the form has been hidden to the
                // tray icon.
                Assert.True(Catalogue.Until(() => { form.WindowState = FormWindowState.Minimized; Application.DoEvents(); return icon.Visible; }));
                Assert.False(form.Visible);
                Click(form, "notifyIcon1_DoubleClick");
                // The lambda never succeeds, so Until only pumps events for a while, letting the
                // restore be handled.
                Catalogue.Until(() => { Application.DoEvents(); return false; }, 10);
                Assert.True(form.Visible && !icon.Visible);
                Assert.Equal(FormWindowState.Normal, form.WindowState);
            }
            finally
            {
                // The window manager is stopped even when an assertion fails.
                wm.Kill();
            }
        }
    }
}
