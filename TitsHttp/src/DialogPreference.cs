/*
 * Edits the TitsHttp preferences: auto start, port, home folder and the tray icon. The caller
 * fills the properties before showing the dialog and reads them back after OK. Setting Port also
 * records it as the current port. OK then accepts that port even if it is in use, while any other
 * port must be free.
 */
using System;
using System.Windows.Forms;

namespace TitsHttp
{
	public partial class DialogPreference : System.Windows.Forms.Form
  	{

    public DialogPreference()
    {
      InitializeComponent();
    }
    private void DialogPreference_Load(object sender, System.EventArgs e)
    {
    }
    private void btnClose_Click(object sender, System.EventArgs e)
    {
        Close();
    }
    public bool AutoStart {
        get { return chkAuto.Checked; } 
        set { chkAuto.Checked = value; }
    }
    public int Port {
        get {
            // An empty or non-numeric entry reads as 8088.
            int port = 8088;
            if (!int.TryParse(txtPort.Text, out port)) port = 8088;
            return port;
        }
        set { txtPort.Text = value.ToString();
           // Remembering the port that was set lets OK accept the port the running service already
           // holds.
           portBefore = value;
        } 
    }
    public string HomeDirectory { 
        get {
            return txtDirectory.Text;
        }
        set {
            txtDirectory.Text = value;
        }
    }
    public bool UseIconTray { 
        get {  return chkIconTray.Checked; }
        set { chkIconTray.Checked = value; }
    }

    int portBefore;
    
    /// <summary>
    /// The chosen folder goes into the text box only when the folder browser returns OK.
    /// </summary>
    private void button1_Click(object sender, EventArgs e)
    {
        if (folderBrowserDialog1.ShowDialog() == DialogResult.OK)
        {
            txtDirectory.Text = folderBrowserDialog1.SelectedPath;
        }
    }
    private void btnOK_Click(object sender, EventArgs e)
    {
        int port = 8088;

        // For an empty field, port keeps its initial 8088.
        if (txtPort.Text == "")
        {
            if (MessageBox.Show("ポートが空欄です。ポート番号8088を仮定します。", "確認", MessageBoxButtons.OKCancel,
                MessageBoxIcon.Information) == DialogResult.Cancel)
            {
                return;
            }
        }
        else if (!int.TryParse(txtPort.Text, out port))
        {
            if (MessageBox.Show("ポート番号が不正です。ポート番号8088を仮定します。", "確認", MessageBoxButtons.OKCancel,
                MessageBoxIcon.Information) == DialogResult.Cancel)
            {
                return;
            }
            // TryParse leaves 0 when it fails, so the default has to be set again.
            port = 8088;
        }

        // The check only refuses a port that HttpClass.IsPortOccupied reports in use and that
        // differs from the one set through Port. For example, with 8088 set earlier, 8088 passes
        // even while the running service holds it.
        if (HttpClass.IsPortOccupied(port) == true && port != portBefore)
        {
            MessageBox.Show("指定したポート番号は使用されています。", "エラー", MessageBoxButtons.OK,
                MessageBoxIcon.Error);
            return;
        }
        DialogResult = DialogResult.OK;
        Close();
    }
  }
}
