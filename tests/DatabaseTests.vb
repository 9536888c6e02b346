Imports System.IO

Public Class DatabaseTests

    <Fact>
    Public Sub DownloadListsTheArchivesAndFetchesOne()
        Dim listed As New List(Of String)
        Dim status As String = Nothing
        Dim db As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "/BlastStationDB/"
        Using d As New Driver
            d.Trial()
            d.On(Of MainForm)(Sub(f) f.mnuToolDBDownload.PerformClick())
            d.On(Of DBDownloadForm)(Sub(f)
                                        For Each item As ListViewItem In f.ListView1.Items
                                            listed.Add(item.Text & "|" & item.SubItems(1).Text & "|" & item.SubItems(2).Text & "|" & item.SubItems(3).Text)
                                        Next
                                        ' The extraction after the download runs a Windows command line that cannot
                                        ' run here: the download thread ends when extraction starts.
                                        Dim task As Object = f.GetType().GetField("_DTask", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)
                                        AddHandler CType(task, DBDownloadTask).UpdateStatus, Sub(n) If n = 1 Then Threading.Thread.CurrentThread.Abort()
                                        f.ListView1.Items(1).Selected = True
                                        f.btnDownload.PerformClick()
                                    End Sub)
            d.When(Function() Application.OpenForms.OfType(Of DBDownloadForm).First().StatusBarPanel2.Text.StartsWith("Extracting"),
                   Sub()
                       Dim f As DBDownloadForm = Application.OpenForms.OfType(Of DBDownloadForm).First()
                       status = f.StatusBarPanel2.Text & "|" & f.ProgressBar1.Value
                       f.btnCancel.PerformClick()
                       f.btnClose.PerformClick()
                   End Sub)
            d.On(Of MainForm)(Sub(f) f.Close())
            Startup.Main(New String() {})
            Assert.True(d.Done, String.Join(" | ", d.Messages))
        End Using
        Assert.Equal(2, listed.Count)
        Assert.Matches("^pdbaa\.tar\.gz\|Protein\|\d+K\|\w{3} \d+ \d\d:\d\d$", listed(0))
        Assert.Matches("^pdbnt\.tar\.gz\|DNA\|\d+K\|", listed(1))
        Assert.Matches("^Extracting pdbnt\.tar\.gz\|[1-9]\d*$", status)
        Dim archive() As Byte = File.ReadAllBytes(db & "pdbnt.tar.gz")
        Assert.Equal(New Byte() {&H1F, &H8B}, archive.Take(2).ToArray())
    End Sub

    <Fact>
    Public Sub MaintainDeletesEveryFileOfADatabase()
        Dim db As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "/BlastStationDB/"
        Using d As New Driver
            d.Trial()
            d.On(Of MainForm)(Sub(f) f.mnuToolDBMaint.PerformClick())
            d.On(Of DBMaintainForm)(Sub(f) f.btnSelect.PerformClick())
            d.FileDialog(Function() Application.OpenForms.OfType(Of DBMaintainForm).First().OpenFileDialog1, "standin_dna.nsq")
            d.On(Of DBMaintainForm)(Sub(f) f.btnDelete.PerformClick())
            d.Answer("Are you sure you want to delete it?", DialogResult.OK)
            d.On(Of DBMaintainForm)(Sub(f) f.btnCancel.PerformClick())
            d.On(Of MainForm)(Sub(f)
                                  f.radBlastn_NCBI.Checked = True
                                  f.radLocal.Checked = True
                              End Sub)
            d.Answer("No database for Local search found.", DialogResult.OK)
            d.On(Of MainForm)(Sub(f) f.Close())
            Startup.Main(New String() {})
            Assert.True(d.Done, String.Join(" | ", d.Messages))
        End Using
        Assert.Empty(Directory.GetFiles(db, "standin_dna.*"))
        Assert.NotEmpty(Directory.GetFiles(db, "standin_protein.*"))
    End Sub

End Class
