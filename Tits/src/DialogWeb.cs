/*
 * Two checkbox rows are read and written directly by the properties, so values set before showing
 * become the initial state. The OK check always passes.
 */
using System.Drawing;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// Listener (TitsHttp) preferences: start it with Tits, and start it minimised.
    /// </summary>
    public class DialogWeb : Dialog {
        private CheckBox chkAutoStart;
        private CheckBox chkMinimized;
        private OKCancel okCancel1;

        public DialogWeb() {
            this.Text = "リスナ設定";
            this.ClientSize = new Size(340, 120);
            // The empty label leaves the caption on the checkbox itself.
            this.chkAutoStart = AddRow("", new CheckBox { Text = "TITS の起動時にリスナを開始する" });
            this.chkMinimized = AddRow("", new CheckBox { Text = "リスナを最小化して起動する" });
            this.okCancel1 = AddOKCancel(() => true);
        }

        public bool WebAutoStart {
            get { return chkAutoStart.Checked; }
            set { chkAutoStart.Checked = value; }
        }

        public bool StartWithMinimized {
            get { return chkMinimized.Checked; }
            set { chkMinimized.Checked = value; }
        }
    }
}
