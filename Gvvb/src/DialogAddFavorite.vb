''' <summary>
''' A modal dialog that collects a favourite's path, image and title from three text boxes. The
''' caller can preset Path and read all three back after ShowDialog returns. OK and Cancel set
''' DialogResult before closing, so ShowDialog returns that value.
''' </summary>
Public Class DialogAddFavorite

    Public Property Path() As String
        Get
            Return txtPath.Text
        End Get
        Set(ByVal value As String)
            ' Setting Path overwrites the text box, so a preset value is only a default the user
            ' can still edit.
            txtPath.Text = value
        End Set
    End Property

    ''' <summary>
    ''' The image shown for the favourite in the large icon view; may stay empty.
    ''' </summary>
    Public ReadOnly Property ImagePath() As String
        Get
            Return txtImage.Text
        End Get
    End Property

    Public ReadOnly Property Title() As String
        Get
            Return txtTitle.Text
        End Get
    End Property

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' DialogResult must be set before Close, or ShowDialog would not report OK to the caller.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
