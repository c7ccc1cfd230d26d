/*
 * Runs the main window of TitsHttp, which starts and stops an HttpClass server on localhost at the
 * configured port and serves the configured home folder. The current HttpClass instance, or null,
 * is the state that decides which buttons are enabled and what the title says. Server messages
 * arrive on the server's thread and are moved to the UI thread before the list shows them.
 * Requests for files the server cannot handle are opened on this machine. Preferences are saved on
 * OK, and minimizing can hide the window into the tray.
 */
using System;
using System.Diagnostics;
using System.Windows.Forms;
using TitsHttp.Properties;

namespace TitsHttp
{
    //TitsHttpのメインウィンドウ：サービスの開始・停止、状態表示、設定
    public partial class MainForm : Form
    {
        private HttpClass http;

        public MainForm()
        {
            InitializeComponent();
        }

        private void MainForm_Load(object sender, EventArgs e)
        {
            if (Settings.Default.AutoStart)
            {
                StartService();
            }
            ShowState();
        }

        private void StartService()
        {
            try
            {
                int port = Settings.Default.Port;
                http = new HttpClass("http://localhost:" + port + "/", port, Settings.Default.HomeDirectory);
                http.OnNotify += new NotifyStatus(http_OnNotify);
                http.OnUnknownFile += new NotifyUnknownFile(http_OnUnknownFile);
                http.Open();
            }
            catch (Exception ex)
            {
                // After a failure the reference is cleared, so the start button stays enabled.
                http = null;
                MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void StopService()
        {
            if (http != null)
            {
                http.Close();
                //要求待ちになる前はCloseできないので、開いたままにする
                if (!http.Opened) http = null;
            }
        }

        private void ShowState()
        {
            btnStart.Enabled = http == null;
            btnStop.Enabled = http != null;
            // The title and the tray tooltip get the same text, such as "TitsHttp - ポート8088".
            notifyIcon1.Text = Text = "TitsHttp - " + (http == null ? "停止中" : "ポート" + Settings.Default.Port);
        }

        //HttpClassのスレッドから呼ばれる
        private void http_OnNotify(string msg)
        {
            BeginInvoke(new MethodInvoker(delegate
            {
                lstStatus.Items.Add(msg);
                // Setting TopIndex keeps the newest message in view.
                lstStatus.TopIndex = lstStatus.Items.Count - 1;
            }));
        }

        //処理できないファイルは、このマシンで開く
        private bool http_OnUnknownFile(string path)
        {
            try
            {
                // The return value tells HttpClass whether the file was opened here.
                Process.Start(path);
                return true;
            }
            catch (Exception ex)
            {
                // The notification goes through the same BeginInvoke path as the server's own
                // messages.
                http_OnNotify(path + "を開けません。" + ex.Message);
                return false;
            }
        }

        private void btnStart_Click(object sender, EventArgs e)
        {
            StartService();
            ShowState();
        }

        private void btnStop_Click(object sender, EventArgs e)
        {
            StopService();
            ShowState();
        }

        private void btnPreference_Click(object sender, EventArgs e)
        {
            using (DialogPreference dlg = new DialogPreference())
            {
                dlg.AutoStart = Settings.Default.AutoStart;
                dlg.Port = Settings.Default.Port;
                dlg.HomeDirectory = Settings.Default.HomeDirectory;
                dlg.UseIconTray = Settings.Default.UseIconTray;
                if (dlg.ShowDialog(this) == DialogResult.OK)
                {
                    Settings.Default.AutoStart = dlg.AutoStart;
                    // The new port is saved, and the service uses it at its next start.
                    Settings.Default.Port = dlg.Port;
                    Settings.Default.HomeDirectory = dlg.HomeDirectory;
                    Settings.Default.UseIconTray = dlg.UseIconTray;
                    Settings.Default.Save();
                    ShowState();
                }
            }
        }

        //最小化したときアイコントレイに格納する
        private void MainForm_Resize(object sender, EventArgs e)
        {
            // Hiding the window happens only when the tray option is on. Otherwise the window
            // minimizes as usual.
            if (WindowState == FormWindowState.Minimized && Settings.Default.UseIconTray)
            {
                Hide();
                notifyIcon1.Visible = true;
            }
        }

        private void notifyIcon1_DoubleClick(object sender, EventArgs e)
        {
            notifyIcon1.Visible = false;
            //Monoは最小化のままのウィンドウを表示すると再び最小化する：状態を戻し、ウィンドウマネージャの応答を待ってから表示する
            WindowState = FormWindowState.Normal;
            // The wait lasts at most 50 steps of 10 ms, about half a second.
            for (int i = 0; i < 50 && WindowState == FormWindowState.Minimized; i++)
            {
                Application.DoEvents();
                System.Threading.Thread.Sleep(10);
            }
            Show();
        }

        private void MainForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Closing the window stops the server and removes the tray icon.
            StopService();
            notifyIcon1.Visible = false;
        }
    }
}
