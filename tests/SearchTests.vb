Imports System.IO
Imports Microsoft.Win32

''' <summary>
''' Runs searches at NCBI, at EBI and on the local machine through the program's own forms, along
''' with cancellation, resumption and server failures. Proxies stand between the program and the
''' servers.
''' </summary>
Public Class SearchTests

    ''' <summary>Part of sequence n (1-based) of a stand-in FASTA file, as a query named name.</summary>
    Public Shared Function Query(ByVal fasta As String, ByVal n As Integer, ByVal start As Integer, ByVal length As Integer, ByVal name As String) As String
        ' BS_STUBS names the folder holding the FASTA files. Splitting on ">" leaves an empty
        ' element 0 before the first record, so seqs(n) is the n-th sequence counting from 1.
        Dim seqs() As String = File.ReadAllText(Path.Combine(Environment.GetEnvironmentVariable("BS_STUBS"), fasta)).Split(">"c)
        ' Element 0 after splitting on line feeds is the header line; the rest is joined into a
        ' single line of letters.
        Dim seq As String = String.Join("", seqs(n).Split(New Char() {Chr(10)}).Skip(1))
        ' For example, Query("dna.fasta", 1, 10, 240, "q1") gives ">q1" followed by letters 10
        ' through 249 of sequence 1. Substring throws if start + length runs past the sequence.
        Return ">" & name & vbLf & seq.Substring(start, length) & vbLf
    End Function

    Public Shared Function JobDir(ByVal name As String) As String
        ' This is the data folder of a job, holding the XML, OUTPUT and RID folders; the .bsp file
        ' lies at ../../bsj/ from it.
        Return Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "/BlastStation Jobs/bsjdir/" & name & "/"
    End Function

    ''' <summary>Types the queries, picks the machine, submits (saving the job as name) and waits.</summary>
    Public Shared Function Submit(ByVal d As Driver, ByVal queries As String, ByVal machine As Func(Of MainForm, RadioButton), ByVal name As String) As Driver
        ' Submitting an unsaved job asks to save it first. Yes opens SaveFileDialog1, which is
        ' answered with the name. Callers then answer the completion prompt themselves.
        d.On(Of MainForm)(Sub(f)
                              f.tbxSeq.Text = queries
                              machine(f).Checked = True
                              f.btnSubmit_NCBI.PerformClick()
                          End Sub)
        d.Answer("About to save job before search.", DialogResult.Yes)
        Return d.FileDialog(Function() Startup.BSForm.SaveFileDialog1, name)
    End Function

    <Fact>
    Public Sub NcbiSearchOfTwoDnaQueries()
        Dim status As String = Nothing
        Using d As New Driver
            d.Trial()
            ' The two queries are 300 letters of sequence 1 from offset 20, and 250 letters of
            ' sequence 3 from the start.
            Submit(d, Query("dna.fasta", 1, 20, 300, "q1") & Query("dna.fasta", 3, 0, 250, "q2"), Function(f) f.radNCBI, "ncbi")
            d.Answer("Search is completed.", DialogResult.No)
            d.On(Of MainForm)(Sub(f)
                                  ' Reads the status bar panes and whether Job > View is enabled
                                  ' after completion.
                                  status = f.sbSubmitted.Text & "|" & f.sbFinished.Text & "|" & f.sbMsg.Text & "|" & f.mnuJobView.Enabled
                                  f.Close()
                              End Sub)
            Startup.Main(New String() {})
            Assert.True(d.Done, String.Join(" | ", d.Messages))
        End Using
        ' The message carries four leading spaces, as the program sets it.
        Assert.Equal("Submitted 2|Finished 2|    Search completed|True", status)
        Dim xml0 As String = File.ReadAllText(JobDir("ncbi") & "XML/0.xml")
        Assert.Contains("<Hit_id>gi|9000001|gb|XD000001.1|</Hit_id>", xml0)
        ' An identity of 300 equals the full length of q1, so the first hit matches the whole
        ' query.
        Assert.Contains("<Hsp_identity>300</Hsp_identity>", xml0)
        Assert.Contains("<BlastOutput_query-def>q2</BlastOutput_query-def>", File.ReadAllText(JobDir("ncbi") & "XML/1.xml"))
        Assert.Contains("Identities = 300/300", File.ReadAllText(JobDir("ncbi") & "OUTPUT/0.html"))
        ' The job file under bsj must record the job as Completed.
        Assert.Contains("<string>Completed</string>", File.ReadAllText(JobDir("ncbi") & "../../bsj/ncbi.bsp"))
    End Sub

    ''' <summary>
    ''' One query searched at EBI; then the same with a matrix that the search at the service cannot
    ''' use, so that the service reports the job failed.
    ''' </summary>
    <Fact>
    Public Sub EbiSearchOfOneProteinQuery()
        Dim text As String = Nothing
        Dim xml As String = Nothing
        Using d As New Driver
            d.Trial()
            ' The query is 150 letters of protein sequence 3, starting at offset 10.
            Submit(d, Query("protein.fasta", 3, 10, 150, "p1"), Function(f) f.radEBIWU, "ebi")
            d.Answer("Search is completed.", DialogResult.Yes)
            d.On(Of MainForm)(Sub(f)
                                  ' The results are read here, before the resubmission, because
                                  ' the failed rerun leaves no XML result behind.
                                  text = File.ReadAllText(JobDir("ebi") & "OUTPUT/0.txt")
                                  xml = File.ReadAllText(JobDir("ebi") & "XML/0.xml")
                                  f.Matrix_EBI = "blosum30"
                                  ' Submitted again from the results shown, the table having the focus.
                                  f.DataGrid1.Focus()
                                  f.mnuJobSubmit.PerformClick()
                              End Sub)
            ' Resubmitting a finished job asks first, and Yes runs it again.
            d.Answer("Search is done before.", DialogResult.Yes)
            d.Answer("Failed to retrieve search results." & vbCrLf & "This job is aborted.", DialogResult.OK)
            d.On(Of MainForm)(Sub(f) f.Close())
            Startup.Main(New String() {})
            Assert.True(d.Done, String.Join(" | ", d.Messages))
        End Using
        Assert.Contains("Query= p1", text)
        Assert.Matches("<hit number=""1"" database=""uniprot"" id=""XP0003""", xml)
        Assert.Contains("<identity>100</identity>", xml)
        Assert.False(File.Exists(JobDir("ebi") & "XML/0.xml"))
    End Sub

    <Fact>
    Public Sub LocalSearchOfOneProteinQuery()
        Using d As New Driver
            d.Trial()
            Submit(d, Query("protein.fasta", 5, 0, 120, "p1"), Function(f) f.radLocal, "local")
            d.Answer("Search is completed.", DialogResult.No)
            d.On(Of MainForm)(Sub(f) f.Close())
            Startup.Main(New String() {})
            Assert.True(d.Done, String.Join(" | ", d.Messages))
        End Using
        Assert.Contains("Identities = 120/120", File.ReadAllText(JobDir("local") & "OUTPUT/0.html"))
        Assert.Contains("<Hit_id>sp|XP0005.1|</Hit_id>", File.ReadAllText(JobDir("local") & "XML/0.xml"))
        ' A local search must leave the RID folder empty.
        Assert.Empty(Directory.GetFiles(JobDir("local") & "RID"))
    End Sub

    <Fact>
    Public Sub CancelledSearchResumesWithTheRest()
        Dim queries As String = ""
        ' There are four queries, q1 to q4, each the first 200 letters of its sequence.
        For n As Integer = 1 To 4
            queries &= Query("dna.fasta", n, 0, 200, "q" & n)
        Next
        Dim afterCancel As Integer
        Dim first As DateTime
        Using d As New Driver
            d.Trial()
            Submit(d, queries, Function(f) f.radLocal, "resume")
            ' Cancel is pressed as soon as the first result is written, while later queries are
            ' still pending.
            d.When(Function() File.Exists(JobDir("resume") & "XML/0.xml"), Sub() Startup.BSForm.btnCancel_NCBI.PerformClick())
            ' Once Restart is enabled, the test waits 3 seconds so that any search still finishing
            ' after the cancel has written its file. It then counts the files, notes the time of
            ' 0.xml, and restarts.
            d.When(Function() Startup.BSForm.btnRestart_NCBI.Enabled,
                   Sub()
                       Threading.Thread.Sleep(3000)
                       afterCancel = Directory.GetFiles(JobDir("resume") & "XML").Length
                       first = File.GetLastWriteTime(JobDir("resume") & "XML/0.xml")
                       Startup.BSForm.btnRestart_NCBI.PerformClick()
                   End Sub)
            d.Answer("Search is completed.", DialogResult.No)
            d.On(Of MainForm)(Sub(f) f.Close())
            Startup.Main(New String() {})
            Assert.True(d.Done, String.Join(" | ", d.Messages))
        End Using
        ' At least the first result exists, but not all four.
        Assert.InRange(afterCancel, 1, 3)
        Assert.Equal(4, Directory.GetFiles(JobDir("resume") & "XML").Length)
        ' An unchanged 0.xml shows that the resumed search ran only the queries still missing.
        Assert.Equal(first, File.GetLastWriteTime(JobDir("resume") & "XML/0.xml"))
    End Sub

    ''' <summary>
    ''' Cancels a search while its requests wait on a server that does not answer (every connection
    ''' to the proxy held), then resumes it in the same run: it must end with every query's result and
    ''' no error message.
    ''' </summary>
    Private Shared Sub CancelWithRequestsOpenAndResume(ByVal fasta As String, ByVal count As Integer, ByVal machine As Func(Of MainForm, RadioButton), ByVal name As String)
        Dim queries As String = ""
        For n As Integer = 1 To count
            queries &= Query(fasta, n, 0, 120, "q" & n)
        Next
        ' Relay forwards to the proxy already set in the current user's Internet Settings, and
        ' then takes its place there.
        Dim settings As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Internet Settings")
        Dim proxy As New Relay(CStr(settings.GetValue("ProxyServer")))
        settings.SetValue("ProxyServer", proxy.Address)
        Dim status As String = Nothing
        Using d As New Driver
            ' Well within the 100 s after which the web service's own time-out would free a connection.
            d.LimitSeconds = 60
            d.Trial()
            ' Hold is on before submitting, so the first requests of the search are held.
            d.On(Of MainForm)(Sub(f) proxy.Hold = True)
            Submit(d, queries, machine, name)
            ' Once two connections are held, Hold is cleared and Cancel pressed. The held
            ' connections are never answered, yet the resumed search must still reach every
            ' result.
            d.When(Function() proxy.Held = 2, Sub()
                                                  proxy.Hold = False
                                                  Startup.BSForm.btnCancel_NCBI.PerformClick()
                                              End Sub)
            d.When(Function() Startup.BSForm.btnRestart_NCBI.Enabled, Sub() Startup.BSForm.btnRestart_NCBI.PerformClick())
            d.Answer("Search is completed.", DialogResult.No)
            d.On(Of MainForm)(Sub(f)
                                  status = f.sbFinished.Text & "|" & f.sbMsg.Text
                                  f.Close()
                              End Sub)
            Startup.Main(New String() {})
            Assert.True(d.Done, String.Join(" | ", d.Messages))
            ' No message in the run may carry the abort text.
            Assert.Empty(d.Messages.Where(Function(m) m.Contains("This job is aborted.")))
        End Using
        Assert.Equal("Finished " & count & "|    Search completed", status)
        Assert.Equal(count, Directory.GetFiles(JobDir(name) & "XML").Length)
    End Sub

    <Fact>
    Public Sub NcbiSearchCancelledWithRequestsOpenResumesToTheEnd()
        CancelWithRequestsOpenAndResume("dna.fasta", 4, Function(f) f.radNCBI, "held")
    End Sub

    <Fact>
    Public Sub EbiSearchCancelledWithRequestsOpenResumesToTheEnd()
        CancelWithRequestsOpenAndResume("protein.fasta", 3, Function(f) f.radEBIWU, "heldebi")
    End Sub

    ''' <summary>
    ''' A search is aborted, and can be resumed, when the server is stopped; then, with NCBI answering
    ''' each new search of the job as the next of these: the search is lost (UNKNOWN), its XML result
    ''' is empty, its XML result is an error page.
    ''' </summary>
    <Fact>
    Public Sub NcbiSearchWithoutAUsableResultIsAborted()
        ' The first submission goes to port 1 on the loopback, which is expected to end in "Could
        ' not connect".
        Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Internet Settings").SetValue("ProxyServer", "127.0.0.1:1")
        ' These are one reply each for the second, third and fourth searches, picked by xml(puts -
        ' 1).
        Dim xml() As String = {Scripted.Info("Status=UNKNOWN"), "", "<html><body><p>Service unavailable</body></html>"}
        Dim puts As Integer = 0
        ' The request string is the request line plus the body. Each request containing "CMD=Put"
        ' is counted and given the request ID R1, R2 or R3.
        Dim ncbi As New Scripted(Function(request)
                                     If request.Contains("CMD=Put") Then
                                         puts += 1
                                         Return Scripted.Info("RID = R" & puts)
                                     ElseIf request.Contains("FORMAT_TYPE=XML") Then
                                         Return xml(puts - 1)
                                     End If
                                     ' Status polls return UNKNOWN while the first search is
                                     ' current and READY after it, so later searches go on to
                                     ' fetch their XML.
                                     Return Scripted.Info(If(puts = 1, "Status=UNKNOWN", "Status=READY"))
                                 End Function)
        Dim resumable As Boolean
        Using d As New Driver
            d.Trial()
            Submit(d, Query("dna.fasta", 1, 0, 200, "q1"), Function(f) f.radNCBI, "offline")
            d.Answer("Could not connect to NCBI." & vbCrLf & "This job is aborted.", DialogResult.OK)
            d.On(Of MainForm)(Sub(f)
                                  ' After the abort, Restart must be enabled and Cancel disabled.
                                  resumable = f.btnRestart_NCBI.Enabled And Not f.btnCancel_NCBI.Enabled
                                  ' From here on, requests go straight to Scripted through the
                                  ' default proxy.
                                  Net.WebRequest.DefaultWebProxy = New Net.WebProxy("http://" & ncbi.Address)
                                  f.btnSubmit_NCBI.PerformClick()
                              End Sub)
            ' Each of the three searches fails in turn, and the form is closed after the third.
            For Each last As Boolean In New Boolean() {False, False, True}
                d.Answer("Failed to retrieve search results." & vbCrLf & "This job is aborted.", DialogResult.OK)
                d.On(Of MainForm)(Sub(f) If last Then f.Close() Else f.btnSubmit_NCBI.PerformClick())
            Next
            Startup.Main(New String() {})
            Assert.True(d.Done, String.Join(" | ", d.Messages))
        End Using
        Assert.True(resumable)
        ' The count is 3 because only the three resubmissions reach Scripted; the first could not
        ' connect.
        Assert.Equal(3, puts)
        ' No unusable result may remain as an XML file.
        Assert.Empty(Directory.GetFiles(JobDir("offline") & "XML"))
    End Sub

    ''' <summary>The detector's probe through the stand-in, then one whose search fails at NCBI.</summary>
    <Fact>
    Public Sub DetectorProbesNcbiOnTheTimer()
        Dim report As String = Nothing
        ' A request containing "CMD=put" gets request ID R1, and every other request gets
        ' Status=FAILED.
        Dim failing As New Scripted(Function(request) Scripted.Info(If(request.Contains("CMD=put"), "RID = R1", "Status=FAILED")))
        ' DetectTimerEvent is not public. It is invoked with no sender, as a timer tick would call
        ' it.
        Dim probe As Action = Sub() Startup.BSForm.GetType().GetMethod("DetectTimerEvent", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
                                  .Invoke(Startup.BSForm, New Object() {Nothing, EventArgs.Empty})
        Using d As New Driver
            d.Trial()
            d.On(Of MainForm)(Sub(f) probe())
            ' The first status text that appears is the report of the first probe. The proxy is
            ' then switched to the failing server and the probe run again.
            d.When(Function() Startup.BSForm.sbMsg.Text <> "", Sub()
                                                                   report = Startup.BSForm.sbMsg.Text
                                                                   Net.WebRequest.DefaultWebProxy = New Net.WebProxy("http://" & failing.Address)
                                                                   probe()
                                                               End Sub)
            d.When(Function() Startup.BSForm.sbMsg.Text = "    NCBI is not answering", Sub() Startup.BSForm.Close())
            Startup.Main(New String() {})
            Assert.True(d.Done, String.Join(" | ", d.Messages))
        End Using
        ' The report reads, for example, "NCBI answered in 3 s".
        Assert.Matches("NCBI answered in \d+ s", report)
    End Sub

    ''' <summary>
    ''' A relay set as the program's proxy in front of the stand-in server. A connection that carries
    ''' a request while Hold is set is held: nothing more of it is passed on and it is never answered,
    ''' as by a server that does not answer. Held counts the connections held.
    ''' </summary>
    Private Class Relay
        ''' <summary>
        ''' Port 0 lets the system pick a free port, which Address reads back.
        ''' </summary>
        Private ReadOnly listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        Public Hold As Boolean
        ''' <summary>
        ''' Held is incremented with Interlocked because several Pass threads can count at the same
        ''' time.
        ''' </summary>
        Public Held As Integer

        ''' <summary>
        ''' The server is given as "host:port". Each accepted client gets its own upstream
        ''' connection and two Pass threads, one for each direction.
        ''' </summary>
        Public Sub New(ByVal server As String)
            listener.Start()
            Start(Sub()
                      Do
                          Dim client As Net.Sockets.TcpClient = listener.AcceptTcpClient()
                          Dim upstream As New Net.Sockets.TcpClient(server.Split(":"c)(0), CInt(server.Split(":"c)(1)))
                          Start(Sub() Pass(client, upstream, True))
                          Start(Sub() Pass(upstream, client, False))
                      Loop
                  End Sub)
        End Sub

        Public ReadOnly Property Address As String
            Get
                Return "127.0.0.1:" & CType(listener.LocalEndpoint, Net.IPEndPoint).Port
            End Get
        End Property

        Private Shared Sub Start(ByVal work As Action)
            ' Background threads let the test process end while these threads are still blocked on
            ' reads.
            Dim t As New Threading.Thread(Sub() work())
            t.IsBackground = True
            t.Start()
        End Sub

        Private Sub Pass(ByVal source As Net.Sockets.TcpClient, ByVal target As Net.Sockets.TcpClient, ByVal request As Boolean)
            Dim buffer(65535) As Byte
            Dim kept As Boolean
            Try
                Do
                    Dim n As Integer = source.GetStream().Read(buffer, 0, buffer.Length)
                    If n <= 0 Then Exit Do
                    ' Only the client-to-server direction is counted. Once a connection is kept,
                    ' it is never forwarded again, even after Hold is cleared, so nothing reaches
                    ' the server and the client waits.
                    If request And Hold And Not kept Then
                        kept = True
                        Threading.Interlocked.Increment(Held)
                    End If
                    ' Data still read from a kept connection is dropped, which keeps the
                    ' connection open without passing anything on.
                    If Not kept Then target.GetStream().Write(buffer, 0, n)
                Loop
            Catch ex As IO.IOException
            Catch ex As ObjectDisposedException
                ' The other direction has closed both connections.
            End Try
            ' Closing both clients ends the paired Pass thread, whose read then throws one of the
            ' exceptions caught above.
            source.Close()
            target.Close()
        End Sub
    End Class

End Class
