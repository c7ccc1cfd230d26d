using System;
using System.Windows.Forms;

namespace Access2007
{
    /// <summary>
    /// Chooses the OLE DB provider of the connection.
    /// </summary>
    public partial class DialogProvider : Form
    {
        public DialogProvider()
        {
            InitializeComponent();
            cmbProvider.Text = Properties.Settings.Default.Provider;
        }

        public string Provider
        {
            get { return cmbProvider.Text; }
            set { cmbProvider.Text = value; }
        }
    }
}
