/*
 * Titles and sizes the form, then hands it to DialogCategory.EditTable for the types table and its
 * code column, built from a TypesClass factory.
 */
using System.Drawing;

namespace Tits {
    /// <summary>
    /// types テーブル (オブジェクト区分の番号と名前) を編集するダイアログ。追加と削除はすぐにテーブルに書く
    /// </summary>
    public class DialogType : Dialog {
        public DialogType() {
            this.Text = "オブジェクト区分の編集";
            this.ClientSize = new Size(340, 300);
            DialogCategory.EditTable(this, () => new TypesClass(), "types", "code", true, "番号", "名前");
        }
    }
}
