' Declares the fields and constants of the program's main window. These cover the menus, tab
' pages, panels, graph and table controls created for the form, and three event-raising task
' objects it can listen to. The constants are registry key paths, BLAST XML element names, graph
' and print layout sizes, job file extensions and folder names, status and error texts, web
' addresses and default search parameters. The other fields hold per-job state: a parsed XML
' result document, one node list per result element, page counts, thread handles, start-time
' values and display font settings. Importing System.Xml lets XmlDocument and XmlNodeList be named
' without qualification.
Imports System.Xml

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Holds the form's non-control components so they can be disposed together with the form.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend makes each control reachable from anywhere in the assembly, and WithEvents lets
    ''' methods bind to its events through Handles clauses. Storing a different object in one of
    ''' these fields moves those handlers from the old object to the new one.
    ''' </summary>
    Friend WithEvents mnuHelpContents As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolbarOpenFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolbarOpenJob As System.Windows.Forms.MenuItem
    Friend WithEvents radEBIWU As System.Windows.Forms.RadioButton
    Friend WithEvents mnuToolDBMaint As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolDBCreate As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolDBDownload As System.Windows.Forms.MenuItem
    Friend WithEvents mnuJobRestart As System.Windows.Forms.MenuItem
    Friend WithEvents ToolMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents radLocal As System.Windows.Forms.RadioButton
    Friend WithEvents radNCBI As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ContextDelete As System.Windows.Forms.MenuItem
    Friend WithEvents ContextSelectAll As System.Windows.Forms.MenuItem
    Friend WithEvents ContextPaste As System.Windows.Forms.MenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ContextCopy As System.Windows.Forms.MenuItem
    Friend WithEvents ContextCut As System.Windows.Forms.MenuItem
    Friend WithEvents ContextUndo As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' The form uses the older MainMenu, MenuItem and ContextMenu classes rather than the
    ''' strip-based menus, so menu actions arrive as MenuItem Click events.
    ''' </summary>
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents btnRestart_NCBI As System.Windows.Forms.Button
    Friend WithEvents mnuHelpSupport As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileRecOrigin As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFilePreview As System.Windows.Forms.MenuItem
    Friend WithEvents PageSetupDialog1 As System.Windows.Forms.PageSetupDialog
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents mnuFileExport As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditPref As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents tbxSeq As System.Windows.Forms.RichTextBox
    Friend WithEvents pnlSeq As System.Windows.Forms.Panel
    Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
    Friend WithEvents btnLeft As System.Windows.Forms.Button
    Friend WithEvents btnRight As System.Windows.Forms.Button
    Friend WithEvents TrackBar1 As System.Windows.Forms.TrackBar
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents tbxWheel As System.Windows.Forms.TextBox
    Friend WithEvents mnuHelpRegisterSep As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileExportOne As System.Windows.Forms.MenuItem
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents mnuFileExportAll As System.Windows.Forms.MenuItem
    Friend WithEvents pnlGraph As System.Windows.Forms.Panel
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents DataGrid1 As System.Windows.Forms.DataGrid
    Friend WithEvents pnlTrackBar As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog

    ''' <summary>
    ''' Because each task field is WithEvents, a handler written as Handles Task.X, ETask.X or
    ''' LTask.X follows whichever object the field currently holds. Setting the field to Nothing
    ''' detaches all such handlers from the previous object.
    ''' </summary>
    Private WithEvents Task As SubmitTask
    Private WithEvents ETask As SubmitEBITask
    Private WithEvents LTask As LocalTask

    Friend WithEvents MainMenu As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents FileMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents EditMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents JobMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents mnuEditUndo As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditCut As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditCopy As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditPaste As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileExit As System.Windows.Forms.MenuItem
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents mnuFileNew As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileOpen As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileSave As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditSelectAll As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileSaveAs As System.Windows.Forms.MenuItem
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents mnuFileOpenJob As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileOpenFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuJobSubmit As System.Windows.Forms.MenuItem
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents mnuFilePrint As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFilePagesetup As System.Windows.Forms.MenuItem
    Friend WithEvents sbMsg As System.Windows.Forms.StatusBarPanel
    Friend WithEvents sbSubmitted As System.Windows.Forms.StatusBarPanel
    Friend WithEvents sbFinished As System.Windows.Forms.StatusBarPanel
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents mnuJobCancel As System.Windows.Forms.MenuItem
    Friend WithEvents sbError As System.Windows.Forms.StatusBarPanel
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents HelpMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelpAbout As System.Windows.Forms.MenuItem
    Friend WithEvents sep As System.Windows.Forms.ToolBarButton
    Friend WithEvents mnuJobView As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Four recent-file slots numbered 0 to 3. The order in which the fields are declared has no
    ''' effect on the order of the items in the menu.
    ''' </summary>
    Friend WithEvents mnuFileRec0 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileSep As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileRec1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileRec3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileRec2 As System.Windows.Forms.MenuItem
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents tbbNew As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbOpen As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbSave As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbPrint As System.Windows.Forms.ToolBarButton
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tpInput As System.Windows.Forms.TabPage
    Friend WithEvents pnlParameter As System.Windows.Forms.Panel
    Friend WithEvents btnCancel_NCBI As System.Windows.Forms.Button
    Friend WithEvents btnOption_NCBI As System.Windows.Forms.Button
    Friend WithEvents radTblastx_NCBI As System.Windows.Forms.RadioButton
    Friend WithEvents radTblastn_NCBI As System.Windows.Forms.RadioButton
    Friend WithEvents radBlastx_NCBI As System.Windows.Forms.RadioButton
    Friend WithEvents radBlastp_NCBI As System.Windows.Forms.RadioButton
    Friend WithEvents radBlastn_NCBI As System.Windows.Forms.RadioButton
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cbDbname_NCBI As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cbGeneticCode As System.Windows.Forms.ComboBox
    Friend WithEvents btnSubmit_NCBI As System.Windows.Forms.Button
    Friend WithEvents tpResults As System.Windows.Forms.TabPage
    Friend WithEvents pnlResults As System.Windows.Forms.Panel
    Friend WithEvents tbbView As System.Windows.Forms.ToolBarButton
    Friend WithEvents mnuHelpRegister As System.Windows.Forms.MenuItem
#End Region

#Region " Constants "

    'special property names in the registry
#Region " Resistry "

    ''' <summary>
    ''' Holds two comma-separated values. A Const with no access modifier inside a class is Private.
    ''' </summary>
    Const defaultDetectNumStr As String = "0,1"

    '--general settings
    Public Const property_registry As String = "Software\BraviRa\BlastStation2\Property"

    ''' <summary>
    ''' All three registry paths are subkey paths under the same parent, with no hive prefix. The
    ''' hive is therefore chosen by whatever code opens the key.
    ''' </summary>
    Public Const recent_registry As String = "Software\BraviRa\BlastStation2\Recent File List"
    Public Const license_registry As String = "Software\BraviRa\BlastStation2\License"

#End Region

    ''' <summary>
    ''' Because the field is Shared, it belongs to the class, so every MainForm instance sees the
    ''' same mutex reference.
    ''' </summary>
    Private Shared _mutex As System.Threading.Mutex 'instance of mutex class
    ''' <summary>
    ''' Separate processes refer to the same named mutex only when they pass exactly this string,
    ''' including its case.
    ''' </summary>
    Const mutexAppName As String = "BlastStation2BraviRa20050926" 'id for named mutex

#Region " XML tags "
    ''' <summary>
    ''' Element names as they appear in BLAST XML output. The first two describe the query, the Hit_
    ''' names describe each matched subject sequence, and the Hsp_ names describe each high-scoring
    ''' pair within a hit. XML element names are case-sensitive, so these must match the output
    ''' character for character, hyphens included.
    ''' </summary>
    Const XML_qdeftag As String = "BlastOutput_query-def"
    Const XML_qlentag As String = "BlastOutput_query-len"
    Const XML_IDtag As String = "Hit_id"
    Const XML_deftag As String = "Hit_def"
    Const XML_acctag As String = "Hit_accession"
    Const XML_lentag As String = "Hit_len"
    Const XML_HSPnumtag As String = "Hsp_num"
    Const XML_HSPbscoretag As String = "Hsp_bit-score"
    Const XML_HSPevaluetag As String = "Hsp_evalue"
    Const XML_HSPidenttag As String = "Hsp_identity"
    Const XML_HSPaligntag As String = "Hsp_align-len"
    ''' <summary>
    ''' These are the HSP start and end positions on the query and on the hit. For minus-strand hits
    ''' in BLAST XML, hit-from is greater than hit-to.
    ''' </summary>
    Const XML_HSPQfrom As String = "Hsp_query-from"
    Const XML_HSPQto As String = "Hsp_query-to"
    Const XML_HSPHfrom As String = "Hsp_hit-from"
    Const XML_HSPHto As String = "Hsp_hit-to"
#End Region

#Region " Graph layout "
    '--printing
    Const headerspace As Integer = 30
    ''' <summary>
    ''' The print values are kept apart from the on-screen graph values below. Print line spacing is
    ''' 20, the same as the screen's, but the printed bar is 4 thick against 6 on screen, and the
    ''' print right margin is 50 against 40.
    ''' </summary>
    Const printlinespace As Integer = 20
    Const printlinewidth As Integer = 4
    Const printrightmargin As Integer = 50

    '--graph
    Const QHeight As Integer = 60
    ''' <summary>
    ''' The trackbar and the scrollbar are both reserved 20 units.
    ''' </summary>
    Const trackbarWidth As Integer = 20
    Const scrollbarWidth As Integer = 20
    Const IDwidth As Integer = 150
    Const linespace As Integer = 20
    Const linewidth As Integer = 6
    Const topmargin As Integer = 10
    Const rightmargin As Integer = 40
    Const leftmargin As Integer = 10
    Const colorbarwidth As Integer = 15
    Const colorbarStr As String = "Identity (%)"
    Const noQlen_text As String = "No Query Sequence"
    Const nohits_text As String = "No Hits Found"
    ''' <summary>
    ''' There are two link tooltips, a generic one and one for the EBI-named variant. Both sit
    ''' alongside the bar tooltip that refers to the table.
    ''' </summary>
    Const grpLinkTip As String = "Click to display Entrez data"
    Const grpLinkTipEBI As String = "Click to display database entry"
    Const grpBarTip As String = "Click to highlight data in the table"
    Const noGID_def As String = "No definition line found"
    Const grpNoTip As String = ""
    Const menuWidth As Integer = 40
#End Region

    'pathnames and extensions

    '--file extensions
    Const bsjext As String = ".bsj"
    ''' <summary>
    ''' The open-dialog filter accepts both job extensions, .bsj and .bsp, but the save filter
    ''' offers only .bsp.
    ''' </summary>
    Const bspext As String = ".bsp"
    Const fastaext As String = ".fasta"
    ''' <summary>
    ''' There are two output extensions: .html for the general output constant and .txt for the
    ''' EBI-named one.
    ''' </summary>
    Const ridext As String = ".rid"
    Const outputext As String = ".html"
    Const EBIoutputext As String = ".txt"
    Const xmlext As String = ".xml"

    '--directories
    Const jobdir_rid As String = "RID"
    ''' <summary>
    ''' The RID, OUTPUT and XML folder names pair by name with the .rid, .html and .xml extensions
    ''' above.
    ''' </summary>
    Const jobdir_output As String = "OUTPUT"
    Const jobdir_xml As String = "XML"
    Const bsjhome As String = "BlastStation Jobs"
    Const bsj_directory As String = "bsj"
    Const bsjdir_directory As String = "bsjdir"

    Const bsDBhome As String = "BlastStationDB"
    ''' <summary>
    ''' .nsq and .psq are the sequence-file extensions of BLAST-formatted nucleotide and protein
    ''' databases.
    ''' </summary>
    Const dnaDBext As String = ".nsq"
    Const proteinDBext As String = ".psq"

#End Region

#Region " General Model "
    '----------------------------------------------
#Region " Job Status "
    'job status
    Const statusPending As String = "Pending"
    Const statusCompleted As String = "Completed"

    ''' <summary>
    ''' The four leading spaces are part of each status message's text.
    ''' </summary>
    Const sbmRunning As String = "    Searching..."
    Const sbmCompleted As String = "    Search completed"
    Const sbmCancelled As String = "    Search interrupted"
    Const sbmInterrupted As String = "    This is an interrupted job.  You can restart it."

    Const sbmSubmitted As String = "Submitted"
    Const sbmFinished As String = "Finished"
    Const sbmError As String = "Error"
    Const sbmSaving As String = "Saving Job Files..."
#End Region
#Region " Errors and Exceptions "
    'Error messages

    'Invalid characters found in input data
    Const errFastamixed As String = "DNA and protein data are mixed." + vbCrLf + _
                                    "Data is ignored."
    ''' <summary>
    ''' Each error message spans two lines joined by vbCrLf. Because the concatenation is a constant
    ''' expression, each message is still a single compile-time string.
    ''' </summary>
    Const errFastainvalid As String = "Invalid characters for FASTA data exist." + vbCrLf + _
                                      "Data is ignored."
    Const errInvalidjob As String = "Invalid job file."
    Const errBS2jobfile As String = "Trying to open BlastStation2 job file. Opening job file aborted."


    ''' <summary>
    ''' Dim at class level gives a Private field. Its Integer value is 0 until something assigns it.
    ''' </summary>
    Dim OpenbsjErr As Integer

#End Region

#End Region

#Region " Database "

    ''' <summary>
    ''' None of these three addresses is a complete request. The Entrez one carries only a cmd
    ''' parameter, and the second EBI one ends with an opening bracket.
    ''' </summary>
    Const Entrez As String = "http://www.ncbi.nlm.nih.gov/entrez/query.fcgi?cmd=Retrieve"
    Const EBIViewerUni As String = "http://www.ebi.uniprot.org/entry/"
    Const EBIViewer As String = "http://srs.ebi.ac.uk/srsbin/cgi-bin/wgetz?-e+-noSession+["


#End Region

#Region "Global Variable"
#Region " General Model "

    Public Const program_name As String = "BlastStation2"


#End Region


#Region " HELP URL "
    Const HelpURL As String = "http://www.bioseq-tools.example/help/bs2/en/win/index.html"
    Const SupportPage As String = "http://www.bioseq-tools.example/en/support.html"
#End Region

    Const newjobname As String = "Untitled"
    Const firstasksave_text As String = "About to save job before search.  Are you OK?"
    Const asksave_text As String = "Save changes?"
    Const research_text As String = "Search is done before.  Do you want to start over?"
    Const interrupt_text As String = "Search was interrupted before.  Do you want to start over?"
    Const searching_text As String = "Search is in progress.  Interrupt it to exit the program."
    Const done_text As String = "Search is completed.  Display results?"

    ''' <summary>
    ''' Each filter is a description, a bar, then a semicolon-separated pattern list. Opening
    ''' therefore shows both .bsj and .bsp files, while saving lists only .bsp.
    ''' </summary>
    Const FiledialogFilter As String = "BlastStation Job (*.bsj;*.bsp)|*.bsj;*.bsp"
    Const SaveFiledialogFilter As String = "BlastStation Job (*.bsp)|*.bsp"

#Region " Default Parameters "
    '--NCBI
    Public Const default_subfrom As Integer = 0
    Public Const default_subto As Integer = 0
    Public Const default_limit As String = "All organisms"
    ''' <summary>
    ''' The NCBI expect value is a Double, while the EBI threshold of the same size, 10, is an
    ''' Integer.
    ''' </summary>
    Public Const default_expect As Double = 10
    ''' <summary>
    ''' The default word size is 11 for nucleotide searches and 3 for protein searches.
    ''' </summary>
    Public Const default_wordsize_dna As Integer = 11
    Public Const default_wordsize_p As Integer = 3
    Public Const default_matrix As String = "BLOSUM62"
    ''' <summary>
    ''' The NCBI filter default is the number 1, whereas the EBI filter defaults are the text values
    ''' dust and none.
    ''' </summary>
    Public Const default_filter As Integer = 1
    Public Const default_option As String = ""

    '--EBI
    Public Const default_DNAMatrix As String = "default"
    ''' <summary>
    ''' The EBI protein matrix name is lowercase, while the NCBI one is uppercase. A comparison
    ''' between the two must ignore case to treat them as the same matrix.
    ''' </summary>
    Public Const default_ProteinMatrix As String = "blosum62"
    Public Const default_DNAStrand As String = "both"
    Public Const default_ProteinStrand As String = "none"
    Public Const default_DNAFilter As String = "dust"
    Public Const default_ProteinFilter As String = "none"
    Public Const default_expthr As Integer = 10
    Public Const default_viewfilter As String = "no"
    Public Const default_sensitibity As String = "normal"
    Public Const default_stats As String = "sump"
    Public Const default_topcombo As Integer = 1
    Public Const default_scores As Integer = 100
    Public Const default_align As Integer = 50
    Public Const EBISupportEmail As String = "EBIWebService@bioseq-tools.example"

    ''' <summary>
    ''' The queue limits are 3 and 5, the reverse of the thread limits MaxThread 5 and EBInumThread
    ''' 3.
    ''' </summary>
    Public Const default_MaxQueue As Integer = 3
    Public Const default_EBIMaxQueue As Integer = 5

    '--characters that are not valid in DNA or protein data
    Public Const not_dna As String = "[^AGCTURYMKWSBDHVN\*-]"
    ''' <summary>
    ''' The allowed letters are the 20 standard amino acids plus B, Z and X. J, O and U fall
    ''' outside, so MUV matches at U even though U is allowed in not_dna. Every nucleotide letter
    ''' except U is also in this set, so a string like ACGTN passes both patterns.
    ''' </summary>
    Public Const not_protein As String = "[^ARNDCQEGHILKMFPSTWYVBZX_\*-]"
#End Region

#Region " Type "
    ''' <summary>
    ''' Both enum-typed fields are public and hold the enum's zero value until assigned.
    ''' </summary>
    Public Type As DbTypeEnum

    Public FastaType As FastaTypeEnum


#End Region
#Region " Database "

#End Region


#Region " Submit Window "

#End Region

#End Region

#Region "Parameters"
    'Local and server directories
    Private default_directory As String
    ''' <summary>
    ''' Of the three directory fields, only DB_directory is public.
    ''' </summary>
    Public DB_directory As String
    Private LocalDB As String

    '--results
    Private gNumPagesRow As Integer      'all pages for graphs
    Private NumPagesRow As Integer      'page number needed for rows
    Private NumPagesCol As Integer      'page number needed for cols
    Private alignTable As DataTable
    Private num_output As Integer       'the number of outputs to display in one page

    Private grplastTip As String        'last tip on the group of graphic

    '--jobs submitted
    Private jobCompleted As Boolean
    ''' <summary>
    ''' XmlDocument keeps the whole parsed result tree in memory.
    ''' </summary>
    Private XMLdoc As XmlDocument
    Private strFilename As String
    Private rootDirectory As String
    Private bsjdirDirectory As String

    ''' <summary>
    ''' These counters start at 0.
    ''' </summary>
    Private numFasta As Integer
    Private numRID As Integer
    Private numOutput As Integer

    Private Const MaxThread As Integer = 5    'max number of threads for NCBI
    Private Const EBInumThread As Integer = 3
    Private sec1 As Integer     'second when search starts
    Private d1 As DateTime      'DateTime value when search starts

    ''' <summary>
    ''' Windows Forms controls belong to the thread that created them. Work running on these threads
    ''' has to reach the form's controls through Invoke or BeginInvoke.
    ''' </summary>
    Private splitThread As Threading.Thread
    Private detThread As Threading.Thread
    Private Const DetectInterval As Integer = 600000
    Const surveyNumber As Integer = 2
    Const surveyURL As String = "http://www.bioseq-tools.example/en/BS2CustomerSurvey.html"
    ''' <summary>
    ''' The timer is Shared and created by its initializer when the class is first used, so all
    ''' instances share it. A Windows Forms timer raises Tick on the UI thread's message loop.
    ''' </summary>
    Private Shared myTimer As New System.Windows.Forms.Timer
    Private DetectNumStr As String
#End Region

#Region " Input node variables "
    ''' <summary>
    ''' Each list is named after one Hit_ or Hsp_ tag constant and is Nothing until assigned. The
    ''' lists are separate collections, so nothing in their types ties an index in one list to the
    ''' same index in another.
    ''' </summary>
    Private idList As XmlNodeList
    Private defList As XmlNodeList
    Private accList As XmlNodeList
    Private lenList As XmlNodeList

    Private HSPnumList As XmlNodeList
    Private scoreList As XmlNodeList
    Private evalueList As XmlNodeList
    Private identList As XmlNodeList
    Private alignList As XmlNodeList
    Private QfromList As XmlNodeList
    Private QtoList As XmlNodeList
    Private HfromList As XmlNodeList
    Private HtoList As XmlNodeList

    ''' <summary>
    ''' Qlen and Qdesc correspond by name to the query-len and query-def tags. MaxHSPnum corresponds
    ''' to the Hsp_num tag.
    ''' </summary>
    Private MaxHSPnum As Integer
    Private Qlen As Integer
    Private Qdesc As String

    '--bsj_keys
    '---- These keys are used to retrieve values from bsj file

#End Region


#Region " Private Parameters "

    Private _searchsite As String

    Private program As String
    Private programinJob As String
    Private db_org_type As Integer

    Private _dbtype As Integer
    Private _numLaunch As Integer
    ''' <summary>
    ''' Face and size are stored as separate pairs for the sequence text, the graph and the table.
    ''' The sizes are Integer, so a fractional point size cannot be kept.
    ''' </summary>
    Private _fastaFontface As String
    Private _fastaFontsize As Integer
    Private _graphFontface As String
    Private _graphFontsize As Integer
    Private _tableFontface As String
    Private _tableFontsize As Integer

    '---- EBI specific.

#End Region

End Class
