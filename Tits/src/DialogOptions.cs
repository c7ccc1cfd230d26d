/*
 * Lets the user pick the list's icon size from fixed short values, adding the stored size when it
 * is not among them so it can be shown as selected. The OK check writes a changed size to
 * Document.settings and marks the settings dirty. It calls setIconSize when one is set and returns
 * true.
 */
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

        private ComboBox cmbIconSize;
        private OKCancel okCancel1;

        public DialogOptions() {
            this.Text = "オプション";
            this.ClientSize = new Size(286, 96);
            this.cmbIconSize = AddRow("アイコンのサイズ (ピクセル)", new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList });
            // The items are boxed shorts; Contains and SelectedItem compare boxed values, which
            // match only values of the same type.
            this.cmbIconSize.Items.AddRange(new object[] { (short)16, (short)24, (short)32, (short)48, (short)64, (short)96, (short)128, (short)256 });
            if (!this.cmbIconSize.Items.Contains(Document.settings.IconSize)) {
                this.cmbIconSize.Items.Add(Document.settings.IconSize);
            }
            this.cmbIconSize.SelectedItem = Document.settings.IconSize;
            this.okCancel1 = AddOKCancel(() => {
                short size = (short)this.cmbIconSize.SelectedItem;
                // An unchanged size leaves IsDirty alone, but the callback below still runs.
                if (size != Document.settings.IconSize) {
                    Document.settings.IconSize = size;
                    Document.settings.IsDirty = true;
                }
                if (setIconSize != null) {
                    setIconSize(size);
                }
                return true;
            });
        }
    }
}
