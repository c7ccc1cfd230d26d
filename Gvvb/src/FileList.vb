''' <summary>
''' Holds the .jpg, .jpeg and .thm files of one folder, sorted by name, with a cursor (index) for
''' stepping through them. Pass a folder to start the cursor at the first file, or pass a file to
''' start it at that file's position. The navigation methods stop at each end instead of wrapping.
''' They return "" when the list is empty or no cursor was set.
''' </summary>
Public Class FileList
    Inherits Generic.List(Of String)
    Public directory As String = ""
    Public index As Integer = -1
    Public ReadOnly Property Current() As String
        Get
            If index >= 0 AndAlso index < Me.Count Then
                Return Me(index)
            Else
                Return ""
            End If
        End Get
    End Property
    Public Sub New(ByVal path As String)
        AddFolder(path)
    End Sub
    Public Sub AddFolder(ByVal path As String)
        Dim fi As New System.IO.FileInfo(path)

        If (fi.Attributes And System.IO.FileAttributes.Directory) <> 0 Then
            ' ディレクトリだった場合
            directory = path
            ' This is set to 0 even when the folder has no images. Current's range check then
            ' returns "".
            index = 0
        Else
            ' ファイルだった場合
            ' ディレクトリを取り出す
            directory = fi.Directory.FullName
        End If
        If System.IO.Directory.Exists(directory) Then

            Dim files() As String = System.IO.Directory.GetFiles(directory)
            ' Name order, as Windows lists a folder; other file systems list in no set order.
            Array.Sort(files, StringComparer.OrdinalIgnoreCase)
            Dim extension As String
            For Each file As String In files
                ' The extension is lowercased, so ".JPG" also matches.
                extension = System.IO.Path.GetExtension(file).ToLower
                ' 余計な拡張子だったらスキップ
                If _
                    extension = ".jpg" Or _
                    extension = ".thm" Or _
                    extension = ".jpeg" Then
                    Add(file)
                End If
            Next
        Else
            ' The error message is shown in Japanese, and the list is left without a cursor.
            Throw New Exception("""" + directory + """が見つかりません。削除か移動された可能性があります。")
        End If

        ' When a file is given, the cursor is set only if its path matches a listed entry exactly.
        ' A difference in case or form leaves index at -1, which turns navigation off.
        If index < 0 Then
            For i As Integer = 0 To Count - 1
                If Me(i) = path Then
                    index = i
                    Exit For
                End If
            Next
        End If


    End Sub

    Public Function getNextItem() As String
        If Me.Count = 0 Or index < 0 Then Return ""
        ' At the last item the index does not change, so the same path is returned again.
        If index < Me.Count - 1 Then index += 1


        Return Me(index)
    End Function
    Public Function getPrevItem() As String
        If Me.Count = 0 Or index < 0 Then Return ""
        If index > 0 Then index -= 1

        Return Me(index)
    End Function
    Public Function getFirstItem() As String
        If Me.Count = 0 Or index < 0 Then Return ""
        index = 0

        Return Me(index)
    End Function
    Public Function getLastItem() As String
        If Me.Count = 0 Or index < 0 Then Return ""

        index = Me.Count - 1
        Return Me(index)
    End Function
    Public ReadOnly Property IsLast() As Boolean
        Get
            ' On an empty list with no cursor, -1 = 0 - 1, so this returns True.
            Return index = Me.Count - 1
        End Get

    End Property
End Class
