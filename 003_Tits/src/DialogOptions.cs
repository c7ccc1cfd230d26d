using System;
using System.Drawing;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// Options: the icon size of the list's icon view. OK stores it in the settings and hands it
    /// to the main window through setIconSize.
    /// </summary>
    public class DialogOptions : Dialog {
        public delegate void SetIconSize(short size);
        public SetIconSize setIconSize;

        private Label label1;
        private ComboBox cmbIconSize;
        private OKCancel okCancel1;

        public DialogOptions() {
            this.InitializeComponent();
            this.cmbIconSize.Items.AddRange(new object[] { (short)16, (short)24, (short)32, (short)48, (short)64, (short)96, (short)128, (short)256 });
            if (!this.cmbIconSize.Items.Contains(Document.settings.IconSize)) {
                this.cmbIconSize.Items.Add(Document.settings.IconSize);
            }
            this.cmbIconSize.SelectedItem = Document.settings.IconSize;
            this.okCancel1.OnButtonClick += new OKCancel.OKCancelDelegate((buttons) => {
                if (buttons == OKCancel.Buttons.OK) {
                    short size = (short)this.cmbIconSize.SelectedItem;
                    if (size != Document.settings.IconSize) {
                        Document.settings.IconSize = size;
                        Document.settings.IsDirty = true;
                    }
                    if (setIconSize != null) {
                        setIconSize(size);
                    }
                    this.DialogResult = DialogResult.OK;
                }
                else {
                    this.DialogResult = DialogResult.Cancel;
                }
            });
        }

        private void InitializeComponent() {
            this.label1 = new Label();
            this.cmbIconSize = new ComboBox();
            this.okCancel1 = new OKCancel();
            this.SuspendLayout();
            this.label1.SetBounds(12, 19, 150, 14);
            this.label1.Text = "アイコンのサイズ (ピクセル)";
            this.cmbIconSize.SetBounds(170, 16, 80, 20);
            this.cmbIconSize.DropDownStyle = ComboBoxStyle.DropDownList;
            this.okCancel1.SetBounds(64, 50, 210, 41);
            this.AutoScaleDimensions = new SizeF(6F, 12F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(286, 96);
            this.Controls.AddRange(new Control[] { this.label1, this.cmbIconSize, this.okCancel1 });
            this.Text = "オプション";
            this.ResumeLayout(false);
        }
    }
}
