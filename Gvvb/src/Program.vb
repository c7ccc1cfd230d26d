Module Program
    ''' <summary>
    ''' Tits starts "Gvvb.exe folder-or-jpeg" with the path unquoted, so the arguments are joined
    ''' back into one path.
    ''' </summary>
    <STAThread()> _
    Sub Main(ByVal args() As String)
        Application.EnableVisualStyles()
        Application.Run(New MainForm(String.Join(" ", args)))
    End Sub
End Module
