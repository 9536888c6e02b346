' Lists the BLAST database archives in an NCBI FTP directory and downloads the one the user picks.
' On load the form fetches the directory listing through WinINet, first directly and then with the
' machine's preconfigured proxy settings. Extract_fileInfo parses that listing with one of two
' regex layouts into ListView1 and the parallel dbsize array. btnDownload_Click hands the URL,
' target path and proxy flag to DTask and runs its download on a background thread, while Timer1
' compares the growing file's length with the listed size. DTask reports stages through
' UpdateStatus, which UpdateStatusBar marshals onto the UI thread to change the status text and
' buttons.
Imports System.Threading
Imports System.IO
Imports System.Data
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports Strings = Microsoft.VisualBasic.Strings
Imports VS = Microsoft.VisualBasic

Partial Public Class DBDownloadForm

    ''' <summary>
    ''' ANSI WinINet entry points; handles come back as Integer, and Load treats 0 as a failed open.
    ''' </summary>
    Private Declare Function InternetOpen Lib "wininet.dll" _
       Alias "InternetOpenA" (ByVal sAgent As String, _
       ByVal lAccessType As Integer, ByVal sProxyName As String, _
       ByVal sProxyBypass As String, ByVal lFlags As Integer) _
       As Integer

    Private Declare Function InternetOpenUrl Lib "wininet.dll" _
       Alias "InternetOpenUrlA" (ByVal hInternetSession As Integer, _
       ByVal sUrl As String, ByVal sHeaders As String, _
       ByVal lHeadersLength As Integer, ByVal lFlags As Integer, _
       ByVal lContext As Integer) As Integer

    ''' <summary>
    ''' The caller pre-fills sBuffer to the requested length so the native read has room to write
    ''' into it; lNumberOfBytesRead reports how much was written, and 0 marks the end of the data.
    ''' </summary>
    Private Declare Function InternetReadFile Lib "wininet.dll" ( _
       ByVal hFile As Integer, ByVal sBuffer As String, _
       ByVal lNumBytesToRead As Integer, _
       ByRef lNumberOfBytesRead As Integer) As Short

    Private Declare Function InternetCloseHandle Lib "wininet.dll" _
       (ByVal hInet As Integer) As Short


    Private Declare Function InternetQueryOption Lib "wininet.dll" _
            Alias "InternetQueryOptionA" (ByVal hInternet As Long, _
            ByVal lOption As Long, ByRef sBuffer As Long, _
            ByRef lBufferLength As Long) As Integer

    ''' <summary>
    ''' Chunk size for each InternetReadFile call in Load; the read buffer is built from this many
    ''' spaces.
    ''' </summary>
    Private Const BUFFER_LENGTH As Long = 2048

    Private Const INTERNET_OPEN_TYPE_PRECONFIG As Short = 0
    Private Const INTERNET_OPEN_TYPE_DIRECT As Short = 1
    Private Const INTERNET_OPEN_TYPE_PROXY As Short = 3
    Private Const INTERNET_INVALID_PORT_NUMBER As Short = 0
    Private Const INTERNET_FLAG_RELOAD As Integer = &H80000000
    Private Const INTERNET_FLAG_RAW_DATA As Integer = &H40000000
    Private Const INTERNET_FLAG_EXISTING_CONNECT As Integer = &H20000000
    Private Const INTERNET_FLAG_ASYNC As Integer = &H10000000
    Private Const INTERNET_FLAG_PASSIVE As Integer = &H8000000
    Private Const INTERNET_FLAG_NO_CACHE_WRITE As Integer = &H4000000
    Private Const INTERNET_FLAG_DONT_CACHE As Integer = &H4000000
    Private Const INTERNET_FLAG_MAKE_PERSISTENT As Integer = &H2000000
    Private Const INTERNET_FLAG_FROM_CACHE As Integer = &H1000000
    Private Const INTERNET_FLAG_OFFLINE As Integer = &H1000000
    Private Const INTERNET_FLAG_SECURE As Integer = &H800000
    Private Const INTERNET_FLAG_KEEP_CONNECTION As Integer = &H400000
    Private Const INTERNET_FLAG_NO_AUTO_REDIRECT As Integer = &H200000
    Private Const INTERNET_FLAG_READ_PREFETCH As Integer = &H100000
    Private Const INTERNET_FLAG_NO_COOKIES As Integer = &H80000
    Private Const INTERNET_FLAG_NO_AUTH As Integer = &H40000
    Private Const INTERNET_FLAG_CACHE_IF_NET_FAIL As Integer = &H10000
    Private Const INTERNET_FLAG_IGNORE_REDIRECT_TO_HTTP As Short = &H8000S
    Private Const INTERNET_FLAG_IGNORE_REDIRECT_TO_HTTPS As Short = &H4000
    Private Const INTERNET_FLAG_IGNORE_CERT_DATE_INVALID As Short = &H2000
    Private Const INTERNET_FLAG_IGNORE_CERT_CN_INVALID As Short = &H1000
    Private Const INTERNET_FLAG_RESYNCHRONIZE As Short = &H800
    Private Const INTERNET_FLAG_HYPERLINK As Short = &H400
    Private Const INTERNET_FLAG_NO_UI As Short = &H200
    Private Const INTERNET_FLAG_PRAGMA_NOCACHE As Short = &H100
    Private Const INTERNET_FLAG_CACHE_ASYNC As Short = &H80
    Private Const INTERNET_FLAG_FORMS_SUBMIT As Short = &H40
    Private Const INTERNET_FLAG_NEED_FILE As Short = &H10
    Private Const INTERNET_FLAG_MUST_CACHE_REQUEST As Short = &H10
    Private Const INTERNET_OPTION_HANDLE_TYPE As Short = 9
    Private Const INTERNET_HANDLE_TYPE_HTTP_REQUEST As Short = 13
    Private Const INTERNET_HANDLE_TYPE_CONNECT_HTTP As Short = 4

    ''' <summary>
    ''' Created once in New and reused for every download; btnDownload_Click overwrites its fields
    ''' on each click.
    ''' </summary>
    Private WithEvents DTask As DBDownloadTask

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        DTask = New DBDownloadTask
        ' DTask.download runs on dThread, so status events go through UpdateStatusBar, which
        ' marshals them to the UI thread before any control is touched.
        AddHandler DTask.UpdateStatus, AddressOf UpdateStatusBar
        ' btnDownload_Click has no Handles clause, so this line is its only hookup.
        AddHandler btnDownload.Click, AddressOf btnDownload_Click
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Polling stops first so Timer1_Tick does not keep reading the partial file while the
        ' worker is torn down.
        If Timer1.Enabled Then Timer1.Enabled = False
        If dThread.IsAlive Then
            dThread.Abort()
            StatusBarPanel2.Text = "Trying to cancel " & shortfilename & " download"
            ' Join blocks the UI thread until the aborted worker has really ended, so the
            ' cancelled text and the button reset come only after the thread is gone.
            dThread.Join()
            StatusBarPanel2.Text = shortfilename & " download is Cancelled"
        End If
        ProgressBar1.Value = 0
        btnDownload.Enabled = True
        btnCancel.Enabled = False
        btnClose.Enabled = True
    End Sub


    ''' <summary>
    ''' Base directory for both the listing fetched in Load and each archive URL built in
    ''' btnDownload_Click.
    ''' </summary>
    Private Const NCBIftpurl As String = "ftp://ftp.ncbi.nlm.nih.gov/blast/db/"
    Dim DBTable As DataTable
    Dim DBdataset As New DataSet("database")
    ''' <summary>
    ''' Name prefixes, each ending in the dot before the volume number; in both listing regexes a
    ''' prefix follows a quote or "/blast/db/", so "nr." does not also pick up "env_nr." rows.
    ''' </summary>
    Dim dbname() As String = {"env_nr.", "env_nt.", "est.", "gss.", "htgs.", "human_genomic.", "nr.", "nt.", _
    "other_genomic.", "pataa.", "patnt.", "pdbaa.", "pdbnt.", "refseq_genomic.", "refseq_protein.", "refseq_rna.", "sts.", _
    "swissprot.", "wgs."}
    ''' <summary>
    ''' Parallel to dbname by index, 19 entries each, and fills the Type column with Protein or DNA;
    ''' both arrays must keep the same length and order.
    ''' </summary>
    Dim ProteinDB() As Boolean = {True, False, False, False, False, False, _
    True, False, False, _
    True, False, True, False, False, True, False, False, True, False}

    ''' <summary>
    ''' Full target path of the current download; shortfilename is the archive name alone, used in
    ''' status text.
    ''' </summary>
    Dim filename As String
    Dim shortfilename As String
    ''' <summary>
    ''' Listed byte count of the selected archive, the denominator for the progress percentage.
    ''' </summary>
    Dim filesize As Long
    ''' <summary>
    ''' Holds sizes in bytes, one per listed archive, in the order the items were added; it grows
    ''' with the list.
    ''' </summary>
    Dim dbsize(200) As Long

    ''' <summary>
    ''' Created anew for each download; btnCancel_Click aborts and joins it.
    ''' </summary>
    Dim dThread As Thread

    ''' <summary>
    ''' Set True when the direct FTP open fails and the preconfigured-proxy session is used; it
    ''' selects the Squid parser and is passed on to DTask.
    ''' </summary>
    Public FtpProxyEnabled As Boolean
    Dim minitar As String = _
    (Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)) & "\" & "BlastStation2" & "\" & "minitar.exe"

    Private Sub DBDownloadForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The form refuses to open without minitar.exe under the Program Files folder.
        If Not File.Exists(minitar) Then
            MsgBox(minitar & " is not found." & vbCrLf & "Start Installer again to fix this problem.", MsgBoxStyle.Critical, "BlastStation2")
            Me.Close()
            Exit Sub
        End If
        Dim iHand As Long
        Dim rc As Boolean
        Dim lBytesRead As Integer
        Dim sBuffer As String
        Dim sPage As String
        FtpProxyEnabled = False

        ProgressBar1.Minimum = 0
        ProgressBar1.Maximum = 100
        ProgressBar1.Value = 0

        Dim hInternetSession As Long
        ' "" stands for no string: Mono cannot hand a null string to a Declare's ByVal String.
        hInternetSession = InternetOpen("BS2 Ftp", INTERNET_OPEN_TYPE_DIRECT, "", "", 0)
        ' The first attempt bypasses any proxy; RELOAD and NO_CACHE_WRITE make the listing come
        ' from the server rather than the WinINet cache.
        iHand = InternetOpenUrl(hInternetSession, NCBIftpurl, "", 0, INTERNET_FLAG_RELOAD Or INTERNET_FLAG_NO_CACHE_WRITE Or INTERNET_FLAG_KEEP_CONNECTION, 0)
        ' After a direct failure the session is closed and retried with preconfigured settings,
        ' and the flag records that the listing will come back in proxy format.
        If iHand = 0 Then
            InternetCloseHandle(hInternetSession)
            FtpProxyEnabled = True
            hInternetSession = InternetOpen("BS2 Ftp", INTERNET_OPEN_TYPE_PRECONFIG, "", "", 0)
            iHand = InternetOpenUrl(hInternetSession, NCBIftpurl, "", 0, INTERNET_FLAG_RELOAD Or INTERNET_FLAG_NO_CACHE_WRITE Or INTERNET_FLAG_KEEP_CONNECTION, 0)
        End If
        If iHand = 0 Then
            InternetCloseHandle(hInternetSession)
            MsgBox("FTP access failed.  Please try later.", MsgBoxStyle.Critical, "BlastStation2")
            Me.Close()
            Exit Sub
        End If

        Do  ' keep on reading from the FTP handle
            ' Each pass keeps only the bytes actually read; sPage starts as Nothing, which VB's &=
            ' treats as an empty string.
            sBuffer = Space(BUFFER_LENGTH)
            rc = InternetReadFile(iHand, sBuffer, BUFFER_LENGTH, _
               lBytesRead)
            sPage &= Strings.Left(sBuffer, lBytesRead)
        Loop While lBytesRead <> 0

        InternetCloseHandle(iHand)  ' close handles
        InternetCloseHandle(hInternetSession)
        ' Parsing runs only after both handles are closed, on the whole listing text.
        Extract_fileInfo(sPage) 'extract fileinfo from the return string
        ' Resize ColumnHeadre width to fit the size
        For Each col As ColumnHeader In ListView1.Columns
            ' -2 is the ListView value that sizes a column to its header text.
            col.Width = -2
        Next
    End Sub


    ''' <summary>
    ''' nc counts matches across all database names, so ListView1 item nc and dbsize(nc) always
    ''' describe the same archive, which btnDownload_Click relies on through item.Index. Items(nc)
    ''' addresses the item just added, so ListView1 must start empty.
    ''' </summary>
    Private Sub Extract_fileInfo(ByVal filelist As String)
        'Get blast Db tar.gz files and size
        ' extract file set and size and time

        Dim i As Integer
        Dim m As Match
        Dim nc As Integer = 0
        Dim r As Regex


        ' Behind a proxy, only Squid's HTML listing format is understood.
        If ProxyEnabled() Then
            If SquidProxy(filelist) Then
                For i = 0 To dbname.Length - 1
                    ' Each Squid row links to the same archive twice (icon, then name), then dots
                    ' or spaces, month, day, a year or clock time, and a size with a K, M or G
                    ' suffix; for "nr.00.tar.gz" the num group is "00.".
                    r = New Regex("<A\s+[^>]*HREF\s*=\s*""" & dbname(i) & "(?<num>[\.0-9]*)tar.gz""><.+></A>\s+<A\s+[^>]*HREF\s*=\s*""" & dbname(i) & "(?<num>[\.0-9]*)tar.gz"">" & dbname(i) & "(?<num>[\.0-9]*)tar.gz</A>[\. ]+(?<month>\w+)\s+(?<day>\d+)\s+(?<year>[0-9:]+)\s+(?<size>[MKG0-9]+)", RegexOptions.IgnoreCase)
                    m = r.Match(filelist)
                    Do While m.Success
                        ' dbsize starts with 201 slots (0 to 200); past that it grows by one slot
                        ' per extra match.
                        If nc > UBound(dbsize) Then ReDim Preserve dbsize(nc)
                        ' Suffixes become bytes in 1024 multiples: "512M" gives 512 × 1024 × 1024
                        ' = 536,870,912, while the Size column keeps "512M". These sizes are
                        ' rounded, so a download can exceed filesize, which Timer1_Tick guards
                        ' against.
                        If m.Groups("size").Value.IndexOf("G") > -1 Then
                            dbsize(nc) = Convert.ToInt64(Regex.Replace(m.Groups("size").Value, "G", "")) * 1024 * 1024 * 1024
                        ElseIf m.Groups("size").Value.IndexOf("M") > -1 Then
                            dbsize(nc) = Convert.ToInt64(Regex.Replace(m.Groups("size").Value, "M", "")) * 1024 * 1024
                        ElseIf m.Groups("size").Value.IndexOf("K") > -1 Then
                            dbsize(nc) = Convert.ToInt64(Regex.Replace(m.Groups("size").Value, "K", "")) * 1024
                        Else
                            dbsize(nc) = Convert.ToInt64(m.Groups("size").Value)
                        End If
                        ' make database table
                        ListView1.Items.Add((dbname(i) & m.Groups("num").Value & "tar.gz"), nc)
                        If ProteinDB(i) Then
                            ListView1.Items(nc).SubItems.Add("Protein")
                        Else
                            ListView1.Items(nc).SubItems.Add("DNA")
                        End If
                        ListView1.Items(nc).SubItems.Add(m.Groups("size").Value)
                        ListView1.Items(nc).SubItems.Add(m.Groups("month").Value & " " & m.Groups("day").Value & " " & m.Groups("year").Value)

                        nc += 1
                        m = m.NextMatch()
                    Loop
                Next
            Else
                ' Any other proxy leaves the list empty.
                MsgBox("This Proxy Server is not Supported.  Please download, extract and put DB files in " & Startup.BSForm.DB_directory & " by hand.", MsgBoxStyle.Critical, "BlastStation2")
            End If
        Else

            For i = 0 To dbname.Length - 1
                ' Direct listing rows carry a month/day/year date, an hour:minute time with AM or
                ' PM, a comma-grouped byte count, then the link under /blast/db/.
                r = New Regex("(?<month>\d+)/(?<day>\d+)/(?<year>\d+)\s(?<hour>\d+):(?<min>\d+)(?<ampm>\w+)\s+(?<size>[,0-9]+)\s+<A\s+[^>]*HREF\s*=\s*""/blast/db/" + dbname(i) + "(?<num>[\.0-9]*)tar.gz"">", RegexOptions.IgnoreCase)
                m = r.Match(filelist)
                Do While m.Success
                    If nc > UBound(dbsize) Then ReDim Preserve dbsize(nc)
                    ' Commas are stripped, so "1,234,567" gives an exact 1234567 bytes.
                    dbsize(nc) = Convert.ToInt64(Regex.Replace(m.Groups("size").Value, ",", ""))
                    ' make database table
                    ListView1.Items.Add((dbname(i) & m.Groups("num").Value & "tar.gz"), nc)
                    If ProteinDB(i) Then
                        ListView1.Items(nc).SubItems.Add("Protein")
                    Else
                        ListView1.Items(nc).SubItems.Add("DNA")
                    End If
                    ListView1.Items(nc).SubItems.Add(Convert2Sizestr(m.Groups("size").Value))
                    ListView1.Items(nc).SubItems.Add(m.Groups("month").Value & "/" & m.Groups("day").Value & "/" & m.Groups("year").Value & " " & m.Groups("hour").Value & ":" & m.Groups("min").Value & m.Groups("ampm").Value)

                    nc += 1
                    m = m.NextMatch()
                Loop
            Next

        End If


    End Sub

    Private Function ProxyEnabled() As Boolean
        Return FtpProxyEnabled
    End Function
    Private Function SquidProxy(ByVal filelist As String) As Boolean
        Dim result As Boolean = False
        ' A Squid-generated page is recognised by that phrase anywhere in it, ignoring case.
        If Regex.IsMatch(filelist, "generated by Squid", RegexOptions.IgnoreCase) Then
            result = True
        End If
        Return result
    End Function

    ''' <summary>
    ''' Each division yields a Double, and assigning it back to the Long rounds it: 1,234,567 bytes
    ''' is 1.18 after two divisions by 1024, giving "1MB"; 1,572,864 is exactly 1.5 and rounds to 2,
    ''' giving "2MB". Letters after #### are copied literally.
    ''' </summary>
    Private Function Convert2Sizestr(ByVal s As String) As String
        Dim size As Long = Convert.ToInt64(Regex.Replace(s, ",", ""))
        Dim strsize As String

        If size < 1024 Then
            strsize = size.ToString("####B")
        ElseIf size < 1024 * 1024 Then
            size = size / 1024
            strsize = size.ToString("####kB")
        ElseIf size < 1024 * 1024 * 1024 Then
            size = size / 1024 / 1024
            strsize = size.ToString("####MB")
        Else
            size = size / 1024 / 1024 / 1024
            strsize = size.ToString("####GB")
        End If
        Return strsize
    End Function

    ''' <summary>
    ''' Polls the size of the file being written: 268,435,456 of 536,870,912 bytes gives 50. The
    ''' &lt;= guard skips updates once the file outgrows filesize, keeping the value inside the
    ''' bar's 0 to 100 range.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim fi1 As New System.IO.FileInfo(filename)
        Dim length As Long = fi1.Length
        If length <= filesize Then
            ProgressBar1.Value = CInt(length / filesize * 100)
        End If

    End Sub

    ''' <summary>
    ''' Start, Extract and Finish run on the UI thread, called from UpdateStatus.
    ''' </summary>
    Public Sub Start()
        StatusBarPanel2.Text = "Downloading " & shortfilename & "..."
    End Sub

    Public Sub [Extract]()
        ' Finish does not stop Timer1, so on the success path polling ends here.
        Timer1.Enabled = False
        StatusBarPanel2.Text = "Extracting " & shortfilename
    End Sub

    Public Sub Finish()
        ' Restores the same idle button state as btnCancel_Click.
        btnDownload.Enabled = True
        btnCancel.Enabled = False
        btnClose.Enabled = True
        StatusBarPanel2.Text = shortfilename & " download Completed"
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Public Delegate Sub UpdateStatusDelegate(ByVal num As Int32)
    Public Sub UpdateStatusBar(ByVal num As Int32)
        ' Invoke is synchronous: the worker waits until UpdateStatus has run on the UI thread, so
        ' stages show in the order they were raised.
        Me.Invoke(New UpdateStatusDelegate(AddressOf UpdateStatus), New Object() {num})
    End Sub
    Private Sub UpdateStatus(ByVal num As Int32)
        ' 0 means the download started, 1 means extraction started, and any other value means it
        ' finished, 3 that the archive could not be fetched.
        If num = 0 Then
            Start()
        ElseIf num = 1 Then
            [Extract]()
        Else
            Finish()
            ' For 3, Finish runs first and its Completed text is then overwritten; the timer is
            ' stopped here because the Extract stage that normally stops it never came.
            If num = 3 Then
                Timer1.Enabled = False
                StatusBarPanel2.Text = shortfilename & " download Failed"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Downloads the selected archive into DB_directory on dThread (DTask.download), with Timer1
    ''' showing its progress; Finish or btnCancel_Click puts the buttons back.
    ''' </summary>
    Private Sub btnDownload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Only the first selected item is used; with nothing selected the click does nothing.
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        Dim item As ListViewItem = ListView1.SelectedItems(0)
        shortfilename = item.Text
        filename = Startup.BSForm.DB_directory & "\" & shortfilename
        filesize = dbsize(item.Index)
        ' All DTask fields are set before the thread starts, so the worker reads this download's
        ' values.
        DTask.url = NCBIftpurl & shortfilename
        DTask.fn = filename
        DTask.FtpProxyEnabled = FtpProxyEnabled
        ProgressBar1.Value = 0
        btnDownload.Enabled = False
        btnCancel.Enabled = True
        btnClose.Enabled = False
        dThread = New Thread(AddressOf DTask.download)
        ' A background thread does not keep the process alive if the application exits
        ' mid-download.
        dThread.IsBackground = True
        dThread.Start()
        ' Polling starts only after the worker has been launched.
        Timer1.Enabled = True
    End Sub

End Class
