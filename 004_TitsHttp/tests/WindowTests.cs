using System;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Windows.Forms;
using TitsHttp;
using TitsHttp.Properties;
using Xunit;
using static UiDriver;

// The main window: its buttons clicked in the running TitsHttp.exe, and the preference dialog
// through its handlers in this process.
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

    // Clicks a button of the window (again, if the window took no click yet) until the service
    // answers or not.
    private static bool Press(WindowServer w, string window, string xy, bool answers)
    {
        return Catalogue.Until(() =>
        {
            w.Xdotool("mousemove --window " + window + " " + xy + " click 1");
            return Catalogue.Until(() => w.Answers(w.Url + "index.cmd") == answers, 20);
        }, 5);
    }

    [Fact]
    public void StartsAtLaunchWhereSetAndStopsAndStartsFromTheWindow()
    {
        using (WindowServer w = WindowServer.Start())
        {
            Assert.True(w.Answers(w.Url + "index.cmd"));
            string window = w.Xdotool("search --sync --onlyvisible --name ^TitsHttp").Split('\n')[0];
            for (int i = 0; i < 3; i++)
            {
                Assert.True(Press(w, window, "122 14", false), "停止 " + i);
                Assert.True(Press(w, window, "41 14", true), "開始 " + i);
            }
        }
    }

    [Fact]
    public void PreferencesRefuseAPortInUseTakeAnEmptyOrBadPortAs8088AndAreKept()
    {
        form = new MainForm();
        form.Show();
        TcpListener busy = new TcpListener(IPAddress.Loopback, 0);
        busy.Start();
        int port = ((IPEndPoint)busy.LocalEndpoint).Port;
        Run(() => Click(form, "btnPreference_Click"), Enter(port.ToString()), Answer(DialogResult.OK), Enter(""));
        busy.Stop();
        Assert.Equal(new[] { "指定したポート番号は使用されています。", "ポートが空欄です。ポート番号8088を仮定します。", "ポート番号が不正です。ポート番号8088を仮定します。" }, Messages);
        Assert.Equal(8088, Settings.Default.Port);
        Assert.Equal("/srv/home", Settings.Default.HomeDirectory);
        Assert.True(Settings.Default.AutoStart && Settings.Default.UseIconTray);

        Run(() => Click(form, "btnPreference_Click"), Enter("x"));
        Assert.Equal("ポート番号が不正です。ポート番号8088を仮定します。", Messages.Single());
        Assert.Equal(8088, Settings.Default.Port);

        string shown = null;
        Run(() => Click(form, "btnPreference_Click"), f => { shown = ((DialogPreference)f).Port + " " + ((DialogPreference)f).HomeDirectory; Enter("9000", false)(f); });
        Assert.Equal("8088 /srv/home", shown);
        Assert.Equal(8088, Settings.Default.Port);
    }
}
