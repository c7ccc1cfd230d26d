using System;
using System.Drawing;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// Asks whether the file list of a directory or volume, stored into the item's info field,
    /// takes in its subdirectories too.
    /// </summary>
    public class DialogGetDirs : Dialog {
        private Label label1;
        private TextBox txtDirectory;
        private CheckBox chkSubDirectory;
        private OKCancel okCancel1;

        public DialogGetDirs() {
            this.InitializeComponent();
            this.okCancel1.OnButtonClick += new OKCancel.OKCancelDelegate((buttons) => {
                this.DialogResult = (buttons == OKCancel.Buttons.OK) ? DialogResult.OK : DialogResult.Cancel;
            });
        }

        public string SearchDirectory {
            get { return txtDirectory.Text; }
            set { txtDirectory.Text = value; }
        }

        public bool SearchSubDirectory {
            get { return chkSubDirectory.Checked; }
            set { chkSubDirectory.Checked = value; }
        }

        private void InitializeComponent() {
            this.label1 = new Label();
            this.txtDirectory = new TextBox();
            this.chkSubDirectory = new CheckBox();
            this.okCancel1 = new OKCancel();
            this.SuspendLayout();
            this.label1.SetBounds(12, 12, 420, 14);
            this.label1.Text = "このディレクトリのファイル一覧を取得して情報フィールドに格納します。";
            this.txtDirectory.SetBounds(12, 32, 420, 19);
            this.txtDirectory.ReadOnly = true;
            this.chkSubDirectory.SetBounds(12, 60, 300, 20);
            this.chkSubDirectory.Text = "サブディレクトリも含める";
            this.okCancel1.SetBounds(224, 90, 210, 41);
            this.AutoScaleDimensions = new SizeF(6F, 12F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(446, 134);
            this.Controls.AddRange(new Control[] { this.label1, this.txtDirectory, this.chkSubDirectory, this.okCancel1 });
            this.Text = "(サブ)ディレクトリ一覧の取得";
            this.ResumeLayout(false);
        }
    }
}
