Imports Microsoft.Win32

Public Class JobTests

    ''' <summary>
    ''' The tests compare tbxSeq.Text against this exact string, so the closing vbLf is part of what
    ''' a reopened job must give back.
    ''' </summary>
    Private Shared ReadOnly dna As String = ">q1" & vbLf & "ACGTACGTAAGGCCTTAA" & vbLf & ">q2" & vbLf & "TTGACCAGTAGGA" & vbLf
    ''' <summary>
    ''' One protein query, used both as typed text and, in other tests, as the content of files
    ''' written to disk.
    ''' </summary>
    Private Shared ReadOnly protein As String = ">p1" & vbLf & "MKWVTFISLLFLFSSAYS" & vbLf

    ''' <summary>
    ''' The first run saves two jobs, one for each machine, with options set on their option forms.
    ''' The second run reopens one job from the recent-files menu and the other through Open Job, so
    ''' every value read back comes from the saved files rather than from the first run's form.
    ''' </summary>
    <Fact>
    Public Sub SavedJobsReopenWithTheirSettings()
        Using d As New Driver
            d.Trial()
            d.On(Of MainForm)(Sub(f)
                                  f.tbxSeq.Text = dna
                                  f.radEBIWU.Checked = True
                                  ' The database is picked on the main form's combo even with the
                                  ' EBI machine checked, and the second run expects the EBI job to
                                  ' come back with this same item selected.
                                  f.cbDbname_NCBI.SelectedItem = "emnew"
                                  ' With radEBIWU checked, the next step expects OptionForm_EBI to
                                  ' be the form that appears, not the NCBI option form.
                                  f.btnOption_NCBI.PerformClick()
                              End Sub)
            d.On(Of OptionForm_EBI)(Sub(f)
                                        f.cbMatrix.SelectedItem = "identity.4.4"
                                        f.cbEXP.SelectedItem = "100"
                                        f.btnOK.PerformClick()
                                    End Sub)
            d.On(Of MainForm)(Sub(f) f.mnuFileSaveAs.PerformClick())
            ' The dialog is answered with a bare name, yet the second run finds the job as
            ' ebijob.bsp, so the program adds the extension itself.
            d.FileDialog(Function() Startup.BSForm.SaveFileDialog1, "ebijob")
            d.On(Of MainForm)(Sub(f)
                                  ' File > New comes before the protein job is built, so the
                                  ' second job is not saved over the first one.
                                  f.mnuFileNew.PerformClick()
                                  f.tbxSeq.Text = protein
                                  f.cbDbname_NCBI.SelectedItem = "swissprot"
                                  f.btnOption_NCBI.PerformClick()
                              End Sub)
            d.On(Of OptionForm_NCBI)(Sub(f)
                                         ' These values are typed as Text rather than picked, and
                                         ' the expected 0.01 and "PAM30" must come back through
                                         ' f.expect and f.matrix.
                                         f.cbExpect.Text = "0.01"
                                         f.cbMatrix.Text = "PAM30"
                                         ' The unchecked filter is read back from f.filter as 0 in
                                         ' the expected string.
                                         f.chkFilter.Checked = False
                                         f.btnOK.PerformClick()
                                     End Sub)
            d.On(Of MainForm)(Sub(f) f.mnuFileSaveAs.PerformClick())
            d.FileDialog(Function() Startup.BSForm.SaveFileDialog1, "ncbijob")
            ' Closing the main form is what lets Startup.Main return, so the assert below runs and
            ' the first Driver is disposed before the second run starts.
            d.On(Of MainForm)(Sub(f) f.Close())
            Startup.Main(New String() {})
            ' The driver's messages are joined into the failure text, so a run that does not
            ' finish reports what was recorded.
            Assert.True(d.Done, String.Join(" | ", d.Messages))
        End Using

        ' These are filled inside the second run's steps and checked only after its Using block
        ' ends.
        Dim recent, ncbi, ebi As String
        Using d As New Driver
            d.Trial()
            d.On(Of MainForm)(Sub(f)
                                  ' The recent list is read before any click changes it. Job
                                  ' ncbijob was saved last, so it is entry 0 ("1 ...ncbijob.bsp")
                                  ' and ebijob is entry 1 ("2 ...ebijob.bsp"), which is the order
                                  ' the Matches pattern checks.
                                  recent = f.mnuFileRec0.Text & "|" & f.mnuFileRec1.Text
                                  f.mnuFileRec0.PerformClick()
                                  ' Every setting is joined with "|" so that a single Assert.Equal
                                  ' compares the whole state. Booleans and numbers become text
                                  ' through String.Join in the same way on both sides.
                                  ncbi = String.Join("|", f.Text, f.tbxSeq.Text, f.radBlastp_NCBI.Checked, f.radNCBI.Checked,
                                                     f.cbDbname_NCBI.SelectedItem, f.expect, f.matrix, f.filter)
                                  ' Open Job shows OpenFileDialog1, which is answered in the next
                                  ' driver step with the full file name.
                                  f.mnuFileOpenJob.PerformClick()
                              End Sub)
            d.FileDialog(Function() Startup.BSForm.OpenFileDialog1, "ebijob.bsp")
            d.On(Of MainForm)(Sub(f)
                                  ' No program radio is set in the first run, yet blastn is
                                  ' expected to be checked for the DNA job.
                                  ebi = String.Join("|", f.Text, f.tbxSeq.Text, f.radBlastn_NCBI.Checked, f.radEBIWU.Checked,
                                                    f.cbDbname_NCBI.SelectedItem, f.Matrix_EBI, f.Exp_EBI)
                                  f.Close()
                              End Sub)
            Startup.Main(New String() {})
            Assert.True(d.Done, String.Join(" | ", d.Messages))
        End Using
        Assert.Matches("^1 .*ncbijob\.bsp\|2 .*ebijob\.bsp$", recent)
        ' Once a job is open, the window title starts with the job name followed by " - " and the
        ' program's title.
        Assert.Equal(String.Join("|", "ncbijob - BlastStation2", protein, True, True, "swissprot", 0.01, "PAM30", 0), ncbi)
        Assert.Equal(String.Join("|", "ebijob - BlastStation2", dna, True, True, "emnew", "identity.4.4", 100), ebi)
    End Sub

    ''' <summary>
    ''' "__Internal" resolves the function within the running process itself; it sets the argument
    ''' list the runtime reports, which is where the program reads its command line.
    ''' </summary>
    <Runtime.InteropServices.DllImport("__Internal")>
    Private Shared Function mono_runtime_set_main_args(ByVal argc As Integer, ByVal argv() As String) As Integer
    End Function

    ''' <summary>
    ''' The first run makes a local job with results on disk. The second run starts with only that
    ''' job's path as its argument and must come up showing those results.
    ''' </summary>
    <Fact>
    Public Sub LocalJobNamedOnTheCommandLineOpensWithItsResults()
        Using d As New Driver
            d.Trial()
            SearchTests.Submit(d, SearchTests.Query("protein.fasta", 5, 0, 120, "p1"), Function(f) f.radLocal, "cmdjob")
            ' The answer is No here, unlike ResultsTests.Searched, which answers Yes to have
            ' results displayed; the second run must still show the results, read from the job
            ' file.
            d.Answer("Search is completed.", DialogResult.No)
            d.On(Of MainForm)(Sub(f) f.Close())
            Startup.Main(New String() {})
            Assert.True(d.Done, String.Join(" | ", d.Messages))
        End Using
        ' The program reads its command line itself: set it as the start command passes a job file.
        Dim job As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "/BlastStation Jobs/bsj/cmdjob.bsp"
        ' There are two arguments: the executable path in slot 0, then the job file with
        ' backslashes, the form in which the program stores paths. After the swap, the argument no
        ' longer begins with "/".
        mono_runtime_set_main_args(2, New String() {Environment.GetCommandLineArgs()(0), job.Replace("/", "\")})
        Dim opened As String = Nothing
        Using d As New Driver
            d.Trial()
            d.On(Of MainForm)(Sub(f)
                                  ' Opened from the command line alone, the job must show Local,
                                  ' its database, the Results tab and the first hit's ID from row
                                  ' 0 of the table bound to DataGrid1.
                                  opened = String.Join("|", f.Text, f.radLocal.Checked, f.cbDbname_NCBI.SelectedItem, f.TabControl1.SelectedTab.Text,
                                                       CType(f.DataGrid1.DataSource, DataTable).Rows(0)("ID"))
                                  f.Close()
                              End Sub)
            Startup.Main(New String() {})
            Assert.True(d.Done, String.Join(" | ", d.Messages))
        End Using
        ' The ID value itself holds "|" characters: it is "sp|XP0005.1|", the same Hit_id that
        ' LocalSearchOfOneProteinQuery finds in the XML.
        Assert.Equal("cmdjob - BlastStation2|True|standin_protein|Results|sp|XP0005.1|", opened)
    End Sub

    ''' <summary>
    ''' Closing a changed job: Cancel keeps the window. File > New on it, saved as a job whose folder
    ''' cannot be made (a file stands in its place): the job stays, and closing still asks.
    ''' </summary>
    <Fact>
    Public Sub ClosingAChangedJobAsksToSave()
        Dim stayed As Boolean
        Dim kept As String = Nothing
        ' A job saved as "clash" needs its own folder bsjdir/clash/. The empty file made here at
        ' that path keeps the folder from being created, so the save must fail.
        Dim jobs As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "/BlastStation Jobs/bsjdir/"
        IO.Directory.CreateDirectory(jobs)
        IO.File.WriteAllText(jobs & "clash", "")
        Using d As New Driver
            d.Trial()
            d.On(Of MainForm)(Sub(f)
                                  f.tbxSeq.Text = dna
                                  ' The first Close raises "Save changes?", which is answered
                                  ' Cancel, so f.Visible read on the next line must still be True.
                                  f.Close()
                                  stayed = f.Visible
                                  ' New on the changed job asks again. Yes leads to the save
                                  ' dialog, the save as "clash" fails with a message, and the
                                  ' sequence text must survive.
                                  f.mnuFileNew.PerformClick()
                                  kept = f.tbxSeq.Text
                                  ' Because the failed save left the job changed, this Close asks
                                  ' once more, and No lets the form close.
                                  f.Close()
                              End Sub)
            ' The answers are listed in the order the prompts come: Cancel for the first Close,
            ' Yes for New, OK for the save failure, and No for the last Close.
            d.Answer("Save changes?", DialogResult.Cancel)
            d.Answer("Save changes?", DialogResult.Yes)
            d.FileDialog(Function() Startup.BSForm.SaveFileDialog1, "clash")
            d.Answer("Failed to save job files", DialogResult.OK)
            d.Answer("Save changes?", DialogResult.No)
            Startup.Main(New String() {})
            Assert.True(d.Done, String.Join(" | ", d.Messages))
        End Using
        Assert.True(stayed)
        Assert.Equal(dna, kept)
    End Sub

    <Fact>
    Public Sub FontsAndWindowSizeSurviveARestart()
        Using d As New Driver
            d.Trial()
            d.On(Of MainForm)(Sub(f) f.mnuEditPref.PerformClick())
            d.On(Of PreferencesForm)(Sub(f) f.btnFastaFont.PerformClick())
            ' The size typed here is the answer to the font dialog that the FASTA font button
            ' opens.
            d.FontSize("14")
            d.On(Of PreferencesForm)(Sub(f) f.btnOK.PerformClick())
            d.On(Of MainForm)(Sub(f)
                                  ' The size is set just before Close, so anything saved on
                                  ' closing includes it.
                                  f.Size = New Size(700, 650)
                                  f.Close()
                              End Sub)
            Startup.Main(New String() {})
            Assert.True(d.Done, String.Join(" | ", d.Messages))
        End Using
        Dim fontSize As Single
        Dim size As Size
        Using d As New Driver
            d.Trial()
            d.On(Of MainForm)(Sub(f)
                                  fontSize = f.tbxSeq.Font.Size
                                  size = f.Size
                                  f.Close()
                              End Sub)
            Startup.Main(New String() {})
            Assert.True(d.Done, String.Join(" | ", d.Messages))
        End Using
        Assert.Equal(14.0F, fontSize)
        Assert.Equal(New Size(700, 650), size)
        ' NumLaunch under the property key is expected to read 2 after the two runs of this test.
        Assert.Equal(2, Registry.CurrentUser.OpenSubKey(MainForm.property_registry).GetValue("NumLaunch"))
    End Sub

    ''' <summary>
    ''' Three recent entries point at an old key=value job, a job whose sequence file is missing,
    ''' and a newer-format file with the .bsj extension. Each is opened from the menu and must
    ''' either load or leave an untitled, empty form.
    ''' </summary>
    <Fact>
    Public Sub BrokenAndOlderJobFiles()
        Dim home As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim dir As String = home & "/old"
        IO.Directory.CreateDirectory(dir & "/oldjob")
        ' The old job's sequence is expected from <bsjdir>/<jobname>/<jobname>.fasta, which is why
        ' the folder is named after the job.
        IO.File.WriteAllText(dir & "/oldjob/oldjob.fasta", protein)
        ' The old format holds one key=value pair per line; program, database and expect are
        ' expected to come through to the form.
        IO.File.WriteAllText(dir & "/oldjob.bsj", "jobname=oldjob" & vbLf & "bsjdir=" & dir & "/" & vbLf & "program=blastp" & vbLf &
                             "database=swissprot" & vbLf & "expect=0.001" & vbLf & "machine=NCBI" & vbLf & "status=Pending" & vbLf)
        ' lost.bsp names a job folder with no lost.fasta in it. Opening it is expected to raise
        ' the FASTA read failure and then "Invalid job file.", leaving an untitled, empty form.
        IO.File.WriteAllText(dir & "/lost.bsp", "<job><key>jobname</key><string>lost</string><key>bsjdir</key><string>" & dir & "/</string></job>")
        ' This is XML behind the .bsj extension. It is expected to raise the prompt about a newer
        ' job file, then "Invalid job file.", and to leave the form untitled.
        IO.File.WriteAllText(dir & "/new.bsj", "<?xml version=""1.0""?>" & vbLf & "<job><key>jobname</key><string>new</string></job>")
        Dim key As RegistryKey = Registry.CurrentUser.CreateSubKey(MainForm.recent_registry)
        ' Stored as the program stores them, with Windows separators.
        key.SetValue("File0", (dir & "/lost.bsp").Replace("/", "\"))
        key.SetValue("File1", (dir & "/oldjob.bsj").Replace("/", "\"))
        key.SetValue("File2", (dir & "/new.bsj").Replace("/", "\"))
        key.SetValue("File3", "")
        key.Close()
        Dim afterLost, old, afterNew As String
        Using d As New Driver
            d.Trial()
            d.On(Of MainForm)(Sub(f)
                                  f.mnuFileRec0.PerformClick()
                                  afterLost = f.Text & "|" & f.tbxSeq.Text
                                  f.mnuFileRec1.PerformClick()
                                  old = String.Join("|", f.Text, f.tbxSeq.Text, f.radBlastp_NCBI.Checked, f.cbDbname_NCBI.SelectedItem, f.expect)
                                  f.mnuFileRec2.PerformClick()
                                  afterNew = f.Text
                                  f.Close()
                              End Sub)
            ' The four answers follow the three menu clicks: two for lost.bsp, none for
            ' oldjob.bsj, and two for new.bsj.
            d.Answer("Failed to read FASTA file", DialogResult.OK)
            d.Answer("Invalid job file.", DialogResult.OK)
            d.Answer("Trying to open BlastStation2 job file.", DialogResult.OK)
            d.Answer("Invalid job file.", DialogResult.OK)
            Startup.Main(New String() {})
            Assert.True(d.Done, String.Join(" | ", d.Messages))
        End Using
        Assert.Equal("Untitled - BlastStation2|", afterLost)
        Assert.Equal(String.Join("|", "oldjob - BlastStation2", protein, True, "swissprot", 0.001), old)
        Assert.Equal("Untitled - BlastStation2", afterNew)
    End Sub

    ''' <summary>
    ''' A FASTA file dropped on the sequence panel fills the query. The saved job dropped on the
    ''' parameter panel reopens it. The first toolbar button must then clear the form as New does.
    ''' </summary>
    <Fact>
    Public Sub DroppedFilesOpenAndToolbarNewClears()
        Dim fasta As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "/seqs.txt"
        IO.File.WriteAllText(fasta, protein)
        Dim dropped, reopened, cleared As String
        Using d As New Driver
            d.Trial()
            d.On(Of MainForm)(Sub(f)
                                  Drop(f.pnlSeq, fasta)
                                  ' Submit must be enabled by the dropped query alone, and blastp
                                  ' must be picked for protein text.
                                  dropped = f.tbxSeq.Text & "|" & f.radBlastp_NCBI.Checked & "|" & f.btnSubmit_NCBI.Enabled
                                  f.mnuFileSaveAs.PerformClick()
                              End Sub)
            d.FileDialog(Function() Startup.BSForm.SaveFileDialog1, "dropjob")
            d.On(Of MainForm)(Sub(f)
                                  f.mnuFileNew.PerformClick()
                                  ' A .bsp file dropped on pnlParameter is opened as a job, so the
                                  ' title must then show dropjob.
                                  Drop(f.pnlParameter, Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "/BlastStation Jobs/bsj/dropjob.bsp")
                                  reopened = f.Text & "|" & f.tbxSeq.Text
                                  ' ToolBar raises ButtonClick from its protected OnButtonClick.
                                  ' Invoking it through reflection with Buttons(0) acts as a click
                                  ' on the first button.
                                  f.ToolBar1.GetType().GetMethod("OnButtonClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
                                      .Invoke(f.ToolBar1, New Object() {New ToolBarButtonClickEventArgs(f.ToolBar1.Buttons(0))})
                                  cleared = f.Text & "|" & f.tbxSeq.Text
                                  f.Close()
                              End Sub)
            Startup.Main(New String() {})
            Assert.True(d.Done, String.Join(" | ", d.Messages))
        End Using
        Assert.Equal(protein & "|True|True", dropped)
        Assert.Equal("dropjob - BlastStation2|" & protein, reopened)
        Assert.Equal("Untitled - BlastStation2|", cleared)
    End Sub

    ''' <summary>Drops a file on a control as the desktop does.</summary>
    Friend Shared Sub Drop(ByVal target As Control, ByVal file As String)
        ' The FileDrop format holds a String array of paths; here the array holds the single path.
        Dim data As New DataObject(DataFormats.FileDrop, New String() {file})
        ' The position and key state are 0, and Copy is given both as the allowed effect and as
        ' the effect chosen.
        target.GetType().GetMethod("OnDragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
            .Invoke(target, New Object() {New DragEventArgs(data, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)})
    End Sub

End Class
