using System;
using System.Text;
using System.Windows.Forms;
using System.IO;

namespace Access2007
{
    public partial class HistoryForm : Form
    {
        public string FileName;
        public HistoryForm()
        {
            InitializeComponent();
        }
        public SetCommandDelegate setCommand;

        /// <summary>
        /// Cancelling a user's close and hiding keeps this instance alive, so Form1 can show it
        /// again; an exit or shutdown lets it close. The text is saved to the per-user file on
        /// every close.
        /// </summary>
        private void HistoryForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            File.WriteAllText(FileName, textBox1.Text, Encoding.GetEncoding("Shift_JIS"));
            if (e.CloseReason == CloseReason.UserClosing)
            {
                e.Cancel = true;
                this.Visible = false;
            }
        }

        private void HistoryForm_Load(object sender, EventArgs e)
        {
            // Load runs on first Show, so FileName is set before any close can save.
            FileName = Application.UserAppDataPath + @"\History.txt";
            if (File.Exists(FileName))
            {
                // Commands added before the first Show follow the saved ones.
                string saved = File.ReadAllText(FileName, Encoding.GetEncoding("Shift_JIS"));
                textBox1.Text = textBox1.Text == "" ? saved : saved + "\r\n" + textBox1.Text;
            }
        }
        public void AddNew(string cmd)
        {
            // The first entry gets no leading line break; later ones are joined with CRLF.
            if (textBox1.Text == "")
            {
                textBox1.Text = cmd;
                return;
            }
            textBox1.Text += "\r\n" + cmd;
        }
        private void mnuSelect_Click(object sender, EventArgs e)
        {
            if (textBox1.SelectedText == "")
            {
                MessageBox.Show("SQLコマンドを選択してください。", "エラー");
                return;
            }
            if (setCommand != null)
            {
                setCommand(textBox1.SelectedText);
            }
        }

        private void mnuCopy_Click(object sender, EventArgs e)
        {
            textBox1.Copy();
        }

        private void mnuRemove_Click(object sender, EventArgs e)
        {
            textBox1.SelectedText = "";
        }

        private void mnuRemoveAll_Click(object sender, EventArgs e)
        {
            textBox1.Clear();
        }

        private void mnuClose_Click(object sender, EventArgs e)
        {
            Close();
        }
    }
}
