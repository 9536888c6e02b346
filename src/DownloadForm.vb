' Shows progress while DownloadTask fetches url into filename on a worker thread. The caller sets
' url, filename and filesize before the form loads. A one-second timer compares the file's size on
' disk with filesize, Finish closes the form with OK, and Button1 aborts the thread.
Option Strict On
Imports System.Threading
Imports System.IO

Public Class DownloadForm
    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナで生成されたコード "

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

#End Region

    Friend url As String
    Friend filename As String
    Friend filesize As Long
    Dim dThread As Thread

    Private Sub DownloadForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Int truncates; for example, 1536000 bytes gives "1500k".
        TotalSize.Text = Convert.ToString(Int(filesize / 1024)) + "k"
        Downloaded.Text = "0"
        ' initialize progressbar
        ProgressBar1.Minimum = 0
        ProgressBar1.Maximum = 100
        ProgressBar1.Value = 0
        ' start downloading
        Dim t As New DownloadTask
        t.fn = filename
        t.url = url
        ' fn and url are copied to the task before the thread starts.
        dThread = New Thread(AddressOf t.download)
        dThread.Name = "download"
        dThread.Start()
        ' estimate progress from the file size by timer tick
        Timer1.Interval = 1000
        Timer1.Enabled = True
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' check downloading progress
        Dim fi As FileInfo = New FileInfo(filename)
        Dim fs As Long = fi.Length
        ' The guard keeps the bar within 0 to 100; for example, 512000 of 1024000 bytes shows 50.
        If fs <= filesize Then
            ProgressBar1.Value = CInt(fs / filesize * 100)
            Downloaded.Text = (Convert.ToString(Int(fs / 1024)) + "k")
        End If
    End Sub

    Public Sub Finish()
        ' The timer is stopped before closing so that no tick runs against the closing form, and
        ' OK reaches the ShowDialog caller.
        Timer1.Enabled = False
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Timer1.Enabled = False
        ' The timer is stopped and the thread aborted, but the form stays open.
        dThread.Abort()
    End Sub
End Class
