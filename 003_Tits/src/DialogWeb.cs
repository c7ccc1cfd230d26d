using System;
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
            this.InitializeComponent();
            this.okCancel1.OnButtonClick += new OKCancel.OKCancelDelegate((buttons) => {
                this.DialogResult = (buttons == OKCancel.Buttons.OK) ? DialogResult.OK : DialogResult.Cancel;
            });
        }

        public bool WebAutoStart {
            get { return chkAutoStart.Checked; }
            set { chkAutoStart.Checked = value; }
        }

        public bool StartWithMinimized {
            get { return chkMinimized.Checked; }
            set { chkMinimized.Checked = value; }
        }

        private void InitializeComponent() {
            this.chkAutoStart = new CheckBox();
            this.chkMinimized = new CheckBox();
            this.okCancel1 = new OKCancel();
            this.SuspendLayout();
            this.chkAutoStart.SetBounds(20, 16, 300, 20);
            this.chkAutoStart.Text = "TITS の起動時にリスナを開始する";
            this.chkMinimized.SetBounds(20, 44, 300, 20);
            this.chkMinimized.Text = "リスナを最小化して起動する";
            this.okCancel1.SetBounds(118, 76, 210, 41);
            this.AutoScaleDimensions = new SizeF(6F, 12F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(340, 120);
            this.Controls.AddRange(new Control[] { this.chkAutoStart, this.chkMinimized, this.okCancel1 });
            this.Text = "リスナ設定";
            this.ResumeLayout(false);
        }
    }
}
