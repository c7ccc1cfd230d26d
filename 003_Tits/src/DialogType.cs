using System.Drawing;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// types テーブル (オブジェクト区分の番号と名前) を表で編集するダイアログ。OK で書き戻す
    /// </summary>
    public class DialogType : Dialog {
        private DataGridView grid;
        private TypesClass types;

        public DialogType() {
            this.Text = "オブジェクト区分の編集";
            this.ClientSize = new Size(320, 300);
            this.types = new TypesClass();
            this.grid = DialogCategory.EditTable(this, types, "番号", "名前");
            AddOKCancel(() => DialogCategory.SaveTable(this, grid, types));
            this.grid.BringToFront();
        }
    }
}
