' Keeps a list of favourite paths, each with an optional image and title, and saves it as an XML
' file in the user's application data folder. The constructor loads the file at once and starts
' with an empty list if loading fails. Save rewrites the whole file from the current items. Load
' expects the path, image and title elements in the order and line layout that Save writes. Check
' is run on a single item to validate it and to repair its fields.
Imports System.Xml
Imports System.IO

Public Class FavoriteItem
    Public path As String
    Public image As String
    Public title As String
    Public Sub New(ByVal path As String, ByVal image As String, ByVal title As String)
        Me.path = path
        Me.image = image
        Me.title = title
    End Sub
    Public Sub New()
        path = ""
        image = ""
        title = ""
    End Sub

    ''' <summary>
    ''' Returns False for an empty path, for a path that is neither an existing file nor a folder,
    ''' or when any exception occurs. Otherwise it changes the item in place: it fills in an empty
    ''' title and clears an image that no longer exists. For example, "C:\pics\cat.jpg" with no
    ''' title gets the title "cat".
    ''' </summary>
    Public Function Check() As Boolean
        Dim result As Boolean = True

        If path = "" Then
            Return False
        Else
            Try
                Dim fi As New FileInfo(path)
                If fi.Exists = False AndAlso Directory.Exists(path) = False Then
                    Return False
                End If
                If title = "" Then
                    If (fi.Attributes And FileAttributes.Directory) <> 0 Then
                        ' ディレクトリだった場合
                        title = System.IO.Path.GetDirectoryName(path)
                    Else
                        ' ファイルだった場合
                        title = fi.Name.Substring(0, fi.Name.IndexOf(fi.Extension))
                    End If
                End If
                If image <> "" Then
                    If File.Exists(image) = False Then
                        image = ""
                    End If
                End If
            Catch ex As Exception
                result = False
            End Try

        End If
        Return result
    End Function
End Class

Public Class FavoritesClass
    Inherits Generic.List(Of FavoriteItem)
    Public SavePath As String




    Public isDirty As Boolean = False
    Sub New()
        ' The file name comes from the application settings, so each user has a separate
        ' favourites file.
        SavePath = Application.UserAppDataPath + "\" + My.Settings.FavoritesFile
        Try
            Load()
        Catch ex As Exception
            ' なにもしない。
        End Try
    End Sub

    Public Sub Load()
        Me.Clear()
        Dim fi As FavoriteItem
        Dim xr As New XmlTextReader(File.OpenText(SavePath))
        ' With no resolver, the reader does not fetch any external DTD or entity that the file
        ' refers to.
        xr.XmlResolver = Nothing
        ' Steps past the XML declaration and consumes the opening root tag, so the loop starts
        ' inside root.
        xr.ReadStartElement()
        While xr.Read()
            If xr.IsStartElement("item") Then
                fi = New FavoriteItem
                ' Each Read here moves off the line break that Save writes after the previous
                ' element and onto the next sibling element.
                xr.Read()
                If xr.IsStartElement("path") Then
                    fi.path = xr.ReadString()
                    xr.ReadEndElement()
                End If
                xr.Read()
                If xr.IsStartElement("image") Then
                    fi.image = xr.ReadString()
                    ' An empty image is also written with no end tag, so the error from
                    ' ReadEndElement is ignored.
                    Try
                        xr.ReadEndElement()
                    Catch ex As Exception
                        ' なにもしない
                    End Try
                End If
                xr.Read()
                If xr.IsStartElement("title") Then
                    fi.title = xr.ReadString()
                    ' An empty title is written as <title />, which has no end tag to read.
                    If xr.IsEmptyElement Then xr.Read() Else xr.ReadEndElement()
                End If
                ' Consumes the closing item tag before the item is added.
                xr.ReadEndElement()
                Add(fi)
            End If
        End While
        xr.Close()

    End Sub

    Public Sub Save()
        ' CreateText replaces any existing file, so items that were removed from the list also
        ' disappear from disk.
        Dim xw As New XmlTextWriter(File.CreateText(SavePath))
        xw.WriteStartDocument()
        xw.WriteStartElement("root")
        xw.WriteRaw(vbCrLf)
        Dim fi As FavoriteItem
        For Each fi In Me
            With xw
                .WriteStartElement("item")
                .WriteStartElement("path")
                .WriteString(fi.path)
                .WriteEndElement()
                .WriteRaw(vbCrLf)
                .WriteStartElement("image")
                .WriteString(fi.image)
                .WriteEndElement()
                .WriteRaw(vbCrLf)
                .WriteStartElement("title")
                .WriteString(fi.title)
                .WriteEndElement()
                .WriteRaw(vbCrLf)
                .WriteEndElement()
                .WriteRaw(vbCrLf)
            End With

        Next


        xw.Close()
    End Sub
End Class
