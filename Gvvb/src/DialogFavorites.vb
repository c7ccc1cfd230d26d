''' <summary>
''' Shows a favorites collection in a list view, lets the user add, remove and pick entries, and
''' reports the pick back to the caller through DialogResult and SelectedPath. The constructor keeps
''' a path to prefill and the shared FavoritesClass. Load puts a placeholder at index 0 of both
''' image lists and then fills the list. Adding and removing change the collection and the list view
''' together and set isDirty so the caller can tell the collection changed. The context menu enables
''' Select and Remove only while an item is selected.
''' </summary>
Public Class DialogFavorites
    Protected MyPath As String
    Protected MyFavorites As FavoritesClass
    Public Sub New(ByVal path As String, ByVal favorites As FavoritesClass)
        InitializeComponent()
        MyPath = path
        MyFavorites = favorites
    End Sub
    Private Sub DialogFavorites_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ImageList1.Images.Add(My.Resources.Image1)
        ImageList2.Images.Add(My.Resources.Image2)
        Call ShowFavorites()
    End Sub

    Private Sub mnuAddCurrentItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAddCurrentItem.Click
        Dim dlg As New DialogAddFavorite
        ' An empty path leaves the add dialog's own default in place.
        If MyPath <> "" Then
            dlg.Path = MyPath
        End If

        If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim f As New FavoriteItem(dlg.Path, dlg.ImagePath, dlg.Title)
            ' Only items that pass Check enter the collection; anything else shows an error box
            ' and changes nothing.
            If f.Check = True Then
                MyFavorites.Add(f)
                MyFavorites.isDirty = True
                Dim obj As New ListViewItem
                obj.Text = f.title
                obj.SubItems.Add(f.path)
                obj.SubItems.Add(f.image)
                If f.image = "" Then
                    obj.ImageIndex = 0
                Else
                    ' Each custom image is appended to both image lists at once, so one ImageIndex
                    ' points at matching entries in each; after the single placeholder, the first
                    ' custom image gets index 1 and the next gets index 2.
                    ImageList1.Images.Add(Image.FromFile(f.image))
                    ImageList2.Images.Add(My.Resources.Image3)
                    obj.ImageIndex = ImageList1.Images.Count - 1
                End If
                ListView1.Items.Add(obj)

            Else
                MessageBox.Show("不正なパスが指定されました。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End If

    End Sub

    Private Sub mnuSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSelect.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Public ReadOnly Property SelectedPath() As String
        Get
            ' Subitem 1 holds the path, as set when each row is built; the item text is the title
            ' and subitem 2 the image path.
            Return Me.ListView1.SelectedItems.Item(0).SubItems(1).Text
        End Get
    End Property

    Private Sub mnuRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRemove.Click
        If Me.ListView1.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        Dim obj As ListViewItem = Me.ListView1.SelectedItems.Item(0)
        ' Stays -1 when no favorite has the row's path, and then only the row is removed.
        Dim j As Integer = -1
        For i As Integer = 0 To MyFavorites.Count - 1
            ' Rows and favorites are matched by path, so the first favorite with that path is the
            ' one removed.
            If MyFavorites.Item(i).path = obj.SubItems(1).Text Then
                j = i
                Exit For
            End If
        Next

        Me.ListView1.Items.Remove(obj)
        If j >= 0 Then
            MyFavorites.RemoveAt(j)
            MyFavorites.isDirty = True
        End If

    End Sub

    Private Sub mnuClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClose.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ShowFavorites()
        Me.ListView1.Items.Clear()
        ' Rows follow the collection's enumeration order and reuse the same three-column layout as
        ' an added item.
        For Each f As FavoriteItem In MyFavorites
            Dim obj As New ListViewItem
            obj.Text = f.title
            obj.SubItems.Add(f.path)
            obj.SubItems.Add(f.image)
            ' An image deleted or moved since it was chosen gets the placeholder too.
            If f.image = "" OrElse Not IO.File.Exists(f.image) Then
                obj.ImageIndex = 0
            Else
                ImageList1.Images.Add(Image.FromFile(f.image))
                ImageList2.Images.Add(My.Resources.Image3)
                obj.ImageIndex = ImageList1.Images.Count - 1
            End If

            Me.ListView1.Items.Add(obj)
        Next
    End Sub

    Private Sub mnuDetailView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDetailView.Click
        ListView1.View = View.Details
    End Sub

    Private Sub mnuLargeIcon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLargeIcon.Click
        ListView1.View = View.LargeIcon
    End Sub

    Private Sub ContextMenuStrip1_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        Dim selected As Boolean = True
        ' The selection is read as the menu opens, so Select and Remove match the current
        ' selection.
        If Me.ListView1.SelectedIndices.Count = 0 Then
            selected = False
        End If
        Me.mnuSelect.Enabled = selected
        mnuRemove.Enabled = selected
    End Sub

    ''' <summary>
    ''' The Delete shortcut works with the menu closed, and mnuRemove_Click checks the selection.
    ''' </summary>
    Private Sub ContextMenuStrip1_Closed(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripDropDownClosedEventArgs) Handles ContextMenuStrip1.Closed
        mnuRemove.Enabled = True
    End Sub

    Private Sub ListView1_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseDoubleClick
        ' A double-click on empty space leaves nothing selected, and closing with OK then would
        ' give SelectedPath no item to read.
        If ListView1.SelectedIndices.Count = 0 Then
            Exit Sub
        End If
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub mnuViewList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewList.Click
        ListView1.View = View.List
    End Sub
End Class
