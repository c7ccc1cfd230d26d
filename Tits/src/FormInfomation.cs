/*
 * The text box fills the form above a bottom button row. Save passes the current text to whatever
 * OnUpdateInfo holds at that moment and does nothing when it is null. Content and Title let the
 * owner load text and caption before making the form visible. The Close button and the window's
 * close box only hide the form, so the instance and its text remain for the next use.
 */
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
        /// <summary>
        /// A public delegate field, so an owner replaces the handler by assigning it rather than
        /// adding to it.
        /// </summary>
        public UpdateInfo OnUpdateInfo;

        private TextBox txtContent;

        public FormInfomation() {
            this.Text = "情報";
            this.ClientSize = new Size(520, 360);
            this.ShowInTaskbar = false;
            this.txtContent = new TextBox { Dock = DockStyle.Fill, Multiline = true, ScrollBars = ScrollBars.Both, WordWrap = false };
            Button btnSave = new Button { Text = "保存" };
            Button btnClose = new Button { Text = "閉じる" };
            btnSave.Click += new EventHandler(this.btnSave_Click);
            btnClose.Click += new EventHandler(this.btnClose_Click);
            this.Controls.Add(this.txtContent);
            this.Controls.Add(new FlowLayoutPanel { Dock = DockStyle.Bottom, AutoSize = true, Controls = { btnSave, btnClose } });
            this.FormClosing += new FormClosingEventHandler(this.FormInfomation_FormClosing);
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
            // Other close reasons, such as the owner closing, are let through.
            if (e.CloseReason == CloseReason.UserClosing) {
                e.Cancel = true;
                this.Visible = false;
            }
        }
    }
}
