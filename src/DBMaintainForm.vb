Option Strict On
''' <summary>
''' Deletes a local sequence database together with every companion file sharing its base name.
''' </summary>
Partial Public Class DBMaintainForm
    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナで生成されたコード "

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

#End Region

    Const inimsg As String = "     Select DB to delete"
    Const delmsg As String = "Are you sure you want to delete it?"
    ''' <summary>
    ''' The last entry must stay ".nsq", because btnDelete_Click compares against it to pick the DNA
    ''' set.
    ''' </summary>
    Dim dnaext As String() = New String() {".nhr", ".nin", ".nnd", ".nni", ".nsd", ".nsi", ".nsq"}
    Dim proteinext As String() = New String() {".phr", ".pin", ".pnd", ".pni", ".psd", ".psi", ".psq", ".ppd", ".ppi"}
    Dim filename As String


    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        OpenFileDialog1.Filter = "DB files (*.nsq;*.psq)|*.nsq;*.psq"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.InitialDirectory = Startup.BSForm.DB_directory
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            filename = OpenFileDialog1.FileName.Replace("/", "\")
            ' Keeps the name without folder or extension, e.g. C:\db\ecoli.nsq gives ecoli.
            Dim selectdb As String = filename.Substring(filename.LastIndexOf("\") + 1)
            selectdb = selectdb.Substring(0, selectdb.LastIndexOf("."))
            StatusBar1.Text = "     " + selectdb + " is selected"
            btnDelete.Enabled = True
        End If
        Return
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Close()
        Return
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim res As System.Windows.Forms.DialogResult
        res = CType(MsgBox(delmsg, MsgBoxStyle.OKCancel, "BlastStation2"), System.Windows.Forms.DialogResult)
        If res = Windows.Forms.DialogResult.OK Then
            ' ext includes the dot. Anything other than ".nsq" in any case (the filter only offers
            ' .psq besides) takes the protein set.
            Dim ext As String = filename.Substring(filename.LastIndexOf("."))
            Dim basename As String = filename.Substring(0, filename.LastIndexOf("."))
            If String.Equals(ext, dnaext(dnaext.Length - 1), StringComparison.OrdinalIgnoreCase) Then
                For Each suffix As String In dnaext
                    ' File.Delete does not throw for a missing file, so absent companion files are
                    ' passed over.
                    System.IO.File.Delete(basename + suffix)
                Next
            Else
                For Each suffix As String In proteinext
                    System.IO.File.Delete(basename + suffix)
                Next
            End If
            StatusBar1.Text = inimsg
            ' Delete stays disabled until a new selection, because filename still names the
            ' removed database.
            btnDelete.Enabled = False
        End If
        Return
    End Sub

    Private Sub DBMaintainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        StatusBar1.Text = inimsg
    End Sub
End Class
