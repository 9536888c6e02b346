Imports System.IO

Public Class DatabaseTests

    <Fact>
    Public Sub DownloadListsTheArchivesAndExtractsOne()
        Dim listed As New List(Of String)
        Dim status As String = Nothing
        Dim local As New List(Of Object)
        Dim db As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "/BlastStationDB/"
        Using d As New Driver
            d.Trial()
            d.On(Of MainForm)(Sub(f) f.mnuToolDBDownload.PerformClick())
            d.On(Of DBDownloadForm)(Sub(f)
                                        For Each item As ListViewItem In f.ListView1.Items
                                            listed.Add(item.Text & "|" & item.SubItems(1).Text & "|" & item.SubItems(2).Text & "|" & item.SubItems(3).Text)
                                        Next
                                        f.ListView1.Items(1).Selected = True
                                        f.btnDownload.PerformClick()
                                    End Sub)
            d.When(Function() Application.OpenForms.OfType(Of DBDownloadForm).First().btnClose.Enabled,
                   Sub()
                       Dim f As DBDownloadForm = Application.OpenForms.OfType(Of DBDownloadForm).First()
                       status = f.StatusBarPanel2.Text
                       f.btnClose.PerformClick()
                   End Sub)
            d.On(Of MainForm)(Sub(f)
                                  f.radBlastn_NCBI.Checked = True
                                  f.radLocal.Checked = True
                                  local.AddRange(f.cbDbname_NCBI.Items.Cast(Of Object))
                                  f.Close()
                              End Sub)
            Startup.Main(New String() {})
            Assert.True(d.Done, String.Join(" | ", d.Messages))
        End Using
        Assert.Equal(2, listed.Count)
        Assert.Matches("^pdbaa\.tar\.gz\|Protein\|\d+K\|\w{3} \d+ \d\d:\d\d$", listed(0))
        Assert.Matches("^pdbnt\.tar\.gz\|DNA\|\d+K\|", listed(1))
        Assert.Equal("pdbnt.tar.gz download Completed", status)
        Assert.True(File.Exists(db & "pdbnt.nsq"))
        Assert.Contains("pdbnt", local)
    End Sub

    ''' <summary>
    ''' Tools > Create DB on file, picked in the dialog or dropped on the window: the suggested name
    ''' and status kept, then Create as name.
    ''' </summary>
    Private Shared Function Create(ByVal d As Driver, ByVal file As String, ByVal name As String, ByVal suggested As List(Of String), Optional ByVal drop As Boolean = False) As Driver
        d.On(Of MainForm)(Sub(f) f.mnuToolDBCreate.PerformClick())
        If Not drop Then
            d.On(Of FormatdbForm)(Sub(f) f.btnSelect.PerformClick())
            d.FileDialog(Function() Application.OpenForms.OfType(Of FormatdbForm).First().OpenFileDialog1, file)
        End If
        Return d.On(Of FormatdbForm)(Sub(f)
                                         If drop Then JobTests.Drop(f, file)
                                         suggested.Add(f.txtName.Text & "|" & f.StatusBar1.Text)
                                         f.txtName.Text = name
                                         f.btnCreate.PerformClick()
                                     End Sub)
    End Function

    <Fact>
    Public Sub CreatedDatabaseIsFoundByALocalSearch()
        Dim home As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Directory.CreateDirectory(home & "/my seqs")
        File.WriteAllText(home & "/my seqs/q2.fasta", SearchTests.Query("dna.fasta", 2, 0, 400, "mine1 first") & SearchTests.Query("dna.fasta", 4, 0, 400, "mine2 second"))
        Dim suggested As New List(Of String)
        Dim created As String = Nothing
        Using d As New Driver
            d.Trial()
            Create(d, home & "/my seqs/q2.fasta", "mydb", suggested)
            d.On(Of FormatdbForm)(Sub(f)
                                      created = f.StatusBar1.Text
                                      f.btnOK.PerformClick()
                                  End Sub)
            d.On(Of MainForm)(Sub(f)
                                  f.radLocal.Checked = True
                                  f.cbDbname_NCBI.SelectedItem = "mydb"
                              End Sub)
            SearchTests.Submit(d, SearchTests.Query("dna.fasta", 4, 100, 200, "q"), Function(f) f.radLocal, "mine")
            d.Answer("Search is completed.", DialogResult.No)
            d.On(Of MainForm)(Sub(f) f.Close())
            Startup.Main(New String() {})
            Assert.True(d.Done, String.Join(" | ", d.Messages))
        End Using
        Assert.Equal("q2|     " & (home & "/my seqs/q2.fasta").Replace("/", "\") & " is selected", suggested(0))
        Assert.Equal("     Database is created", created)
        Assert.Contains("<Hit_id>mine2</Hit_id>", File.ReadAllText(SearchTests.JobDir("mine") & "XML/0.xml"))
        Assert.False(File.Exists(home & "/BlastStationDB/q2.fasta"))
    End Sub

    <Fact>
    Public Sub DroppedFastaFileIsCreatedInTheDatabaseFolder()
        Dim home As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Directory.CreateDirectory(home & "/in")
        File.WriteAllText(home & "/in/q2.fasta", SearchTests.Query("dna.fasta", 2, 0, 400, "mine1 first") & SearchTests.Query("dna.fasta", 4, 0, 400, "mine2 second"))
        Dim suggested As New List(Of String)
        Dim created As String = Nothing
        Using d As New Driver
            d.Trial()
            Create(d, home & "/in/q2.fasta", "q2.fasta", suggested, True)
            d.On(Of FormatdbForm)(Sub(f)
                                      created = f.StatusBar1.Text
                                      f.btnOK.PerformClick()
                                  End Sub)
            d.On(Of MainForm)(Sub(f) f.Close())
            Startup.Main(New String() {})
            Assert.True(d.Done, String.Join(" | ", d.Messages))
            Assert.DoesNotContain(d.Messages, Function(m) m.Contains("Failed to save FASTA file"))
        End Using
        Assert.Equal("q2.fasta|     " & (home & "/in/q2.fasta").Replace("/", "\") & " is selected", suggested(0))
        Assert.Equal("     Database is created", created)
        Assert.True(File.Exists(home & "/BlastStationDB/q2.fasta.nsq"))
    End Sub

    <Fact>
    Public Sub NotFastaFileFailsAndLeavesNoDatabase()
        Dim home As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        File.WriteAllText(home & "/notes.txt", "Plain notes, no sequence." & vbLf)
        Dim failed As String = Nothing
        Using d As New Driver
            d.Trial()
            Create(d, home & "/notes.txt", "notes", New List(Of String))
            d.Answer("does not match input format", DialogResult.OK)
            d.On(Of FormatdbForm)(Sub(f)
                                      failed = f.StatusBar1.Text
                                      f.btnOK.PerformClick()
                                  End Sub)
            d.On(Of MainForm)(Sub(f) f.Close())
            Startup.Main(New String() {})
            Assert.True(d.Done, String.Join(" | ", d.Messages))
        End Using
        Assert.Equal("     Database creation failed", failed)
        Assert.Empty(Directory.GetFiles(home & "/BlastStationDB", "notes.n*"))
    End Sub

    <Fact>
    Public Sub MaintainDeletesEveryFileOfADatabase()
        Dim selected As String = Nothing
        Dim db As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "/BlastStationDB/"
        Using d As New Driver
            d.Trial()
            d.On(Of MainForm)(Sub(f) f.mnuToolDBMaint.PerformClick())
            d.On(Of DBMaintainForm)(Sub(f) f.btnSelect.PerformClick())
            d.FileDialog(Function() Application.OpenForms.OfType(Of DBMaintainForm).First().OpenFileDialog1, "standin_dna.nsq")
            d.On(Of DBMaintainForm)(Sub(f)
                                        selected = f.StatusBar1.Text
                                        f.btnDelete.PerformClick()
                                    End Sub)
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
        Assert.Equal("     standin_dna is selected", selected)
        Assert.Empty(Directory.GetFiles(db, "standin_dna.*"))
        Assert.NotEmpty(Directory.GetFiles(db, "standin_protein.*"))
    End Sub

End Class
