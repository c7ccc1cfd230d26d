''' <summary>
''' A modal prompt that shows a message supplied by the caller, centres itself on the primary
''' screen's working area when it loads, and closes with OK or Cancel in DialogResult. After it
''' closes, the caller reads NotShowUseTits to learn whether the check box was ticked.
''' </summary>
Public Class DialogUseTits

    Private Message As String
    Public Sub New(ByVal msg As String)
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Message = msg

    End Sub
    Private Sub DialogUseTITS_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles MyBase.Load
        Label1.Text = Message
        ' The working area leaves out the taskbar, so a 400-wide form on a 1920-wide area gets
        ' Left = (1920 - 400) / 2 = 760.
        Me.Left = (System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width - Me.Width) / 2
        Me.Top = (System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height - Me.Height) / 2
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub


    Public ReadOnly Property NotShowUseTits() As Boolean
        Get
            Return CheckBox1.Checked
        End Get
    End Property
End Class
