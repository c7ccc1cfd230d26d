using System.Drawing;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// Asks whether the file list of a directory or volume, stored into the item's info field,
    /// takes in its subdirectories too.
    /// </summary>
    public class DialogGetDirs : Dialog {
        private TextBox txtDirectory;
        private CheckBox chkSubDirectory;
        private OKCancel okCancel1;

        public DialogGetDirs() {
            this.Text = "(サブ)ディレクトリ一覧の取得";
            this.ClientSize = new Size(446, 134);
            this.Controls.Add(new Label { Dock = DockStyle.Top, Height = 24, Padding = new Padding(8, 8, 8, 0),
                Text = "このディレクトリのファイル一覧を取得して情報フィールドに格納します。" });
            this.txtDirectory = AddRow("", new TextBox { ReadOnly = true });
            this.chkSubDirectory = AddRow("", new CheckBox { Text = "サブディレクトリも含める" });
            this.okCancel1 = AddOKCancel(() => true);
        }

        public string SearchDirectory {
            get { return txtDirectory.Text; }
            set { txtDirectory.Text = value; }
        }

        public bool SearchSubDirectory {
            get { return chkSubDirectory.Checked; }
            set { chkSubDirectory.Checked = value; }
        }
    }
}
