using System;
using System.Drawing;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// Modeless window that shows an item's info text (Content) for editing; 保存 hands the text to
    /// OnUpdateInfo. The main window keeps one instance, so closing only hides it.
    /// </summary>
    public class FormInfomation : Form {
        public delegate void UpdateInfo(string info);
        public UpdateInfo OnUpdateInfo;

        private TextBox txtContent;
        private Panel panel1;
        private Button btnSave;
        private Button btnClose;

        public FormInfomation() {
            this.InitializeComponent();
        }

        public string Content {
            get { return txtContent.Text; }
            set { txtContent.Text = value; }
        }

        public string Title {
            get { return this.Text; }
            set { this.Text = value; }
        }

        private void btnSave_Click(object sender, EventArgs e) {
            if (OnUpdateInfo != null) {
                OnUpdateInfo(txtContent.Text);
            }
        }

        private void btnClose_Click(object sender, EventArgs e) {
            this.Visible = false;
        }

        private void FormInfomation_FormClosing(object sender, FormClosingEventArgs e) {
            if (e.CloseReason == CloseReason.UserClosing) {
                e.Cancel = true;
                this.Visible = false;
            }
        }

        private void InitializeComponent() {
            this.txtContent = new TextBox();
            this.panel1 = new Panel();
            this.btnSave = new Button();
            this.btnClose = new Button();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            this.txtContent.Dock = DockStyle.Fill;
            this.txtContent.Multiline = true;
            this.txtContent.ScrollBars = ScrollBars.Both;
            this.txtContent.WordWrap = false;
            this.panel1.Dock = DockStyle.Bottom;
            this.panel1.Height = 40;
            this.panel1.Controls.AddRange(new Control[] { this.btnSave, this.btnClose });
            this.btnSave.SetBounds(8, 6, 82, 28);
            this.btnSave.Text = "保存";
            this.btnSave.Click += new EventHandler(this.btnSave_Click);
            this.btnClose.SetBounds(96, 6, 82, 28);
            this.btnClose.Text = "閉じる";
            this.btnClose.Click += new EventHandler(this.btnClose_Click);
            this.AutoScaleDimensions = new SizeF(6F, 12F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(520, 360);
            this.Controls.Add(this.txtContent);
            this.Controls.Add(this.panel1);
            this.ShowInTaskbar = false;
            this.Text = "情報";
            this.FormClosing += new FormClosingEventHandler(this.FormInfomation_FormClosing);
            this.panel1.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
