' Sends FASTA sequences to the NCBI BLAST CGI by HTTP POST, keeps up to maxQueue searches
' outstanding, and saves each job's HTML and XML results to disk. SubmitJob takes job numbers from
' BSForm.GetNextData, reads each job's sequence file with GetData, posts it after the prepared
' form fields, and pulls an RID out of the reply's QBlastInfo block. Once the queue is full, or
' input runs out, GetResults polls the oldest RID through Probe, writes the reports, and then asks
' DeleteJob to drop the RID on the server. The jobdir, folder and extension fields must be set
' before SubmitJob runs, because every file path is built from them. Progress and failures reach
' the host only through the UpdateSB and RaiseErr events, and Aborting and Release keep a thread
' abort apart from a real network failure.
Imports System.IO
Imports System.Text
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Web
Imports System.Xml

Public Class SubmitTask
    Inherits System.Windows.Forms.Control
    ''' <summary>
    ''' All three request kinds post to this one address: submit from SubmitJob, get from Probe, and
    ''' delete from DeleteJob.
    ''' </summary>
    Const BlastCgi As String = "http://www.ncbi.nlm.nih.gov/blast/Blast.cgi"
    ''' <summary>
    ''' In milliseconds, and set only on the submission request; Probe and DeleteJob keep the
    ''' library default.
    ''' </summary>
    Const timeout As Integer = 5000
    ''' <summary>
    ''' Milliseconds to pause after raising an error, and between polls while a search is still
    ''' WAITING.
    ''' </summary>
    Const ThreadSleepTime = 1000
    Const ErrWaitTime = 1000
    ''' <summary>
    ''' ExtractInfo answers "RID=ERROR" when a reply has no info block, so GetRID returns this text
    ''' and SubmitJob treats the reply as a failed submission.
    ''' </summary>
    Const errString As String = "ERROR"

    ''' <summary>
    ''' Observed values of which: 0 after each submission reply with its job number, 1 with the
    ''' count of finished jobs, 2 when all work is done, and 3 after a failed submission.
    ''' </summary>
    Public Event UpdateSB(ByVal which As Integer, ByVal num As Integer)

    ''' <summary>
    ''' num is the job number, except from Probe, which has no job number and passes 0.
    ''' </summary>
    Public Event RaiseErr(ByVal which As Integer, ByVal num As Integer)
    ' which = 0 ==> no fasta data
    ' which = 1 ==> failed to connect to blast
    ' which = 2 ==> Failed to save html file
    ' which = 3 ==> Failed to save results

    Friend restart As Boolean

    ''' <summary>
    ''' Number of RIDs held before SubmitJob stops submitting and polls the oldest one; a value
    ''' below 1 acts like 1, since the check follows the first queued RID.
    ''' </summary>
    Friend maxQueue As Integer
    ''' <summary>
    ''' Read by GetDescLine; SubmitJob declares a local seq that hides this field.
    ''' </summary>
    Friend seq As String
    ''' <summary>
    ''' "QUERY=" is appended straight after this text, so it is expected to end with a field
    ''' separator such as "&amp;".
    ''' </summary>
    Friend sbPostData As StringBuilder
    Friend jobdir, bsjfile As String
    Friend ret As Integer
    ''' <summary>
    ''' Files are named jobdir\folder\&lt;job&gt;&lt;ext&gt;; for example, jobdir "C:\run",
    ''' jobdir_output "out", job 7 and outputext ".html" give "C:\run\out\7.html".
    ''' </summary>
    Friend ridext, outputext, xmlext, fastaext As String
    Friend jobdir_rid, jobdir_output, jobdir_xml As String
    Friend status As String

    ''' <summary>
    ''' Keeps a first-in, first-out queue of submitted jobs and stops at the first error, after
    ''' raising RaiseErr, without polling the RIDs still queued.
    ''' </summary>
    Public Sub SubmitJob()
        ' n counts finished jobs and starts at 0, so the first UpdateSB(1, n - 1) reports -1. The
        ' local ret hides the field of the same name.
        Dim i, j, n, ret As Integer
        Dim m As Boolean
        Dim j_rid As String
        Dim j_jid As String
        Dim postdata As String
        Dim rid, rtoe As String
        ' i is the number of queued RIDs; j is never changed, so UpdateSB(3, j) always passes 0.
        i = 0
        j = 0

        Dim htmldata As String

        ' Parallel queues kept as space-terminated strings; after jobs 4 and 9 return RIDs A1 and
        ' B2, j_jid = "4 9 " and j_rid = "A1 B2 ". The head is the text before the first space,
        ' and it is removed by taking the text after that space.
        j_rid = ""
        j_jid = ""
        ' Send out maxQueue queries at once. Save RID.
        RaiseEvent UpdateSB(1, n - 1)
        ' A negative job number means no more input.
        ret = BSForm.GetNextData()
        Do While ret >= 0
            postdata = sbPostData.ToString()
            Dim seq As String = GetData(ret)
            ' GetData gives Nothing after its wait times out or a read fails, and the whole run
            ' ends here.
            If seq = Nothing Then
                RaiseEvent RaiseErr(0, ret)
                Threading.Thread.Sleep(ThreadSleepTime)
                Return
            End If
            ' URL-encoding keeps newlines and '>' header lines intact inside the form body, and
            ' its output is ASCII, which suits the encoding below.
            postdata &= "QUERY=" & HttpUtility.UrlEncode(seq)

            Dim postdataBytes As Byte() = System.Text.Encoding.ASCII.GetBytes(postdata)


            Dim request As WebRequest = Nothing
            Dim response As WebResponse = Nothing
            Try
                m = True

                request = WebRequest.Create(BlastCgi)
                request.Method = "POST"
                request.ContentType = "application/x-www-form-urlencoded"
                request.ContentLength = postdataBytes.Length
                Dim requestStream As Stream = request.GetRequestStream()
                requestStream.Write(postdataBytes, 0, postdataBytes.Length)
                requestStream.Close()

                request.Timeout = timeout
                response = request.GetResponse()
                Dim responseStream As Stream = response.GetResponseStream()
                Dim reader As New StreamReader(responseStream)

                htmldata = reader.ReadToEnd()
                reader.Close()
                ' The sequence file is deleted only after a reply has been read, so a failed post
                ' leaves it in place for a later run.
                RemoveData(ret)

            Catch ex As System.Net.WebException When Not Aborting()
                ' Closing an HTTP error's reply frees its connection; a connection failure then
                ' ends SubmitJob.
                If Not ex.Response Is Nothing Then ex.Response.Close()
                RaiseEvent RaiseErr(1, ret)
                Threading.Thread.Sleep(ThreadSleepTime)
                Exit Sub
            Catch ex As Exception
                ' Anything other than an abort is rethrown. On an abort the connection is given
                ' back, and the abort carries on when the Catch ends.
                If Not Aborting() Then Throw
                Release(request, response)
            End Try

            If m Then
                Dim JobInfo1 As Object
                ' Takes the text between the QBlastInfoBegin and QBlastInfoEnd markers; GetRID and
                ' GetRTOE each read the last line that holds their key.
                JobInfo1 = ExtractInfo(htmldata)
                rid = GetRID(JobInfo1)
                rtoe = GetRTOE(JobInfo1)

                ' The reply is saved as the job's output and counted as an error, and the job is
                ' not queued.
                If rid = errString Then
                    m = WriteErrOutput(ret, htmldata)
                    If m = False Then
                        RaiseEvent RaiseErr(2, ret)
                        Threading.Thread.Sleep(ThreadSleepTime)
                        Exit Sub
                    End If
                    BSForm.IncErrors()
                    RaiseEvent UpdateSB(3, j)
                Else

                    i = i + 1
                    j_rid = j_rid & rid & " "
                    ' The job number goes into j_jid at the same position as its RID in j_rid, so
                    ' both heads always belong to the same job.
                    j_jid = j_jid & CStr(ret) & " "
                End If
                RaiseEvent UpdateSB(0, ret)

                ' With the queue full, the oldest search must finish before the next submission,
                ' so no more than maxQueue RIDs are ever outstanding.
                If i >= maxQueue Then
                    ' No more data or queue was full, then probe for RID one by one
                    m = GetResults(CInt(j_jid.Substring(0, j_jid.IndexOf(" "))), j_rid.Substring(0, j_rid.IndexOf(" ")))
                    If m = False Then
                        RaiseEvent RaiseErr(3, CInt(j_jid.Substring(0, j_jid.IndexOf(" "))))
                        Threading.Thread.Sleep(ThreadSleepTime)
                        Return
                    Else
                        BSForm.IncFinished()
                        RaiseEvent UpdateSB(1, n)
                        n = n + 1
                        'rebuild the string for rid and job number
                        j_rid = j_rid.Substring(j_rid.IndexOf(" ") + 1)
                        j_jid = j_jid.Substring(j_jid.IndexOf(" ") + 1)

                        i = i - 1
                    End If
                End If
            End If
            ret = BSForm.GetNextData()
        Loop
        ' Input is used up; the searches still queued are drained oldest first.
        Do While i > 0
            m = GetResults(CInt(j_jid.Substring(0, j_jid.IndexOf(" "))), j_rid.Substring(0, j_rid.IndexOf(" ")))
            If m = False Then
                RaiseEvent RaiseErr(3, CInt(j_jid.Substring(0, j_jid.IndexOf(" "))))
                Threading.Thread.Sleep(ThreadSleepTime)
                Return
            Else
                BSForm.IncFinished()
                RaiseEvent UpdateSB(1, n)
                n = n + 1
                'rebuild the string for rid and job number
                j_rid = j_rid.Substring(j_rid.IndexOf(" ") + 1)
                j_jid = j_jid.Substring(j_jid.IndexOf(" ") + 1)
                i = i - 1
            End If
        Loop
        ' Signals that every job has been handled.
        RaiseEvent UpdateSB(2, 1)
    End Sub
    Private Function GetDescLine() As String
        Dim maxline As Integer
        Dim slines, descs As String
        Dim sb As New StringBuilder("")
        Dim strIO As New StringReader(seq)
        maxline = 0
        slines = strIO.ReadLine()
        Do
            If System.Text.RegularExpressions.Regex.IsMatch(slines, "^>") Then
                sb.Append(" " & Convert.ToString(maxline))
            End If
            slines = strIO.ReadLine()
            maxline = maxline + 1
        Loop While Not slines Is Nothing
        strIO.Close()
        If sb.ToString() = "" Then
            sb.Append(" 0")
        End If
        If sb.ToString().Substring(0, 2) <> " 0" Then
            sb.Insert(0, " 0")
        End If
        sb.Append(" " & Convert.ToString(maxline))
        descs = sb.ToString()
        descs = LTrim(descs)
        Return descs
    End Function
    ''' <summary>
    ''' Overwrites the job's output file with the raw submission reply; on failure it shows a
    ''' message box and returns False.
    ''' </summary>
    Private Function WriteErrOutput(ByVal dataNum As Integer, ByVal reply As String) As Boolean
        Dim outf As String
        Dim sw As StreamWriter
        Try
            outf = jobdir & "\" & jobdir_output & "\" & Convert.ToString(dataNum) & outputext
            sw = New StreamWriter(outf)
            sw.WriteLine(reply)
            sw.Close()
        Catch ex As Exception
            MsgBox("Failed to save html file" & vbCrLf & ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "BlastStation2")
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Drops lines that start with "&lt;IMG" or end with "Taxonomy reports&lt;/a&gt;", and rejoins
    ''' the rest with CRLF, so the result always ends with a line break.
    ''' </summary>
    Private Function RemoveImage(ByVal s As String) As String
        Dim oneline As String
        Dim sb As StringBuilder
        Dim tmpIO As New StringReader(s)
        sb = New StringBuilder("")
        Do
            oneline = tmpIO.ReadLine()
            If oneline Is Nothing Then Exit Do
            If Not System.Text.RegularExpressions.Regex.IsMatch(oneline, "^<IMG") And _
                Not System.Text.RegularExpressions.Regex.IsMatch(oneline, "Taxonomy reports</a>$") Then
                sb.Append(oneline & vbCrLf)
            End If
        Loop
        tmpIO.Close()
        Return sb.ToString()
    End Function
    ''' <summary>
    ''' Polls the HTML report until the status leaves WAITING, then fetches the XML, corrects
    ''' identities from the HTML, saves it and deletes the RID. Returns False on network failure, a
    ''' write failure, a reply that is no XML result, or a status other than READY or WAITING (a
    ''' lost search, UNKNOWN, leaves LOST as its output).
    ''' </summary>
    Private Function GetResults(ByVal dataNum As Integer, ByVal RID As String) As Boolean
        Dim outf As String
        Dim sw As StreamWriter
        Dim ml As Match

        Dim jobStatus As String = "WAITING"
        Dim htmldata As String
        Dim JobInfo As Object
        While jobStatus = "WAITING"
            ' Asks for the HTML report; Nothing means Probe has already raised a connection error.
            htmldata = Probe(1, RID)
            If htmldata Is Nothing Then
                Return False
            ElseIf htmldata = "retry" Then
                Continue While
            End If
            JobInfo = ExtractInfo(htmldata)
            ' A reply without an info block has no Status line, so jobStatus is Nothing and the
            ' final Else saves that reply and fails.
            jobStatus = ExtractStatus(JobInfo)
            If String.Equals(jobStatus, "READY") Then
                Try
                    htmldata = RemoveImage(htmldata)
                    outf = jobdir & "\" & jobdir_output & "\" & Convert.ToString(dataNum) & outputext
                    sw = New StreamWriter(outf)
                    sw.WriteLine(htmldata)
                    sw.Close()
                Catch ex As Exception
                    Return False
                End Try
                ' Multiline makes ^ match at each line start, so every "Identities = 95/100" line
                ' in the report is found in order, giving ident 95 and len 100.
                Dim Rhtml As New Regex("^\s*Identities\s*=\s*(?<ident>\d+)/(?<len>\d+)", RegexOptions.IgnoreCase Or RegexOptions.Multiline Or RegexOptions.ExplicitCapture)
                ' ml is set only here, and the loop exits only after READY, so ml always holds a
                ' match when the XML is corrected below.
                ml = Rhtml.Match(htmldata)
            ElseIf String.Equals(jobStatus, "UNKNOWN") Then
                Try
                    outf = jobdir & "\" & jobdir_output & "\" & Convert.ToString(dataNum) & outputext
                    sw = New StreamWriter(outf)
                    sw.WriteLine("LOST")
                    sw.Close()
                Catch ex As Exception
                    Return False
                End Try
                Return False
            ElseIf String.Equals(jobStatus, "WAITING") Then
                Threading.Thread.Sleep(ThreadSleepTime)
            Else
                Try
                    outf = jobdir & "\" & jobdir_output & "\" & Convert.ToString(dataNum) & outputext
                    sw = New StreamWriter(outf)
                    sw.WriteLine(htmldata)
                    sw.Close()
                Catch ex As Exception
                    Return False
                End Try
                Return False
            End If
        End While

        ' Get xml results and updated identifiers
        Dim xmlstring As String
        Dim xmldata As XmlDocument
        Dim nodes, nodes2 As XmlNodeList
        ' Repeats the XML request until Probe returns something other than "retry".
        While 1
            xmlstring = Probe(0, RID)
            If xmlstring Is Nothing Then
                Return False
            ElseIf xmlstring = "retry" Then
                GoTo keeptry ' retry
            End If
            Exit While
keeptry:
        End While

        ' clean up xmldata at the beginning
        While 1
            ' LoadXml rejects any text before the first "<", so leading characters are stripped
            ' one at a time; text with no "<" ends empty, which LoadXml refuses below.
            If xmlstring = "" OrElse xmlstring.Substring(0, 1) = "<" Then
                Exit While
            Else
                xmlstring = xmlstring.Remove(0, 1)
            End If
        End While

        xmldata = New XmlDocument
        ' With no resolver, LoadXml does not fetch external DTDs or entities.
        xmldata.XmlResolver = Nothing
        Try
            xmldata.LoadXml(xmlstring)
        Catch ex As XmlException
            ' No XML result, such as an error page.
            Return False
        End Try
        Dim root As XmlElement = xmldata.DocumentElement
        nodes = root.GetElementsByTagName("Hsp_identity")
        nodes2 = root.GetElementsByTagName("Hsp_align-len")
        Dim i As Integer
        ' Pairs the i-th Hsp in the XML with the i-th Identities line in the HTML and copies the
        ' HTML identity only when the alignment lengths agree; for example, XML length 100 and
        ' identity 94 against HTML 95/100 becomes 95.
        For i = 0 To nodes.Count - 1
            If nodes2(i).InnerText() = ml.Groups("len").Value Then
                If nodes(i).InnerText() <> ml.Groups("ident").Value Then
                    nodes(i).InnerText = ml.Groups("ident").Value
                End If
            End If
            ml = ml.NextMatch()
        Next
        Try
            outf = jobdir & "\" & jobdir_xml & "\" & Convert.ToString(dataNum) & xmlext
            ' Saves the corrected document, not the raw reply.
            xmldata.Save(outf)
        Catch ex As Exception
            Return False
        End Try

        ' Delete this RID from the cgi cache
        DeleteJob(RID)
        Return True
    End Function
    ''' <summary>
    ''' Form 0 asks for XML and any other value asks for HTML. It returns the reply body, or Nothing
    ''' after a connection failure or an abort.
    ''' </summary>
    Public Function Probe(ByVal form As Integer, ByVal RID As String) As String
        Dim data, fmttype As String
        Dim request As WebRequest = Nothing
        Dim response As WebResponse = Nothing
        Try
            If form = 0 Then
                fmttype = "XML"
            Else
                fmttype = "HTML"
            End If
            request = WebRequest.Create(BlastCgi)
            Dim reader As StreamReader
            Dim postdata As String = "CMD=get&FORMAT_TYPE=" & fmttype & "&RID=" & RID

            Dim postdataBytes As Byte() = System.Text.Encoding.ASCII.GetBytes(postdata)

            ' Set the request object to the POST method and to the content type.
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            request.ContentLength = postdataBytes.Length
            Dim requestStream As Stream = request.GetRequestStream()
            requestStream.Write(postdataBytes, 0, postdataBytes.Length)
            requestStream.Close()

            response = request.GetResponse()
            Dim responseStream As Stream = response.GetResponseStream()
            reader = New StreamReader(responseStream)
            data = reader.ReadToEnd()
            reader.Close()
        Catch ex As System.Net.WebException When Not Aborting()
            ' An HTTP error's reply holds a connection until it is closed.
            If Not ex.Response Is Nothing Then ex.Response.Close()
            ' The reply stays Nothing, and callers treat that as a failed poll.
            RaiseEvent RaiseErr(1, 0)
            Threading.Thread.Sleep(ThreadSleepTime)
        Catch ex As Exception
            If Not Aborting() Then Throw
            Release(request, response)
        End Try
        Return data
    End Function
    ''' <summary>
    ''' Deletion is best-effort: the reply is read and discarded, and a web failure is dropped
    ''' without raising an event.
    ''' </summary>
    Private Sub DeleteJob(ByVal RID As String)
        Dim request As WebRequest = Nothing
        Dim response As WebResponse = Nothing
        Try
            Dim postdata As String = "CMD=Delete&RID=" & RID
            Dim postdataBytes As Byte() = System.Text.Encoding.ASCII.GetBytes(postdata)
            request = WebRequest.Create(BlastCgi)
            ' Set the request object to the POST method and to the content type.
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            request.ContentLength = postdataBytes.Length
            Dim requestStream As Stream = request.GetRequestStream()
            requestStream.Write(postdataBytes, 0, postdataBytes.Length)
            requestStream.Close()
            ' Obtain the response
            response = request.GetResponse()
            Dim responseStream As Stream = response.GetResponseStream()
            Dim reader As New StreamReader(responseStream)
            ' read the response in
            Dim data As String = reader.ReadToEnd()
            ' close the reader
            reader.Close()
        Catch ex As System.Net.WebException When Not Aborting()
            If Not ex.Response Is Nothing Then ex.Response.Close()
        Catch ex As Exception
            If Not Aborting() Then Throw
            Release(request, response)
        End Try
    End Sub

    ''' <summary>
    ''' True on a search thread that StopSearch aborts. Mono hands the ThreadAbortException of a
    ''' thread waiting on a web request over inside a WebException, which is then no connection
    ''' failure. A typed Catch that takes it lets the abort go on at its end; one with a When
    ''' filter would not.
    ''' </summary>
    Friend Shared Function Aborting() As Boolean
        ' Tests the AbortRequested flag inside the thread's combined ThreadState bits.
        Return (Threading.Thread.CurrentThread.ThreadState And Threading.ThreadState.AbortRequested) <> 0
    End Function

    ''' <summary>
    ''' A cancelled request gives its connection back, so that a resumed search finds one free.
    ''' </summary>
    Private Shared Sub Release(ByVal request As WebRequest, ByVal response As WebResponse)
        ' The reply is closed before the request is aborted, so both hold no connection afterward.
        If Not response Is Nothing Then response.Close()
        If Not request Is Nothing Then request.Abort()
    End Sub
    ''' <summary>
    ''' When several lines carry "Status", the last one wins; with none it returns Nothing.
    ''' </summary>
    Public Function ExtractStatus(ByVal info As String) As Object
        Dim strIO As New StringReader(info)
        Dim oneline, status As String
        Do
            oneline = strIO.ReadLine
            If oneline Is Nothing Then Exit Do
            If oneline.IndexOf("Status") <> -1 Then
                status = GetInfoVal(oneline, "Status")
            End If
        Loop
        Return status
    End Function
    ''' <summary>
    ''' Removes all whitespace, then every match of "pat=" used as a regular expression; "  RID =
    ''' AB12  " becomes "RID=AB12" and then "AB12".
    ''' </summary>
    Public Function GetInfoVal(ByVal line As String, ByVal pat As String) As Object
        Dim xpat As String = pat + "="
        Dim ss As String
        ss = LTrim(RTrim(line))
        ss = Regex.Replace(ss, "\s", "")
        ss = Regex.Replace(ss, xpat, "")
        Return ss
    End Function
    ''' <summary>
    ''' Skips the begin marker plus one following character, and drops the one character before the
    ''' end marker. The error text it returns otherwise makes GetRID give "ERROR" and leaves no
    ''' Status line.
    ''' </summary>
    Public Function ExtractInfo(ByVal res As String) As String
        Dim InfoBegin, InfoEnd As Integer

        InfoBegin = res.IndexOf("QBlastInfoBegin")
        If (InfoBegin = -1) Then
            'Do not rise error message at this time
            Return "RID=ERROR" & vbCrLf & "RTOE=0"
        End If
        InfoBegin += "QBlastInfoBegin".Length + 1
        InfoEnd = res.IndexOf("QBlastInfoEnd")

        If (InfoEnd = -1) Then
            'Do not rise error message at this time
            Return "RID=ERROR" & vbCrLf & "RTOE=0"
        End If
        Return res.Substring(InfoBegin, InfoEnd - InfoBegin - 1)
    End Function

    ''' <summary>
    ''' The last line containing "RID" wins; with no such line it returns Nothing.
    ''' </summary>
    Public Function GetRID(ByVal info As String) As String
        Dim strIO As New StringReader(info)
        Dim oneline, status As String
        Do
            oneline = strIO.ReadLine
            If oneline Is Nothing Then Exit Do
            If oneline.IndexOf("RID") <> -1 Then
                status = GetInfoVal(oneline, "RID")
            End If
        Loop
        Return status
    End Function

    ''' <summary>
    ''' Uses the same last-line-wins scan for the RTOE key.
    ''' </summary>
    Public Function GetRTOE(ByVal info As String) As String
        Dim strIO As New StringReader(info)
        Dim oneline, status As String
        Do
            oneline = strIO.ReadLine
            If oneline Is Nothing Then Exit Do
            If oneline.IndexOf("RTOE") <> -1 Then
                status = GetInfoVal(oneline, "RTOE")
            End If
        Loop
        Return status
    End Function

    ''' <summary>
    ''' Overwrites jobdir\jobdir_rid\&lt;job&gt;&lt;ridext&gt; with the RID and returns False if the
    ''' write fails.
    ''' </summary>
    Private Function WriteRID(ByVal job As Integer, ByVal RID As String) As Boolean
        Dim outf As String
        outf = jobdir & "\" & jobdir_rid & "\" & Convert.ToString(job) & ridext
        Dim sw As StreamWriter
        Try
            sw = New StreamWriter(outf)
            sw.WriteLine(RID)
            sw.Close()
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Waits for the sequence file to appear, checking five times with 500 ms sleeps between
    ''' checks, so it gives up after about two seconds with a message box and Nothing.
    ''' </summary>
    Private Function GetData(ByVal job As Integer) As String
        Dim outf As String
        Dim i As Integer = 0
        outf = jobdir & "\" & jobdir_rid & "\" & Convert.ToString(job) & fastaext
        Do While Not File.Exists(outf)
            If i > 3 Then
                MsgBox("Faled to read Data" & vbCrLf & "Waiting time out in GetData", MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "BlastStation2")
                Return Nothing
            End If
            Threading.Thread.Sleep(500)
            i += 1
        Loop
        Dim sr As StreamReader
        Dim tmp As String
        Try
            sr = New StreamReader(outf)
            tmp = sr.ReadToEnd()
            sr.Close()
        Catch ex As Exception
            tmp = Nothing
        End Try
        Return tmp
    End Function
    Private Sub RemoveData(ByVal job As Integer)
        Dim outf As String
        outf = jobdir & "\" & jobdir_rid & "\" & Convert.ToString(job) & fastaext
        ' File.Delete raises no error when the file is already gone.
        File.Delete(outf)
    End Sub
End Class
