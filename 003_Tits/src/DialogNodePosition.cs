using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// Lists the nodes of one tree level by the text the tree shows them with (level 0: the
    /// categories, else the groups of category), so that the main window can go to the one picked
    /// (SelectedItem).
    /// </summary>
    public class DialogNodePosition : Dialog {
        private IContainer components;
        private ListBox listBox1;
        private OKCancel okCancel1;
        private ErrorProvider errorProvider1;

        public DialogNodePosition(int level, string category) {
            this.InitializeComponent();
            if (level == 0) {
                this.Text = "分類の位置";
                foreach (string s in Document.titles.GetCategories()) {
                    this.listBox1.Items.Add(s == "" ? "不明" : s);
                }
            }
            else {
                this.Text = "グループの位置 (" + category + ")";
                foreach (string s in Document.titles.GetAuthors(category)) {
                    this.listBox1.Items.Add(s == "" ? "(null)" : s);
                }
            }
            this.okCancel1.OnButtonClick += new OKCancel.OKCancelDelegate((buttons) => {
                if (buttons == OKCancel.Buttons.OK) {
                    errorProvider1.Clear();
                    if (listBox1.SelectedIndex < 0) {
                        errorProvider1.SetError(listBox1, "ノードが選択されていません。");
                        return;
                    }
                    this.DialogResult = DialogResult.OK;
                }
                else {
                    this.DialogResult = DialogResult.Cancel;
                }
            });
        }

        public string SelectedItem {
            get { return (string)listBox1.SelectedItem; }
        }

        private void listBox1_DoubleClick(object sender, EventArgs e) {
            if (listBox1.SelectedIndex >= 0) {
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
            this.listBox1 = new ListBox();
            this.okCancel1 = new OKCancel();
            this.errorProvider1 = new ErrorProvider(this.components);
            this.SuspendLayout();
            this.listBox1.SetBounds(12, 12, 260, 220);
            this.listBox1.Sorted = true;
            this.listBox1.DoubleClick += new EventHandler(this.listBox1_DoubleClick);
            this.okCancel1.SetBounds(68, 238, 210, 41);
            this.errorProvider1.ContainerControl = this;
            this.AutoScaleDimensions = new SizeF(6F, 12F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(296, 284);
            this.Controls.AddRange(new Control[] { this.listBox1, this.okCancel1 });
            this.ResumeLayout(false);
        }
    }
}
