' Runs the main window's job lifecycle: at load it makes the job and database folders and a batch
' file, then it creates, opens, checks, saves and closes BLAST search jobs. A job is a job file
' plus a job folder under bsjdirDirectory that holds the FASTA data and the RID, OUTPUT and XML
' subfolders. The job file is XML key/string pairs, or key=value lines in the older .bsj form.
' Opening runs OpenIt, then NewJob, then OpenJob (OpenJobFile, SetJobItem for each key, then
' OpenFasta). Saving runs SaveJob or Save As, then SaveJobFiles, which writes the keys in the
' order SetJobItem relies on. EverChanged, jobname and strFilename are shared by all these steps,
' while ValidateFasta and radProgram_CheckedChanged keep the sequence box, the program buttons and
' Submit in step.
Option Strict Off
Option Explicit On

Imports System
Imports System.IO
Imports System.Web
Imports System.Xml
Imports System.Security.Permissions
Imports System.Data
Imports System.Drawing
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports System.Threading

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Declarations"

#End Region

    ''' <summary>
    ''' Public wrappers around the form's fields. SetJobItem, SaveJobFiles and
    ''' radProgram_CheckedChanged read and write the underscore fields directly, so any logic added
    ''' to these setters would be skipped when a job is loaded, saved or switched between programs.
    ''' </summary>
    Public Property EverChangedFlag() As Boolean
        Get
            Return EverChanged
        End Get
        Set(ByVal Value As Boolean)
            EverChanged = Value
        End Set
    End Property

    Public Property searchsite() As String
        Get
            Return _searchsite
        End Get
        Set(ByVal Value As String)
            _searchsite = Value
        End Set
    End Property

    Public Property dbtype() As Integer
        Get
            Return _dbtype
        End Get
        Set(ByVal Value As Integer)
            _dbtype = Value
        End Set
    End Property

    Public Property maxQueue() As Integer
        Get
            Return _maxQueue
        End Get
        Set(ByVal Value As Integer)
            _maxQueue = Value
        End Set
    End Property

    Public Property numLaunch() As Integer
        Get
            Return _numLaunch
        End Get
        Set(ByVal Value As Integer)
            _numLaunch = Value
        End Set
    End Property

    Public Property fastaFontface() As String
        Get
            Return _fastaFontface
        End Get
        Set(ByVal Value As String)
            _fastaFontface = Value
        End Set
    End Property

    Public Property fastaFontsize() As Integer
        Get
            Return _fastaFontsize
        End Get
        Set(ByVal Value As Integer)
            _fastaFontsize = Value
        End Set
    End Property

    Public Property graphFontface() As String
        Get
            Return _graphFontface
        End Get
        Set(ByVal Value As String)
            _graphFontface = Value
        End Set
    End Property

    Public Property graphFontsize() As Integer
        Get
            Return _graphFontsize
        End Get
        Set(ByVal Value As Integer)
            _graphFontsize = Value
        End Set
    End Property

    Public Property tableFontface() As String
        Get
            Return _tableFontface
        End Get
        Set(ByVal Value As String)
            _tableFontface = Value
        End Set
    End Property

    Public Property tableFontsize() As Integer
        Get
            Return _tableFontsize
        End Get
        Set(ByVal Value As Integer)
            _tableFontsize = Value
        End Set
    End Property

    Public Property subfrom() As Integer
        Get
            Return _subfrom
        End Get
        Set(ByVal Value As Integer)
            _subfrom = Value
        End Set
    End Property

    Public Property subto() As Integer
        Get
            Return _subto
        End Get
        Set(ByVal Value As Integer)
            _subto = Value
        End Set
    End Property

    Public Property limit() As String
        Get
            Return _limit
        End Get
        Set(ByVal Value As String)
            _limit = Value
        End Set
    End Property

    Public Property expect() As Double
        Get
            Return _expect
        End Get
        Set(ByVal Value As Double)
            _expect = Value
        End Set
    End Property

    Public Property wordsize() As Integer
        Get
            Return _wordsize
        End Get
        Set(ByVal Value As Integer)
            _wordsize = Value
        End Set
    End Property

    Public Property matrix() As String
        Get
            Return _matrix
        End Get
        Set(ByVal Value As String)
            _matrix = Value
        End Set
    End Property

    Public Property gapcosts() As String
        Get
            Return _gapcosts
        End Get
        Set(ByVal Value As String)
            _gapcosts = Value
        End Set
    End Property

    Public Property filter() As Integer
        Get
            Return _filter
        End Get
        Set(ByVal Value As Integer)
            _filter = Value
        End Set
    End Property

    Public Property addoption() As String
        Get
            Return _addoption
        End Get
        Set(ByVal Value As String)
            _addoption = Value
        End Set
    End Property

    Public Property localmachine() As Boolean
        Get
            Return _localmachine
        End Get
        Set(ByVal Value As Boolean)
            _localmachine = Value
        End Set
    End Property

    Public Property Matrix_EBI() As String
        Get
            Return _Matrix_EBI
        End Get
        Set(ByVal Value As String)
            _Matrix_EBI = Value
        End Set
    End Property

    Public Property Strand_EBI() As String
        Get
            Return _Strand_EBI
        End Get
        Set(ByVal Value As String)
            _Strand_EBI = Value
        End Set
    End Property

    Public Property Filter_EBI() As String
        Get
            Return _Filter_EBI
        End Get
        Set(ByVal Value As String)
            _Filter_EBI = Value
        End Set
    End Property

    Public Property Exp_EBI() As Integer
        Get
            Return _Exp_EBI
        End Get
        Set(ByVal Value As Integer)
            _Exp_EBI = Value
        End Set
    End Property

    Public Property Viewfilter_EBI() As String
        Get
            Return _Viewfilter_EBI
        End Get
        Set(ByVal Value As String)
            _Viewfilter_EBI = Value
        End Set
    End Property

    Public Property Sensitibity_EBI() As String
        Get
            Return _Sensitibity_EBI
        End Get
        Set(ByVal Value As String)
            _Sensitibity_EBI = Value
        End Set
    End Property

    Public Property Stats_EBI() As String
        Get
            Return _Stats_EBI
        End Get
        Set(ByVal Value As String)
            _Stats_EBI = Value
        End Set
    End Property

    Public Property Topcombo_EBI() As Integer
        Get
            Return _Topcombo_EBI
        End Get
        Set(ByVal Value As Integer)
            _Topcombo_EBI = Value
        End Set
    End Property

    Public Property Scores_EBI() As Integer
        Get
            Return _Scores_EBI
        End Get
        Set(ByVal Value As Integer)
            _Scores_EBI = Value
        End Set
    End Property

    Public Property Align_EBI() As Integer
        Get
            Return _Align_EBI
        End Get
        Set(ByVal Value As Integer)
            _Align_EBI = Value
        End Set
    End Property

    ''' <summary>
    ''' Load order matters: the folders exist before anything writes into them, NewJob sets the
    ''' program defaults before a command-line job can overwrite them, and the batch file is written
    ''' before any job is opened.
    ''' </summary>
    Private Sub ParentForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'BlastStation2
        If Not savedSize.IsEmpty Then Me.Size = savedSize

        'Start of MutexModule
        _mutex = New Mutex(False, mutexAppName)
        'End of MutexModule

        ' Hook up the Tick event for the timer. 
        AddHandler myTimer.Tick, AddressOf DetectTimerEvent

        ' DetectTimerEvent runs on the UI thread every DetectInterval milliseconds from here until
        ' the form closes.
        myTimer.Interval = DetectInterval
        myTimer.Start()

        '2007.10.22  Ver2.28
        Call CreateBSDir()
        ' CreateBSDir comes first because NewJob, the batch file and any job opened below all
        ' expect the MyDocuments folders to exist.
        Call RemoveRegister()

        ' At startup tbxSeq is empty, so NewJob never asks to save. It still checks blastn and
        ' NCBI, which sets the program, the word size and the EBI defaults.
        Call NewJob()

        'バージョンアップ・バグ対応
        Dim scfont As System.Drawing.Font = New System.Drawing.Font(fastaFontface, fastaFontsize)
        ' The sequence font comes from the preference properties, which must already hold a face
        ' and size when Load runs.
        tbxSeq.Font = scfont

        ' Both paths end in "\" because OpenFasta and SaveJobFiles append jobname straight onto
        ' bsjdirDirectory.
        default_directory = Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments) & "\BlastStation Jobs\bsj\"
        bsjdirDirectory = Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments) & "\BlastStation Jobs\bsjdir\"

        DB_directory = Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments) & "\BlastStationDB"
        ' gotodbbat starts as a bare name and is prefixed with the database folder here, so the
        ' batch file sits in that folder.
        gotodbbat = DB_directory & gotodbbat
        ' The file is overwritten at every launch. It changes into the database folder and sets
        ' BLASTDB and BLASTMAT, each path in quotes so spaces survive.
        Dim sWriter As New StreamWriter(gotodbbat)
        sWriter.WriteLine("cd " & DB_directory)
        sWriter.WriteLine("set BLASTDB=""" & DB_directory & """")
        sWriter.WriteLine("set BLASTMAT=""" & LocalBlastData & """")
        sWriter.Close()

        '20071204 bug
        Dim args As String()

        ' Determine the command used to start this program.
        args = System.Environment.GetCommandLineArgs
        '20091209 For BlastStation2 was not started from bsj file
        If args.GetLength(0) > 1 Then
            ' args(0) is the program path, so the scan starts at 1. Arguments starting with "/"
            ' are switches and are skipped, and only the first other argument is opened; for "/x
            ' C:\a.bsp C:\b.bsp" that is C:\a.bsp.
            For i As Integer = 1 To args.GetLength(0) - 1
                If Not (System.Text.RegularExpressions.Regex.IsMatch(args(i), "^/")) Then
                    Call OpenIt(args(i))
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Makes the job tree (the parent folder with bsj and bsjdir below it) and the database folder
    ''' under MyDocuments. Each folder is created only when missing, so repeated launches leave
    ''' existing jobs alone.
    ''' </summary>
    Private Sub CreateBSDir()
        Dim bsj_parent As String
        Dim bsj As String
        Dim bsjdir As String
        Dim valtest As String

        '2009.11.27 Changed From ApplicationData to MyDocuments for Vista
        bsj_parent = Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments) & "\BlastStation Jobs"
        bsj = bsj_parent & "\bsj"
        bsjdir = bsj_parent & "\bsjdir"
        valtest = Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments) & "\BlastStationDB"

        Dim di As IO.DirectoryInfo

        ' Any failure is shown once and Load carries on; later reads and writes into a missing
        ' folder then fail with their own messages.
        Try
            If Not System.IO.Directory.Exists(bsj_parent) Then
                di = System.IO.Directory.CreateDirectory(bsj_parent)
            End If
            If Not System.IO.Directory.Exists(bsj) Then
                di = System.IO.Directory.CreateDirectory(bsj)
            End If
            If Not System.IO.Directory.Exists(bsjdir) Then
                di = System.IO.Directory.CreateDirectory(bsjdir)
            End If
            If Not System.IO.Directory.Exists(valtest) Then
                di = System.IO.Directory.CreateDirectory(valtest)
            End If

        Catch ex As Exception
            MsgBox("Failed to Create BlastStation Job Directories" & vbCrLf & ex.Message, , program_name)

        End Try


    End Sub

    Private Sub mnuEditCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditCut.Click
        ' The Edit commands act only on tbxSeq. With Option Strict Off, ActiveControl is cast to
        ' RichTextBox by the plain assignment, which is valid only because of the name check.
        If Me.ActiveControl.Name = "tbxSeq" Then
            Dim tbx As System.Windows.Forms.RichTextBox
            tbx = Me.ActiveControl
            tbx.Cut()
        End If
    End Sub

    Private Sub mnuEditCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditCopy.Click
        If Me.ActiveControl.Name = "tbxSeq" Then
            Dim tbx As System.Windows.Forms.RichTextBox
            tbx = Me.ActiveControl
            tbx.Copy()
        End If
    End Sub

    Private Sub mnuEditPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditPaste.Click
        If Me.ActiveControl.Name = "tbxSeq" Then
            Dim tbx As System.Windows.Forms.RichTextBox
            tbx = Me.ActiveControl
            tbx.Paste()
        End If
    End Sub

    Private Sub mnuEditUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditUndo.Click
        If Me.ActiveControl.Name = "tbxSeq" Then
            Dim tbx As System.Windows.Forms.RichTextBox
            tbx = Me.ActiveControl
            tbx.Undo()
        End If
    End Sub

    Private Sub mnuEditSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditSelectAll.Click
        If Me.ActiveControl.Name = "tbxSeq" Then
            Dim tbx As System.Windows.Forms.RichTextBox
            tbx = Me.ActiveControl
            tbx.SelectAll()
        End If
    End Sub

    Private Sub mnuFileNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileNew.Click
        NewJob()
    End Sub

    Private Sub mnuFileExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExit.Click
        ' Exit asks to save only when the job changed and the box holds text; an empty box is
        ' closed without a prompt.
        If EverChanged And tbxSeq.TextLength > 0 Then
            Dim ans As Integer = AskSave()
            If ans = vbCancel Then Exit Sub
            ' Answered here, so Closing does not ask again.
            EverChanged = False
        End If

        'End Window
        Me.Close()
    End Sub

    Private Sub mnuFileOpenFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileOpenFile.Click
        Dim strFilename As String
        With OpenFileDialog1
            .Filter = "Fasta files (*.fasta)|*.fasta|All files (*.*)|*.*"
            .FilterIndex = 1
            .InitialDirectory = default_directory
            .RestoreDirectory = True
            ' A FASTA file opened this way only fills the sequence box. jobname and strFilename
            ' keep their old values, so a later Save goes to the current job.
            If .ShowDialog() = DialogResult.OK Then
                strFilename = .FileName
                Dim fsReader As StreamReader
                Try
                    fsReader = New StreamReader(strFilename)
                Catch ex As Exception
                    MsgBox("Failed to read FASTA file" & vbCrLf & ex.Message, , program_name)
                    Exit Sub
                End Try
                ' Setting Text raises TextChanged, which marks the job changed and checks it
                ' silently. The ValidateFasta call below then reports mixed or invalid data.
                Dim strMsg As String = fsReader.ReadToEnd
                tbxSeq.Text = strMsg
                fsReader.Close()

                ValidateFasta()
            End If
        End With
    End Sub

    Private Sub mnuFileOpenJob_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileOpenJob.Click
        OpenOneJob()
    End Sub

    ''' <summary>
    ''' Shared by the File menu and the toolbar drop-down. Cancelling the dialog leaves the current
    ''' job as it is.
    ''' </summary>
    Private Sub OpenOneJob()
        With OpenFileDialog1
            .Filter = FiledialogFilter
            .FilterIndex = 1
            .InitialDirectory = default_directory
            .RestoreDirectory = True
            If .ShowDialog() = DialogResult.OK Then
                OpenIt(.FileName)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Keeps recentJobs as a four-slot most-recent-first list and rebuilds the matching menu items.
    ''' With [A,B,C,D], opening C gives [C,A,B,D], and opening a new E gives [E,A,B,C], so D falls
    ''' off the end.
    ''' </summary>
    Private Sub UpdateRecentJob(ByVal filename As String)

        'Locates the array index of a string which matches <filename>

        Dim numFile As Integer
        Dim stringInArray As Integer = -1

        ' Only the four slots are searched, so a name matching none of them counts as new.
        For ndx As Integer = 0 To 3

            If recentJobs(ndx) = filename Then

                stringInArray = ndx
                Exit For
            End If
        Next ndx

        'Copy all of the strings left one

        If stringInArray = -1 Then

            ' New name: every entry moves down one, and slot 3 is overwritten.
            For ndx As Integer = 3 To 1 Step -1

                recentJobs(ndx) = recentJobs(ndx - 1)
            Next ndx

        Else

            ' Known name: only the entries above it move down, which closes the gap it leaves;
            ' entries below it stay where they are.
            For ndx As Integer = stringInArray To 1 Step -1
                recentJobs(ndx) = recentJobs(ndx - 1)
            Next ndx

        End If

        'Adds the string to the beginning of the array.
        recentJobs(0) = filename

        'Adds this file or filname menu items
        numFile = 0
        ' Slots fill from 0, so the shown items stay contiguous. Item k goes at
        ' mnuFileRecOrigin.Index + k + 1, and empty slots have their item removed.
        For ndx As Integer = 0 To 3

            If recentJobs(ndx) <> "" Then

                Select Case ndx
                    Case 0
                        If Not FileMenuItem.MenuItems.Contains(mnuFileRec0) Then

                            FileMenuItem.MenuItems.Add(mnuFileRecOrigin.Index + 1, mnuFileRec0)

                        End If

                        ' The label is the 1-based slot number followed by the path as TrimPath
                        ' shortens it for menuWidth.
                        mnuFileRec0.Text = TrimRecentJobPath(1, recentJobs(ndx))
                    Case 1
                        If Not FileMenuItem.MenuItems.Contains(mnuFileRec1) Then

                            FileMenuItem.MenuItems.Add(mnuFileRecOrigin.Index + 2, mnuFileRec1)

                        End If
                        mnuFileRec1.Text = TrimRecentJobPath(2, recentJobs(ndx))
                    Case 2
                        If Not FileMenuItem.MenuItems.Contains(mnuFileRec2) Then

                            FileMenuItem.MenuItems.Add(mnuFileRecOrigin.Index + 3, mnuFileRec2)

                        End If
                        mnuFileRec2.Text = TrimRecentJobPath(3, recentJobs(ndx))
                    Case 3
                        If Not FileMenuItem.MenuItems.Contains(mnuFileRec3) Then

                            FileMenuItem.MenuItems.Add(mnuFileRecOrigin.Index + 4, mnuFileRec3)

                        End If
                        mnuFileRec3.Text = TrimRecentJobPath(4, recentJobs(ndx))
                End Select
                numFile = numFile + 1
            Else
                Select Case ndx
                    Case 0
                        If FileMenuItem.MenuItems.Contains(mnuFileRec0) Then

                            FileMenuItem.MenuItems.Remove(mnuFileRec0)
                        End If
                    Case 1
                        If FileMenuItem.MenuItems.Contains(mnuFileRec1) Then

                            FileMenuItem.MenuItems.Remove(mnuFileRec1)
                        End If
                    Case 2
                        If FileMenuItem.MenuItems.Contains(mnuFileRec2) Then

                            FileMenuItem.MenuItems.Remove(mnuFileRec2)
                        End If
                    Case 3
                        If FileMenuItem.MenuItems.Contains(mnuFileRec3) Then

                            FileMenuItem.MenuItems.Remove(mnuFileRec3)
                        End If
                End Select
            End If
        Next ndx
        ' The separator is inserted only once, right after the numFile items present at that time,
        ' and after that it keeps its place.
        If Not FileMenuItem.MenuItems.Contains(mnuFileSep) Then

            FileMenuItem.MenuItems.Add(mnuFileRecOrigin.Index + 1 + numFile, mnuFileSep)
        End If

    End Sub

    ''' <summary>
    ''' Resets the form to an untitled job. The user may save first, and choosing Cancel (or a
    ''' failed save) leaves everything untouched.
    ''' </summary>
    Private Sub NewJob()
        Dim Msg As Integer
        Msg = vbNo
        If EverChanged And tbxSeq.TextLength > 0 Then
            Msg = AskSave()
        End If

        ' vbNo covers both "not asked" and "answered No"; vbYes means the save succeeded. In both
        ' cases the job is cleared.
        If (Msg <> vbCancel) Then
            ' Every search counter and the thread count go back to their starting values, so the
            ' next Submit begins from an empty queue.
            numOutput = 0
            numFasta = 0
            numRID = 0
            NextData = 0
            numFinished = 0
            numErr = 0
            errStatus = 0
            numThread = 1
            nThread = 0

            ' With no data yet, every program button is enabled; ValidateFasta narrows them once a
            ' sequence is entered.
            radBlastn_NCBI.Enabled = True
            radBlastp_NCBI.Enabled = True
            radBlastx_NCBI.Enabled = True
            radTblastn_NCBI.Enabled = True
            radTblastx_NCBI.Enabled = True
            'Changed on Oct.20th 2007
            radBlastn_NCBI.Checked = False
            ' Unchecking first forces CheckedChanged even when blastn was already checked, so
            ' radProgram_CheckedChanged reapplies the blastn word size, DNA database type and EBI
            ' defaults.
            radBlastn_NCBI.Checked = True

            ' Checking NCBI makes the machine NCBI again, in case the previous job used Local or
            ' EBI.
            radNCBI.Checked = True

            '2007.11.16 Initial program
            programinJob = ""

            jobname = ""
            Me.Text = "Untitled - BlastStation2"
            tbxSeq.Text = ""
            tbxSeq.Focus()
            sbSubmitted.Text = ""
            sbFinished.Text = ""
            sbError.Text = ""
            sbMsg.Text = ""
            jobCompleted = False
            ClearResults()
            ' Cleared last, because the text and radio button changes above set EverChanged
            ' through their event handlers.
            EverChanged = False
        End If
    End Sub

    ''' <summary>
    ''' Returns vbNo for No, vbYes for Yes followed by a successful save, and vbCancel for Cancel.
    ''' Yes with a failed or cancelled save also gives vbCancel.
    ''' </summary>
    Private Function AskSave() As Integer
        AskSave = vbNo
        Dim InSaveMsg As Integer = MsgBox(asksave_text, vbYesNoCancel + vbExclamation, program_name)

        Dim blnSaveSuccess As Boolean
        If InSaveMsg = vbYes Then
            blnSaveSuccess = SaveJob()
        End If
        ' Yes followed by a failed save returns vbCancel, so callers keep the unsaved job.
        If blnSaveSuccess And InSaveMsg = vbYes Then
            AskSave = vbYes
        End If
        If InSaveMsg = vbCancel Or (InSaveMsg = vbYes And Not blnSaveSuccess) Then
            AskSave = vbCancel
        End If
    End Function
    ''' <summary>
    ''' A Yes/No variant with no Cancel. It returns vbYes only when the user says Yes and SaveJob
    ''' succeeds; in every other case it returns vbNo.
    ''' </summary>
    Private Function FirstAskSave() As Integer
        FirstAskSave = vbNo
        Dim FirstInSaveMsg As Integer = MsgBox(firstasksave_text, vbYesNo + vbExclamation, program_name)

        Dim FirstBlnSaveSuccess As Boolean
        If FirstInSaveMsg = vbYes Then
            FirstBlnSaveSuccess = SaveJob()
        End If
        If FirstBlnSaveSuccess And FirstInSaveMsg = vbYes Then
            FirstAskSave = vbYes
        End If
    End Function

    ''' <summary>
    ''' Gives the file name without its folder or job extension; a path ending in \bsj\abc followed
    ''' by bspext yields abc.
    ''' </summary>
    Private Function GetJobname() As String
        Dim bsor_ext As String

        ' A path that contains bsjext anywhere is treated as .bsj, and any other path as .bsp.
        If strFilename.IndexOf(bsjext) >= 0 Then
            bsor_ext = bsjext
        Else
            bsor_ext = bspext
        End If

        ' The "$" anchor removes the extension only at the end of the path, not where the same
        ' text appears earlier in it.
        Dim ext As String = bsor_ext & "$"
        Dim filename1 As String = Regex.Replace(strFilename, ext, "")
        GetJobname = filename1.Substring(filename1.LastIndexOf("\") + 1)
    End Function

    ''' <summary>
    ''' Drops the file name and then its folder, so C:\Jobs\bsj\abc.bsp gives rootDirectory C:\Jobs.
    ''' The path needs at least two "\" or Substring fails.
    ''' </summary>
    Private Sub SetRootDirectory()
        Dim filename1 As String = strFilename.Substring(0, strFilename.LastIndexOf("\"))
        rootDirectory = filename1.Substring(0, filename1.LastIndexOf("\"))
    End Sub

    ''' <summary>
    ''' Succeeds only when both the job file and its FASTA data were read.
    ''' </summary>
    Private Function OpenJob() As Boolean
        OpenJob = False

        ' AndAlso skips reading the FASTA data when the job file could not be read or named no
        ' job.
        If OpenJobFile() AndAlso OpenFasta() Then
            OpenJob = True
            ' Loading the FASTA text raised TextChanged and set EverChanged, so a job that was
            ' just opened is marked unchanged here.
            EverChanged = False
        End If
    End Function

    ''' <summary>
    ''' The extension decides the reader: key=value lines for .bsj, XML for anything else.
    ''' </summary>
    Private Function OpenJobFile() As Boolean
        Dim open_status As Boolean

        If strFilename.IndexOf(bsjext) >= 0 Then
            open_status = Openbsj()
        Else
            open_status = Openbsp()
        End If
        Return open_status
    End Function

    ''' <summary>
    ''' Reads a job written by SaveJobFiles. Each "key" element is paired with the "string" element
    ''' at the same position, so the two lists must match in count and order.
    ''' </summary>
    Private Function Openbsp() As Boolean
        Openbsp = False

        Dim xmlDoc As New XmlDocument()
        Try
            ' With no resolver, Load does not fetch external DTDs or entities named by the file.
            xmlDoc.XmlResolver = Nothing
            xmlDoc.Load(strFilename)
            Dim itemkeys As XmlNodeList = xmlDoc.DocumentElement.GetElementsByTagName("key")
            Dim itemvalues As XmlNodeList = xmlDoc.DocumentElement.GetElementsByTagName("string")

            Dim itemkey As String
            Dim itemvalue As String
            ' The loop follows the key count; a file with fewer string than key elements throws on
            ' indexing and ends up in the Catch below.
            For Count As Integer = 0 To itemkeys.Count - 1
                itemvalue = itemvalues(Count).InnerText
                itemkey = itemkeys(Count).InnerText
                SetJobItem(itemkey, itemvalue)
            Next
            ' A file that parses but sets no job name counts as a failure, so OpenIt reports it as
            ' an invalid job.
            If jobname <> "" Then
                Openbsp = True
            End If
        Catch ex As Exception
            ' Bad XML and values that cannot convert in SetJobItem both end here; Openbsp then
            ' returns False.
            MsgBox("Failed to read BSP file" & vbCrLf & ex.Message, , program_name)
        End Try
    End Function

    ''' <summary>
    ''' Takes one key and value of a job file (.bsp, or a key=value line of an older .bsj).
    ''' </summary>
    Private Sub SetJobItem(ByVal itemkey As String, ByVal itemvalue As String)
        ' Order matters: key 2 runs SetProgram, whose radio handler resets the word size and the
        ' EBI matrix, strand and filter. bsj_keys(10) and bsjEBI_keys(4), (5) and (7) therefore
        ' survive only when they come after key 2, as SaveJobFiles writes them.
        If itemkey = bsj_keys(0) Then
            jobname = itemvalue

        ElseIf itemkey = bsj_keys(1) Then
            bsjdirDirectory = itemvalue

        ElseIf itemkey = bsj_keys(2) Then
            programinJob = itemvalue
            ' SetProgram checks the matching radio button, and radProgram_CheckedChanged does the
            ' rest.
            SetProgram()
        ElseIf itemkey = bsj_keys(3) Then
            ' LocalDB is kept here so the "Local" and EBI branches of key 14, which refill the
            ' list, can restore it. This only works when key 3 comes before key 14 in the file.
            cbDbname_NCBI.SelectedItem = itemvalue
            LocalDB = itemvalue
        ElseIf itemkey = bsj_keys(4) Then
            ' An empty value leaves the genetic code as it is; SaveJobFiles writes "" when nothing
            ' is selected.
            If itemvalue <> "" Then
                cbGeneticCode.SelectedItem = itemvalue
            End If
        ElseIf itemkey = bsj_keys(5) Then
            ' Option Strict Off converts the text to Integer. A non-numeric value throws, and the
            ' caller's Try reports the whole file as unreadable.
            _subfrom = itemvalue
        ElseIf itemkey = bsj_keys(6) Then
            _subto = itemvalue
        ElseIf itemkey = bsj_keys(7) Then
            _limit = itemvalue
        ElseIf itemkey = bsj_keys(8) Then
            ' "L" maps to 1 and anything else to 0, the reverse of SaveJobFiles, which writes "L"
            ' for 1 and "" otherwise.
            If itemvalue = "L" Then
                _filter = 1
            Else
                _filter = 0
            End If
        ElseIf itemkey = bsj_keys(9) Then
            _expect = itemvalue
        ElseIf itemkey = bsj_keys(10) Then
            _wordsize = itemvalue
        ElseIf itemkey = bsj_keys(11) Then
            _matrix = itemvalue
        ElseIf itemkey = bsj_keys(12) Then
            _gapcosts = itemvalue
        ElseIf itemkey = bsj_keys(13) Then
            _addoption = itemvalue
        ElseIf itemkey = bsj_keys(14) Then
            ' An unknown machine value leaves the radio buttons as they are, which after NewJob
            ' means NCBI.
            If itemvalue = "Local" Then
                radLocal.Checked = True
                cbDbname_NCBI.SelectedItem = LocalDB
            ElseIf itemvalue = "NCBI" Then
                radNCBI.Checked = True
            ElseIf itemvalue = "EBI:WU-Blast2" Then
                radEBIWU.Checked = True
                cbDbname_NCBI.SelectedItem = LocalDB
            End If
        ElseIf itemkey = bsj_keys(15) Then
            ' Only a completed job gets the Results tab back. jobCompleted then makes OpenIt call
            ' ShowResults, and num_output is taken from CountOutput.
            If itemvalue = statusCompleted Then
                '2007.11.20 For publishing
                TabControl1.TabPages.Add(tpResults)
                jobCompleted = True
                num_output = CountOutput()
            End If
            '2010.07.22 CHANGED FOR EBI-BLAST
        ElseIf itemkey = bsjEBI_keys(4) Then
            ' EBI slots 4–13 follow the order of SaveJobFiles' EBI values: matrix, strand,
            ' expectation, filter, view filter, sensitivity, stats, top combinations, scores,
            ' alignments. Slot 6 is the expectation and slot 7 the filter.
            _Matrix_EBI = itemvalue
        ElseIf itemkey = bsjEBI_keys(5) Then
            _Strand_EBI = itemvalue
        ElseIf itemkey = bsjEBI_keys(7) Then
            _Filter_EBI = itemvalue
        ElseIf itemkey = bsjEBI_keys(6) Then
            _Exp_EBI = itemvalue
        ElseIf itemkey = bsjEBI_keys(8) Then
            _Viewfilter_EBI = itemvalue
        ElseIf itemkey = bsjEBI_keys(9) Then
            _Sensitibity_EBI = itemvalue
        ElseIf itemkey = bsjEBI_keys(10) Then
            _Stats_EBI = itemvalue
        ElseIf itemkey = bsjEBI_keys(11) Then
            _Topcombo_EBI = itemvalue
        ElseIf itemkey = bsjEBI_keys(12) Then
            _Scores_EBI = itemvalue
        ElseIf itemkey = bsjEBI_keys(13) Then
            _Align_EBI = itemvalue
        End If
    End Sub

    ''' <summary>
    ''' Reads an older job file line by line through SetParam and succeeds only when a job name was
    ''' set.
    ''' </summary>
    Private Function Openbsj() As Boolean
        Openbsj = False
        Dim fsReader As StreamReader = Nothing
        Try
            fsReader = New StreamReader(strFilename)
            Dim strMsg As String = fsReader.ReadLine
            ' The first line is passed to SetParam even when it is Nothing (an empty file), and
            ' SetParam ignores Nothing.
            Do
                SetParam(strMsg)
                strMsg = fsReader.ReadLine
            Loop Until strMsg Is Nothing
            fsReader.Close()
            If jobname <> "" Then
                Openbsj = True
            End If
        Catch ex As Exception
            ' Closes the reader on the error path as well, so a failed open does not keep the file
            ' locked.
            If Not fsReader Is Nothing Then fsReader.Close()
            MsgBox("Failed to read BSJ file" & vbCrLf & ex.Message, , program_name)
        End Try
    End Function

    ''' <summary>
    ''' Reads the job's FASTA data into tbxSeq. Given bsjdirDirectory ...\bsjdir\ and jobname abc,
    ''' the file is ...\bsjdir\abc\abc followed by fastaext.
    ''' </summary>
    Private Function OpenFasta() As Boolean
        Dim fastaFile As String
        OpenFasta = False

        'jobname is part of the directory name now (and fasta file name)
        fastaFile = bsjdirDirectory & jobname & "\" & jobname & fastaext
        Try
            Dim fsReader As New StreamReader(fastaFile)
            Dim strMsg As String = fsReader.ReadToEnd
            tbxSeq.Text = strMsg
            fsReader.Close()
            ' Checks and reports the loaded data, and enables only the programs that suit it.
            ValidateFasta()
            OpenFasta = True
        Catch ex As Exception
            MsgBox("Failed to read FASTA file" & vbCrLf & ex.Message, , program_name)
        End Try
    End Function
    ''' <summary>
    ''' The Boolean result is not needed here; SaveJob shows its own messages.
    ''' </summary>
    Private Sub mnuFileSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSave.Click
        SaveJob()
    End Sub

    Private Sub mnuFileSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSaveAs.Click
        With SaveFileDialog1
            .Filter = SaveFiledialogFilter
            .FilterIndex = 1
            .InitialDirectory = default_directory
            .RestoreDirectory = True
            ' The dialog proposes the current job name, which is empty for an untitled job.
            .FileName = jobname
            If .ShowDialog() = DialogResult.OK Then
                ' strFilename must be set before SetRootDirectory and GetJobname, which both read
                ' it.
                ' Mono's dialogs give "/" paths; the job code splits paths at "\".
                strFilename = .FileName.Replace("/", "\")
                Call SetRootDirectory()
                jobname = GetJobname()

                ' The title changes even when the save below fails, because jobname and
                ' strFilename already name the new file.
                Me.Text = jobname & " - BlastStation2"
                ' A job saved under a new name starts with no results, whether or not the save
                ' succeeded, and is written as pending.
                jobCompleted = False
                If SaveJobFiles() Then
                    ' The recent-jobs menu changes only when the files were written, and the job
                    ' counts as unchanged only then.
                    UpdateRecentJob(strFilename)
                    EverChanged = False
                End If
                ' The results belong to the old name and are cleared in every case, matching
                ' jobCompleted = False above.
                Call ClearResults()
            End If
        End With
    End Sub

    ''' <summary>
    ''' Applied to the form size in Load when it is not empty; nothing in this part of the class
    ''' assigns it.
    ''' </summary>
    Private savedSize As Size

    ''' <summary>
    ''' Runs at every edit, so the check is silent; messages wait for Leave or for the explicit
    ''' calls after a load.
    ''' </summary>
    Private Sub tbxSeq_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxSeq.TextChanged
        EverChanged = True
        ValidateFasta(False)
    End Sub

    ''' <summary>
    ''' Typed data is told about when the user leaves the box, not at every key.
    ''' </summary>
    Private Sub tbxSeq_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxSeq.Leave
        ' A read-only box cannot be edited, so leaving it has nothing new to check.
        If Not tbxSeq.ReadOnly Then ValidateFasta()
    End Sub

    ''' <summary>
    ''' Picking another database or genetic code also marks the job as changed.
    ''' </summary>
    Private Sub cbDbname_NCBI_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles cbDbname_NCBI.SelectedIndexChanged, cbGeneticCode.SelectedIndexChanged
        EverChanged = True
    End Sub

    ''' <summary>
    ''' Sorts the queries of tbxSeq (a query starts at a "&gt;" line; text before the first one is a
    ''' query too) into DNA and protein, enables the programs and Submit that fit, and tells when
    ''' the data is mixed or invalid.
    ''' </summary>
    Private Sub ValidateFasta(Optional ByVal tell As Boolean = True)
        ' Each flag stays True once any query sets it, so one bad query makes the whole box
        ' invalid.
        Dim isDna, isProtein, isInvalid As Boolean
        Dim residues As New System.Text.StringBuilder
        ' Splitting on LF alone keeps any CR at the end of a line; the \s removal below strips it
        ' from sequence lines.
        Dim lines() As String = tbxSeq.Text.Split(New Char() {Chr(10)})
        numFasta = 0
        ' Text before the first ">" line counts as one query. When the first line is a header, the
        ' header itself is counted in the loop.
        If tbxSeq.Text.Trim <> "" And Not lines(0).StartsWith(">") Then numFasta = 1
        ' The extra pass n = lines.Length acts as a final header, so the last query is classified
        ' too.
        For n As Integer = 0 To lines.Length
            ' For ">a", "ACGT", ">b", "MKL": n=0 adds no query and sets numFasta to 1, n=2
            ' classifies ACGT and sets numFasta to 2, n=4 classifies MKL and counts nothing more.
            If n = lines.Length OrElse lines(n).StartsWith(">") Then
                Dim query As String = residues.ToString.ToUpper
                If query <> "" Then
                    ' DNA is tested first, so a query that fits both patterns counts as DNA, never
                    ' as protein.
                    If Not Regex.IsMatch(query, not_dna) Then
                        isDna = True
                    ElseIf Not Regex.IsMatch(query, not_protein) Then
                        isProtein = True
                    Else
                        isInvalid = True
                    End If
                End If
                ' The buffer is emptied for the next query whether or not it held residues.
                residues.Length = 0
                ' Every real header line counts, even one followed by no residues; the final pass
                ' adds nothing.
                If n < lines.Length Then numFasta += 1
            Else
                ' Whitespace is dropped from sequence lines, so line breaks and spaces inside a
                ' sequence do not make it invalid.
                residues.Append(Regex.Replace(lines(n), "\s", ""))
            End If
        Next
        ' Empty text sets no flag and falls through to dna; ok below is then False, so Submit
        ' stays off.
        If isInvalid Then
            FastaType = FastaTypeEnum.invalidchar
        ElseIf isDna And isProtein Then
            FastaType = FastaTypeEnum.mixed
        ElseIf isProtein Then
            FastaType = FastaTypeEnum.protein
        Else
            FastaType = FastaTypeEnum.dna
        End If

        ' Submit needs exactly one kind of data: Xor is False for empty text (neither flag set)
        ' and for mixed data (both set).
        Dim ok As Boolean = (isDna Xor isProtein) And Not isInvalid
        If ok Then
            radBlastn_NCBI.Enabled = isDna
            radBlastx_NCBI.Enabled = isDna
            radTblastx_NCBI.Enabled = isDna
            radBlastp_NCBI.Enabled = isProtein
            radTblastn_NCBI.Enabled = isProtein
            ' DNA data moves a protein-only choice to blastn; blastx and tblastx stay checked when
            ' they were.
            If isDna And (radBlastp_NCBI.Checked Or radTblastn_NCBI.Checked) Then radBlastn_NCBI.Checked = True
            ' Protein data moves any DNA choice to blastp, keeping blastp or tblastn when one of
            ' them was checked.
            If isProtein And Not (radBlastp_NCBI.Checked Or radTblastn_NCBI.Checked) Then radBlastp_NCBI.Checked = True
        End If
        ' Save and Save As follow the same test, so invalid or mixed data cannot be saved.
        btnSubmit_NCBI.Enabled = ok
        mnuJobSubmit.Enabled = ok
        mnuFileSave.Enabled = ok
        mnuFileSaveAs.Enabled = ok
        tbbSave.Enabled = ok

        If tell And FastaType = FastaTypeEnum.mixed Then
            MsgBox(errFastamixed, MsgBoxStyle.Exclamation, program_name)
        ElseIf tell And FastaType = FastaTypeEnum.invalidchar Then
            MsgBox(errFastainvalid, MsgBoxStyle.Exclamation, program_name)
        End If
    End Sub

    ''' <summary>
    ''' The program follows the checked radio button (radBlastn_NCBI gives "blastn"); the database
    ''' list, word size, EBI defaults and genetic code follow the program.
    ''' </summary>
    Private Sub radProgram_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles radBlastn_NCBI.CheckedChanged, radBlastp_NCBI.CheckedChanged, radBlastx_NCBI.CheckedChanged, _
        radTblastn_NCBI.CheckedChanged, radTblastx_NCBI.CheckedChanged
        Dim rad As RadioButton = CType(sender, RadioButton)
        ' Unchecking a button raises the event as well; only the newly checked button carries on.
        If Not rad.Checked Then Exit Sub
        ' The program is the text between "rad" and "_", in lower case: radTblastx_NCBI gives
        ' tblastx.
        program = rad.Name.Substring(3, rad.Name.IndexOf("_") - 3).ToLower
        ' blastp and blastx get protein databases and the protein EBI defaults; blastn, tblastn
        ' and tblastx get DNA ones.
        If program = "blastp" Or program = "blastx" Then
            db_org_type = DbTypeEnum.protein
            _Matrix_EBI = default_ProteinMatrix
            _Strand_EBI = default_ProteinStrand
            _Filter_EBI = default_ProteinFilter
        Else
            db_org_type = DbTypeEnum.dna
            _Matrix_EBI = default_DNAMatrix
            _Strand_EBI = default_DNAStrand
            _Filter_EBI = default_DNAFilter
        End If
        ' db_org_type is copied into dbtype before the machine handler below rebuilds the database
        ' list.
        dbtype = db_org_type
        If program = "blastn" Then
            _wordsize = default_wordsize_dna
        Else
            _wordsize = default_wordsize_p
        End If
        ' Calling the checked machine's handler refreshes the database list for the new database
        ' type.
        If radLocal.Checked Then
            radLocal_CheckedChanged(radLocal, e)
        ElseIf radEBIWU.Checked Then
            radEBIWU_CheckedChanged(radEBIWU, e)
        Else
            radNCBI_CheckedChanged(radNCBI, e)
        End If
        ' The genetic code applies only to blastx and tblastx, and it is hidden for EBI.
        cbGeneticCode.Visible = (program = "blastx" Or program = "tblastx") And Not radEBIWU.Checked
        Label2.Visible = cbGeneticCode.Visible
        EverChanged = True
    End Sub

    ''' <summary>
    ''' Checks the button for programinJob; an unknown name leaves the current program as it is.
    ''' </summary>
    Private Sub SetProgram()
        Select Case programinJob
            Case "blastn"
                radBlastn_NCBI.Checked = True
            Case "blastp"
                radBlastp_NCBI.Checked = True
            Case "blastx"
                radBlastx_NCBI.Checked = True
            Case "tblastn"
                radTblastn_NCBI.Checked = True
            Case "tblastx"
                radTblastx_NCBI.Checked = True
        End Select
    End Sub

    ''' <summary>
    ''' The option dialog depends on the machine: EBI has its own form, and NCBI and Local share the
    ''' NCBI one.
    ''' </summary>
    Private Sub btnOption_NCBI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOption_NCBI.Click
        If radEBIWU.Checked Then
            Dim f As New OptionForm_EBI
            f.ShowDialog(Me)
        Else
            Dim f As New OptionForm_NCBI
            f.ShowDialog(Me)
        End If
    End Sub

    ''' <summary>
    ''' An untitled job, or an older .bsj job (saved back as .bsp), goes through Save As.
    ''' </summary>
    Private Function SaveJob() As Boolean
        ' Save As updates the state itself, so success is read back from it afterwards: a name, an
        ' existing file and a cleared EverChanged.
        If jobname = "" OrElse strFilename.EndsWith(bsjext) Then
            mnuFileSaveAs_Click(mnuFileSaveAs, EventArgs.Empty)
            Return jobname <> "" AndAlso File.Exists(strFilename) AndAlso Not EverChanged
        End If
        ' A titled .bsp job is written in place, and EverChanged is cleared only when the write
        ' succeeded.
        If SaveJobFiles() Then
            EverChanged = False
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Writes the job folder (RID, OUTPUT, XML and the FASTA data that OpenFasta reads) and the job
    ''' file: key and string elements in the order of bsj_keys, or bsjEBI_keys for EBI.
    ''' </summary>
    Private Function SaveJobFiles() As Boolean
        ' Every value is taken from the form and fields as they are now; nothing is checked before
        ' writing.
        Dim jobdir As String = bsjdirDirectory & jobname
        Dim keys() As String = bsj_keys
        Dim values() As String
        ' The machine written is NCBI unless EBI or Local is checked.
        Dim machine As String = "NCBI"
        If radEBIWU.Checked Then
            keys = bsjEBI_keys
            machine = "EBI:WU-Blast2"
            ' For EBI the ten EBI settings replace the NCBI ones, and the key list becomes
            ' bsjEBI_keys.
            values = New String() {_Matrix_EBI, _Strand_EBI, CStr(_Exp_EBI), _Filter_EBI, _Viewfilter_EBI, _
                _Sensitibity_EBI, _Stats_EBI, CStr(_Topcombo_EBI), CStr(_Scores_EBI), CStr(_Align_EBI)}
        Else
            If radLocal.Checked Then machine = "Local"
            ' IIf writes "L" for filter 1 and "" otherwise, which SetJobItem maps back.
            values = New String() {CStr(cbGeneticCode.SelectedItem), CStr(_subfrom), CStr(_subto), _limit, _
                IIf(_filter = 1, "L", ""), CStr(_expect), CStr(_wordsize), _matrix, _gapcosts, _addoption}
        End If
        ' A job counts as completed only while jobCompleted is set; Save As clears it first, so
        ' such a job is saved as pending.
        Dim status As String = statusPending
        If jobCompleted Then status = statusCompleted
        Try
            ' CreateDirectory also creates the job folder itself and does nothing for folders that
            ' already exist.
            Directory.CreateDirectory(jobdir & "\" & jobdir_rid)
            Directory.CreateDirectory(jobdir & "\" & jobdir_output)
            Directory.CreateDirectory(jobdir & "\" & jobdir_xml)
            ' The FASTA file is written first, so a failed XML write can leave new sequence data
            ' next to an old job file.
            Dim sw As New StreamWriter(jobdir & "\" & jobname & fastaext)
            sw.Write(tbxSeq.Text)
            sw.Close()

            Dim w As New XmlTextWriter(strFilename, System.Text.Encoding.UTF8)
            w.Formatting = Formatting.Indented
            w.WriteStartDocument()
            w.WriteStartElement("job")
            ' all and keys must line up by index: 4 fixed values, 10 program values, then machine
            ' and status make 16 entries.
            Dim all As New List(Of String)(New String() {jobname, bsjdirDirectory, program, CStr(cbDbname_NCBI.SelectedItem)})
            all.AddRange(values)
            all.Add(machine)
            all.Add(status)
            ' Each key element is followed by its string element, which is the pairing Openbsp
            ' reads back by position.
            For k As Integer = 0 To keys.Length - 1
                w.WriteElementString("key", keys(k))
                w.WriteElementString("string", all(k))
            Next
            w.WriteEndDocument()
            w.Close()
        Catch ex As Exception
            MsgBox("Failed to save job files" & vbCrLf & ex.Message, MsgBoxStyle.Critical, program_name)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Opens a job file named on the command line, by File &gt; Open &gt; Job, a recent-job item or a
    ''' drop.
    ''' </summary>
    Private Sub OpenIt(ByVal filename As String)
        ' NewJob gives the user a chance to save the current job and clears the form.
        NewJob()
        ' NewJob leaves a changed job in place when the user cancels.
        If EverChanged And tbxSeq.TextLength > 0 Then Exit Sub
        ' "/" becomes "\" because GetJobname and SetRootDirectory split paths at "\".
        strFilename = filename.Replace("/", "\")
        ' Reset so SetParam shows the XML-under-.bsj message at most once for each open.
        OpenbsjErr = 0
        If OpenJob() Then
            Me.Text = jobname & " - BlastStation2"
            UpdateRecentJob(strFilename)
            mnuFileSave.Enabled = True
            mnuFileSaveAs.Enabled = True
            tbbSave.Enabled = True
            ' bsjdirDirectory and jobname here come from the job file just read, not from the path
            ' that was opened.
            Dim jobdir As String = bsjdirDirectory & jobname & "\"
            ' A pending job with files left in its RID or XML folder is treated as interrupted and
            ' can be restarted.
            If jobCompleted Then
                ShowResults()
            ElseIf Directory.Exists(jobdir & jobdir_rid) AndAlso _
                Directory.GetFiles(jobdir & jobdir_rid).Length + Directory.GetFiles(jobdir & jobdir_xml).Length > 0 Then
                sbMsg.Text = sbmInterrupted
                btnRestart_NCBI.Enabled = True
                mnuJobRestart.Enabled = True
            End If
        Else
            MsgBox(errInvalidjob, MsgBoxStyle.Critical, program_name)
            ' Clearing EverChanged keeps NewJob from asking to save the data of the half-loaded
            ' job.
            EverChanged = False
            NewJob()
        End If
    End Sub

    ''' <summary>
    ''' One key=value line of an older .bsj job file, Nothing for an empty file. A BlastStation2
    ''' (XML) job file under the .bsj name is refused.
    ''' </summary>
    Private Sub SetParam(ByVal line As String)
        If line Is Nothing Then Exit Sub
        ' A line starting with "<" means an XML job file; such lines are never read as settings.
        If line.StartsWith("<") Then
            If OpenbsjErr = 0 Then MsgBox(errBS2jobfile, MsgBoxStyle.Critical, program_name)
            OpenbsjErr += 1
        ElseIf line.IndexOf("=") > 0 Then
            ' The split is at the first "=", so values may contain "="; IndexOf > 0 also skips
            ' lines with an empty key.
            SetJobItem(line.Substring(0, line.IndexOf("=")).Trim, line.Substring(line.IndexOf("=") + 1).Trim)
        End If
    End Sub

    ''' <summary>
    ''' Leaves the job with no results shown: the Results tab goes, and so do the results read and
    ''' the items that act on them (ShowResults brings them back).
    ''' </summary>
    Private Sub ClearResults()
        ' Removing a tab that is not shown does nothing, so this is safe for a job without
        ' results. The Data Input tab is shown first: Mono fails to remove the tab that holds
        ' the focus.
        TabControl1.SelectedTab = tpInput
        TabControl1.TabPages.Remove(tpResults)
        ' The table and grid lose their data, and ShowResults has to read it again.
        alignTable = Nothing
        DataGrid1.DataSource = Nothing
        ' The result arrays are cut back to two empty elements each.
        ReDim hsp(1)
        ReDim HitId(1)
        ReDim HitDef(1)
        ReDim HitAcc(1)
        ReDim HitLen(1)
        HSPnumList = Nothing
        Qlen = 0
        Qdesc = ""
        PictureBox1.Invalidate()
        PictureBox2.Invalidate()
        tbbPrint.Enabled = False
        tbbView.Enabled = False
        ' Export, preview, print and view need results, so they stay disabled until ShowResults
        ' enables them.
        For Each item As MenuItem In New MenuItem() {mnuFileExport, mnuFilePreview, mnuFilePrint, mnuJobView}
            item.Enabled = False
        Next
    End Sub

    ''' <summary>
    ''' Gives a label such as "2 " followed by the path shortened by FormatdbForm.TrimPath to fit
    ''' menuWidth.
    ''' </summary>
    Private Function TrimRecentJobPath(ByVal n As Integer, ByVal path As String) As String
        Return CStr(n) & " " & FormatdbForm.TrimPath(path, menuWidth)
    End Function

    Private Sub mnuFileRec_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles mnuFileRec0.Click, mnuFileRec1.Click, mnuFileRec2.Click, mnuFileRec3.Click
        ' The sender's position among the four items is also its slot in recentJobs.
        OpenIt(recentJobs(Array.IndexOf(New MenuItem() {mnuFileRec0, mnuFileRec1, mnuFileRec2, mnuFileRec3}, sender)))
    End Sub

    Private Sub mnuToolbarOpenJob_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuToolbarOpenJob.Click
        OpenOneJob()
    End Sub

    Private Sub mnuToolbarOpenFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuToolbarOpenFile.Click
        mnuFileOpenFile.PerformClick()
    End Sub

    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        ' Toolbar buttons are matched by index; index 4 has no action here.
        Select Case ToolBar1.Buttons.IndexOf(e.Button)
            Case 0
                mnuFileNew.PerformClick()
            Case 1
                mnuFileOpenJob.PerformClick()
            Case 2
                mnuFileSave.PerformClick()
            Case 3
                mnuFilePrint.PerformClick()
            Case 5
                mnuJobView.PerformClick()
        End Select
    End Sub

    Private Sub Panel_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs) _
        Handles pnlSeq.DragEnter, pnlParameter.DragEnter, pnlResults.DragEnter
        ' Only file drops are accepted, shown with the copy cursor.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' A dropped job file is opened; any other file is read as FASTA data.
    ''' </summary>
    Private Sub Panel_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) _
        Handles pnlSeq.DragDrop, pnlParameter.DragDrop, pnlResults.DragDrop
        ' Only the first dropped file is used.
        Dim files() As String = CType(e.Data.GetData(DataFormats.FileDrop, False), String())
        Dim ext As String = Path.GetExtension(files(0)).ToLower
        ' The extension is lower-cased before comparing, so .BSP opens as a job as well.
        If ext = bspext Or ext = bsjext Then
            OpenIt(files(0))
        Else
            Dim fsReader As StreamReader
            Try
                fsReader = New StreamReader(files(0))
            Catch ex As Exception
                MsgBox("Failed to read FASTA file" & vbCrLf & ex.Message, , program_name)
                Exit Sub
            End Try
            tbxSeq.Text = fsReader.ReadToEnd
            fsReader.Close()
            ValidateFasta()
        End If
    End Sub

    Private Sub mnuEditPref_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditPref.Click
        Dim f As New PreferencesForm
        ' After OK the fonts are rebuilt from the preference properties, and the graphs are
        ' redrawn with the new graph font.
        If f.ShowDialog(Me) = DialogResult.OK Then
            tbxSeq.Font = New Font(fastaFontface, fastaFontsize)
            DataGrid1.Font = New Font(tableFontface, tableFontsize)
            PictureBox1.Invalidate()
            PictureBox2.Invalidate()
        End If
    End Sub

    Private Sub mnuHelpSupport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpSupport.Click
        OpenDocument(SupportPage)
    End Sub

    ''' <summary>
    ''' Refused while a search runs; otherwise a changed job may be saved, and every setting New
    ''' reads is written back with the recent jobs.
    ''' </summary>
    Private Sub MainForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Closing is refused while any search thread is still alive.
        For Each t As Thread In searchThread
            If Not t Is Nothing AndAlso t.IsAlive Then
                MsgBox(searching_text, MsgBoxStyle.Exclamation, program_name)
                e.Cancel = True
                Exit Sub
            End If
        Next
        If EverChanged And tbxSeq.TextLength > 0 Then
            If AskSave() = vbCancel Then
                e.Cancel = True
                Exit Sub
            End If
        End If
        ' When the window is minimized or maximized, RestoreBounds gives its normal-size box, so
        ' that box is what gets saved.
        Dim place As Rectangle = Me.Bounds
        If WindowState <> FormWindowState.Normal Then place = Me.RestoreBounds
        Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(property_registry)
        key.SetValue("MainFormX", place.X)
        key.SetValue("MainFormY", place.Y)
        key.SetValue("MainFormW", place.Width)
        key.SetValue("MainFormH", place.Height)
        key.SetValue("MainFormMax", IIf(WindowState = FormWindowState.Maximized, 1, 0))
        key.SetValue("pnlGraphH", pnlGraph.Height)
        key.SetValue("maxQueue", maxQueue)
        ' The launch count is stored one higher than the value read at startup.
        key.SetValue("NumLaunch", numLaunch + 1)
        key.SetValue("fastaFontface", fastaFontface)
        key.SetValue("fastaFontsize", fastaFontsize)
        key.SetValue("graphFontface", graphFontface)
        key.SetValue("graphFontsize", graphFontsize)
        key.SetValue("tableFontface", tableFontface)
        key.SetValue("tableFontsize", tableFontsize)
        key.Close()
        key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(recent_registry)
        For i As Integer = 0 To 3
            ' & "" turns an empty Nothing slot into an empty string before it is stored.
            key.SetValue("File" & CStr(i), recentJobs(i) & "")
        Next
        key.Close()
    End Sub

    Private Sub MainForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' The graph width follows the panel minus the scrollbar, and never goes below 1.
        PictureBox1.Width = Math.Max(pnlGraph.ClientSize.Width - scrollbarWidth, 1)
        PictureBox1.Invalidate()
        PictureBox2.Invalidate()
    End Sub

End Class
