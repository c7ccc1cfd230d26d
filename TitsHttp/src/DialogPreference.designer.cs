namespace TitsHttp
{
  partial class DialogPreference
  {
    /// <summary>
    /// 必要なデザイナ変数です。
    /// </summary>
    private System.ComponentModel.IContainer components = null;

    /// <summary>
    /// 使用中のリソースをすべてクリーンアップします。
    /// </summary>
    /// <param name="disposing">マネージ リソースが破棄される場合 true、破棄されない場合は false です。</param>
    protected override void Dispose(bool disposing)
    {
      if (disposing && (components != null))
      {
        components.Dispose();
      }
      base.Dispose(disposing);
    }
    #region Windows フォーム デザイナで生成されたコード
    /// <summary>
    /// デザイナ サポートに必要なメソッドです。このメソッドの内容を
    /// コード エディタで変更しないでください。
    /// </summary>
    private void InitializeComponent()
    {
        this.groupBox1 = new System.Windows.Forms.GroupBox();
        this.chkAuto = new System.Windows.Forms.CheckBox();
        this.txtPort = new System.Windows.Forms.TextBox();
        this.label1 = new System.Windows.Forms.Label();
        this.btnClose = new System.Windows.Forms.Button();
        this.btnOK = new System.Windows.Forms.Button();
        this.groupBox2 = new System.Windows.Forms.GroupBox();
        this.button1 = new System.Windows.Forms.Button();
        this.txtDirectory = new System.Windows.Forms.TextBox();
        this.folderBrowserDialog1 = new System.Windows.Forms.FolderBrowserDialog();
        this.chkIconTray = new System.Windows.Forms.CheckBox();
        this.groupBox1.SuspendLayout();
        this.groupBox2.SuspendLayout();
        this.SuspendLayout();
        // 
        // groupBox1
        // 
        this.groupBox1.Controls.Add(this.chkAuto);
        this.groupBox1.Controls.Add(this.txtPort);
        this.groupBox1.Controls.Add(this.label1);
        this.groupBox1.Location = new System.Drawing.Point(20, 18);
        this.groupBox1.Name = "groupBox1";
        this.groupBox1.Size = new System.Drawing.Size(206, 108);
        this.groupBox1.TabIndex = 0;
        this.groupBox1.TabStop = false;
        this.groupBox1.Text = "HTTP";
        // 
        // chkAuto
        // 
        this.chkAuto.AutoSize = true;
        this.chkAuto.Location = new System.Drawing.Point(24, 54);
        this.chkAuto.Name = "chkAuto";
        this.chkAuto.Size = new System.Drawing.Size(166, 16);
        this.chkAuto.TabIndex = 2;
        this.chkAuto.Text = "自動的にサービスを開始する。";
        this.chkAuto.UseVisualStyleBackColor = true;
        // 
        // txtPort
        // 
        this.txtPort.Location = new System.Drawing.Point(88, 20);
        this.txtPort.Name = "txtPort";
        this.txtPort.Size = new System.Drawing.Size(75, 19);
        this.txtPort.TabIndex = 1;
        this.txtPort.Text = "8088";
        // 
        // label1
        // 
        this.label1.AutoSize = true;
        this.label1.Location = new System.Drawing.Point(22, 23);
        this.label1.Name = "label1";
        this.label1.Size = new System.Drawing.Size(33, 12);
        this.label1.TabIndex = 0;
        this.label1.Text = "ポート";
        // 
        // btnClose
        // 
        this.btnClose.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
        this.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
        this.btnClose.Location = new System.Drawing.Point(389, 232);
        this.btnClose.Name = "btnClose";
        this.btnClose.Size = new System.Drawing.Size(78, 25);
        this.btnClose.TabIndex = 3;
        this.btnClose.Text = "キャンセル";
        this.btnClose.UseVisualStyleBackColor = true;
        this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
        // 
        // btnOK
        // 
        this.btnOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
        this.btnOK.Location = new System.Drawing.Point(305, 232);
        this.btnOK.Name = "btnOK";
        this.btnOK.Size = new System.Drawing.Size(78, 25);
        this.btnOK.TabIndex = 3;
        this.btnOK.Text = "&OK";
        this.btnOK.UseVisualStyleBackColor = true;
        this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
        // 
        // groupBox2
        // 
        this.groupBox2.Controls.Add(this.button1);
        this.groupBox2.Controls.Add(this.txtDirectory);
        this.groupBox2.Location = new System.Drawing.Point(20, 141);
        this.groupBox2.Name = "groupBox2";
        this.groupBox2.Size = new System.Drawing.Size(447, 75);
        this.groupBox2.TabIndex = 4;
        this.groupBox2.TabStop = false;
        this.groupBox2.Text = "ホームディレクトリ";
        // 
        // button1
        // 
        this.button1.Location = new System.Drawing.Point(407, 29);
        this.button1.Name = "button1";
        this.button1.Size = new System.Drawing.Size(25, 18);
        this.button1.TabIndex = 1;
        this.button1.Text = "...";
        this.button1.UseVisualStyleBackColor = true;
        this.button1.Click += new System.EventHandler(this.button1_Click);
        // 
        // txtDirectory
        // 
        this.txtDirectory.Location = new System.Drawing.Point(15, 29);
        this.txtDirectory.Name = "txtDirectory";
        this.txtDirectory.Size = new System.Drawing.Size(386, 19);
        this.txtDirectory.TabIndex = 0;
        // 
        // chkIconTray
        // 
        this.chkIconTray.AutoSize = true;
        this.chkIconTray.Location = new System.Drawing.Point(254, 37);
        this.chkIconTray.Name = "chkIconTray";
        this.chkIconTray.Size = new System.Drawing.Size(181, 16);
        this.chkIconTray.TabIndex = 5;
        this.chkIconTray.Text = "最小化のときアイコントレイに格納";
        this.chkIconTray.UseVisualStyleBackColor = true;
        // 
        // DialogPreference
        // 
        this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
        this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
        this.ClientSize = new System.Drawing.Size(479, 271);
        this.Controls.Add(this.chkIconTray);
        this.Controls.Add(this.groupBox2);
        this.Controls.Add(this.btnOK);
        this.Controls.Add(this.btnClose);
        this.Controls.Add(this.groupBox1);
        this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
        this.MaximizeBox = false;
        this.MinimizeBox = false;
        this.Name = "DialogPreference";
        this.ShowInTaskbar = false;
        this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
        this.Text = "設定";
        this.Load += new System.EventHandler(this.DialogPreference_Load);
        this.groupBox1.ResumeLayout(false);
        this.groupBox1.PerformLayout();
        this.groupBox2.ResumeLayout(false);
        this.groupBox2.PerformLayout();
        this.ResumeLayout(false);
        this.PerformLayout();

    }
    #endregion
      private System.Windows.Forms.GroupBox groupBox1;
      private System.Windows.Forms.CheckBox chkAuto;
      private System.Windows.Forms.TextBox txtPort;
      private System.Windows.Forms.Label label1;
      private System.Windows.Forms.Button btnClose;
      private System.Windows.Forms.Button btnOK;
      private System.Windows.Forms.GroupBox groupBox2;
      private System.Windows.Forms.Button button1;
      private System.Windows.Forms.TextBox txtDirectory;
      private System.Windows.Forms.FolderBrowserDialog folderBrowserDialog1;
      private System.Windows.Forms.CheckBox chkIconTray;

    }
}
