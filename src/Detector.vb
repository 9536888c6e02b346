' Submits a fixed nucleotide query to a remote BLAST CGI endpoint and reports through the
' DetectTimer event whether a result came back. SubmitDetector POSTs the query and pulls the
' request ID out of the QBlastInfo block with ExtractInfo and GetRID. It then hands the ID to
' GetResults, which polls with Probe until the status leaves WAITING and then deletes the job.
' Every step blocks the calling thread, and the event carries 0 at the start, then 1 on success or
' 2 otherwise.
Option Strict On
Imports System.Net
Imports System.Threading
Imports System.Web
Imports System.IO
Imports System.Text.RegularExpressions

Public Class Detector
    Inherits System.Windows.Forms.Control

    ''' <summary>
    ''' The query, poll and delete requests all go to this endpoint, told apart only by the CMD form
    ''' field.
    ''' </summary>
    Private Const BlastCgi As String = "http://www.ncbi.nlm.nih.gov/blast/Blast.cgi"
    ''' <summary>
    ''' This timeout in milliseconds is used only by the submit request; Probe and DeleteJob keep
    ''' the default.
    ''' </summary>
    Private Const timeout As Integer = 5000
    Private Const ThreadSleepTime As Integer = 1000
    ''' <summary>
    ''' After a failed probe, Probe waits this long before returning Nothing.
    ''' </summary>
    Private Const ErrWaitTime As Integer = 1000
    ''' <summary>
    ''' ExtractInfo writes this as the RID when a reply has no info block, and SubmitDetector
    ''' compares against it.
    ''' </summary>
    Private Const errString As String = "ERROR"

    ' detect sequence
    Private Const detect_seq As String = "TACTTGCCAAGTTGCACCTACTACGTTTCGGGTCCCGATTTCTCCAGCCTCCCTTCTTTTTTGCCCCAGACCCCGTCTTCTCGCCCCATGACATACTCCTATTCGTCTAATCTACCCCAAGTTCAACCTGTGAGAGAAGTTACCTTCAGGGACTATGCCATTGATACATCCAATAAATGGCATCCCAGAAGCAATTTACCCCATTGCTACTCAACAGAGGAGATTCTGCACAGGGACTGCCTAGCAACCACCACCGCTTCAAGCATAGGAGAAATCTTTGGGAAAGGCAACGCTAACGTCTACCATCCTGGCTCCAGCACCTCTTCTAATTTCTATAACACAGTGGGTAGAAACGGGGTCCTACCGCAAGCCTTTGACCAGTTTTTCGAGACGGCTTATGGCACAACAGAAAACCACTCTTCTGACTACTCTGCAGACAAGAATTCCGACAAAATACCTTCGGCAGCAACTTCAAGGTCGGAGACTTGCAGGGAGACAGACGAGAAGGAGAGACGGGAAGAAAGCAGTAGCCCAGAGTCTTCTTCCGGCAACAATGAGGAGAAATCAAGCAGTTCCAGTGGTCAACGTACAAGGAAGAAGAGGTGC"
    ''' <summary>
    ''' The trailing ampersand lets the QUERY field be appended directly.
    ''' </summary>
    Private Const detectParam As String = "CMD=put&DATABASE=nr&PROGRAM=blastn&FILTER=L&"

    ' event raised for detector
    Public Event DetectTimer(ByVal startstop As Integer)

    ''' <summary>
    ''' Raises DetectTimer(0) before any network work and then exactly one of 1 or 2. For example, a
    ''' WebException on submit sets ok to False, so found stays False and the event carries 2.
    ''' </summary>
    Public Sub SubmitDetector()

        Dim found As Boolean = False
        Dim alreadyFinishedCount As Integer = 0
        Dim jobFinishedCount As Integer = 0

        ' dosomething will be triggered via event
        ' start empty do                
        RaiseEvent DetectTimer(0)

        ' detect data is hard-coted                
        Dim reqstring As String = detectParam
        Dim seqs As String = detect_seq
        ' The sequence is URL-encoded because the body is sent as form-urlencoded, so the ASCII
        ' conversion below loses nothing.
        reqstring &= "QUERY=" & HttpUtility.UrlEncode(seqs)
        Dim res As String
        Dim ok As Boolean
        ok = True

        ' submit sequence
        Dim ReqByte() As Byte = System.Text.Encoding.ASCII.GetBytes(reqstring)

        Try
            Dim req As WebRequest = WebRequest.Create(BlastCgi)
            req.Method = "POST"
            req.ContentType = "application/x-www-form-urlencoded"
            req.ContentLength = ReqByte.Length
            ' The body must be fully written and the stream closed before GetResponse sends the
            ' request.
            Dim ReqStream As Stream = req.GetRequestStream()
            ReqStream.Write(ReqByte, 0, ReqByte.Length)
            ReqStream.Close()

            ' The timeout is set after the body is written, so it bounds the wait for the reply.
            req.Timeout = timeout
            Dim rsp As WebResponse = req.GetResponse
            Dim RspStream As Stream = rsp.GetResponseStream()
            Dim RspStreamReader As StreamReader = New StreamReader(RspStream)
            res = RspStreamReader.ReadToEnd()
            RspStreamReader.Close()
        Catch ex As WebException
            ' Closing the error reply releases its connection.
            If ex.Response IsNot Nothing Then ex.Response.Close()
            ok = False
        End Try

        ' RID and RTOE are extracted
        Dim RID As String
        Dim RTOE As String
        If ok = True Then
            Dim info As String = ExtractInfo(res)
            RID = GetRID(info)
            RTOE = GetRTOE(info)
            If RID = errString Then
                found = False
            Else
                ' detector                    
                If GetResults(0, RID) = False Then
                    found = False
                Else
                    found = True
                End If
            End If

        End If

        ' Event code 1 means the search finished as READY or UNKNOWN; code 2 covers submit
        ' failure, a missing RID, or a failed poll.
        If found = True Then
            RaiseEvent DetectTimer(1)
        Else
            RaiseEvent DetectTimer(2)
        End If


    End Sub

    ''' <summary>
    ''' Polls while the status is WAITING, then deletes the job on the server. Returns False when
    ''' Probe returns Nothing after a network failure, or when the status is not READY or UNKNOWN
    ''' (a failed search, or a reply with no status).
    ''' </summary>
    Private Function GetResults(ByVal dataNum As Integer, ByVal RID As String) As Boolean
        ' retrieve blast result
        Dim status As String = "WAITING"
        While String.Equals(status, "WAITING")
            Dim res As String = Probe(1, RID)
            If res Is Nothing Then
                Return False
            End If
            ' A "retry" reply jumps past the sleep and polls again at once.
            If res <> "retry" Then
                ' When the reply has no Status line, status becomes Nothing and the loop ends.
                status = CType(ExtractStatus(ExtractInfo(res)), String)
            Else
                GoTo LP
            End If
            System.Threading.Thread.Sleep(ThreadSleepTime)
LP:
        End While
        ' The job is deleted whatever the final status, before the result is judged.
        DeleteJob(RID)
        Return String.Equals(status, "READY") OrElse String.Equals(status, "UNKNOWN")
    End Function

    Public Function Probe(ByVal form As Integer, ByVal RID As String) As String
        ' probe result
        Dim result As String
        Dim probeFrom As String
        ' Only 0 asks for XML; GetResults passes 1, so it always gets HTML.
        If form = 0 Then
            probeFrom = "XML"
        Else
            probeFrom = "HTML"
        End If

        Try
            Dim req As WebRequest = WebRequest.Create(BlastCgi)
            Dim req_str As String = "CMD=get&FORMAT_TYPE=" + probeFrom + "&RID=" + RID
            Dim req_byte() As Byte = System.Text.Encoding.ASCII.GetBytes(req_str)
            req.Method = "POST"
            req.ContentType = "application/x-www-form-urlencoded"
            req.ContentLength = req_byte.Length
            Dim req_stream As Stream = req.GetRequestStream()
            req_stream.Write(req_byte, 0, req_byte.Length)
            req_stream.Close()

            Dim rsp As WebResponse = req.GetResponse
            Dim rsp_stream As Stream = rsp.GetResponseStream()
            Dim rsp_streamReader As StreamReader = New StreamReader(rsp_stream)

            result = rsp_streamReader.ReadToEnd()
            rsp_streamReader.Close()
        Catch ex As WebException
            ' An HTTP error's reply holds a connection until it is closed.
            If ex.Response IsNot Nothing Then ex.Response.Close()
            ' The catch leaves result as Nothing, which GetResults treats as failure after this
            ' pause.
            Thread.Sleep(ErrWaitTime)
        End Try

        Probe = result
    End Function

    Private Sub DeleteJob(ByVal RID As String)
        ' delete job retrieve
        Try
            Dim req As WebRequest = WebRequest.Create(BlastCgi)
            ' The reply is read and discarded, and errors are swallowed, so a failed delete never
            ' changes the detection result.
            Dim req_str As String = "CMD=Delete&RID=" + RID
            Dim req_byte() As Byte = System.Text.Encoding.ASCII.GetBytes(req_str)
            req.Method = "POST"
            req.ContentType = "application/x-www-form-urlencoded"
            req.ContentLength = req_byte.Length
            Dim req_stream As Stream = req.GetRequestStream()
            req_stream.Write(req_byte, 0, req_byte.Length)
            req_stream.Close()

            Dim rsp As WebResponse = req.GetResponse
            Dim rsp_stream As Stream = rsp.GetResponseStream()
            Dim rsp_streamReader As StreamReader = New StreamReader(rsp_stream)

            Dim response As String = rsp_streamReader.ReadToEnd()
            rsp_streamReader.Close()
        Catch ex As WebException
            If ex.Response IsNot Nothing Then ex.Response.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Every line is scanned and later Status lines overwrite earlier ones; it returns Nothing when
    ''' none is found.
    ''' </summary>
    Public Function ExtractStatus(ByVal info As String) As Object
        ' status is extract from info
        Dim line As String
        Dim status As String
        Dim record As StringReader = New StringReader(info)
        While True
            line = record.ReadLine()
            If line Is Nothing Then
                Exit While 'end of stream
            End If
            If line.IndexOf("Status") <> -1 Then
                'record status
                status = CType(GetInfoVal(line, "Status"), String)
            End If
        End While
        Return status
    End Function

    ''' <summary>
    ''' Whitespace is stripped first, then every occurrence of pat followed by "=" is removed. For
    ''' example, "  Status = READY " becomes "Status=READY" and then "READY". pat is used as a regex
    ''' pattern, which works for the plain names passed here.
    ''' </summary>
    Public Function GetInfoVal(ByVal line As String, ByVal pat As String) As Object
        ' value is extract from string
        Dim pattern As String = pat + "="
        Dim text As String = LTrim(RTrim(line))
        Dim replace As String = Regex.Replace(text, "\s", "")
        replace = Regex.Replace(replace, pattern, "")
        Return replace
    End Function

    ''' <summary>
    ''' For example, with the begin marker at index 10 and the end marker at 60, begin_pos is
    ''' 10+15+1=26 and the length is 33. That skips the character after the begin marker and drops
    ''' the one just before the end marker.
    ''' </summary>
    Public Function ExtractInfo(ByVal res As String) As String
        ' extract blast info
        Dim begin_pos As Integer
        Dim end_pos As Integer
        Dim info As String
        begin_pos = res.IndexOf("QBlastInfoBegin")
        If begin_pos = -1 Then
            ' CRLF separates the two lines so that StringReader.ReadLine splits them for GetRID
            ' and GetRTOE.
            Return "RID=ERROR" & Chr(13) & Chr(10) & "RTOE=0"
        End If
        begin_pos = begin_pos + "QBlastInfoBegin".Length + 1
        end_pos = res.IndexOf("QBlastInfoEnd")
        info = res.Substring(begin_pos, end_pos - begin_pos - 1)
        Return info
    End Function

    Public Function GetRID(ByVal info As String) As String
        Dim line As String
        Dim rid As String
        Dim record As StringReader = New StringReader(info)
        While True
            line = record.ReadLine()
            If line Is Nothing Then
                Exit While 'end of stream
            End If
            ' Any line containing "RID" matches, and the last match wins; the result is Nothing
            ' when no line matches.
            If line.IndexOf("RID") <> -1 Then
                rid = CType(GetInfoVal(line, "RID"), String)
            End If
        End While
        Return rid
    End Function

    Public Function GetRTOE(ByVal info As String) As String
        Dim line As String
        Dim rtoe As String
        Dim record As StringReader = New StringReader(info)
        While True
            line = record.ReadLine()
            If line Is Nothing Then
                Exit While 'end of stream
            End If
            ' As in GetRID, the last line containing "RTOE" wins, and the result is Nothing when
            ' none does.
            If line.IndexOf("RTOE") <> -1 Then
                rtoe = CType(GetInfoVal(line, "RTOE"), String)
            End If
        End While
        Return rtoe
    End Function


End Class
