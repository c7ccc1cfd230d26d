using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// Shows every image of the tree's image list; SelectedIndex is the one picked for a node.
    /// </summary>
    public class DialogSelectNodeIcon : Dialog {
        private IContainer components;
        private ListView listView1;
        private OKCancel okCancel1;
        private ErrorProvider errorProvider1;

        public DialogSelectNodeIcon(ImageList imageList) {
            this.InitializeComponent();
            this.listView1.LargeImageList = imageList;
            for (int i = 0; i < imageList.Images.Count; i++) {
                this.listView1.Items.Add(i.ToString(), i);
            }
            this.okCancel1.OnButtonClick += new OKCancel.OKCancelDelegate((buttons) => {
                if (buttons == OKCancel.Buttons.OK) {
                    errorProvider1.Clear();
                    if (SelectedIndex < 0) {
                        errorProvider1.SetError(listView1, "アイコンが選択されていません。");
                        return;
                    }
                    this.DialogResult = DialogResult.OK;
                }
                else {
                    this.DialogResult = DialogResult.Cancel;
                }
            });
        }

        public int SelectedIndex {
            get { return listView1.SelectedIndices.Count > 0 ? listView1.SelectedIndices[0] : -1; }
        }

        private void listView1_DoubleClick(object sender, EventArgs e) {
            if (SelectedIndex >= 0) {
                this.DialogResult = DialogResult.OK;
            }
        }

        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent() {
            this.components = new Container();
            this.listView1 = new ListView();
            this.okCancel1 = new OKCancel();
            this.errorProvider1 = new ErrorProvider(this.components);
            this.SuspendLayout();
            this.listView1.SetBounds(12, 12, 300, 180);
            this.listView1.View = View.LargeIcon;
            this.listView1.MultiSelect = false;
            this.listView1.HideSelection = false;
            this.listView1.DoubleClick += new EventHandler(this.listView1_DoubleClick);
            this.okCancel1.SetBounds(108, 200, 210, 41);
            this.errorProvider1.ContainerControl = this;
            this.AutoScaleDimensions = new SizeF(6F, 12F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(336, 246);
            this.Controls.AddRange(new Control[] { this.listView1, this.okCancel1 });
            this.Text = "アイコンの選択";
            this.ResumeLayout(false);
        }
    }
}
