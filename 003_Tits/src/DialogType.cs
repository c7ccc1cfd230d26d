using System.Drawing;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// types テーブル (オブジェクト区分の番号と名前) を編集するダイアログ。OK で書き戻す
    /// </summary>
    public class DialogType : Dialog {
        private TypesClass types;

        public DialogType() {
            this.Text = "オブジェクト区分の編集";
            this.ClientSize = new Size(340, 300);
            this.types = new TypesClass();
            Button btnDelete = DialogCategory.EditTable(this, types, "番号", "名前");
            AddOKCancel(() => DialogCategory.SaveTable(types));
            this.okCancel.Parent.Controls.Add(btnDelete);
        }
    }
}
