using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// Asks for the category that a group node is moved to (NodeName). The list offers the
    /// categories in use and those of the categories table; a new name may be typed.
    /// </summary>
    public class DialogTreeNodeMove : Dialog {
        private IContainer components;
        private Label label1;
        private ComboBox cmbCategory;
        private OKCancel okCancel1;
        private ErrorProvider errorProvider1;

        public DialogTreeNodeMove() {
            this.InitializeComponent();
            try {
                this.cmbCategory.Items.AddRange(Document.titles.GetCategories());
                foreach (DataRow Row in new CategoryClass().Rows) {
                    if (!this.cmbCategory.Items.Contains((string)Row[0])) {
                        this.cmbCategory.Items.Add((string)Row[0]);
                    }
                }
            }
            catch (Exception ex) {
                MessageBox.Show("分類の読み込みに失敗しました。\r\n" + ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            this.okCancel1.OnButtonClick += new OKCancel.OKCancelDelegate((buttons) => {
                if (buttons == OKCancel.Buttons.OK) {
                    errorProvider1.Clear();
                    if (cmbCategory.Text == "") {
                        errorProvider1.SetError(cmbCategory, "移動先の分類が空欄です。");
                        return;
                    }
                    this.DialogResult = DialogResult.OK;
                }
                else {
                    this.DialogResult = DialogResult.Cancel;
                }
            });
        }

        public string NodeName {
            get { return cmbCategory.Text; }
        }

        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent() {
            this.components = new Container();
            this.label1 = new Label();
            this.cmbCategory = new ComboBox();
            this.okCancel1 = new OKCancel();
            this.errorProvider1 = new ErrorProvider(this.components);
            this.SuspendLayout();
            this.label1.SetBounds(12, 19, 90, 14);
            this.label1.Text = "移動先の分類";
            this.cmbCategory.SetBounds(108, 16, 200, 20);
            this.okCancel1.SetBounds(116, 50, 210, 41);
            this.errorProvider1.ContainerControl = this;
            this.AutoScaleDimensions = new SizeF(6F, 12F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(340, 96);
            this.Controls.AddRange(new Control[] { this.label1, this.cmbCategory, this.okCancel1 });
            this.Text = "ノードの移動";
            this.ResumeLayout(false);
        }
    }
}
