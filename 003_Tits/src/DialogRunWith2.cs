using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Tits {
    /// <summary>
    /// Asks for a command line around the item's path: Command, Parameter1 (before the path),
    /// Parameter2 (after it) and the WorkingDirectory. Every field may stay empty.
    /// </summary>
    public class DialogRunWith2 : Dialog {
        private Label label1;
        private Label label2;
        private Label label3;
        private Label label4;
        private TextBox txtCommand;
        private TextBox txtParameter1;
        private TextBox txtParameter2;
        private TextBox txtWorkingDirectory;
        private Button btnBrowse;
        private OpenFileDialog openFileDialog1;
        private OKCancel okCancel1;

        public DialogRunWith2() {
            this.InitializeComponent();
            this.okCancel1.OnButtonClick += new OKCancel.OKCancelDelegate((buttons) => {
                this.DialogResult = (buttons == OKCancel.Buttons.OK) ? DialogResult.OK : DialogResult.Cancel;
            });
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

        private void btnBrowse_Click(object sender, EventArgs e) {
            if (openFileDialog1.ShowDialog() == DialogResult.OK) {
                txtCommand.Text = openFileDialog1.FileName;
            }
        }

        private void InitializeComponent() {
            this.label1 = new Label();
            this.label2 = new Label();
            this.label3 = new Label();
            this.label4 = new Label();
            this.txtCommand = new TextBox();
            this.txtParameter1 = new TextBox();
            this.txtParameter2 = new TextBox();
            this.txtWorkingDirectory = new TextBox();
            this.btnBrowse = new Button();
            this.openFileDialog1 = new OpenFileDialog();
            this.okCancel1 = new OKCancel();
            this.SuspendLayout();
            this.label1.SetBounds(12, 15, 130, 14);
            this.label1.Text = "コマンド";
            this.txtCommand.SetBounds(150, 12, 250, 19);
            this.btnBrowse.SetBounds(406, 10, 76, 23);
            this.btnBrowse.Text = "参照...";
            this.btnBrowse.Click += new EventHandler(this.btnBrowse_Click);
            this.label2.SetBounds(12, 43, 130, 14);
            this.label2.Text = "パラメータ1 (パスの前)";
            this.txtParameter1.SetBounds(150, 40, 330, 19);
            this.label3.SetBounds(12, 71, 130, 14);
            this.label3.Text = "パラメータ2 (パスの後)";
            this.txtParameter2.SetBounds(150, 68, 330, 19);
            this.label4.SetBounds(12, 99, 130, 14);
            this.label4.Text = "作業フォルダ";
            this.txtWorkingDirectory.SetBounds(150, 96, 330, 19);
            this.openFileDialog1.Filter = "プログラム (*.exe)|*.exe|すべてのファイル (*.*)|*.*";
            this.openFileDialog1.Title = "コマンドの選択";
            this.okCancel1.SetBounds(274, 126, 210, 41);
            this.AutoScaleDimensions = new SizeF(6F, 12F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(500, 172);
            this.Controls.AddRange(new Control[] { this.label1, this.txtCommand, this.btnBrowse, this.label2, this.txtParameter1,
                this.label3, this.txtParameter2, this.label4, this.txtWorkingDirectory, this.okCancel1 });
            this.Text = "コマンドを指定して実行";
            this.ResumeLayout(false);
        }
    }
}
