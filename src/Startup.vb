Imports System.IO
Imports System.Net
Imports System.Security.Cryptography
Imports System.Reflection
Imports System.Xml
Imports System.Text.RegularExpressions
Imports Microsoft.Win32

Module Startup

#Region " Members "
    ''' <summary>
    ''' Main window, created only when Main decides to start the program.
    ''' </summary>
    Public BSForm As MainForm

    ''' <summary>
    ''' Dialogs are created once at module start and reused; Main and updateIt read their text boxes
    ''' after ShowDialog returns.
    ''' </summary>
    Public RForm As ReminderForm = New ReminderForm
    Public EForm As ExpiredForm = New ExpiredForm
    Public RegForm As RegisterForm = New RegisterForm
    Public RenewForm As RenewalForm = New RenewalForm
    Public RenewRForm As RenewalReminderForm = New RenewalReminderForm
    Public UpdateForm As UpdateForm = New UpdateForm
    Public fm As DownloadForm = New DownloadForm
    Public DBdownfm As DBDownloadForm = New DBDownloadForm

    Private Const Installer As String = "msiexec /i "
    Private Const downloadurl As String = "http://vendor.example/download/bs2/"
    Private Const downloadfile As String = "BlastStation"
    Private Const downloadext As String = ".msi"
    Private Const aliveurl As String = "http://www.vendor.example/alive.html"
    ''' <summary>
    ''' Request timeout in milliseconds for the settings download in setupVars.
    ''' </summary>
    Private Const timeout As Integer = 3000

    ''' <summary>
    ''' Trial length in days, used both for the generated trial code's expiry and in the reminder
    ''' texts.
    ''' </summary>
    Private Const dayout As Integer = 14
    Private Const trialEmail As String = "info@vendor.example"
    Private Const setupVarsurl As String = "http://www.vendor.example/bs2ini.xml"
    ''' <summary>
    ''' XPath queries run against the downloaded settings document; when several nodes match,
    ''' setupVars keeps the last one's text.
    ''' </summary>
    Private Const xml_block As String = "/BlastStation/block"
    Private Const xml_version As String = "/BlastStation/Win/bs2/en/Version"
    Private Const xml_size As String = "/BlastStation/Win/bs2/en/Size"
    Private Const xml_detect As String = "/BlastStation/Win/bs2/DetectNum"


    ''' <summary>
    ''' Set by installIt once an installer has been launched, so that Main skips the main window.
    ''' </summary>
    Private updateFlag As Boolean = False
    ''' <summary>
    ''' Set by setupVars when the license code's segment appears in the downloaded block list; Main
    ''' then shows the past-due message and stops.
    ''' </summary>
    Private blocked As Boolean = False

    Private reminderlabel1 As String = "You can try BlastStation2 free for " & dayout & " days." & vbCrLf
    Private reminderlabel2 As String = "If you want to use it after the trial period, please purchase annual license."
    Private expiredlabel As String = dayout & "-day trial period is expired.  License should be purchased."
    Private expiredUserlabel As String = "Your annual license is expired.  Please purchase license."
    Private notavailable As String = "Internet connection is not available" & vbCrLf & vbCrLf & "Start anyway?"
    Private expiredTitle As String = "Annual License Expired"
    Private pastdue As String = "We have not yet received your payment." & vbCrLf & "BlastStation2 will not start until payment is received."

    ''' <summary>
    ''' Installer size read from the settings document and passed on to the download dialog.
    ''' </summary>
    Private LatestVersionSize As Long
#End Region

#Region " Main "
    '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////
    <STAThread()> _
    Sub Main(ByVal CmdArgs() As String)
        Dim darg As Integer
        Dim nosplash As Boolean
        Dim elapsedTime As TimeSpan
        Dim msgstr As String
        Dim splashpid As Long = 0
        Dim rslt As DialogResult
        Dim registeredUserFlag As Boolean = False
        Dim email, code As String
        Dim regkey As RegistryKey

        ' Every license branch below assigns nosplash, and a final value of True keeps the main
        ' window from opening.
        nosplash = False
        ' The first log call truncates the trace file, so the file holds only the current run.
        TraceLog("Started", True)

        '-------------------- GET Command Line Args---------------------------
        If CmdArgs.Length > 0 Then
            For darg = 0 To UBound(CmdArgs)
                ' /noshow is tested first; any other argument containing /p is read as /p followed
                ' by the splash process id, e.g. /p1234 gives 1234.
                If Regex.IsMatch(CmdArgs(darg), "/noshow", RegexOptions.IgnoreCase) Then
                    nosplash = True
                ElseIf Regex.IsMatch(CmdArgs(darg), "/p", RegexOptions.IgnoreCase) Then
                    splashpid = Convert.ToInt64(CmdArgs(darg).Substring(2))
                End If
            Next darg
        End If
        TraceLog("CMD loop DONE", False)

        '------------------------kill splashform -----------------------------
        If splashpid > 0 Then
            ' Asks the splash process to close its main window; GetProcessById throws
            ' ArgumentException when that process has already exited.
            Try
                Dim proc As Process = Process.GetProcessById(splashpid)
                proc.CloseMainWindow()
            Catch ex As ArgumentException
                ' The splash has already gone.
            End Try
        Else
            nosplash = True
        End If
        msgstr = "Kill splash DONE  splashpid=" & splashpid
        TraceLog(msgstr, False)

        ' A code whose first character is '1' is a trial; for either kind, remain() gives the time
        ' left until the decoded expiry date.
        If Not trialUser() Then
            elapsedTime = remain()
            msgstr = "Registered User  remaining days=" & elapsedTime.TotalDays
            TraceLog(msgstr, False)
            ' Expired registered users can enter a renewal code, and only a code that passes
            ' validate is saved and lets the program start.
            If elapsedTime.TotalDays <= 0 Then  'Expired
                nosplash = True
                EForm.lblExp.Text = expiredUserlabel
                EForm.Text = expiredTitle
                rslt = EForm.ShowDialog()
                If rslt = DialogResult.Yes Then  'User pressed OK
                    If RenewForm.ShowDialog = DialogResult.OK Then
                        ' CreateSubKey opens the key for writing, creating it if needed; the
                        ' renewal code is validated against the email already stored there.
                        regkey = Registry.CurrentUser.CreateSubKey("Software\BraviRa\BlastStation2\License")
                        email = regkey.GetValue("Email", "")
                        If validate(LTrim(RTrim(RenewForm.txtLicense.Text)), email) = True Then
                            regkey.SetValue("Code", LTrim(RTrim(RenewForm.txtLicense.Text)))
                            regkey.Close()
                            nosplash = False
                        End If
                    End If
                End If
            ElseIf elapsedTime.TotalDays <= 30 Then
                ' Within 30 days of expiry the renewal reminder is shown, but the program starts
                ' whether or not a new code is entered.
                nosplash = False
                rslt = RenewRForm.ShowDialog()
                If rslt = DialogResult.Yes Then  'User pressed OK
                    If RenewForm.ShowDialog = DialogResult.OK Then
                        regkey = Registry.CurrentUser.CreateSubKey("Software\BraviRa\BlastStation2\License")
                        email = regkey.GetValue("Email", "")
                        If validate(LTrim(RTrim(RenewForm.txtLicense.Text)), email) = True Then
                            regkey.SetValue("Code", LTrim(RTrim(RenewForm.txtLicense.Text)))
                            regkey.Close()
                            nosplash = False
                        End If
                    End If
                End If
            Else
                nosplash = False
            End If
        Else
            elapsedTime = remain()
            msgstr = "Trial User  remaining days=" & elapsedTime.TotalDays
            TraceLog(msgstr, False)
            ' An expired trial starts only after a valid code and email are registered; the code,
            ' email and name all replace the trial values.
            If elapsedTime.TotalDays <= 0 Then  'Expired
                nosplash = True
                EForm.lblExp.Text = expiredlabel
                rslt = EForm.ShowDialog()
                If rslt = DialogResult.Yes Then  'User pressed OK
                    If RegForm.ShowDialog = DialogResult.OK Then
                        If validate(LTrim(RTrim(RegForm.txtLicense.Text)), LTrim(RTrim(RegForm.txtEmail.Text))) = True Then
                            regkey = Registry.CurrentUser.CreateSubKey("Software\BraviRa\BlastStation2\License")
                            regkey.SetValue("Code", LTrim(RTrim(RegForm.txtLicense.Text)))
                            regkey.SetValue("Email", LTrim(RTrim(RegForm.txtEmail.Text)))
                            regkey.SetValue("User", LTrim(RTrim(RegForm.txtName.Text)))
                            regkey.Close()
                            nosplash = False
                        End If
                    End If
                End If
            Else
                RForm.lblReminder.Text = reminderlabel1 & reminderlabel2
                rslt = RForm.ShowDialog()
                ' OK continues the trial, Yes opens registration, and any other result, such as
                ' closing the dialog, ends the program.
                If rslt = DialogResult.OK Then  'User pressed OK
                    nosplash = False
                ElseIf rslt = DialogResult.Yes Then  'User pressed Register
                    nosplash = True
                    If RegForm.ShowDialog = DialogResult.OK Then
                        If validate(LTrim(RTrim(RegForm.txtLicense.Text)), LTrim(RTrim(RegForm.txtEmail.Text))) = True Then
                            regkey = Registry.CurrentUser.CreateSubKey("Software\BraviRa\BlastStation2\License")
                            regkey.SetValue("Code", LTrim(RTrim(RegForm.txtLicense.Text)))
                            regkey.SetValue("Email", LTrim(RTrim(RegForm.txtEmail.Text)))
                            regkey.SetValue("User", LTrim(RTrim(RegForm.txtName.Text)))
                            regkey.Close()
                        End If
                        ' The program starts whenever the registration dialog returns OK, even
                        ' when validate rejects the code, and the trial code then stays in place.
                        nosplash = False
                    End If
                Else    'user pressed cancel
                    nosplash = True
                End If
            End If
        End If

        If Not nosplash Then
            Dim bsrslt As MsgBoxResult = MsgBoxResult.Yes
            msgstr = "Not noshow is true"
            TraceLog(msgstr, False)
            ' GetProcessesByName includes this process, so an upper bound above 0 means another
            ' copy is running; this copy then only logs and returns.
            If UBound(Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)) > 0 Then
                ' try to start second instance
                msgstr = "Trying to start two instances"
                TraceLog(msgstr, False)
            Else
                ' The proxy is set before setupVars because its web request uses the default proxy
                ' chosen here.
                setupProxy()
                msgstr = "SetupProxy DONE"
                TraceLog(msgstr, False)
                ' False means the settings request raised a WebException such as a timeout; the
                ' user may still start, which skips the block and update checks.
                If Not setupVars() Then
                    bsrslt = MsgBox(notavailable, MsgBoxStyle.Critical Or MsgBoxStyle.YesNo, "BlastStation2")
                    msgstr = "Connection Failed"
                    TraceLog(msgstr, False)
                    If bsrslt = MsgBoxResult.Yes Then
                        msgstr = "Display MainWindow"
                        TraceLog(msgstr, False)
                        BSForm = New MainForm
                        BSForm.ShowDialog()
                    End If
                Else
                    If blocked Then
                        MsgBox(pastdue, MsgBoxStyle.Critical, "BlastStation2")
                    Else
                        ' Once an update installer has been launched, this run ends without
                        ' opening the main window.
                        If Not updateFlag Then
                            msgstr = "Display MainWindow"
                            TraceLog(msgstr, False)
                            BSForm = New MainForm
                            BSForm.ShowDialog()
                        End If
                    End If

                End If
            End If
        End If

    End Sub
#End Region

    ''' <summary>
    ''' On first run, when the License key is absent, creates a trial license, then reports whether
    ''' the stored code is a trial code.
    ''' </summary>
    Private Function trialUser() As Boolean

        Dim code As String
        Dim tu As Boolean = False
        Dim tecode As String
        Dim tedate As DateTime
        Dim ld As LicenseKeyDecode = New LicenseKeyDecode
        Dim rkey As RegistryKey

        rkey = Registry.CurrentUser.OpenSubKey("Software\BraviRa\BlastStation2\License", False)
        If rkey Is Nothing Then
            ' The trial code is a key generated for the trial email with an expiry dayout days
            ' from now; its first character is then forced to '1', the marker tested below.
            tedate = DateTime.Now.AddDays(dayout)
            Dim lg As LicenseKeyGen = New LicenseKeyGen
            tecode = lg.GetKey(False, trialEmail, Convert.ToString(tedate.Day), tedate.Year, tedate.Month, tedate.Day)
            tecode = "1" & tecode.Substring(1)

            rkey = Registry.CurrentUser.CreateSubKey("Software\BraviRa\BlastStation2\License")
            rkey.SetValue("Code", tecode)
            rkey.SetValue("Email", trialEmail)
            rkey.SetValue("User", "")
            rkey.Close() ' Close the key.
        End If

        rkey = Registry.CurrentUser.OpenSubKey("Software\BraviRa\BlastStation2\License", False)
        code = rkey.GetValue("Code", "")

        ' Only the first character decides; a registered code written by Main replaces the trial
        ' code.
        If code(0) = "1"c Then
            tu = True
        Else
            tu = False
        End If

        Return tu

    End Function

    '  returns time remaining
    Private Function remain() As TimeSpan
        Dim date1 As DateTime
        Dim email, code As String
        Dim ld As LicenseKeyDecode = New LicenseKeyDecode
        Dim fer_date, tdate As String
        Dim fercode() As String
        Dim code_num(2) As Integer
        Dim elapsedTime As TimeSpan
        Dim rkey As RegistryKey

        ' The code is decoded with the stored email into a year/month/day string split on '/';
        ' expiry is 23:59:59 on that day, so at noon on the expiry day TotalDays is about 0.5 and
        ' Main still treats the license as running.
        rkey = Registry.CurrentUser.OpenSubKey("Software\BraviRa\BlastStation2\License", False)
        code = rkey.GetValue("Code", "")
        email = rkey.GetValue("Email", "")

        tdate = ld.Decode(False, code, email)
        fercode = Split(tdate, "/")
        For xyz As Integer = 0 To 2
            code_num(xyz) = Convert.ToInt16(fercode(xyz))
        Next xyz
        date1 = New DateTime(code_num(0), code_num(1), code_num(2), 23, 59, 59)
        Dim date2 As DateTime = DateTime.Now
        elapsedTime = date1.Subtract(date2)

        Return elapsedTime
    End Function

    ''' <summary>
    ''' Reports whether a License key exists and whether its stored code and email pass validate;
    ''' expiry is not checked here.
    ''' </summary>
    Private Function registered() As Boolean
        Dim regkey As RegistryKey
        Dim retflag As Boolean = False
        Dim rcode, remail As String
        regkey = Registry.CurrentUser.OpenSubKey("Software\BraviRa\BlastStation2\License", False)
        If Not (regkey Is Nothing) Then
            rcode = regkey.GetValue("Code", "")
            remail = regkey.GetValue("Email", "")

            If validate(rcode, remail) = True Then
                retflag = True
            End If
        End If
        Return retflag
    End Function


    '*****************   Validates User Input License
    Private Function validate(ByVal code As String, ByVal email As String) As Boolean
        Dim nwdate As String
        Dim lk As LicenseKeyDecode = New LicenseKeyDecode
        Dim retval As Boolean = False

        ' An empty code or email fails at once; otherwise any decode result other than the fixed
        ' invalid value below counts as valid, so a well-formed code that has already expired
        ' still passes, and expiry is left to remain().
        If code = "" Then Return False
        If email = "" Then Return False

        nwdate = lk.Decode(False, code, email)
        If Not (nwdate = "1970/01/01") Then retval = True

        Return retval
    End Function

    Private Sub setupProxy()
        Dim msg As String
        Dim ProxyPrivate As String
        msg = "Entering SetupProxy"
        TraceLog(msg, False)

        ProxyPrivate = GetProxyServer()
        If ProxyPrivate <> "0.0.0.0:0" Then
            Dim MyProxy As New WebProxy("http://" & ProxyPrivate)
            GlobalProxySelection.Select = MyProxy
        End If
        msg = "In SetupProxy  Proxy Server=" & ProxyPrivate
        TraceLog(msg, False)

    End Sub

    Private Function GetProxyServer() As String
        Dim keyIE As RegistryKey
        ' Open Key for IE
        keyIE = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Internet Settings", False)
        Dim intProxy As Integer
        GetProxyServer = "0.0.0.0:0"

        If keyIE Is Nothing Then Return GetProxyServer

        ' A missing ProxyEnable value converts to 0, which counts as disabled.
        intProxy = keyIE.GetValue("ProxyEnable")
        If intProxy = 1 Then
            GetProxyServer = keyIE.GetValue("ProxyServer", "0.0.0.0:0")
            ' Set for each protocol ("http=host:port;ftp=host:port"), the http entry is the one for
            ' the web requests; with none, they go direct.
            If GetProxyServer.IndexOf("=") >= 0 Then
                ' For example, http=proxy1:8080;ftp=proxy2:21 yields proxy1:8080.
                Dim httpProxy As Match = Regex.Match(GetProxyServer, "(?:^|;)\s*http=([^;]+)", RegexOptions.IgnoreCase)
                GetProxyServer = IIf(httpProxy.Success, httpProxy.Groups(1).Value.Trim(), "0.0.0.0:0")
            End If
        End If

    End Function

    ''' <summary>
    ''' Downloads the settings document and applies it: it records the installer size, block status
    ''' and DetectNum, and offers an update when a newer version is listed.
    ''' </summary>
    Private Function setupVars() As Boolean
        Dim sr As StreamReader
        Dim url As String = setupVarsurl
        Dim response As Object
        Dim responseStream As Stream
        Dim blocknd As XmlNodeList
        Dim verNodes, sizeNodes, detectNd As XmlNodeList
        Dim ndes As XmlNode
        Dim detect As String
        Dim blkd As String
        Dim res As Boolean = True
        Dim latestVersion, ShortAlive, msg, langver, sizeText As String
        Dim _assembly As Assembly = Assembly.GetExecutingAssembly
        Dim docElement As XmlElement
        Dim _version As Version
        Dim con As Match
        Dim reg As Regex
        Dim ad As AssemblyDescriptionAttribute
        Dim language As String
        Dim regkey As RegistryKey
        Dim cd As String

        msg = "Entering setupVars"
        TraceLog(msg, False)

        _assembly = Assembly.GetExecutingAssembly
        _version = _assembly.GetName().Version      'major.minor.build.revision
        langver = Convert.ToString(_version)
        reg = New Regex("(?<major>\d+)\.(?<minor>\d+)\.\d+\.\d+")
        con = reg.Match(langver)
        langver = con.Groups("major").Value & "." & con.Groups("minor").Value
        ad = CType(Attribute.GetCustomAttribute(Assembly.GetExecutingAssembly(), GetType(AssemblyDescriptionAttribute)), AssemblyDescriptionAttribute)
        language = Convert.ToString(ad.Description)
        language = language.Replace("[", "")
        language = language.Replace("]", "")

        regkey = Registry.CurrentUser.OpenSubKey("Software\BraviRa\BlastStation2\License", False)
        cd = regkey.GetValue("Code", "")
        ' Query value s is the code's first character followed by its characters at positions 5 to
        ' 8, so the code must be at least 9 characters long; with version 2.1 and language en, v
        ' becomes 2.1enWin.
        ShortAlive = cd(0) & cd.Substring(5, 4)
        url = url & "?v=" & langver & language & "Win&s=" & ShortAlive
        Try
            Dim request As System.Net.WebRequest = WebRequest.Create(url)
            request.Timeout = timeout
            Dim resp As WebResponse = request.GetResponse()
            responseStream = resp.GetResponseStream()


            sr = New StreamReader(responseStream)
            response = sr.ReadToEnd()
            sr.Close()

            Dim xml As XmlDocument = New XmlDocument()
            ' With no resolver, the parser fetches no external DTDs or entities named in the
            ' downloaded text.
            xml.XmlResolver = Nothing
            xml.LoadXml(response)
            docElement = xml.DocumentElement

            verNodes = xml.SelectNodes(xml_version)
            For Each ndes In verNodes
                latestVersion = ndes.InnerText
            Next ndes

            sizeNodes = xml.SelectNodes(xml_size)
            For Each ndes In sizeNodes
                sizeText = ndes.InnerText
            Next ndes
            LatestVersionSize = Convert.ToInt64(sizeText)

            blocknd = xml.SelectNodes(xml_block)
            For Each ndes In blocknd
                blkd = ndes.InnerText
            Next ndes
            ' The block text is searched as a whole, not split into entries, so the four-character
            ' segment matches wherever it occurs.
            If blkd.IndexOf(cd.Substring(5, 4)) >= 0 Then
                blocked = True
            Else
                blocked = False
            End If

            detectNd = xml.SelectNodes(xml_detect)
            For Each ndes In detectNd
                detect = ndes.InnerText
            Next ndes

            ' DetectNum is stored under the Property key and rewritten on each successful check.
            regkey = Registry.CurrentUser.CreateSubKey("Software\BraviRa\BlastStation2\Property")
            regkey.SetValue("DetectNum", detect)
            regkey.Close() ' Close the key.

            ' Versions compare numerically, so 2.10 counts as newer than 2.9; the update dialog
            ' runs before Main decides whether to open the main window.
            If New Version(langver) < New Version(latestVersion) Then 'New version is available
                updateIt(latestVersion, language, LatestVersionSize)
            End If

        Catch web As WebException
            ' Only WebException, which includes timeouts, is caught; in that case Main offers to
            ' start without the settings.
            res = False
        End Try

        msg = "Exiting setupVars ret=" & res
        TraceLog(msg, False)
        Return res
    End Function


    ''' <summary>
    ''' Asks the user first, then downloads the language's installer into the temp folder through
    ''' the download dialog; any dialog result other than Cancel launches it.
    ''' </summary>
    Private Sub updateIt(ByVal verstr As String, ByVal lang As String, ByVal size As Long)
        Dim rs As DialogResult

        rs = UpdateForm.ShowDialog()

        If rs = Windows.Forms.DialogResult.OK Then
            Dim filename As String = downloadfile & downloadext
            ' The download address is the base address, then the language folder, then the fixed
            ' installer name.
            Dim url As String = downloadurl & lang & "/" & filename
            Dim dfpath, dfile As String
            dfpath = IO.Path.GetTempPath
            dfile = dfpath & filename

            fm.url = url
            fm.filename = dfile
            fm.filesize = size

            Dim result As DialogResult = fm.ShowDialog()
            If (result <> DialogResult.Cancel) Then

                installIt(dfile)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Starts Windows Installer on the downloaded file, quoted so that a temp path with spaces
    ''' stays one argument; Shell does not wait, and updateFlag then keeps Main from opening the
    ''' main window.
    ''' </summary>
    Private Sub installIt(ByVal fn As String)
        Shell(Installer & """" & fn & """")
        updateFlag = True
    End Sub
    ''' <summary>
    ''' Writes a timestamp line and an indented message line to a trace file in the user's Documents
    ''' folder, appending unless newfile is True; opening and closing the file on each call puts
    ''' every entry on disk before the next step runs.
    ''' </summary>
    Private Sub TraceLog(ByVal logMessage As String, ByVal newfile As Boolean)
        Dim logPath As String = Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments) & "\BS2TraceLog.txt"
        Dim w As StreamWriter
        If newfile Then
            w = New StreamWriter(logPath, False)
        Else
            w = New StreamWriter(logPath, True)
        End If
        w.WriteLine("{0} {1}", DateTime.Now.ToLongTimeString, DateTime.Now.ToLongDateString)
        w.WriteLine("  :{0}", logMessage)
        w.Flush()
        w.Close()
    End Sub
End Module
