' A Windows Forms dialog that collects the fields of one title entry and adds it as a row to an
' Access database through OLE DB. On load it takes the database path from Tits.ini beside the
' executable (and saves it to settings) or from settings, opens one connection that stays open
' until the form closes, and fills the category and type lists from the database. On OK the fields
' are checked, Record builds a TitsRecord whose number is taken from pknumber, Insert writes the
' row, and a category not yet in the list is added to the categories table. A shared TemplateData
' keeps a template across dialog instances, which the template buttons save and restore. Choosing
' a category refills the author list from the existing titles in that category.
Imports System.Data.OleDb
Imports System.IO

Public Class DialogAddTits

    ''' <summary>
    ''' One row of the titles table. Insert binds these fields in this order to positional "?"
    ''' parameters.
    ''' </summary>
    Public Class TitsRecord
        Public n As Integer
        Public caption As String
        Public path As String
        Public image As String
        Public author As String
        Public category As String
        Public info As String
        ''' <summary>
        ''' This is the index of the chosen item in cmbType, not a code read from the types table.
        ''' </summary>
        Public type As Integer
        Public tag As Integer
        ''' <summary>
        ''' The current date as the digits yyyymmdd, computed as year*10000 + month*100 + day.
        ''' </summary>
        Public tstamp As Integer
    End Class


    Public Structure TemplateData
        Public caption As String
        Public author As String
        ''' <summary>
        ''' Unlike TitsRecord.category, this is an index into cmbCategory's items, not the category
        ''' text.
        ''' </summary>
        Public category As Integer
        Public info As String
        Public type As Integer
        Public tag As Integer
    End Structure

    ''' <summary>
    ''' Shared, so a template saved in one dialog is still there when a later dialog opens in the
    ''' same process.
    ''' </summary>
    Public Shared tmpData As DialogAddTits.TemplateData
    ''' <summary>
    ''' Opened in Load and closed in FormClosing. GetCategories, GetTypes and GetNumber's update
    ''' reuse command, while the other queries make their own commands on the same connection.
    ''' </summary>
    Public conn As OleDbConnection = Nothing
    Public command As OleDbCommand = Nothing
    ''' <summary>
    ''' GetConnString reads this during Load, so it has to be set before the form is shown.
    ''' </summary>
    Public Access2007 As Boolean = False
    Public dbpath As String

    Private Sub DialogAddTits_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            'TITS.iniを読み込む場合と設定から読み込む場合
            If File.Exists(Application.StartupPath & "\Tits.ini") Then
                ' Only the text after the first '=', up to a second '=' or the line's end, is used. For example,
                ' "path=C:\a.mdb" gives "C:\a.mdb".
                Dim Words As String() = File.ReadAllText(Application.StartupPath & "\Tits.ini").Split("="c)
                ' A file with no '=' throws here, and the catch below shows the connection error.
                dbpath = Words(1).Split(New Char() {ControlChars.Cr, ControlChars.Lf})(0)
                ' Saving the path means later runs without the ini file still use the same
                ' database.
                My.Settings.TitsPath = dbpath
                My.Settings.Save()
            Else
                dbpath = My.Settings.TitsPath
            End If

            conn = New OleDbConnection(GetConnString(dbpath))
            command = New OleDbCommand
            conn.Open()
            command.Connection = conn

            Me.cmbCategory.Items.AddRange(GetCategories)
            Me.cmbType.Items.AddRange(GetTypes)
            If Me.cmbType.Items.Count > 0 Then Me.cmbType.SelectedIndex = 0

            ' A caption of Nothing means no template has been saved yet in this process, so the
            ' fields are initialised to empty values.
            If tmpData.caption Is Nothing Then
                tmpData.caption = ""
                tmpData.category = 0
                tmpData.author = ""
                tmpData.info = ""
                tmpData.tag = 0
                tmpData.type = 0
            Else
                If tmpData.caption <> "" Then btnTmpLoad.Enabled = True
            End If
        Catch ex As Exception
            ' After a failure the dialog stays open with a closed connection, so later database
            ' calls go to their own catch blocks.
            If conn IsNot Nothing Then
                conn.Close()
            End If
            MessageBox.Show("データベースに接続できません。" & ex.Message, "エラー")
        End Try

    End Sub

    Private Function GetConnString(ByVal filename As String) As String

        Dim oleBuild As New OleDbConnectionStringBuilder
        If Access2007 Then
            oleBuild.Item("Provider") = "Microsoft.ACE.OLEDB.12.0"
        Else
            oleBuild.Item("Provider") = "Microsoft.JET.OLEDB.4.0"
        End If
        oleBuild.Item("Data Source") = filename

        Return oleBuild.ToString

    End Function

    Private Sub DialogAddTits_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If conn IsNot Nothing Then
            conn.Close()
        End If
    End Sub

    ''' <summary>
    ''' Each read of Get calls GetNumber, which advances pknumber, so read it once for each row you
    ''' insert.
    ''' </summary>
    Public Property Record() As TitsRecord
        Get
            Dim rec As New TitsRecord

            rec.n = GetNumber() 'ラストナンバーの取得
            rec.caption = txtTitle.Text
            ' Only an existing file is cut back to its folder. A directory path makes File.Exists
            ' return False, so it is stored as typed.
            If chkDirectory.Checked AndAlso File.Exists(txtPath.Text) Then
                Dim f As New FileInfo(txtPath.Text)
                rec.path = f.DirectoryName   'ファイルならディレクトリ名とする
            Else
                rec.path = txtPath.Text
            End If
            rec.image = txtImage.Text
            rec.author = cmbAuthor.Text
            rec.category = cmbCategory.Text
            rec.info = txtInfo.Text
            rec.type = cmbType.SelectedIndex
            Try
                ' A blank or non-numeric tag becomes 0.
                rec.tag = Integer.Parse(txtTag.Text)
            Catch ex As Exception
                rec.tag = 0
            End Try
            rec.tstamp = Date.Today.Year * 10000 + Date.Today.Month * 100 + Date.Today.Day

            Return rec

        End Get
        Set(ByVal Rec As TitsRecord)
            Me.txtTitle.Text = Rec.caption
            Me.txtPath.Text = Rec.path
            Me.txtImage.Text = Rec.image
            Me.cmbAuthor.Text = Rec.author
            Me.cmbCategory.Text = Rec.category
            Me.txtInfo.Text = Rec.info
            ' The type must be a valid index for cmbType, or assigning it throws.
            Me.cmbType.SelectedIndex = Rec.type
            Me.txtTag.Text = CStr(Rec.tag)

        End Set
    End Property

    Public Property Path() As String
        Get
            Return txtPath.Text
        End Get
        Set(ByVal value As String)
            txtPath.Text = value
        End Set
    End Property

    Public Property ThumbPath() As String
        Get
            Return txtImage.Text
        End Get
        Set(ByVal value As String)
            txtImage.Text = value
        End Set
    End Property

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        ' Only the first empty field is flagged, and the dialog stays open until all four are
        ' filled.
        Me.ErrorProvider1.Clear()
        If Me.txtTitle.Text.Length = 0 Then
            Me.ErrorProvider1.SetError(Me.txtTitle, "タイトルが空欄です。")
            Return
        End If

        If Me.cmbAuthor.Text.Length = 0 Then
            Me.ErrorProvider1.SetError(Me.cmbAuthor, "グループが空欄です。わからないときは「不明」などと入力してください。")
            Return
        End If

        If Me.cmbCategory.Text.Length = 0 Then
            Me.ErrorProvider1.SetError(Me.cmbCategory, "分類が空欄です。")
            Return
        End If

        If Me.cmbType.SelectedIndex < 0 Then
            Me.ErrorProvider1.SetError(Me.cmbType, "オブジェクトが選択されていません。")
            Return
        End If

        ' The number is taken and pknumber advanced at this point, before Insert runs, so a failed
        ' insert still uses up that number.
        Dim rec As TitsRecord = Me.Record

        ' When n is not positive or the insert fails, no row is inserted and the dialog stays open.
        If rec.n > 0 Then
            If Not Insert(rec) Then Return
            ' A new category is added to the list and the table only after the title row was
            ' inserted.
            If Me.cmbCategory.Items.Contains(Me.cmbCategory.Text) = False Then
                Me.cmbCategory.Items.Add(Me.cmbCategory.Text)
                InsertCategory(Me.cmbCategory.Text)
            End If
        Else
            Return
        End If

        Me.DialogResult = DialogResult.OK
        Me.Close()

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Picks the thumbnail image, starting the file dialog at the current path.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.OpenFileDialog1.FileName = txtPath.Text
        If OpenFileDialog1.ShowDialog = DialogResult.OK Then
            txtImage.Text = Me.OpenFileDialog1.FileName
        End If
    End Sub

    Private Function GetNumber() As Integer

        ' -1 is returned when pknumber has no row or the query throws. OK_Button_Click treats that
        ' as "do not insert".
        Dim n As Integer = -1
        Dim reader As OleDbDataReader = Nothing
        Try
            Dim cmd As New OleDbCommand
            cmd.Connection = Me.command.Connection
            ' pknumber holds the next number, as Tits takes it. If it holds 42, this record gets 42
            ' and the table is set to 43.
            cmd.CommandText = "SELECT n FROM pknumber"
            reader = cmd.ExecuteReader
            If reader.Read Then
                n = reader.GetInt32(0)
                Me.command.CommandText = "UPDATE pknumber SET n=" & (n + 1).ToString
                ' When the update changes no row, only a message is shown, and the number read is
                ' still returned.
                If Me.command.ExecuteNonQuery = 0 Then
                    MessageBox.Show("主キーの更新に失敗しました。", "エラー")
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("主キーの取得に失敗しました。" & ex.Message, "エラー")
        Finally
            If reader IsNot Nothing Then
                reader.Close()
                reader = Nothing
            End If
        End Try

        Return n

    End Function

    Private Function Insert(ByVal rec As TitsRecord) As Boolean

        ' The statement has no column list, so the parameter order must match the column order of
        ' the titles table.
        Const insertSql As String = "INSERT INTO titles VALUES(?,?,?,?,?,?,?,?,?,?);"

        Try
            Dim cmd As New OleDbCommand
            cmd.Connection = Me.command.Connection
            cmd.CommandText = insertSql
            cmd.Parameters.AddWithValue("@n", rec.n)
            cmd.Parameters.AddWithValue("@caption", rec.caption)
            cmd.Parameters.AddWithValue("@path", rec.path)
            cmd.Parameters.AddWithValue("@image", rec.image)
            cmd.Parameters.AddWithValue("@author", rec.author)
            cmd.Parameters.AddWithValue("@category", rec.category)
            cmd.Parameters.AddWithValue("@info", rec.info)
            cmd.Parameters.AddWithValue("@type", rec.type)
            cmd.Parameters.AddWithValue("@tag", rec.tag)
            cmd.Parameters.AddWithValue("@tstamp", rec.tstamp)
            Dim res As Integer = cmd.ExecuteNonQuery
            If res > 0 Then
                MessageBox.Show("データの登録に成功しました。", "結果")
            Else
                MessageBox.Show("データの登録に失敗しました。", "エラー")
            End If
            Return res > 0
        Catch ex As Exception
            MessageBox.Show("例外を検出。データの登録に失敗しました。", "エラー")
            Return False
        End Try

    End Function

    Private Sub InsertCategory(ByVal cat As String)

        Const insertSql As String = "INSERT INTO categories VALUES(?);"
        Dim cmd As New OleDbCommand
        cmd.Connection = Me.command.Connection
        cmd.CommandText = insertSql
        cmd.Parameters.AddWithValue("@category", cat)
        Dim res As Integer = cmd.ExecuteNonQuery
        If res > 0 Then
            MessageBox.Show("分類の新規登録が行われました。", "結果")
        Else
            MessageBox.Show("分類の新規登録に失敗しました。", "エラー")
        End If

    End Sub

    Private Function GetCategories() As String()

        Dim list As New List(Of String)
        Dim reader As OleDbDataReader = Nothing
        Try
            ' When the query fails the exception is swallowed, and the combo box stays empty.
            Me.command.CommandText = "SELECT category FROM categories"
            reader = Me.command.ExecuteReader
            While reader.Read
                list.Add(reader.GetString(0))
            End While
        Catch ex As Exception
        Finally
            If reader IsNot Nothing Then
                reader.Close()
                reader = Nothing
            End If
        End Try

        Return list.ToArray

    End Function

    Private Function GetTypes() As String()

        Dim list As New List(Of String)
        Dim reader As OleDbDataReader = Nothing
        Try
            Me.command.CommandText = "SELECT code, info FROM types"
            reader = Me.command.ExecuteReader
            While reader.Read
                ' Only the info text is shown, so a record's type is the position in this list.
                ' The fallback below puts the file entry at 0 and the directory entry at 1.
                list.Add(reader.GetString(1))
            End While
        Catch ex As Exception
            list.Clear()
            list.Add("ファイル")
            list.Add("ディレクトリ")
        Finally
            If reader IsNot Nothing Then
                reader.Close()
                reader = Nothing
            End If
        End Try

        Return list.ToArray

    End Function

    Private Sub chkDirectory_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDirectory.CheckedChanged

        If Me.chkDirectory.Checked = True Then
            ' Index 1 is taken as the directory type, matching the order of the fallback list in
            ' GetTypes.
            Me.cmbType.SelectedIndex = 1
        Else
            Me.cmbType.SelectedIndex = 0
        End If

    End Sub

    Private Sub btnTmpSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTmpSave.Click

        tmpData.caption = txtTitle.Text
        tmpData.author = cmbAuthor.Text
        ' A category typed but not in the list gives -1 here.
        tmpData.category = cmbCategory.SelectedIndex
        tmpData.info = txtInfo.Text

        Dim tag As Integer = 0
        ' A non-numeric tag leaves the template's earlier tag unchanged.
        If Integer.TryParse(txtTag.Text, tag) Then tmpData.tag = tag

        tmpData.type = cmbType.SelectedIndex
        MessageBox.Show("テンプレートデータが更新されました。", "結果")
        btnTmpLoad.Enabled = True

    End Sub

    Private Sub btnTmpLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTmpLoad.Click

        If tmpData.caption = "" Then
            MessageBox.Show("テンプレートデータがありません。", "エラー")
        Else
            txtTitle.Text = tmpData.caption
            cmbAuthor.Text = tmpData.author
            ' Setting the index raises SelectedIndexChanged, which refills the author list. With
            ' -1 nothing is selected, so SelectedItem is Nothing and the text is not replaced.
            cmbCategory.SelectedIndex = tmpData.category
            If cmbCategory.SelectedItem IsNot Nothing Then cmbCategory.Text = cmbCategory.SelectedItem.ToString
            txtInfo.Text = tmpData.info
            txtTag.Text = tmpData.tag.ToString
            chkDirectory.Checked = False
            cmbType.SelectedIndex = tmpData.type
            ' Setting the check box raises CheckedChanged, which selects index 1 again. The box is
            ' cleared before the type is set, so a template of another type leaves it clear.
            If cmbType.SelectedIndex = 1 Then chkDirectory.Checked = True
        End If

    End Sub

    '分類に対応するグループの一覧を設定する
    Private Sub cmbCategory_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbCategory.SelectedIndexChanged

        ' This runs on every category change, including the one made when a template is loaded.
        Dim reader As OleDbDataReader = Nothing
        Try
            Me.cmbAuthor.Items.Clear()
            Dim cmd As New OleDbCommand
            cmd.Connection = command.Connection
            cmd.CommandText = "SELECT DISTINCT author FROM titles WHERE category=?;"
            cmd.Parameters.AddWithValue("@category", Me.cmbCategory.Text)
            reader = cmd.ExecuteReader
            While reader.Read
                Dim author As String = reader.GetString(0)
                ' Empty author names are left out of the list.
                If Not (author Is Nothing Or author = "") Then
                    Me.cmbAuthor.Items.Add(author)
                End If
            End While
        Catch ex As Exception
        Finally
            If reader IsNot Nothing Then
                reader.Close()
                reader = Nothing
            End If
        End Try


    End Sub
End Class
