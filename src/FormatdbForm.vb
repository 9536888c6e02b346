' Turns a FASTA file into a database by running FormatDB through a batch command; the file is
' picked by dialog or dropped on the form. The chosen path is kept in filename, and btnCreate is
' enabled once a path is set. Creation copies the file into DB_directory if it is not already
' there, runs the command hidden and waits for it, then treats any text in formatdb.err as
' failure. A failure is shown to the user, logged, and followed by deleting the expected output
' files.
Option Strict Off

Imports System.IO
Public Class FormatdbForm

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化処理を追加します。

    End Sub

    ''' <summary>
    ''' Full path of the selected FASTA file, using backslashes, set by btnSelect_Click or the
    ''' drag-drop handler and read by btnCreate_Click.
    ''' </summary>
    Dim filename As String
    Private Const menuWidth As Integer = 50
    ''' <summary>
    ''' Output extensions of a nucleotide database, deleted under the database name after a failed
    ''' run.
    ''' </summary>
    Private dnaext() As String = {".nhr", ".nin", ".nnd", ".nni", _
                                  ".nsd", ".nsi", ".nsq"}
    Private proteinext() As String = {".phr", ".pin", ".pnd", ".pni", _
                                      ".psd", ".psi", ".psq", ".ppd", _
                                      ".ppi"}

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnOK.Click
        Me.Close()
    End Sub

    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnSelect.Click

        OpenFileDialog1.Filter = "All files (*.*)|*.*"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.RestoreDirectory = True

        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            ' Backslashes are needed so that the LastIndexOf("\") splits here and in
            ' btnCreate_Click find the file name.
            filename = OpenFileDialog1.FileName.Replace("/", "\")
            StatusBar1.Text = "     " + TrimPath(filename) + " is selected"
            btnCreate.Enabled = True
            Dim dbname As String
            dbname = filename.Substring(filename.LastIndexOf("\") + 1)
            ' Only the last dot counts, so "seq.v2.fa" gives "seq.v2"; a name with no dot is used
            ' whole.
            If dbname.LastIndexOf(".") <> -1 Then
                dbname = dbname.Substring(0, dbname.LastIndexOf("."))
            End If
            txtName.Text = dbname
        End If

    End Sub

    Private Sub btnCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnCreate.Click
        StatusBar1.Text = "     Creating database"
        ' Copy FASTA file to DB directory to avoid Japanese DOS name
        Dim dbfile As String = Startup.BSForm.DB_directory + "\" + _
                filename.Substring(filename.LastIndexOf("\") + 1)
        ' A FASTA file that is already in DB directory is used as it is: no copy, and it is kept.
        Dim copied As Boolean = String.Compare(dbfile.Replace("/", "\"), filename, True) <> 0
        If copied Then CopyFasta(filename, dbfile)
        Dim cmd As String = """" + Startup.BSForm.gotodbbat + """ & " + _
                            """" + Startup.BSForm.FormatDB + """"
        ' The input is given as a bare file name and stderr goes to a relative formatdb.err, which
        ' is read back from DB_directory below.
        cmd += " -o T -i """ + filename.Substring(filename.LastIndexOf("\") + 1) + """"
        ' CleanArg removes quotes and &, |, <, >, ^ and %, so user text cannot end the quoted
        ' argument or be read by the shell.
        cmd += " -n """ + CleanArg(txtName.Text) + """"
        If txtTitle.Text <> "" Then
            cmd += " -t """ + CleanArg(txtTitle.Text) + """"
        End If
        ' -p F for nucleotide and -p T for protein, matching the extension list used on failure.
        If radDNA.Checked Then
            cmd += " -p F "
        Else
            cmd += " -p T "
        End If
        cmd += "2> formatdb.err"
        btnCreate.Enabled = False
        btnSelect.Enabled = False
        ' The final True makes Shell wait for the command to finish, so the error file is complete
        ' before it is checked.
        Shell(cmd, AppWinStyle.Hide, True)
        Dim strPath As String = Startup.BSForm.DB_directory + "\formatdb.err"
        Dim fi As New FileInfo(strPath)
        Dim nLen As Long
        nLen = fi.Length
        ' Any stderr output, even a warning, counts as failure.
        If nLen <> 0 Then
            Dim srDB As New StreamReader(strPath)
            Dim strDB As String
            strDB = srDB.ReadToEnd()
            srDB.Close()
            MsgBox(strDB, MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, "Database Creation Failed")
            ' The source path, copy path and command are appended to the error file for diagnosis.
            Dim sw As StreamWriter = fi.AppendText()
            sw.WriteLine(filename)
            sw.WriteLine(dbfile)
            sw.WriteLine(cmd)
            sw.Flush()
            sw.Close()
            StatusBar1.Text = "     Database creation failed"
            ' Uses the same CleanArg call as the -n argument so it names the same files;
            ' File.Delete does not throw for a missing file.
            Dim dbbasepath As String = Startup.BSForm.DB_directory + "\" + CleanArg(txtName.Text)
            Dim ext As String
            If radDNA.Checked Then
                For Each ext In dnaext
                    System.IO.File.Delete(dbbasepath + ext)
                Next
            Else
                For Each ext In proteinext
                    System.IO.File.Delete(dbbasepath + ext)
                Next
            End If
        Else
            StatusBar1.Text = "     Database is created"
            ' Delete the copy of FASTA
            If copied Then System.IO.File.Delete(dbfile)
        End If
    End Sub

    ''' <summary>
    ''' Removes each listed character, e.g. 'my "db" &amp; x' becomes 'my db  x'.
    ''' </summary>
    Private Function CleanArg(ByVal text As String) As String
        Dim c As Char
        For Each c In """&|<>^%"
            text = text.Replace(c.ToString(), "")
        Next
        Return text
    End Function

    Private Sub FormatdbForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not System.IO.File.Exists(Startup.BSForm.FormatDB) Then
            MsgBox(Startup.BSForm.FormatDB + " is not found." + vbCrLf _
                   + "Start Installer again to fix this problem.", _
                   MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, _
                   "BlastStation2")
            Me.Close()
        End If
        StatusBar1.Text = "     Select FASTA file"
    End Sub

    ''' <summary>
    ''' Keeps three characters plus "...", then drops leading folders until the rest fits in width
    ''' minus six or no separator remains. With width 20, "C:\data\fasta\seqs\x.fa" (23 characters)
    ''' has its rest cut to "\fasta\seqs\x.fa" (16, over 14), then to "\seqs\x.fa", which gives
    ''' "C:\...\seqs\x.fa".
    ''' </summary>
    Friend Shared Function TrimPath(ByVal path As String, Optional ByVal width As Integer = menuWidth) As String
        If path.Length > width Then
            TrimPath = path.Substring(0, 3) + "..."
            Dim Str As String = path.Substring(3)
            Do
                ' find "\"
                Dim pos As Integer = Str.IndexOf("\", 1)
                If pos = -1 Then Exit Do
                Str = Str.Substring(pos)
            Loop While Str.Length > width - TrimPath.Length
            TrimPath += Str
        Else
            TrimPath = path
        End If
    End Function

    Private Sub FormatdbForm_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) _
        Handles Me.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub FormatdbForm_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) _
        Handles Me.DragDrop

        Dim files() As String = CType(e.Data.GetData( _
            DataFormats.FileDrop, False), String())
        ' multiple file may be dragged to icon, just taking first one
        filename = files(0).Replace("/", "\")
        StatusBar1.Text = "     " + TrimPath(filename) + " is selected"
        btnCreate.Enabled = True
        Dim dbname As String
        ' The whole file name, extension included, becomes the suggested database name.
        dbname = filename.Substring(filename.LastIndexOf("\") + 1)
        txtName.Text = dbname
    End Sub

    ''' <summary>
    ''' Copies line by line, so the copy's line endings are the ones StreamWriter.WriteLine writes.
    ''' </summary>
    Private Sub CopyFasta(ByVal src As String, ByVal dest As String)
        Dim objReader As StreamReader = Nothing
        Dim objWriter As StreamWriter = Nothing
        Try
            objReader = New StreamReader(src)
            objWriter = New StreamWriter(dest)
            Dim Str As String
            Do While objReader.Peek() >= 0
                Str = objReader.ReadLine()
                objWriter.WriteLine(Str)
            Loop
            objReader.Close()
            objWriter.Close()
        Catch ex As Exception
            If Not objReader Is Nothing Then objReader.Close()
            If Not objWriter Is Nothing Then objWriter.Close()
            MsgBox("Failed to save FASTA file" + vbCrLf + ex.Message, _
                    MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, _
                    "BlastStation2")
        End Try
    End Sub

End Class
