namespace Access2007
{
    partial class Form1
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Form1));
            this.menuStrip1 = new System.Windows.Forms.MenuStrip();
            this.mnuMenuConnect = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuOpenAccess = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuCloseAccess = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem1 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuAppExit = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuMenuQuery = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuScreenClear = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuQuery = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuSQL = new System.Windows.Forms.ToolStripMenuItem();
            this.statusStrip1 = new System.Windows.Forms.StatusStrip();
            this.statusLabel1 = new System.Windows.Forms.ToolStripStatusLabel();
            this.sLabel1 = new System.Windows.Forms.ToolStripStatusLabel();
            this.textBox1 = new System.Windows.Forms.TextBox();
            this.txtCommand = new System.Windows.Forms.TextBox();
            this.openFileDialog1 = new System.Windows.Forms.OpenFileDialog();
            this.mnuProvider = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuHistory = new System.Windows.Forms.ToolStripMenuItem();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.contextMenuStrip1 = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.mnuClearSQL = new System.Windows.Forms.ToolStripMenuItem();
            this.contextMenuStrip2 = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.mnuTextClear = new System.Windows.Forms.ToolStripMenuItem();
            this.menuStrip1.SuspendLayout();
            this.statusStrip1.SuspendLayout();
            this.contextMenuStrip1.SuspendLayout();
            this.contextMenuStrip2.SuspendLayout();
            this.SuspendLayout();
            // 
            // menuStrip1
            // 
            this.menuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuMenuConnect,
            this.mnuMenuQuery});
            this.menuStrip1.Location = new System.Drawing.Point(0, 0);
            this.menuStrip1.Name = "menuStrip1";
            this.menuStrip1.Size = new System.Drawing.Size(639, 26);
            this.menuStrip1.TabIndex = 0;
            this.menuStrip1.Text = "menuStrip1";
            // 
            // mnuMenuConnect
            // 
            this.mnuMenuConnect.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuOpenAccess,
            this.mnuProvider,
            this.mnuCloseAccess,
            this.toolStripMenuItem1,
            this.mnuAppExit});
            this.mnuMenuConnect.Name = "mnuMenuConnect";
            this.mnuMenuConnect.Size = new System.Drawing.Size(44, 22);
            this.mnuMenuConnect.Text = "接続";
            // 
            // mnuOpenAccess
            // 
            this.mnuOpenAccess.Name = "mnuOpenAccess";
            this.mnuOpenAccess.Size = new System.Drawing.Size(234, 22);
            this.mnuOpenAccess.Text = "Accessファイルを開く(&O) ...";
            this.mnuOpenAccess.Click += new System.EventHandler(this.mnuOpenAccess_Click);
            // 
            // mnuCloseAccess
            // 
            this.mnuCloseAccess.Enabled = false;
            this.mnuCloseAccess.Name = "mnuCloseAccess";
            this.mnuCloseAccess.Size = new System.Drawing.Size(234, 22);
            this.mnuCloseAccess.Text = "接続を閉じる(&C)";
            this.mnuCloseAccess.Click += new System.EventHandler(this.mnuCloseAccess_Click);
            // 
            // toolStripMenuItem1
            // 
            this.toolStripMenuItem1.Name = "toolStripMenuItem1";
            this.toolStripMenuItem1.Size = new System.Drawing.Size(231, 6);
            // 
            // mnuAppExit
            // 
            this.mnuAppExit.Name = "mnuAppExit";
            this.mnuAppExit.Size = new System.Drawing.Size(234, 22);
            this.mnuAppExit.Text = "終了";
            this.mnuAppExit.Click += new System.EventHandler(this.mnuAppExit_Click);
            // 
            // mnuMenuQuery
            // 
            this.mnuMenuQuery.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuScreenClear,
            this.mnuQuery,
            this.mnuSQL,
            this.mnuHistory});
            this.mnuMenuQuery.Name = "mnuMenuQuery";
            this.mnuMenuQuery.Size = new System.Drawing.Size(68, 22);
            this.mnuMenuQuery.Text = "クエリー";
            this.mnuMenuQuery.DropDownOpening += new System.EventHandler(this.mnuMenuQuery_DropDownOpening);
            // 
            // mnuScreenClear
            // 
            this.mnuScreenClear.Name = "mnuScreenClear";
            this.mnuScreenClear.Size = new System.Drawing.Size(200, 22);
            this.mnuScreenClear.Text = "画面をクリア";
            this.mnuScreenClear.Click += new System.EventHandler(this.mnuScreenClear_Click);
            // 
            // mnuQuery
            // 
            this.mnuQuery.Name = "mnuQuery";
            this.mnuQuery.ShortcutKeys = System.Windows.Forms.Keys.F5;
            this.mnuQuery.Size = new System.Drawing.Size(200, 22);
            this.mnuQuery.Text = "クエリー実行";
            this.mnuQuery.Click += new System.EventHandler(this.mnuQuery_Click);
            // 
            // mnuSQL
            // 
            this.mnuSQL.Name = "mnuSQL";
            this.mnuSQL.Size = new System.Drawing.Size(200, 22);
            this.mnuSQL.Text = "SQLファイルの実行 ...";
            this.mnuSQL.Click += new System.EventHandler(this.mnuSQL_Click);
            // 
            // statusStrip1
            // 
            this.statusStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.statusLabel1,
            this.sLabel1});
            this.statusStrip1.Location = new System.Drawing.Point(0, 373);
            this.statusStrip1.Name = "statusStrip1";
            this.statusStrip1.Size = new System.Drawing.Size(639, 23);
            this.statusStrip1.TabIndex = 1;
            this.statusStrip1.Text = "statusStrip1";
            // 
            // statusLabel1
            // 
            this.statusLabel1.Name = "statusLabel1";
            this.statusLabel1.Size = new System.Drawing.Size(0, 18);
            // 
            // sLabel1
            // 
            this.sLabel1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.sLabel1.Name = "sLabel1";
            this.sLabel1.Size = new System.Drawing.Size(624, 18);
            this.sLabel1.Spring = true;
            this.sLabel1.Text = "データベースに接続されていません。";
            this.sLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // textBox1
            // 
            this.textBox1.BackColor = System.Drawing.SystemColors.ScrollBar;
            this.textBox1.ContextMenuStrip = this.contextMenuStrip2;
            this.textBox1.Dock = System.Windows.Forms.DockStyle.Top;
            this.textBox1.Location = new System.Drawing.Point(0, 26);
            this.textBox1.Multiline = true;
            this.textBox1.Name = "textBox1";
            this.textBox1.ReadOnly = true;
            this.textBox1.ScrollBars = System.Windows.Forms.ScrollBars.Both;
            this.textBox1.Size = new System.Drawing.Size(639, 331);
            this.textBox1.TabIndex = 2;
            // 
            // txtCommand
            // 
            this.txtCommand.BackColor = System.Drawing.SystemColors.Control;
            this.txtCommand.ContextMenuStrip = this.contextMenuStrip1;
            this.txtCommand.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.txtCommand.Location = new System.Drawing.Point(0, 354);
            this.txtCommand.Name = "txtCommand";
            this.txtCommand.Size = new System.Drawing.Size(639, 19);
            this.txtCommand.TabIndex = 3;
            this.txtCommand.Text = "ここにSQLコマンドを入力します。";
            this.txtCommand.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtCommand_KeyDown);
            // 
            // openFileDialog1
            // 
            this.openFileDialog1.Filter = "All(*.*)|*.*";
            // 
            // mnuProvider
            // 
            this.mnuProvider.Name = "mnuProvider";
            this.mnuProvider.Size = new System.Drawing.Size(234, 22);
            this.mnuProvider.Text = "OLEDB Provider ...";
            this.mnuProvider.Click += new System.EventHandler(this.mnuProvider_Click);
            // 
            // mnuHistory
            // 
            this.mnuHistory.Enabled = false;
            this.mnuHistory.Name = "mnuHistory";
            this.mnuHistory.Size = new System.Drawing.Size(200, 22);
            this.mnuHistory.Text = "履歴 ...";
            this.mnuHistory.Click += new System.EventHandler(this.mnuHistory_Click);
            // 
            // contextMenuStrip1
            // 
            this.contextMenuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuClearSQL});
            this.contextMenuStrip1.Name = "contextMenuStrip1";
            this.contextMenuStrip1.Size = new System.Drawing.Size(113, 26);
            // 
            // mnuClearSQL
            // 
            this.mnuClearSQL.Name = "mnuClearSQL";
            this.mnuClearSQL.Size = new System.Drawing.Size(112, 22);
            this.mnuClearSQL.Text = "クリア";
            this.mnuClearSQL.Click += new System.EventHandler(this.mnuClearSQL_Click);
            // 
            // contextMenuStrip2
            // 
            this.contextMenuStrip2.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuTextClear});
            this.contextMenuStrip2.Name = "contextMenuStrip2";
            this.contextMenuStrip2.Size = new System.Drawing.Size(149, 26);
            // 
            // mnuTextClear
            // 
            this.mnuTextClear.Name = "mnuTextClear";
            this.mnuTextClear.Size = new System.Drawing.Size(148, 22);
            this.mnuTextClear.Text = "画面をクリア";
            this.mnuTextClear.Click += new System.EventHandler(this.mnuTextClear_Click);
            // 
            // Form1
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(639, 396);
            this.Controls.Add(this.txtCommand);
            this.Controls.Add(this.textBox1);
            this.Controls.Add(this.statusStrip1);
            this.Controls.Add(this.menuStrip1);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MainMenuStrip = this.menuStrip1;
            this.Name = "Form1";
            this.Text = "MSAccess Query";
            this.Load += new System.EventHandler(this.Form1_Load);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.Form1_FormClosing);
            this.Resize += new System.EventHandler(this.Form1_Resize);
            this.menuStrip1.ResumeLayout(false);
            this.menuStrip1.PerformLayout();
            this.statusStrip1.ResumeLayout(false);
            this.statusStrip1.PerformLayout();
            this.contextMenuStrip1.ResumeLayout(false);
            this.contextMenuStrip2.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.MenuStrip menuStrip1;
        private System.Windows.Forms.ToolStripMenuItem mnuMenuConnect;
        private System.Windows.Forms.ToolStripMenuItem mnuOpenAccess;
        private System.Windows.Forms.ToolStripMenuItem mnuCloseAccess;
        private System.Windows.Forms.ToolStripSeparator toolStripMenuItem1;
        private System.Windows.Forms.ToolStripMenuItem mnuAppExit;
        private System.Windows.Forms.ToolStripMenuItem mnuMenuQuery;
        private System.Windows.Forms.ToolStripMenuItem mnuScreenClear;
        private System.Windows.Forms.StatusStrip statusStrip1;
        private System.Windows.Forms.TextBox textBox1;
        private System.Windows.Forms.TextBox txtCommand;
        private System.Windows.Forms.OpenFileDialog openFileDialog1;
        private System.Windows.Forms.ToolStripMenuItem mnuQuery;
        private System.Windows.Forms.ToolStripMenuItem mnuSQL;
        private System.Windows.Forms.ToolStripStatusLabel statusLabel1;
        private System.Windows.Forms.ToolStripStatusLabel sLabel1;
        private System.Windows.Forms.ToolStripMenuItem mnuProvider;
        private System.Windows.Forms.ToolStripMenuItem mnuHistory;
        private System.Windows.Forms.ToolTip toolTip1;
        private System.Windows.Forms.ContextMenuStrip contextMenuStrip1;
        private System.Windows.Forms.ToolStripMenuItem mnuClearSQL;
        private System.Windows.Forms.ContextMenuStrip contextMenuStrip2;
        private System.Windows.Forms.ToolStripMenuItem mnuTextClear;
    }
}
