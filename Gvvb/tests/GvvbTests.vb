Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Windows.Forms
Imports Gvvb
Imports Mono.Data.Sqlite
Imports Xunit

''' <summary>
''' xUnit makes a new instance for each test, so the constructor and Dispose give every test its own
''' folder, database copy, favourites file and settings.
''' </summary>
Public Class GvvbTests
    Implements IDisposable

    ''' <summary>
    ''' A new GUID per instance keeps the folders of successive tests apart.
    ''' </summary>
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "gvvb" & Guid.NewGuid().ToString("N"))
    Private ReadOnly a, b, c, db As String
    Private ReadOnly favorites As String
    Private form As MainForm
    ''' <summary>
    ''' The registration test overwrites the Tits.ini beside the test host. iniBefore and iniWritten
    ''' let Dispose put back the earlier content, or delete the file if there was none.
    ''' </summary>
    Private ReadOnly ini As String = Path.Combine(Application.StartupPath, "Tits.ini")
    Private iniBefore As String = Nothing
    Private iniWritten As Boolean = False

    ''' <summary>
    ''' These are the same default settings that MainForm and its dialogs read, so a change made
    ''' here reaches them directly.
    ''' </summary>
    Private Shared ReadOnly Property Settings() As Global.Gvvb.My.MySettings
        Get
            Return Global.Gvvb.My.MySettings.Default
        End Get
    End Property

    Public Sub New()
        Directory.CreateDirectory(dir)
        ' Listed by name whatever their case and order of creation; note.txt is not an image.
        c = Jpeg("c.jpeg")
        b = Jpeg("B.JPG")
        a = Jpeg("a.jpg")
        File.WriteAllText(Path.Combine(dir, "note.txt"), "")
        db = Path.Combine(dir, "tits.mdb")
        ' Each test writes to its own copy of the database, and Rows reads that copy.
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TITS2.mdb"), db)
        Dim name As String = "GvvbTests" & Guid.NewGuid().ToString("N") & ".xml"
        ' Naming the favourites file uniquely under UserAppDataPath lets the test check when it
        ' appears and lets Dispose delete it.
        Settings("FavoritesFile") = name
        favorites = Path.Combine(Application.UserAppDataPath, name)
        Settings.TitsPath = db
        ' The shared template data is replaced here, so a template saved by one test does not fill
        ' the dialog of the next.
        DialogAddTits.tmpData = New DialogAddTits.TemplateData
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If form IsNot Nothing Then form.Dispose()
        Directory.Delete(dir, True)
        File.Delete(favorites)
        ' Reset undoes the settings changed by a test, including NotShowUseTits, which MainForm
        ' saves once its box is ticked.
        Settings.Reset()
        If iniWritten Then
            If iniBefore Is Nothing Then File.Delete(ini) Else File.WriteAllText(ini, iniBefore)
        End If
    End Sub

    Private Function Jpeg(ByVal name As String) As String
        Dim p As String = Path.Combine(dir, name)
        ' A blank 16 by 12 bitmap saved as JPEG is enough for Image.FromFile to load.
        Using bmp As New Bitmap(16, 12)
            bmp.Save(p, ImageFormat.Jpeg)
        End Using
        Return p
    End Function

    Private Sub Start(ByVal path As String)
        ' The earlier form is disposed so that it does not stay among Application.OpenForms, which
        ' Run scans.
        If form IsNot Nothing Then form.Dispose()
        ' The form is built inside Run because OpenPath may show a message box. Run answers it and
        ' records its text in Messages.
        Run(Sub() form = New MainForm(path))
        ' Showing the form makes form.Close raise FormClosed, which is where favourites are saved.
        form.Show()
    End Sub

    Private Sub Click(ByVal item As ToolStripItem)
        item.PerformClick()
    End Sub

    ''' <summary>
    ''' Each row becomes its fields joined by "|", with an empty field as an empty segment. For
    ''' example, a titles row reads "1|A|path|path|G|category||0|0|yyyyMMdd". A statement that
    ''' returns no rows, such as an INSERT, gives an empty list.
    ''' </summary>
    Private Function Rows(ByVal sql As String) As List(Of String)
        Dim list As New List(Of String)
        Using conn As New SqliteConnection("Data Source=" & db)
            conn.Open()
            Using cmd As New SqliteCommand(sql, conn), reader As SqliteDataReader = cmd.ExecuteReader()
                While reader.Read()
                    Dim values(reader.FieldCount - 1) As Object
                    reader.GetValues(values)
                    list.Add(String.Join("|", values))
                End While
            End Using
        End Using
        Return list
    End Function

    <Fact>
    Public Sub OpensAFolderOrAJpegAndNavigationStopsAtBothEnds()
        ' A folder opens on the first name, a. Prev at the first item stays there, and Next after
        ' Last stays on c.
        Start(dir)
        Assert.Equal("Gvvb - " & a, form.Text)
        Assert.NotNull(form.PictureBox1.Image)
        Click(form.mnuPrev)
        Assert.Equal("Gvvb - " & a, form.Text)
        Click(form.mnuNext)
        Assert.Equal("Gvvb - " & b, form.Text)
        Click(form.mnuLast)
        Click(form.mnuNext)
        Assert.Equal("Gvvb - " & c, form.Text)
        Click(form.mnuFirst)
        Assert.Equal("Gvvb - " & a, form.Text)

        ' A relative path to an image, as typed after "mono Gvvb.exe", puts the cursor on it.
        Dim cwd As String = Environment.CurrentDirectory
        Try
            ' OpenPath resolves a relative path with GetFullPath against the current directory.
            ' The directory is therefore changed before Start and put back even if Start throws.
            Environment.CurrentDirectory = dir
            Start("B.JPG")
        Finally
            Environment.CurrentDirectory = cwd
        End Try
        Assert.Equal("Gvvb - " & b, form.Text)
        Click(form.mnuNext)
        Assert.Equal("Gvvb - " & c, form.Text)
    End Sub

    <Fact>
    Public Sub AMissingFolderShowsItsErrorAndNothingElse()
        Dim missing As String = Path.Combine(dir, "gone")
        ' OpenPath catches the error and shows it once. files stays Nothing, so the title is plain
        ' "Gvvb".
        Start(missing)
        Assert.Equal("""" & missing & """が見つかりません。削除か移動された可能性があります。", Messages.Single())
        Assert.Equal("Gvvb", form.Text)
        ' With files Nothing, Next and Register return at once, and an empty Seen shows that no
        ' dialog opened.
        Click(form.mnuNext)
        Run(Sub() Click(form.mnuRegister))
        Assert.Empty(Seen)
    End Sub

    <Fact>
    Public Sub FavouritesAreAddedRemovedShownSelectedAndKeptAcrossARestart()
        Dim notes As String = Path.Combine(dir, "notes")
        File.WriteAllText(notes, "")
        Start(b)
        ' Returns an answer for DialogAddFavorite. A Nothing path keeps the preset and checks that
        ' it is the current image b; any other path replaces it.
        Dim add As Func(Of String, String, String, Action(Of Form)) =
            Function(p, image, title) _
                Sub(f)
                    Dim d As DialogAddFavorite = CType(f, DialogAddFavorite)
                    If p Is Nothing Then Assert.Equal(b, d.Path) Else d.Path = p
                    d.txtImage.Text = image
                    d.txtTitle.Text = title
                    d.OK_Button.PerformClick()
                End Sub
        Dim addCurrent As Action(Of Form) = Sub(f) Click(CType(f, DialogFavorites).mnuAddCurrentItem)
        ' Run hands out answers in order. Each addCurrent opens an add dialog, which takes the
        ' next answer. When that dialog closes, the favourites dialog is on top again and takes
        ' the answer after it.
        Run(Sub() Click(form.mnuFavorites),
            addCurrent, add(Nothing, a, "Bee"),
            addCurrent, add(Path.Combine(dir, "none.jpg"), "", ""),
            addCurrent, add(dir, "", ""),
            addCurrent, add(notes, c, ""),
            Sub(f)
                Dim fav As DialogFavorites = CType(f, DialogFavorites)
                Dim list As ListView = fav.ListView1
                ' Three items remain: the missing jpeg gave the message checked below instead of
                ' an item.
                Assert.Equal({"Bee", Path.GetDirectoryName(dir), ""}, list.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
                ' The entry given image a has index 1; the folder entry, with no image, has 0.
                Assert.Equal(1, list.Items(0).ImageIndex)
                Assert.Equal(0, list.Items(1).ImageIndex)
                Click(fav.mnuDetailView)
                Assert.Equal(View.Details, list.View)
                Click(fav.mnuViewList)
                Assert.Equal(View.List, list.View)
                Click(fav.mnuLargeIcon)
                Assert.Equal(View.LargeIcon, list.View)
                ' Removing the folder entry leaves the two image entries.
                list.Items(1).Selected = True
                Click(fav.mnuRemove)
                Assert.Equal(2, list.Items.Count)
                Click(fav.mnuClose)
            End Sub)
        Assert.Equal({"不正なパスが指定されました。"}, Messages)
        ' Nothing is written until the main form closes and FormClosed saves the dirty favourites.
        Assert.False(File.Exists(favorites))
        form.Close()
        Assert.True(File.Exists(favorites))

        ' The untitled favourite is read back after the restart; its image, since deleted, gives the placeholder.
        File.Delete(c)

        ' A new MainForm builds a new FavoritesClass, so the list below shows what was read back
        ' from the file.
        Start(a)
        Run(Sub() Click(form.mnuFavorites),
            Sub(f)
                Dim fav As DialogFavorites = CType(f, DialogFavorites)
                ' Sub items read title, path and image in that order.
                Assert.Equal({"Bee|" & b & "|" & a, "|" & notes & "|" & c}, fav.ListView1.Items.Cast(Of ListViewItem).Select(
                    Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))))
                Assert.Equal(0, fav.ListView1.Items(1).ImageIndex)
                fav.ListView1.Items(0).Selected = True
                ' mnuSelect closes the dialog with OK, so MainForm opens the selected path b.
                Click(fav.mnuSelect)
            End Sub)
        Assert.Equal("Gvvb - " & b, form.Text)
    End Sub

    <Fact>
    Public Sub RegistersAnImageAndItsFolderIntoATitsDatabase()
        ' Tits writes Tits.ini beside the programs (here the test host); the dialog opens the database it names
        ' on its line, and keeps that path in the settings.
        If File.Exists(ini) Then iniBefore = File.ReadAllText(ini)
        File.WriteAllText(ini, "DBPath=" & db & vbCrLf & "Version=1.0.0.0" & vbCrLf)
        ' With TitsPath cleared, the dialog has to take the database from the DBPath line, and the
        ' last check of this block shows the path stored back.
        Settings.TitsPath = ""
        iniWritten = True
        ' Skipping the question makes DialogAddTits the first window Run answers.
        Settings.NotShowUseTits = True
        ' MainForm copies this setting to the dialog, and the connection string then names the ACE
        ' provider.
        Settings("Access2007") = True
        ' An existing category lets the test check that a new one is appended and an existing one
        ' is not.
        Rows("INSERT INTO categories VALUES ('写真')")
        Start(a)
        Run(Sub() Click(form.mnuRegister),
            Sub(f)
                Dim d As DialogAddTits = CType(f, DialogAddTits)
                Assert.Contains("Provider=Microsoft.ACE.OLEDB.12.0", d.conn.ConnectionString)
                Assert.Equal(a, d.Path)
                Assert.Equal(a, d.ThumbPath)
                Assert.False(d.btnTmpLoad.Enabled)
                ' For each required box in turn, OK with that box empty sets an error on it and
                ' keeps the dialog open. The box is then filled, and the category gets a new name.
                For Each box As Control In New Control() {d.txtTitle, d.cmbAuthor, d.cmbCategory}
                    d.OK_Button.PerformClick()
                    Assert.NotEqual("", d.ErrorProvider1.GetError(box))
                    Assert.True(d.Visible)
                    box.Text = If(box Is d.cmbCategory, "新分類", "A")
                Next
                ' The author is changed before saving, so the template holds "G".
                d.cmbAuthor.Text = "G"
                d.btnTmpSave.PerformClick()
                d.OK_Button.PerformClick()
            End Sub)
        Assert.Equal({"テンプレートデータが更新されました。", "データの登録に成功しました。", "分類の新規登録が行われました。"}, Messages)
        Dim today As String = Date.Today.ToString("yyyyMMdd")
        Assert.Equal({"1|A|" & a & "|" & a & "|G|新分類||0|0|" & today}, Rows("SELECT * FROM titles"))
        Assert.Equal({"写真", "新分類"}, Rows("SELECT * FROM categories"))
        Assert.Equal(db, Settings.TitsPath)

        ' The template saved above fills the next dialog; the folder of the image is registered.
        Run(Sub() Click(form.mnuRegister),
            Sub(f)
                Dim d As DialogAddTits = CType(f, DialogAddTits)
                d.btnTmpLoad.PerformClick()
                Assert.Equal("A", d.txtTitle.Text)
                Assert.Equal("G", d.cmbAuthor.Text)
                d.cmbCategory.SelectedItem = "写真"
                ' With chkDirectory ticked, the image's folder dir is registered while the
                ' thumbnail stays a. The next key in pknumber becomes 3.
                d.chkDirectory.Checked = True
                d.OK_Button.PerformClick()
            End Sub)
        Assert.Equal({"データの登録に成功しました。"}, Messages)
        Assert.Equal("2|A|" & dir & "|" & a & "|G|写真||1|0|" & today, Rows("SELECT * FROM titles").Last())
        Assert.Equal({"3"}, Rows("SELECT n FROM pknumber"))
        Assert.Equal(2, Rows("SELECT * FROM categories").Count)

        ' A path that already names a folder is registered as it is.
        Run(Sub() Click(form.mnuRegister),
            Sub(f)
                Dim d As DialogAddTits = CType(f, DialogAddTits)
                d.btnTmpLoad.PerformClick()
                d.cmbCategory.SelectedItem = "写真"
                ' A path that is already a folder is kept, not reduced to its parent.
                d.Path = dir
                d.chkDirectory.Checked = True
                d.OK_Button.PerformClick()
            End Sub)
        Assert.Equal("3|A|" & dir & "|" & a & "|G|写真||1|0|" & today, Rows("SELECT * FROM titles").Last())
    End Sub

    <Fact>
    Public Sub TheUseTitsQuestionComesFirstUntilItsBoxIsTicked()
        ' With the question enabled, cancelling it opens nothing else and leaves the setting
        ' false.
        Settings.NotShowUseTits = False
        Start(a)
        Run(Sub() Click(form.mnuRegister), Sub(f) CType(f, DialogUseTits).Cancel_Button.PerformClick())
        Assert.IsType(Of DialogUseTits)(Seen.Single())
        Assert.False(Settings.NotShowUseTits)

        Run(Sub() Click(form.mnuRegister),
            Sub(f)
                Dim q As DialogUseTits = CType(f, DialogUseTits)
                ' Ticking the box and pressing OK saves the setting and opens DialogAddTits, which
                ' Run cancels because no answer is left.
                q.CheckBox1.Checked = True
                q.OK_Button.PerformClick()
            End Sub)
        Assert.IsType(Of DialogAddTits)(Seen(1))
        Assert.True(Settings.NotShowUseTits)

        ' The question no longer appears. The cancelled DialogAddTits adds no row.
        Run(Sub() Click(form.mnuRegister))
        Assert.IsType(Of DialogAddTits)(Seen.Single())
        Assert.Empty(Rows("SELECT * FROM titles"))
    End Sub
End Class
