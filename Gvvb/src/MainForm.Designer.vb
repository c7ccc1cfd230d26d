<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    Private Sub InitializeComponent()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.mnuFirst = New System.Windows.Forms.ToolStripMenuItem("最初(&F)")
        Me.mnuPrev = New System.Windows.Forms.ToolStripMenuItem("前へ(&P)")
        Me.mnuNext = New System.Windows.Forms.ToolStripMenuItem("次へ(&N)")
        Me.mnuLast = New System.Windows.Forms.ToolStripMenuItem("最後(&L)")
        Me.mnuFavorites = New System.Windows.Forms.ToolStripMenuItem("お気に入り(&A)", My.Resources.Favorites)
        Me.mnuRegister = New System.Windows.Forms.ToolStripMenuItem("TITSに登録(&T)", My.Resources.Check)
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem("終了(&X)", My.Resources.ExitBtn)
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFirst, Me.mnuPrev, Me.mnuNext, Me.mnuLast, Me.mnuFavorites, Me.mnuRegister, Me.mnuExit})
        Me.PictureBox1.BackColor = System.Drawing.Color.Black
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.ClientSize = New System.Drawing.Size(800, 600)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Text = "Gvvb"
    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFirst As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrev As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNext As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLast As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFavorites As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRegister As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
End Class
