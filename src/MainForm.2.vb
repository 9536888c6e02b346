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
    ''' The messages are kept in a fixed order. errThreadAppend is meant to follow one of them,
    ''' giving e.g. "Failed to write file" plus a new line and "This job is aborted."
    ''' </summary>
    Dim errThread() As String = New String() {"Failed to read FASTA data", _
    "Could not connect to NCBI.", "Failed to write file", "Failed to retrieve search results."}
    Dim errThreadAppend As String = vbCrLf + "This job is aborted."

    ' get application path
    Dim LocalBlastData As String = _
        Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\BlastStation2\data"
    Dim LocalBlast As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\BlastStation2\blastall-bs.exe"
    Friend FormatDB As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\BlastStation2\formatdb.exe"
    Dim FormatDBLog As String = "formatdb.log"

    ''' <summary>
    ''' VB array bounds are upper bounds, so (1) gives two elements, index 0 and 1.
    ''' </summary>
    Dim hsp(1) As HighScoringPair
    Dim HitId(1) As String
    Dim HitDef(1) As String
    Dim HitAcc(1) As String
    Dim HitLen(1) As String

    Private WithEvents Task2 As SplitFasta

    Private WithEvents Task3 As Detector

#Region "DB Maintainance"
    ''' <summary>
    ''' The leading backslash lets this be appended straight onto a folder path that has no trailing
    ''' separator.
    ''' </summary>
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
    ''' Four slots, 0 to 3, one per recent-jobs menu entry.
    ''' </summary>
    Dim recentJobs(3) As String
    Dim CurrentSelection As Int32 = -1
    Dim CurrentLink As Int32 = -1

    ' memory variables
    Dim jobname As String = ""
    Dim EverChanged As Boolean = False

    ' concurrent threads
    Dim NextData As Int32 = 0
    Dim numFinished As Int32 = 0
    Dim numErr As Int32 = 0
    Dim errStatus As Int16 = 0
    Dim numThread As Int32 = 1
    Dim nThread As Int32 = 0
    ''' <summary>
    ''' Six slots, 0 to 5.
    ''' </summary>
    Dim searchThread(5) As Thread

    ' variables for DB
    Dim dnadbname_local(0) As String
    Dim proteindbname_local(0) As String
    ''' <summary>
    ''' Names are kept per service and per sequence type. The same name, such as nr or pdb, can
    ''' therefore appear in both the DNA and the protein list.
    ''' </summary>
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

    ''' <summary>
    ''' These are shared system Brushes and must not be disposed. There are nine, so an index of 9
    ''' or more is out of range.
    ''' </summary>
    Dim barColor() As Brush = New Brush() {Brushes.Green, Brushes.LimeGreen, Brushes.LightBlue, _
        Brushes.Gray, Brushes.Brown, Brushes.Salmon, Brushes.SandyBrown, Brushes.MediumPurple, Brushes.Crimson}

    ''' <summary>
    ''' Both key lists hold 16 names. They share the first four (jobname, directory, program,
    ''' database) and the last two (machine, status).
    ''' </summary>
    Dim bsj_keys() As String = New String() {"jobname", bsjdir_directory, "program", _
    "database", "genetic_code", "from", "to", "limit", "filter", "expect", _
    "word_size", "matrix_name", "gapcosts", "adv_options", "machine", "status"}

    Dim bsjEBI_keys() As String = New String() {"jobname", bsjdir_directory, "program", _
    "database", "EBImatrix", "EBIstrand", "EBIexpect", "EBIfilter", "EBIviewfilter", "EBIsensitibity", "EBIstats", "EBItopcombo", "EBIscore", "EBIalign", "machine", "status"}

    ' parameters for simple search
    Dim _maxQueue As Integer = 3
    Dim _subfrom As Int32 = 0
    Dim _subto As Int32 = 0
    Dim _limit As String = default_limit
    Dim _expect As Double = default_expect
    Dim _wordsize As Int32 = default_wordsize_dna
    Dim _matrix As String = default_matrix
    Dim _gapcosts As String = ""
    Dim _filter As Int32 = 1
    Dim _addoption As String = ""
    Dim _localmachine As Boolean = False

    ' parameters for EBI search
    Dim _Matrix_EBI As String = default_DNAMatrix
    Dim _Strand_EBI As String = default_DNAStrand
    Dim _Filter_EBI As String = default_DNAFilter
    Dim _Exp_EBI As Integer = 10
    Dim _Viewfilter_EBI As String = default_viewfilter
    Dim _Sensitibity_EBI As String = default_sensitibity
    Dim _Stats_EBI As String = default_stats
    Dim _Topcombo_EBI As Int32 = 1
    Dim _Scores_EBI As Int32 = default_scores
    Dim _Align_EBI As Int32 = 50

    ' print-out
    Public docToPrint As New PrintDocument
#End Region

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
        ' The registry value wins over the app config value. The config value is read first as the
        ' fallback, so each config key must exist even when the registry has the value, because
        ' AppSettingsReader.GetValue throws for a missing key.
        If Not property_regkey Is Nothing Then
            ' Registry values may be DWORD or string. CType converts a numeric string, but a
            ' non-numeric one throws during construction.
            pMainFormX = CType(property_regkey.GetValue("MainFormX", _
                CType(readapp.GetValue("MainForm.X", GetType(Int32)), Int32)), Int32)
            pMainFormY = CType(property_regkey.GetValue("MainFormY", _
                CType(readapp.GetValue("MainForm.Y", GetType(Int32)), Int32)), Int32)
        Else
            pMainFormX = CType(readapp.GetValue("MainForm.X", GetType(Int32)), Int32)
            pMainFormY = CType(readapp.GetValue("MainForm.Y", GetType(Int32)), Int32)
        End If
        pMainFormPoint = New Point(pMainFormX, pMainFormY)
        Me.Location = pMainFormPoint

        If Not property_regkey Is Nothing Then
            pMainFormW = CType(property_regkey.GetValue("MainFormW", _
                CType(readapp.GetValue("MainForm.W", GetType(Int32)), Int32)), Int32)
            pMainFormH = CType(property_regkey.GetValue("MainFormH", _
                CType(readapp.GetValue("MainForm.H", GetType(Int32)), Int32)), Int32)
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
                CType(readapp.GetValue("pnlGraph.H", GetType(Int32)), Int32)), Int32)
        Else
            pGraphH = CType(readapp.GetValue("pnlGraph.H", GetType(Int32)), Int32)
        End If
        ' This has to run after InitializeComponent, which creates pnlGraph. Otherwise the saved
        ' height would be overwritten or hit a null panel.
        Me.pnlGraph.Height = pGraphH

        If Not property_regkey Is Nothing Then
            pMainFormMax = CType(property_regkey.GetValue("MainFormMax", _
                CType(readapp.GetValue("MainForm.Max", GetType(Int32)), Int32)), Int32)
        Else
            pMainFormMax = CType(readapp.GetValue("MainForm.Max", GetType(Int32)), Int32)
        End If
        ' Only the value 1 maximizes. Any other stored value leaves the window in its normal state
        ' at the restored size.
        If pMainFormMax = 1 Then
            Me.WindowState = FormWindowState.Maximized
        End If

        ' read custom registry
        Dim pMaxQueue, pfastaFontsize, pgraphFontsize, ptableFontsize As Int32
        Dim pNumLaunch As Int32
        Dim pfastaFont, pgraphFont, ptableFont As String

        If Not property_regkey Is Nothing Then
            pMaxQueue = CType(property_regkey.GetValue("maxQueue", _
                CType(readapp.GetValue("maxQueue", GetType(Int32)), Int32)), Int32)
        Else
            pMaxQueue = CType(readapp.GetValue("maxQueue", GetType(Int32)), Int32)
        End If
        maxQueue = pMaxQueue

        If Not property_regkey Is Nothing Then
            pNumLaunch = CType(property_regkey.GetValue("NumLaunch", _
                CType(readapp.GetValue("NumLaunch", GetType(Int32)), Int32)), Int32)
        Else
            pNumLaunch = CType(readapp.GetValue("NumLaunch", GetType(Int32)), Int32)
        End If
        numLaunch = pNumLaunch

        If Not property_regkey Is Nothing Then
            pfastaFont = CType(property_regkey.GetValue("fastaFontface", _
                CType(readapp.GetValue("fastaFont.face", GetType(String)), String)), String)
            pfastaFontsize = CType(property_regkey.GetValue("fastaFontsize", _
                CType(readapp.GetValue("fastaFont.size", GetType(Int32)), Int32)), Int32)
        Else
            pfastaFont = CType(readapp.GetValue("fastaFont.face", GetType(String)), String)
            pfastaFontsize = CType(readapp.GetValue("fastaFont.size", GetType(Int32)), Int32)
        End If
        fastaFontface = pfastaFont
        fastaFontsize = pfastaFontsize

        If Not property_regkey Is Nothing Then
            pgraphFont = CType(property_regkey.GetValue("graphFontface", _
                CType(readapp.GetValue("graphFont.face", GetType(String)), String)), String)
            pgraphFontsize = CType(property_regkey.GetValue("graphFontsize", _
                CType(readapp.GetValue("graphFont.size", GetType(Int32)), Int32)), Int32)
        Else
            pgraphFont = CType(readapp.GetValue("graphFont.face", GetType(String)), String)
            pgraphFontsize = CType(readapp.GetValue("graphFont.size", GetType(Int32)), Int32)
        End If
        graphFontface = pgraphFont
        graphFontsize = pgraphFontsize

        If Not property_regkey Is Nothing Then
            ptableFont = CType(property_regkey.GetValue("tableFontface", _
                CType(readapp.GetValue("tableFont.face", GetType(String)), String)), String)
            ptableFontsize = CType(property_regkey.GetValue("tableFontsize", _
                CType(readapp.GetValue("tableFont.size", GetType(Int32)), Int32)), Int32)
        Else
            ptableFont = CType(readapp.GetValue("tableFont.face", GetType(String)), String)
            ptableFontsize = CType(readapp.GetValue("tableFont.size", GetType(Int32)), Int32)
        End If
        tableFontface = ptableFont
        tableFontsize = ptableFontsize

        ' max number of detect
        If Not property_regkey Is Nothing Then
            ' DetectNum has no app config fallback. A missing registry key or value always gives
            ' defaultDetectNumStr.
            DetectNumStr = CType(property_regkey.GetValue("DetectNum", _
                defaultDetectNumStr), String)
        Else
            DetectNumStr = defaultDetectNumStr
        End If

        ' close registry key
        If Not property_regkey Is Nothing Then
            property_regkey.Close()
        End If
        ' The same variable is reused for the recent-jobs key, opened read-only. The settings key
        ' was closed just above, so nothing leaks.
        property_regkey = Registry.CurrentUser.OpenSubKey(recent_registry, False)

        Dim numJobs As Int32 = 0
        If Not property_regkey Is Nothing Then
            Dim i As Int32
            Dim File As String
            Dim value As String
            ' Entries File0 to File3 map one-to-one onto recentJobs(0..3) and mnuFileRec0..3.
            ' Changing the count means changing all three together.
            For i = 0 To 3
                File = "File" & CStr(i)
                ' GetValue returns Nothing for a missing name. It is turned into an empty string,
                ' so a missing entry counts the same as a blank one.
                value = CType(property_regkey.GetValue(File), String)
                If value Is Nothing Then
                    value = ""
                End If
                recentJobs(i) = value
                If value <> "" Then
                    Select Case (i)
                        Case 0
                            mnuFileRec0.Enabled = True
                            ' TrimRecentJobPath receives the 1-based menu position. Slot 0 is
                            ' passed as 1.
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
                    ' Empty slots are removed from the File menu rather than disabled. A removed
                    ' item stays removed for the life of the form.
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
            ' With no recent-jobs key at all, every recent item is removed and numJobs stays 0.
            FileMenuItem.MenuItems.Remove(mnuFileRec0)
            FileMenuItem.MenuItems.Remove(mnuFileRec1)
            FileMenuItem.MenuItems.Remove(mnuFileRec2)
            FileMenuItem.MenuItems.Remove(mnuFileRec3)
        End If
        ' The separator only divides recent jobs from the other File items. With no jobs it would
        ' be left dangling.
        If numJobs = 0 Then
            FileMenuItem.MenuItems.Remove(mnuFileSep)
        End If

        ' dropdown menu for Open button
        Dim Opencontext As New ContextMenu
        Me.mnuToolbarOpenJob = New MenuItem
        Me.mnuToolbarOpenFile = New MenuItem
        mnuToolbarOpenJob.Text = "Open job"
        mnuToolbarOpenFile.Text = "Open FASTA file"
        ' Ctrl+Shift+O opens a job and Ctrl+O opens a FASTA file. These shortcuts live on items
        ' built here, not in the designer.
        mnuToolbarOpenJob.Shortcut = Shortcut.CtrlShiftO
        mnuToolbarOpenFile.Shortcut = Shortcut.CtrlO
        Opencontext.MenuItems.Add(mnuToolbarOpenJob)
        Opencontext.MenuItems.Add(mnuToolbarOpenFile)
        ' Buttons(1) is the second toolbar button. Reordering toolbar buttons moves this dropdown
        ' with the index, not with the button.
        Me.ToolBar1.Buttons(1).DropDownMenu = Opencontext

        ' instantiate job execution classes
        ' BLASTWeb
        Task = New SubmitTask
        ' All three search task types report through the same UpdateStatusBar and ErrorinThread
        ' handlers. Those handlers must cope with calls from any of them.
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
        Task2 = New SplitFasta
        AddHandler Task2.UpdateSS, _
            New SplitFasta.UpdateSSEventHandler(AddressOf Me.UpdateSavingStatus)

        ' single thread to check congestion in graph
        Task3 = New Detector
        AddHandler Task3.DetectTimer, _
            New Detector.DetectTimerEventHandler(AddressOf Me.DetectCongestion)
    End Sub

    ''' <summary>
    ''' components holds designer-created components and is disposed only when called through
    ''' Dispose(True), not from the finalizer.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Public Function GetNextData() As Integer
        Throw New NotImplementedException("issue 5")
    End Function

    Public Sub IncFinished()
        Throw New NotImplementedException("issue 5")
    End Sub

    Public Sub IncErrors()
        Throw New NotImplementedException("issue 5")
    End Sub

    Private Sub UpdateStatusBar(ByVal which As Integer, ByVal num As Integer)
        Throw New NotImplementedException("issue 5")
    End Sub

    Private Sub ErrorinThread(ByVal which As Integer, ByVal num As Integer)
        Throw New NotImplementedException("issue 5")
    End Sub

    Private Sub UpdateSavingStatus(ByVal which As Integer, ByVal num As Integer)
        Throw New NotImplementedException("issue 5")
    End Sub

    Private Sub DetectCongestion(ByVal num As Integer)
        Throw New NotImplementedException("issue 5")
    End Sub

    Private Sub DetectTimerEvent(ByVal sender As Object, ByVal e As EventArgs)
        Throw New NotImplementedException("issue 5")
    End Sub

End Class
