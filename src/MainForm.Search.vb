' Builds the main window from per-user registry settings, with the application configuration file
' as fallback, and runs multi-query BLAST searches against the NCBI web service, the EBI WU-BLAST
' service or a local blastall executable. A search saves the job and hands the query text to
' SplitFasta on a background thread. Once it reports how many queries it wrote, RunTasks
' configures the chosen task object and starts its worker threads. GetNextData hands query indices
' to those workers, and their progress and error events are marshalled onto the UI thread, where
' counters are kept and completion is detected once every worker reports done. Counters changed
' from workers are guarded by locking the searchThread array, and StopSearch sets the stopped flag
' before aborting threads so no further queries are handed out.
Option Strict Off

Imports System.Windows.Forms
Imports System.Threading
Imports System.Configuration
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports Microsoft.Win32

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Members declared WithEvents"
#End Region

#Region "modules and subs"
    ''' <summary>
    ''' Messages indexed by the which argument of a task's RaiseErr event, so which must lie in 0 to
    ''' 3; ErrorinThread shows the chosen one followed by errThreadAppend.
    ''' </summary>
    Dim errThread() As String = New String() {"Failed to read FASTA data", _
    "Could not connect to NCBI.", "Failed to write file", "Failed to retrieve search results."}
    Dim errThreadAppend As String = vbCrLf + "This job is aborted."

    ' get application path
    Dim LocalBlastData As String = _
        Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\BlastStation2\data"
    ''' <summary>
    ''' The local databases and the blastall and formatdb executables all live in one folder under
    ''' the current user's application data; RunTasks passes LocalBlast to the local task as its
    ''' executable.
    ''' </summary>
    Dim LocalBlast As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\BlastStation2\blastall-bs.exe"
    Friend FormatDB As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\BlastStation2\formatdb.exe"
    Dim FormatDBLog As String = "formatdb.log"

    Dim hsp(1) As HighScoringPair
    Dim HitId(1) As String
    Dim HitDef(1) As String
    Dim HitAcc(1) As String
    Dim HitLen(1) As String

    Private WithEvents SplitTask As SplitFasta

    Private WithEvents DetectTask As Detector

#Region "DB Maintainance"
    Friend gotodbbat As String = "\gotodb.bat"
#End Region
#End Region

#Region "globals"
    Dim CurrPage As Int32 = 0
    Dim growPageNum As Integer = 0          ' grouped page
    Dim rowPageNum As Integer = 0           ' flat display
    Dim colPageNum As Integer = 0           ' table
    Dim trackbarBegin As Integer = 0
    ''' <summary>
    ''' Four slots, File0 to File3 of the recent-jobs registry key, filled in New; an empty string
    ''' marks an unused slot.
    ''' </summary>
    Dim recentJobs(3) As String
    Dim CurrentSelection As Int32 = -1
    Dim CurrentLink As Int32 = -1

    ' memory variables
    Dim jobname As String = ""
    Dim EverChanged As Boolean = False

    ' concurrent threads
    Dim NextData As Int32 = 0
    ''' <summary>
    ''' Counts queries that have a result: Search seeds it from the xml files already on disk, and
    ''' IncFinished then raises it under the searchThread lock.
    ''' </summary>
    Dim numFinished As Int32 = 0
    Dim numErr As Int32 = 0
    Dim errStatus As Int16 = 0
    ''' <summary>
    ''' Number of workers started by RunTasks; UpdateStatusBar treats the job as done when nThread,
    ''' the count of thread-done reports, reaches this value.
    ''' </summary>
    Dim numThread As Int32 = 1
    Dim nThread As Int32 = 0
    ''' <summary>
    ''' Six slots; RunTasks fills the first numThread of them, and the array object also serves as
    ''' the lock shared by GetNextData, IncFinished and IncErrors.
    ''' </summary>
    Dim searchThread(5) As Thread

    ' variables for DB
    Dim dnadbname_local(0) As String
    Dim proteindbname_local(0) As String
    Dim dnadbname_NCBI() As String = New String() {"nr", "refseq_rna", "refseq_genomic", _
        "est", "est_human", "est_mouse", "est_others", "gss", "htgs", "pat", "pdb", "month", "alu_repeats", _
        "dbsts", "chromosome", "wgs", "env_nt"}
    Dim proteindbname_NCBI() As String = New String() {"nr", "refseq", "swissprot", _
        "pat", "pdb", "env_nr", "month"}
    Dim dnadbname_EBI() As String = New String() {"embl", "emnew", "emenv", "em_tpa", _
        "est_hum", "est_mam", "est_rod", "est_mus", "est_vrt", _
        "est_pln", "est_inv", "est_fun", "est_pro", _
        "gss_phg", "gss_vrl", "gss_pro", "gss_fun", "gss_pln", "gss_inv", "gss_rod", "gss_mus", "gss_vrt", "gss_mam", "gss_hum", "gss_env", _
        "htg_phg", "htg_vrl", "htg_pro", "htg_pln", "htg_fun", "htg_inv", "htg_rod", "htg_mus", "htg_mam", "htg_vrt", "htg_hum", "htg_env", "htc", _
        "htgo_inv", "htgo_mus", "htgo_rod", "htgo_mam", "htgo_vrt", "htgo_hum", "sts", _
        "emvec", "imgtligm", "imgthla"}
    Dim proteindbname_EBI() As String = New String() {"uniprot", "uniref100", "uniref90", "uniref50", "uniparc", _
    "swissprot", "ipi", "prints", "sgt", "pdb", "imgthlap"}

    Dim barColor() As Brush = New Brush() {Brushes.Green, Brushes.LimeGreen, Brushes.LightBlue, _
        Brushes.Gray, Brushes.Brown, Brushes.Salmon, Brushes.SandyBrown, Brushes.MediumPurple, Brushes.Crimson}

    Dim bsj_keys() As String = New String() {"jobname", bsjdir_directory, "program", _
    "database", "genetic_code", "from", "to", "limit", "filter", "expect", _
    "word_size", "matrix_name", "gapcosts", "adv_options", "machine", "status"}

    Dim bsjEBI_keys() As String = New String() {"jobname", bsjdir_directory, "program", _
    "database", "EBImatrix", "EBIstrand", "EBIexpect", "EBIfilter", "EBIviewfilter", "EBIsensitibity", "EBIstats", "EBItopcombo", "EBIscore", "EBIalign", "machine", "status"}

    ' parameters for simple search
    Dim _maxQueue As Integer = default_MaxQueue
    Dim _subfrom As Int32 = default_subfrom
    Dim _subto As Int32 = default_subto
    Dim _limit As String = default_limit
    Dim _expect As Double = default_expect
    Dim _wordsize As Int32 = default_wordsize_dna
    Dim _matrix As String = default_matrix
    ''' <summary>
    ''' Two numbers separated by spaces; RunTasks sends the whole text to NCBI, and passes it to
    ''' local BLAST only when it splits into exactly two parts.
    ''' </summary>
    Dim _gapcosts As String = ""
    ''' <summary>
    ''' A value of 1 switches the filter on (-F T locally, FILTER=L for NCBI); any other value gives
    ''' -F F locally and no FILTER field for NCBI.
    ''' </summary>
    Dim _filter As Int32 = default_filter
    Dim _addoption As String = default_option
    Dim _localmachine As Boolean = False

    ' parameters for EBI search
    Dim _Matrix_EBI As String = default_DNAMatrix
    Dim _Strand_EBI As String = default_DNAStrand
    Dim _Filter_EBI As String = default_DNAFilter
    Dim _Exp_EBI As Integer = default_expthr
    Dim _Viewfilter_EBI As String = default_viewfilter
    Dim _Sensitibity_EBI As String = default_sensitibity
    Dim _Stats_EBI As String = default_stats
    Dim _Topcombo_EBI As Int32 = default_topcombo
    Dim _Scores_EBI As Int32 = default_scores
    Dim _Align_EBI As Int32 = default_align

    ' print-out
    Public docToPrint As New PrintDocument
#End Region

    ''' <summary>
    ''' Reads the window and user settings from the per-user registry key, using the configuration
    ''' value whenever the key or a single value is absent. It then fills the recent-jobs menu, and
    ''' creates and wires the task objects that later run searches.
    ''' </summary>
    Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'read property registry values here instead of first form load
        Dim property_regkey As RegistryKey
        property_regkey = Registry.CurrentUser.OpenSubKey(property_registry)
        Dim readapp As System.Configuration.AppSettingsReader = New AppSettingsReader

        'Add any initialization after the InitializeComponent() call
        Dim pMainFormX, pMainFormY, pMainFormW, pMainFormH, pMainFormMax, pGraphH As Int32
        Dim pMainFormPoint As Point
        Dim pMainFormSize As Size

        ' determine the position, size, and maximization attribute of the window
        StartPosition = FormStartPosition.Manual
        ' Because StartPosition is Manual, this Location is used as given; the coordinates come
        ' from the registry, or from the config file when either the key or the value is missing.
        If Not property_regkey Is Nothing Then
            pMainFormX = CType(property_regkey.GetValue("MainFormX", _
                readapp.GetValue("MainForm.X", GetType(Int32))), Int32)
            pMainFormY = CType(property_regkey.GetValue("MainFormY", _
                readapp.GetValue("MainForm.Y", GetType(Int32))), Int32)
        Else
            pMainFormX = CType(readapp.GetValue("MainForm.X", GetType(Int32)), Int32)
            pMainFormY = CType(readapp.GetValue("MainForm.Y", GetType(Int32)), Int32)
        End If
        pMainFormPoint = New Point(pMainFormX, pMainFormY)
        Me.Location = pMainFormPoint

        If Not property_regkey Is Nothing Then
            pMainFormW = CType(property_regkey.GetValue("MainFormW", _
                readapp.GetValue("MainForm.W", GetType(Int32))), Int32)
            pMainFormH = CType(property_regkey.GetValue("MainFormH", _
                readapp.GetValue("MainForm.H", GetType(Int32))), Int32)
        Else
            pMainFormW = CType(readapp.GetValue("MainForm.W", GetType(Int32)), Int32)
            pMainFormH = CType(readapp.GetValue("MainForm.H", GetType(Int32)), Int32)
        End If
        pMainFormSize = New Size(pMainFormW, pMainFormH)
        Me.Size = pMainFormSize
        ' A size saved at closing is in screen pixels already; Load puts it back after the
        ' form's font scaling.
        If Not property_regkey Is Nothing AndAlso Not property_regkey.GetValue("MainFormW") Is Nothing Then
            savedSize = pMainFormSize
        End If

        If Not property_regkey Is Nothing Then
            pGraphH = CType(property_regkey.GetValue("pnlGraphH", _
                readapp.GetValue("pnlGraph.H", GetType(Int32))), Int32)
        Else
            pGraphH = CType(readapp.GetValue("pnlGraph.H", GetType(Int32)), Int32)
        End If
        Me.pnlGraph.Height = pGraphH

        If Not property_regkey Is Nothing Then
            pMainFormMax = CType(property_regkey.GetValue("MainFormMax", _
                readapp.GetValue("MainForm.Max", GetType(Int32))), Int32)
        Else
            pMainFormMax = CType(readapp.GetValue("MainForm.Max", GetType(Int32)), Int32)
        End If
        ' Only the value 1 maximizes the window; any other value leaves it in its normal state at
        ' the size set above.
        If pMainFormMax = 1 Then
            Me.WindowState = FormWindowState.Maximized
        End If

        ' read custom registry
        Dim pMaxQueue, pfastaFontsize, pgraphFontsize, ptableFontsize As Int32
        Dim pNumLaunch As Int32
        Dim pfastaFont, pgraphFont, ptableFont As String

        If Not property_regkey Is Nothing Then
            pMaxQueue = CType(property_regkey.GetValue("maxQueue", _
                readapp.GetValue("maxQueue", GetType(Int32))), Int32)
        Else
            pMaxQueue = CType(readapp.GetValue("maxQueue", GetType(Int32)), Int32)
        End If
        ' This is the user's queue limit; RunTasks passes it to the NCBI task, while the EBI task
        ' always gets default_EBIMaxQueue.
        maxQueue = pMaxQueue

        If Not property_regkey Is Nothing Then
            pNumLaunch = CType(property_regkey.GetValue("NumLaunch", _
                readapp.GetValue("NumLaunch", GetType(Int32))), Int32)
        Else
            pNumLaunch = CType(readapp.GetValue("NumLaunch", GetType(Int32)), Int32)
        End If
        numLaunch = pNumLaunch

        If Not property_regkey Is Nothing Then
            pfastaFont = CType(property_regkey.GetValue("fastaFontface", _
                readapp.GetValue("fastaFont.face", GetType(String))), String)
            pfastaFontsize = CType(property_regkey.GetValue("fastaFontsize", _
                readapp.GetValue("fastaFont.size", GetType(Int32))), Int32)
        Else
            pfastaFont = CType(readapp.GetValue("fastaFont.face", GetType(String)), String)
            pfastaFontsize = CType(readapp.GetValue("fastaFont.size", GetType(Int32)), Int32)
        End If
        fastaFontface = pfastaFont
        fastaFontsize = pfastaFontsize

        If Not property_regkey Is Nothing Then
            pgraphFont = CType(property_regkey.GetValue("graphFontface", _
                readapp.GetValue("graphFont.face", GetType(String))), String)
            pgraphFontsize = CType(property_regkey.GetValue("graphFontsize", _
                readapp.GetValue("graphFont.size", GetType(Int32))), Int32)
        Else
            pgraphFont = CType(readapp.GetValue("graphFont.face", GetType(String)), String)
            pgraphFontsize = CType(readapp.GetValue("graphFont.size", GetType(Int32)), Int32)
        End If
        graphFontface = pgraphFont
        graphFontsize = pgraphFontsize

        If Not property_regkey Is Nothing Then
            ptableFont = CType(property_regkey.GetValue("tableFontface", _
                readapp.GetValue("tableFont.face", GetType(String))), String)
            ptableFontsize = CType(property_regkey.GetValue("tableFontsize", _
                readapp.GetValue("tableFont.size", GetType(Int32))), Int32)
        Else
            ptableFont = CType(readapp.GetValue("tableFont.face", GetType(String)), String)
            ptableFontsize = CType(readapp.GetValue("tableFont.size", GetType(Int32)), Int32)
        End If
        tableFontface = ptableFont
        tableFontsize = ptableFontsize

        ' max number of detect
        If Not property_regkey Is Nothing Then
            ' There is no config fallback here: a missing key or value gives defaultDetectNumStr.
            DetectNumStr = CType(property_regkey.GetValue("DetectNum", _
                defaultDetectNumStr), String)
        Else
            DetectNumStr = defaultDetectNumStr
        End If

        ' close registry key
        If Not property_regkey Is Nothing Then
            property_regkey.Close()
        End If
        ' The same variable is reused for the recent-jobs key, which is opened read-only.
        property_regkey = Registry.CurrentUser.OpenSubKey(recent_registry, False)

        Dim numJobs As Int32 = 0
        If Not property_regkey Is Nothing Then
            Dim i As Int32
            Dim File As String
            Dim value As String
            ' Slots File0 to File3 map to the four recent-job menu items. A filled slot gets an
            ' enabled item labelled by TrimRecentJobPath with its 1-based position, and an empty
            ' slot has its item removed from the File menu.
            For i = 0 To 3
                File = "File" & CStr(i)
                value = CType(property_regkey.GetValue(File), String)
                If value Is Nothing Then
                    value = ""
                End If
                recentJobs(i) = value
                If value <> "" Then
                    Select Case (i)
                        Case 0
                            mnuFileRec0.Enabled = True
                            mnuFileRec0.Text = TrimRecentJobPath(1, value)
                        Case 1
                            mnuFileRec1.Enabled = True
                            mnuFileRec1.Text = TrimRecentJobPath(2, value)
                        Case 2
                            mnuFileRec2.Enabled = True
                            mnuFileRec2.Text = TrimRecentJobPath(3, value)
                        Case 3
                            mnuFileRec3.Enabled = True
                            mnuFileRec3.Text = TrimRecentJobPath(4, value)
                    End Select
                    numJobs += 1
                Else
                    Select Case (i)
                        Case 0
                            FileMenuItem.MenuItems.Remove(mnuFileRec0)
                        Case 1
                            FileMenuItem.MenuItems.Remove(mnuFileRec1)
                        Case 2
                            FileMenuItem.MenuItems.Remove(mnuFileRec2)
                        Case 3
                            FileMenuItem.MenuItems.Remove(mnuFileRec3)
                    End Select

                End If
            Next

            property_regkey.Close()
        Else
            FileMenuItem.MenuItems.Remove(mnuFileRec0)
            FileMenuItem.MenuItems.Remove(mnuFileRec1)
            FileMenuItem.MenuItems.Remove(mnuFileRec2)
            FileMenuItem.MenuItems.Remove(mnuFileRec3)
        End If
        ' The separator is removed only when no slot held a path, so the File menu shows no
        ' separator above an empty list.
        If numJobs = 0 Then
            FileMenuItem.MenuItems.Remove(mnuFileSep)
        End If

        ' dropdown menu for Open button
        Dim Opencontext As New ContextMenu
        Me.mnuToolbarOpenJob = New MenuItem
        Me.mnuToolbarOpenFile = New MenuItem
        mnuToolbarOpenJob.Text = "Open job"
        mnuToolbarOpenFile.Text = "Open FASTA file"
        mnuToolbarOpenJob.Shortcut = Shortcut.CtrlShiftO
        mnuToolbarOpenFile.Shortcut = Shortcut.CtrlO
        Opencontext.MenuItems.Add(mnuToolbarOpenJob)
        Opencontext.MenuItems.Add(mnuToolbarOpenFile)
        tbbOpen.DropDownMenu = Opencontext

        ' instantiate job execution classes
        ' BLASTWeb
        Task = New SubmitTask
        ' All three search tasks report through the same two handlers, so UpdateStatusBar and
        ' ErrorinThread work the same whichever machine runs; both handlers marshal onto the UI
        ' thread themselves.
        AddHandler Task.UpdateSB, _
            New SubmitTask.UpdateSBEventHandler(AddressOf Me.UpdateStatusBar)
        AddHandler Task.RaiseErr, _
            New SubmitTask.RaiseErrEventHandler(AddressOf Me.ErrorinThread)

        ' EBI WU-BLAST
        ETask = New SubmitEBITask
        AddHandler ETask.UpdateSB, _
            New SubmitEBITask.UpdateSBEventHandler(AddressOf Me.UpdateStatusBar)
        AddHandler ETask.RaiseErr, _
            New SubmitEBITask.RaiseErrEventHandler(AddressOf Me.ErrorinThread)

        ' Local BLAST
        LTask = New LocalTask
        AddHandler LTask.UpdateSB, _
            New LocalTask.UpdateSBEventHandler(AddressOf Me.UpdateStatusBar)
        AddHandler LTask.RaiseErr, _
            New LocalTask.RaiseErrEventHandler(AddressOf Me.ErrorinThread)

        ' single thread to save files
        SplitTask = New SplitFasta
        ' The UpdateSS event of SplitFasta drives the start of a search: its final report makes
        ' UpdateSavingStatus call RunTasks.
        AddHandler SplitTask.UpdateSS, _
            New SplitFasta.UpdateSSEventHandler(AddressOf Me.UpdateSavingStatus)

        ' single thread to check congestion in graph
        DetectTask = New Detector
        ' The detector's timer event reports the start and outcome of each probe to
        ' DetectCongestion.
        AddHandler DetectTask.DetectTimer, _
            New Detector.DetectTimerEventHandler(AddressOf Me.DetectCongestion)
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
#Region "Searching"
    ''' <summary>
    ''' Set by StopSearch and cleared by Search. While it is true, GetNextData hands out nothing,
    ''' UpdateSavingStatus does not start the tasks and UpdateStatusBar does not declare the job
    ''' complete.
    ''' </summary>
    Private stopped As Boolean

    ''' <summary>
    ''' Submit starts a fresh search that discards earlier results, while Restart resumes and keeps
    ''' them.
    ''' </summary>
    Private Sub btnSubmit_NCBI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubmit_NCBI.Click, mnuJobSubmit.Click
        Search(False)
    End Sub

    Private Sub btnRestart_NCBI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestart_NCBI.Click, mnuJobRestart.Click
        Search(True)
    End Sub

    Private Sub btnCancel_NCBI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel_NCBI.Click, mnuJobCancel.Click
        StopSearch()
        sbMsg.Text = sbmCancelled
    End Sub

    ''' <summary>
    ''' Saves the job and splits its queries into RID\&lt;n&gt;.fasta on splitThread; once they are
    ''' written (UpdateSavingStatus) the chosen machine's task runs. A resumed search goes on with
    ''' the queries that have no result yet.
    ''' </summary>
    Private Sub Search(ByVal resumed As Boolean)
        ' An unnamed or modified job must be saved first, because queries and results live in a
        ' folder named after the job; declining the save prompt cancels the search.
        If jobname = "" Or EverChanged Then
            If FirstAskSave() <> vbYes Then Exit Sub
        End If
        ' The xml subfolder of the job folder holds one result file per finished query, named by
        ' query index.
        Dim jobdir As String = bsjdirDirectory & jobname
        If Not resumed Then
            Dim question As String = ""
            ' A completed job, or one with some xml results, needs confirmation before a fresh run
            ' wipes them; a job with neither starts without asking.
            If jobCompleted Then
                question = research_text
            ElseIf IO.Directory.GetFiles(jobdir & "\" & jobdir_xml).Length > 0 Then
                question = interrupt_text
            End If
            If question <> "" AndAlso MsgBox(question, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, program_name) <> MsgBoxResult.Yes Then Exit Sub
            ' A fresh run empties the output and xml folders, so numFinished below starts at zero
            ' and GetNextData hands out every query again.
            For Each folder As String In New String() {jobdir_output, jobdir_xml}
                For Each f As String In IO.Directory.GetFiles(jobdir & "\" & folder)
                    IO.File.Delete(f)
                Next
            Next
            ' The completed flag is cleared and saved to the job file before results are cleared,
            ' so the job on disk no longer claims to be complete.
            If jobCompleted Then
                jobCompleted = False
                SaveJobFiles()
                ClearResults()
            End If
        End If
        stopped = False
        ' All counters restart for the new run, but numFinished counts xml results already on
        ' disk, so a resumed search reports earlier work as finished; for example, 10 queries with
        ' 4 xml files give numFinished 4.
        NextData = 0
        numRID = 0
        numErr = 0
        errStatus = 0
        nThread = 0
        numFinished = IO.Directory.GetFiles(jobdir & "\" & jobdir_xml).Length
        SearchControls(True)
        ' SplitTask's inputs are all assigned before the thread starts, so the thread sees them
        ' from its first step.
        SplitTask.seq = tbxSeq.Text
        SplitTask.jobdir = jobdir
        SplitTask.bsjfile = strFilename
        SplitTask.fastaext = fastaext
        SplitTask.jobdir_rid = jobdir_rid
        splitThread = New Thread(AddressOf SplitTask.SplitMultiFasta)
        ' Marked as background, so an unfinished split does not keep the process alive after the
        ' form closes.
        splitThread.IsBackground = True
        splitThread.Start()
    End Sub

    ''' <summary>
    ''' Starts the task of the chosen machine on its threads over the count queries of the job.
    ''' </summary>
    Private Sub RunTasks(ByVal count As Integer)
        Dim jobdir As String = bsjdirDirectory & jobname
        Dim dbname As String = CStr(cbDbname_NCBI.SelectedItem)
        ' The invariant culture keeps a dot as the decimal separator whatever the user's locale,
        ' for example 0.001 rather than 0,001, in both the command line and the post.
        Dim expectstr As String = _expect.ToString(Globalization.CultureInfo.InvariantCulture)
        ' Gap costs such as "11 1" split into an opening and an extension cost; RemoveEmptyEntries
        ' drops the pieces left by extra spaces.
        Dim gaps() As String = _gapcosts.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim code As String = ""
        ' The genetic code is taken only when its combo box is visible and has a selection. The
        ' digits inside the first parentheses of the item text are kept, so an item ending in
        ' "(11)" gives "11"; an item without them gives an empty string, and no code option is
        ' sent.
        If cbGeneticCode.Visible And Not cbGeneticCode.SelectedItem Is Nothing Then
            code = System.Text.RegularExpressions.Regex.Match(CStr(cbGeneticCode.SelectedItem), "\((\d+)\)").Groups(1).Value
        End If
        Dim work As ThreadStart
        Dim threads As Integer
        ' numFasta bounds GetNextData, so it is set before any worker starts.
        numFasta = count
        If radEBIWU.Checked Then
            ' The EBI settings come from the _EBI fields; echofilter is True only when the
            ' view-filter text is exactly "yes".
            Dim p As EBIWUBlast.inputParams = ETask.EBIWUBlastparams
            p.program = program
            p.database = dbname
            p.matrix = _Matrix_EBI
            p.exp = _Exp_EBI
            p.echofilter = (_Viewfilter_EBI = "yes")
            p.filter = _Filter_EBI
            p.numal = _Align_EBI
            p.scores = _Scores_EBI
            p.sensitivity = _Sensitibity_EBI
            p.stats = _Stats_EBI
            p.strand = _Strand_EBI
            p.topcombon = _Topcombo_EBI
            p.async = True
            p.email = EBISupportEmail
            ' The EBI task uses its own queue-limit and thread-count constants rather than the
            ' user's maxQueue.
            ETask.maxQueue = default_EBIMaxQueue
            ETask.jobdir = jobdir
            ETask.bsjfile = strFilename
            ETask.ridext = ridext
            ETask.outputext = EBIoutputext
            ETask.xmlext = xmlext
            ETask.fastaext = fastaext
            ETask.jobdir_rid = jobdir_rid
            ETask.jobdir_output = jobdir_output
            ETask.jobdir_xml = jobdir_xml
            threads = EBInumThread
            work = AddressOf ETask.SubmitJob
        ElseIf radLocal.Checked Then
            ' Builds a blastall command line with the database path quoted, so a DB_directory
            ' containing spaces stays one argument. For example, blastn on db with expect 10, word
            ' size 11, gap costs "5 2" and filter 1 gives -p blastn -d "<dir>\db" -e 10 -W 11 -G 5
            ' -E 2 -F T.
            Dim opt As New System.Text.StringBuilder("-p " & program & " -d """ & DB_directory & "\" & dbname & """")
            opt.Append(" -e " & expectstr & " -W " & _wordsize)
            If program <> "blastn" Then opt.Append(" -M " & _matrix)
            If gaps.Length = 2 Then opt.Append(" -G " & gaps(0) & " -E " & gaps(1))
            opt.Append(" -F " & IIf(_filter = 1, "T", "F"))
            ' The query range is added when either end is positive; for example, from 100 to 0
            ' gives -L 100,0.
            If _subfrom > 0 Or _subto > 0 Then opt.Append(" -L " & _subfrom & "," & _subto)
            If code <> "" Then opt.Append(" -Q " & code)
            If _addoption <> "" Then opt.Append(" " & _addoption)
            LTask.sbPostData = opt
            LTask.blastexe = LocalBlast
            LTask.jobdir = jobdir
            LTask.bsjfile = strFilename
            LTask.ridext = ridext
            LTask.outputext = outputext
            LTask.xmlext = xmlext
            LTask.fastaext = fastaext
            LTask.jobdir_rid = jobdir_rid
            LTask.jobdir_output = jobdir_output
            LTask.jobdir_xml = jobdir_xml
            ' Local searches always run on a single thread.
            threads = 1
            work = AddressOf LTask.LocalJob
        Else
            ' Builds the form body for the NCBI Put command: free-text values are URL-encoded,
            ' while numbers and the program name are sent as they are.
            Dim post As New System.Text.StringBuilder("CMD=Put&PROGRAM=" & program & "&DATABASE=" & System.Web.HttpUtility.UrlEncode(dbname))
            post.Append("&EXPECT=" & expectstr & "&WORD_SIZE=" & _wordsize)
            If program <> "blastn" Then post.Append("&MATRIX_NAME=" & _matrix)
            If _gapcosts <> "" Then post.Append("&GAPCOSTS=" & System.Web.HttpUtility.UrlEncode(_gapcosts))
            If _filter = 1 Then post.Append("&FILTER=L")
            If _subfrom > 0 Or _subto > 0 Then post.Append("&QUERY_FROM=" & _subfrom & "&QUERY_TO=" & _subto)
            If _limit <> "" And _limit <> default_limit Then post.Append("&ENTREZ_QUERY=" & System.Web.HttpUtility.UrlEncode(_limit))
            If code <> "" Then post.Append("&GENETIC_CODE=" & code)
            If _addoption <> "" Then post.Append("&OTHER_ADVANCED=" & System.Web.HttpUtility.UrlEncode(_addoption))
            post.Append("&")
            Task.sbPostData = post
            Task.maxQueue = maxQueue
            Task.jobdir = jobdir
            Task.bsjfile = strFilename
            Task.ridext = ridext
            Task.outputext = outputext
            Task.xmlext = xmlext
            Task.fastaext = fastaext
            Task.jobdir_rid = jobdir_rid
            Task.jobdir_output = jobdir_output
            Task.jobdir_xml = jobdir_xml
            ' NCBI searches use up to MaxThread workers together with the user's maxQueue.
            threads = MaxThread
            work = AddressOf Task.SubmitJob
        End If
        ' Starts at least one worker and never more than threads or the number of queries still
        ' without a result. For example, threads 4, count 10 and numFinished 8 give 2, while count
        ' equal to numFinished still gives 1.
        numThread = Math.Max(1, Math.Min(threads, count - numFinished))
        sbMsg.Text = sbmRunning
        For i As Integer = 0 To numThread - 1
            ' Every worker runs the same delegate and so shares one task object; the lock in
            ' GetNextData keeps two workers from taking the same query.
            searchThread(i) = New Thread(work)
            searchThread(i).IsBackground = True
            searchThread(i).Start()
        Next
    End Sub

    Private Sub StopSearch()
        ' The flag is set before any abort, so a worker between queries gets -1 from GetNextData
        ' and late thread-done reports no longer count as completion.
        stopped = True
        For Each t As Thread In searchThread
            ' The current thread is skipped so this loop never aborts the thread running it;
            ' reached through the event handlers, StopSearch runs on the UI thread because they
            ' marshal there first.
            If Not t Is Nothing AndAlso t.IsAlive AndAlso Not t Is Thread.CurrentThread Then t.Abort()
        Next
        If Not splitThread Is Nothing AndAlso splitThread.IsAlive Then splitThread.Abort()
        SearchControls(False)
        ' SearchControls always disables Restart, so it is re-enabled here to let the user resume
        ' the stopped run.
        btnRestart_NCBI.Enabled = True
        mnuJobRestart.Enabled = True
    End Sub

    ''' <summary>
    ''' When running is True, the query text and settings are locked and Cancel is enabled. When
    ''' False, the settings are unlocked and Submit and the program buttons are left to
    ''' ValidateFasta. Restart is disabled in both cases.
    ''' </summary>
    Private Sub SearchControls(ByVal running As Boolean)
        tbxSeq.ReadOnly = running
        GroupBox2.Enabled = Not running
        btnOption_NCBI.Enabled = Not running
        cbDbname_NCBI.Enabled = Not running
        btnCancel_NCBI.Enabled = running
        mnuJobCancel.Enabled = running
        btnRestart_NCBI.Enabled = False
        mnuJobRestart.Enabled = False
        If running Then
            For Each c As Control In New Control() {btnSubmit_NCBI, radBlastn_NCBI, radBlastp_NCBI, radBlastx_NCBI, radTblastn_NCBI, radTblastx_NCBI}
                c.Enabled = False
            Next
            mnuJobSubmit.Enabled = False
        Else
            ValidateFasta(False)
        End If
    End Sub

    ''' <summary>
    ''' Hands out the next query that has no result yet; -1 when none is left or the run stopped.
    ''' </summary>
    Public Function GetNextData() As Integer
        ' The lock serialises the workers so each index is returned once, and indices whose xml
        ' result already exists are skipped. For example, with numFasta 4 and results for 0 and 2,
        ' successive calls return 1, 3, then -1. NextData moves past every checked index, so a
        ' skipped index is not revisited within a run.
        SyncLock searchThread
            Do While Not stopped And NextData < numFasta
                NextData += 1
                If Not IO.File.Exists(bsjdirDirectory & jobname & "\" & jobdir_xml & "\" & CStr(NextData - 1) & xmlext) Then
                    Return NextData - 1
                End If
            Loop
            Return -1
        End SyncLock
    End Function

    Public Sub IncFinished()
        ' Takes the same lock as GetNextData, since several workers may finish at the same moment.
        SyncLock searchThread
            numFinished += 1
        End SyncLock
    End Sub

    Public Sub IncErrors()
        SyncLock searchThread
            numErr += 1
        End SyncLock
    End Sub

    ''' <summary>
    ''' Raised by the tasks on their threads (which: 0 submitted, 1 finished, 2 thread done, 3
    ''' error counted); the job is completed when every thread has reported 2.
    ''' </summary>
    Private Sub UpdateStatusBar(ByVal which As Integer, ByVal num As Integer)
        ' Events arrive on worker threads. Invoke reruns the handler synchronously on the UI
        ' thread, so these counters and controls are only touched there, and the reporting worker
        ' waits until the handler returns, including any message box it shows.
        If InvokeRequired Then
            Invoke(New UpdateSBDelegate(AddressOf UpdateStatusBar), New Object() {which, num})
            Exit Sub
        End If
        ' numFinished and numErr are not changed here; the status bar only shows their current
        ' values, which IncFinished and IncErrors maintain.
        If which = 0 Then numRID += 1
        If which = 2 Then nThread += 1
        sbSubmitted.Text = sbmSubmitted & " " & numRID
        sbFinished.Text = sbmFinished & " " & numFinished
        sbError.Text = sbmError & " " & numErr
        ' Completion needs a thread-done report from every worker RunTasks started and a run that
        ' was not stopped; the completed flag is saved to the job file before the user is offered
        ' the results.
        If which = 2 And nThread = numThread And Not stopped Then
            SearchControls(False)
            jobCompleted = True
            SaveJobFiles()
            sbMsg.Text = sbmCompleted
            mnuJobView.Enabled = True
            tbbView.Enabled = True
            If MsgBox(done_text, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, program_name) = MsgBoxResult.Yes Then
                ShowResults()
            End If
        End If
    End Sub

    Private Sub ErrorinThread(ByVal which As Integer, ByVal num As Integer)
        If InvokeRequired Then
            Invoke(New RaiseErrDelegate(AddressOf ErrorinThread), New Object() {which, num})
            Exit Sub
        End If
        ' errStatus latches on the first error of a run, so several failing workers produce one
        ' stop and one message; Search resets it for the next run.
        If errStatus <> 0 Then Exit Sub
        errStatus = 1
        StopSearch()
        sbMsg.Text = sbmCancelled
        MsgBox(errThread(which) & errThreadAppend, MsgBoxStyle.Critical, program_name)
    End Sub

    ''' <summary>
    ''' Raised by SplitFasta: 0 when it starts writing, 1 with the number of queries written.
    ''' </summary>
    Private Sub UpdateSavingStatus(ByVal which As Integer, ByVal num As Integer)
        If InvokeRequired Then
            Invoke(New UpdateSSDelegate(AddressOf UpdateSavingStatus), New Object() {which, num})
            Exit Sub
        End If
        ' A report of 0 only updates the status. Any other report starts the tasks with num as the
        ' query count, unless the user cancelled while the split ran.
        If which = 0 Then
            sbMsg.Text = sbmSaving
        ElseIf Not stopped Then
            RunTasks(num)
        End If
    End Sub

    ''' <summary>
    ''' Detector: 0 when its probe starts, 1 when NCBI answered, 2 when it did not.
    ''' </summary>
    Private Sub DetectCongestion(ByVal num As Integer)
        If InvokeRequired Then
            Invoke(New DetectTimerDelegate(AddressOf DetectCongestion), New Object() {num})
            Exit Sub
        End If
        ' A report of 0 records the probe's start time in d1. Later reports show the elapsed time,
        ' rounded to whole seconds by CInt (2.6 s shows as 3 s), but only while Cancel is
        ' disabled, that is while no search runs, so search messages are not overwritten.
        If num = 0 Then
            d1 = DateTime.Now
        ElseIf Not btnCancel_NCBI.Enabled Then
            If num = 1 Then
                sbMsg.Text = "    NCBI answered in " & CStr(CInt((DateTime.Now - d1).TotalSeconds)) & " s"
            Else
                sbMsg.Text = "    NCBI is not answering"
            End If
        End If
    End Sub

    Private Sub DetectTimerEvent(ByVal sender As Object, ByVal e As EventArgs)
        ' A new probe thread starts only when none exists or the previous one has ended, so timer
        ' ticks during a slow probe are dropped instead of piling up threads.
        If detThread Is Nothing OrElse Not detThread.IsAlive Then
            detThread = New Thread(AddressOf DetectTask.SubmitDetector)
            detThread.IsBackground = True
            detThread.Start()
        End If
    End Sub
#End Region

End Class
