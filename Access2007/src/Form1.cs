/*
 * Opens an Access database through the MSAccess wrapper, runs SQL typed into the command box and
 * writes the results to the read-only output box. A connection can be opened from the menu or at
 * load from the static dbPath. A successful connection stores the path in settings and enables the
 * command box, the close item and the history item. Text containing SELECT is shown as a header
 * line plus tab-separated rows; any other text reports an affected-row count. Each command that
 * runs without an exception is appended to the HistoryForm, which can send a selection back
 * through SetCommand.
 */
using System;
using System.Data;
using System.Text;
using System.IO;
using System.Windows.Forms;

namespace Access2007
{
    public partial class Form1 : Form
    {
        private HistoryForm history;
        /// <summary>
        /// Form1_Load connects automatically only when this names an existing file; otherwise the
        /// path saved in settings is just preselected in the open dialog.
        /// </summary>
        public static string dbPath = "";
        private MSAccess access = new MSAccess();
        public Form1()
        {
            InitializeComponent();
        }

        private void mnuOpenAccess_Click(object sender, EventArgs e)
        {
            if (openFileDialog1.ShowDialog() == DialogResult.OK)
            {
                // If Connect throws, the settings and menu states stay unchanged and only a
                // message is shown, though access.FileName already holds the new path.
                try
                {
                    access.FileName = openFileDialog1.FileName;
                    access.Connect();
                    Properties.Settings.Default.DbPath = access.FileName;
                    Properties.Settings.Default.Save();
                    textBox1.AppendText("接続しました。\r\n");
                    sLabel1.Text = openFileDialog1.FileName + "に接続中。";
                    txtCommand.Enabled = true;
                    txtCommand.Clear();
                    mnuCloseAccess.Enabled = true;
                    mnuHistory.Enabled = true;
                    mnuOpenAccess.Enabled = false;
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message, "エラー");
                }
            }
        }

        private void mnuCloseAccess_Click(object sender, EventArgs e)
        {
            // Any state other than Closed counts as connected here, so a broken connection is
            // closed as well.
            if (access.State != ConnectionState.Closed || access.State == ConnectionState.Broken)
            {
                access.Close();
                textBox1.AppendText("切断しました。\r\n");
                sLabel1.Text = "接続されていません。";
                mnuOpenAccess.Enabled = true;
            }
        }

        private void mnuAppExit_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void mnuScreenClear_Click(object sender, EventArgs e)
        {
            textBox1.Clear();
        }

        private void mnuQuery_Click(object sender, EventArgs e)
        {
            // With no open connection, F5 or Enter does nothing and shows no message.
            if (access.State == ConnectionState.Open)
            {
                try
                {
                    // The test is a case-insensitive substring match anywhere in the text, so a
                    // statement such as UPDATE t SET note='select' is sent to Query rather than
                    // Execute.
                    if (txtCommand.Text.IndexOf("SELECT", StringComparison.OrdinalIgnoreCase) >= 0)
                    {
                        DataSet ds = access.Query(txtCommand.Text);
                        // Only the first table of the returned set is printed.
                        DataTable dt = ds.Tables[0];
                        StringBuilder s = new StringBuilder();
                        // Each column name is followed by '=', so columns Id and Name give the
                        // header line "Id=Name=".
                        foreach (DataColumn dc in dt.Columns)
                        {
                            s.Append(dc.ColumnName);
                            s.Append("=");
                        }
                        textBox1.AppendText(s.ToString() + "\r\n");
                        foreach (DataRow dr in dt.Rows)
                        {
                            // Each row's values are joined with tabs, including a trailing tab,
                            // and end in CRLF.
                            s = new StringBuilder();
                            for (int i = 0; i < dt.Columns.Count; i++)
                            {
                                s.Append(dr[i].ToString());
                                s.Append("\t");
                            }
                            s.Append("\r\n");
                            textBox1.AppendText(s.ToString());
                        }
                    }
                    else
                    {
                        int result = access.Execute(txtCommand.Text);
                        MessageBox.Show("実行の結果、" + result.ToString() + "行のレコードが変更、追加または削除されました。", "結果");
                    }
                    // Reached only when Query or Execute did not throw, so a failing command is
                    // not recorded.
                    history.AddNew(txtCommand.Text);
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message, "エラー");
                }
            }
        }

        private void mnuSQL_Click(object sender, EventArgs e)
        {
            if (openFileDialog1.ShowDialog() == DialogResult.OK)
            {
                try
                {
                    // The file is decoded as Shift_JIS only to echo it into the output; RunSQL is
                    // given the path, not this text.
                    StreamReader sr = new StreamReader(openFileDialog1.FileName, Encoding.GetEncoding("Shift_JIS"));
                    string s = sr.ReadToEnd();
                    textBox1.AppendText(s);
                    sr.Close();
                    access.RunSQL(openFileDialog1.FileName);
                    textBox1.AppendText("\r\n" + openFileDialog1.FileName + "を実行しました。\r\n");
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message, "エラー");
                }
            }
        }

        private void mnuProvider_Click(object sender, EventArgs e)
        {
            DialogProvider dlg = new DialogProvider();
            if (dlg.ShowDialog() == DialogResult.OK)
            {
                Properties.Settings.Default.Provider = dlg.Provider;
                Properties.Settings.Default.Save();
                // The provider is set before any reconnect so that Connect uses it.
                access.Provider = dlg.Provider;
                // Only an open connection is rebuilt with the new provider; a closed one uses it
                // at its next open.
                if (access.State == ConnectionState.Open)
                {
                    // Closing first lets Connect open again with the new Provider; if that fails,
                    // the menus and status return to the disconnected state.
                    access.Close();
                    try
                    {
                        access.Connect();
                        statusLabel1.Text = "再接続しました。";
                        txtCommand.Enabled = true;
                    }
                    catch (Exception ex)
                    {
                        MessageBox.Show("例外を検出。" + ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        sLabel1.Text = "接続されていません。";
                        mnuOpenAccess.Enabled = true;
                    }
                }
            }
        }

        private void Form1_Load(object sender, EventArgs e)
        {
            // Settings are applied before any connect attempt below, so an automatic connection
            // uses the saved provider.
            access.Provider = Properties.Settings.Default.Provider;
            openFileDialog1.FileName = Properties.Settings.Default.DbPath;
            txtCommand.Enabled = false;
            // Created here so that AddNew in mnuQuery_Click always has a target; its Load, which
            // merges the saved history file, runs only at its first Show.
            history = new HistoryForm();
            history.setCommand = new SetCommandDelegate(SetCommand);
            try
            {
                if (File.Exists(dbPath))
                {
                    openFileDialog1.FileName = dbPath;
                    access.FileName = openFileDialog1.FileName;
                    access.Connect();
                    Properties.Settings.Default.DbPath = access.FileName;
                    Properties.Settings.Default.Save();
                    textBox1.AppendText("接続しました。\r\n");
                    sLabel1.Text = openFileDialog1.FileName + "に接続中。";
                    txtCommand.Enabled = true;
                    txtCommand.Clear();
                    mnuCloseAccess.Enabled = true;
                    mnuHistory.Enabled = true;
                    mnuOpenAccess.Enabled = false;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "エラー");
            }
        }

        private void Form1_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (access.State == ConnectionState.Open)
            {
                access.Close();
            }
        }

        private void mnuMenuQuery_DropDownOpening(object sender, EventArgs e)
        {
            // Recomputed each time the menu opens, because the connection can open or close
            // between openings.
            mnuQuery.Enabled = access.State == ConnectionState.Open;
            mnuSQL.Enabled = mnuQuery.Enabled;
        }

        private void mnuHistory_Click(object sender, EventArgs e)
        {
            // HistoryForm cancels a user's close and only hides, so the same instance is normally
            // reused here.
            if (history == null)
            {
                history = new HistoryForm();
                history.setCommand = new SetCommandDelegate(SetCommand);
            }
            history.Show();
            history.BringToFront();
        }
        /// <summary>
        /// Called by HistoryForm through its delegate to put a selected command into the command
        /// box.
        /// </summary>
        public void SetCommand(string cmd)
        {
            txtCommand.Text = cmd;
        }

        private void txtCommand_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Return)
            {
                // Enter goes through the same handler as the menu item, including its
                // open-connection check.
                mnuQuery_Click(sender, e);
            }
        }

        private void mnuClearSQL_Click(object sender, EventArgs e)
        {
            txtCommand.Clear();
        }

        private void mnuTextClear_Click(object sender, EventArgs e)
        {
            textBox1.Clear();
        }

        private void Form1_Resize(object sender, EventArgs e)
        {
            // Fills the space between the output box and the command box, leaving one pixel; for
            // example, txtCommand.Top 354 and textBox1.Top 26 give a height of 327.
            textBox1.Height = txtCommand.Top - textBox1.Top - 1;
        }
    }
}
