''' <summary>
''' The viewer: the current image of a FileList, the file in the title; favourites and
''' registration in TITS.
''' </summary>
Public Class MainForm
    Private files As FileList = Nothing
    Private favorites As New FavoritesClass

    Public Sub New(ByVal path As String)
        InitializeComponent()
        If path <> "" Then OpenPath(path)
    End Sub

    ''' <summary>
    ''' Opens a folder, or the folder of an image with the cursor on that image. On an error the
    ''' list shown before stays.
    ''' </summary>
    Public Sub OpenPath(ByVal path As String)
        Try
            ' FileList matches the image against the full paths of its folder.
            files = New FileList(System.IO.Path.GetFullPath(path))
        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ShowImage()
    End Sub

    Private Sub ShowImage()
        If PictureBox1.Image IsNot Nothing Then PictureBox1.Image.Dispose()
        PictureBox1.Image = Nothing
        Me.Text = "Gvvb"
        If files Is Nothing OrElse files.Current = "" Then Return
        Me.Text = "Gvvb - " & files.Current
        Try
            PictureBox1.Image = Image.FromFile(files.Current)
        Catch ex As Exception
            MessageBox.Show("画像を読み込めません。" & ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' The current image, else the folder shown, else "".
    ''' </summary>
    Private ReadOnly Property CurrentPath() As String
        Get
            If files Is Nothing Then Return ""
            If files.Current = "" Then Return files.directory
            Return files.Current
        End Get
    End Property

    Private Sub Move_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles mnuFirst.Click, mnuPrev.Click, mnuNext.Click, mnuLast.Click
        If files Is Nothing Then Return
        If sender Is mnuFirst Then
            files.getFirstItem()
        ElseIf sender Is mnuPrev Then
            files.getPrevItem()
        ElseIf sender Is mnuNext Then
            files.getNextItem()
        Else
            files.getLastItem()
        End If
        ShowImage()
    End Sub

    Private Sub mnuFavorites_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFavorites.Click
        Dim dlg As New DialogFavorites(CurrentPath, favorites)
        If dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            OpenPath(dlg.SelectedPath)
        End If
    End Sub

    ''' <summary>
    ''' Asks first whether to use TITS, unless its "do not show again" box was ticked once.
    ''' </summary>
    Private Sub mnuRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRegister.Click
        If files Is Nothing OrElse files.Current = "" Then Return
        If Not My.Settings.NotShowUseTits Then
            Dim ask As New DialogUseTits("TITSのデータベースに画像を登録します。" & vbCrLf & "TITSを使用しますか？")
            Dim answer As DialogResult = ask.ShowDialog(Me)
            If ask.NotShowUseTits Then
                My.Settings.NotShowUseTits = True
                My.Settings.Save()
            End If
            If answer <> Windows.Forms.DialogResult.OK Then Return
        End If
        Dim dlg As New DialogAddTits
        dlg.Access2007 = My.Settings.Access2007
        dlg.Path = files.Current
        dlg.ThumbPath = files.Current
        dlg.ShowDialog(Me)
    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Me.Close()
    End Sub

    Private Sub MainForm_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        If favorites.isDirty Then
            favorites.Save()
            favorites.isDirty = False
        End If
    End Sub
End Class
