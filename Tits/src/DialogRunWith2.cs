/*
 * Four text rows are built, with a file browser attached to the command row, and the properties
 * return their raw, untrimmed text. The OK check always returns true, so any property may come
 * back empty after OK.
 */
using System.Drawing;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// Asks for a command line around the item's path: Command, Parameter1 (before the path),
    /// Parameter2 (after it) and the WorkingDirectory. Every field may stay empty.
    /// </summary>
    public class DialogRunWith2 : Dialog {
        private TextBox txtCommand;
        private TextBox txtParameter1;
        private TextBox txtParameter2;
        private TextBox txtWorkingDirectory;
        private OKCancel okCancel1;

        public DialogRunWith2() {
            this.Text = "コマンドを指定して実行";
            this.ClientSize = new Size(500, 172);
            this.txtCommand = new TextBox();
            // The browser's filter puts *.exe first, so it opens showing programs; the second
            // entry shows all files.
            AddRow("コマンド", this.txtCommand, BrowseButton(this.txtCommand, new OpenFileDialog { Title = "コマンドの選択",
                Filter = "プログラム (*.exe)|*.exe|すべてのファイル (*.*)|*.*" }));
            this.txtParameter1 = AddRow("パラメータ1 (パスの前)", new TextBox());
            this.txtParameter2 = AddRow("パラメータ2 (パスの後)", new TextBox());
            this.txtWorkingDirectory = AddRow("作業フォルダ", new TextBox());
            this.okCancel1 = AddOKCancel(() => true);
        }

        public string Command {
            get { return txtCommand.Text; }
        }

        public string Parameter1 {
            get { return txtParameter1.Text; }
        }

        public string Parameter2 {
            get { return txtParameter2.Text; }
        }

        public string WorkingDirectory {
            get { return txtWorkingDirectory.Text; }
        }
    }
}
