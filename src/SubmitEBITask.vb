' Runs a batch of BLAST searches against a remote web service on a worker thread, keeping up to
' maxQueue submitted jobs waiting for results. SubmitJob takes job numbers from
' BSForm.GetNextData, reads each query from a file in the job folder, submits it and records the
' returned job ID. Once the queue is full it waits on the oldest job through GetResults, which
' polls the service and writes the result files. Progress and failures go out through the UpdateSB
' and RaiseErr events. The folder and extension fields must be set before SubmitJob runs, since
' every file path is built from them.
Imports System.Threading
Imports BlastStation.Startup
Imports System.Text.RegularExpressions

Public Class SubmitEBITask
    Inherits System.Windows.Forms.Control

    ''' <summary>
    ''' which is 0 after a job is submitted (num is its job number), 1 as jobs finish (num is the
    ''' count finished before it, starting at -1), and 2 once everything is done.
    ''' </summary>
    Public Event UpdateSB(ByVal which As Integer, ByVal num As Integer)
    ''' <summary>
    ''' which is 0 when the query file can't be read, 1 when submission fails with a network error
    ''' and 3 when results can't be fetched; num is the job number.
    ''' </summary>
    Public Event RaiseErr(ByVal which As Integer, ByVal num As Integer)

    Const timeout As Integer = 5000
    Const ThreadSleepTime As Integer = 1000  'sleep for 1 sec
    ''' <summary>
    ''' Pause taken before SubmitJob exits after raising an error.
    ''' </summary>
    Const ErrWaitTime As Integer = 1000  'wait for one sec
    Const errString As String = "ERROR"

    Friend restart As Boolean
    ''' <summary>
    ''' Largest number of submitted jobs awaiting results; 0 behaves like 1, because the check runs
    ''' after the count has already been raised to at least 1.
    ''' </summary>
    Friend maxQueue As Integer
    Friend EBIWUBlastparams As New EBIWUBlast.inputParams

    ''' <summary>
    ''' Root folder: jobdir_rid, jobdir_output and jobdir_xml name subfolders under it, and each ext
    ''' field is appended to a job number to form a file name, for example jobdir\jobdir_rid\7
    ''' followed by ridext.
    ''' </summary>
    Friend jobdir As String
    Friend bsjfile As String
    Friend ret As Integer

    Friend ridext As String
    Friend outputext As String
    Friend xmlext As String
    Friend fastaext As String

    Friend jobdir_rid As String
    Friend jobdir_output As String
    Friend jobdir_xml As String

    Friend status As String

    Public Sub SubmitJob()

        Dim myqueued As Integer
        Dim mynum As Integer

        Dim myEBIWUBlast As New EBIWUBlast.WSWUBlastService

        Dim myRID As String
        Dim newRID As Boolean
        Dim myLineRID As String
        Dim myLineNum As String

        ' This local hides the ret field of the same name.
        Dim ret As Integer

        Dim data As String



        myqueued = 0
        myLineRID = ""
        myLineNum = ""

        ' mynum is still 0 here, so the first progress update carries -1; each finished job then
        ' reports the count before it and increments afterwards.
        RaiseEvent UpdateSB(1, mynum - 1)


        ' A negative value ends the submit loop.
        ret = BSForm.GetNextData()

        While (ret >= 0)
            data = GetData(ret)
            ' For a String, = Nothing also matches an empty string, so an empty query file is
            ' treated as unreadable.
            If data = Nothing Then
                RaiseEvent RaiseErr(0, ret)
                Thread.Sleep(ErrWaitTime)
                Exit Sub
            End If


            Dim AddData As New EBIWUBlast.data
            AddData.type = "sequence"
            AddData.content = data

            Try
                newRID = True
                myRID = myEBIWUBlast.runWUBlast(EBIWUBlastparams, New EBIWUBlast.data() {AddData})
                WriteRID(ret, myRID)
            Catch e As Exception When Abandoned(myEBIWUBlast)
            Catch e As System.Net.WebException When Not SubmitTask.Aborting()
                RaiseEvent RaiseErr(1, ret)
                Thread.Sleep(ErrWaitTime)
                Exit Sub
            Catch e As Exception
                If Not SubmitTask.Aborting() Then Throw
            End Try

            If newRID = True Then
                myqueued += 1
                ' myLineRID and myLineNum are space-separated first-in, first-out lists kept in
                ' step: each job appends its ID and number, and the oldest entry is the text
                ' before the first space, dropped by cutting past that space.
                myLineRID &= myRID & " "
                myLineNum &= ret & " "
                RaiseEvent UpdateSB(0, ret)
                ' Example with maxQueue 2: after jobs 5 and 6 are queued the count reaches 2, job
                ' 5's results are fetched, and the lists shrink to "6 " with one job still queued.
                If myqueued >= maxQueue Then
                    ' GetResults takes an Integer, so the job-number text is converted implicitly.
                    If GetResults(myLineNum.Substring(0, myLineNum.IndexOf(" ")), myLineRID.Substring(0, myLineRID.IndexOf(" "))) = False Then
                        RaiseEvent RaiseErr(3, myLineNum.Substring(0, myLineNum.IndexOf(" ")))
                        Thread.Sleep(ErrWaitTime)
                        Exit Sub
                    End If
                    BSForm.IncFinished()
                    RaiseEvent UpdateSB(1, mynum)
                    mynum += 1
                    myLineRID = myLineRID.Substring(myLineRID.IndexOf(" ") + 1)
                    myLineNum = myLineNum.Substring(myLineNum.IndexOf(" ") + 1)
                    myqueued -= 1
                End If
            End If
            ret = BSForm.GetNextData()
        End While

        ' Once GetNextData has no more jobs, the remaining queue is drained in submission order.
        While myqueued > 0
            If GetResults(myLineNum.Substring(0, myLineNum.IndexOf(" ")), myLineRID.Substring(0, myLineRID.IndexOf(" "))) = False Then
                RaiseEvent RaiseErr(3, myLineNum.Substring(0, myLineNum.IndexOf(" ")))
                Thread.Sleep(ErrWaitTime)
                Exit Sub
            End If
            BSForm.IncFinished()
            RaiseEvent UpdateSB(1, mynum)
            mynum += 1
            myLineRID = myLineRID.Substring(myLineRID.IndexOf(" ") + 1)
            myLineNum = myLineNum.Substring(myLineNum.IndexOf(" ") + 1)
            myqueued -= 1
        End While
        RaiseEvent UpdateSB(2, 1)

    End Sub


    ''' <summary>
    ''' Drops lines that begin with "&lt;IMG" or end with "Taxonomy reports&lt;/a&gt;" and joins the
    ''' rest with CRLF, so the result ends with a line break whenever any line was kept.
    ''' </summary>
    Private Function RemoveImage(ByVal s As String) As String
        Dim reader As New IO.StringReader(s)
        Dim sb As New System.Text.StringBuilder("")
        While True
            Dim line As String
            line = reader.ReadLine
            If line Is Nothing Then
                Exit While
            End If
            If Not Regex.IsMatch(line, "^<IMG") And Not Regex.IsMatch(line, "Taxonomy reports</a>$") Then
                sb.Append(line + vbCrLf)
            End If
        End While
        reader.Close()
        Return (sb.ToString())
    End Function

    Private Function GetResults(ByVal dataNum As Integer, ByVal RID As String) As Boolean
        Dim myEBIWUBlast As New EBIWUBlast.WSWUBlastService
        Dim myRID As String


        Dim myParams As New EBIWUBlast.inputParams
        Dim myWSFile() As EBIWUBlast.WSFile
        Dim myData As New EBIWUBlast.data
        Dim i As Integer
        Dim myfilebinary() As Byte
        Dim myfiletext As String


        myRID = RID


        Dim system_encoding As System.Text.Encoding
        system_encoding = System.Text.Encoding.GetEncoding(65001) 'Str 65001 = utf-8

        Dim status As String
        ' Starting as RUNNING makes the poll loop check at least once; this local hides the status
        ' field.
        status = "RUNNING"
        ' Polls with no pause between calls while the job runs or waits in the queue (PENDING).
        ' Results are fetched only for a job that is DONE; any other status fails the job.
        Try
            While status = "RUNNING" Or status = "PENDING"
                status = myEBIWUBlast.checkStatus(myRID)
            End While
            If status <> "DONE" Then Return False

            'we are done!
            myWSFile = myEBIWUBlast.getResults(myRID)
        Catch ex As Exception When Abandoned(myEBIWUBlast)
        Catch ex As Exception
            If Not SubmitTask.Aborting() Then Throw
        End Try


        Dim sw As System.IO.StreamWriter
        Dim r As System.IO.StringReader
        Dim line As String
        ' Besides a job that is not DONE, only failures while polling or writing files give False.
        ' Exceptions from checkStatus or getResults are not caught here.
        Try
            Dim filewrite As String
            ' The first returned file goes to the output folder, copied line by line so its line
            ' endings become the writer's own; every later file is written whole to one path in
            ' the xml folder, so the last of them is what remains.
            For i = 0 To myWSFile.Length - 1
                myfilebinary = myEBIWUBlast.poll(myRID, myWSFile(i).type)
                myfiletext = system_encoding.GetString(myfilebinary)

                If i = 0 Then
                    filewrite = jobdir & "\" & jobdir_output & "\" & Convert.ToString(dataNum) & outputext
                    sw = New System.IO.StreamWriter(filewrite)
                    r = New System.IO.StringReader(myfiletext)
                    While True
                        line = r.ReadLine
                        If line Is Nothing Then
                            Exit While
                        End If
                        sw.WriteLine(line)
                    End While
                    sw.Close()
                Else
                    filewrite = jobdir & "\" & jobdir_xml & "\" & Convert.ToString(dataNum) & xmlext
                    sw = New System.IO.StreamWriter(filewrite)
                    sw.WriteLine(myfiletext)
                    sw.Close()
                End If
            Next
        Catch ex As Exception When Abandoned(myEBIWUBlast)
        Catch ex As Exception
            ' Any failure while fetching or writing a file, including a result list that was never
            ' obtained, makes the job count as failed.
            GetResults = False
            Exit Function
        End Try

        GetResults = True
    End Function
    ''' <summary>
    ''' On a cancelled search's thread, aborts the service's pending call so that its connection is
    ''' free for a resumed search. Run as a Catch filter, before the service's own Finally forgets
    ''' the call; it never takes the exception, which the typed Catch after it ends (the abort goes
    ''' on at the end of a typed Catch, not of a filtered one).
    ''' </summary>
    Private Shared Function Abandoned(ByVal service As EBIWUBlast.WSWUBlastService) As Boolean
        If SubmitTask.Aborting() Then service.Abort()
        Return False
    End Function

    ''' <summary>
    ''' Stores the service's job ID as a single line in the job's file in the rid folder, returning
    ''' False if that file can't be created or written.
    ''' </summary>
    Private Function WriteRID(ByVal job As Integer, ByVal RID As String) As Boolean
        Dim filename As String
        Dim sw As System.IO.StreamWriter

        filename = jobdir & "\" & jobdir_rid & "\" & Convert.ToString(job) & ridext

        Try
            sw = New System.IO.StreamWriter(filename)
            sw.WriteLine(RID)
            sw.Close()
        Catch ex As Exception
            WriteRID = False
            Exit Function
        End Try
        WriteRID = True
    End Function

    ''' <summary>
    ''' Reads a job's query from the same folder as its ID file, under fastaext. While the file is
    ''' absent it checks again every 500 ms; counter runs 0 to 4, so after four waits (about two
    ''' seconds) a blocking message box is shown and Nothing is returned, as it also is when reading
    ''' fails.
    ''' </summary>
    Private Function GetData(ByVal job As Integer) As String
        Dim filename As String
        Dim counter As Integer
        Dim ret As String
        Dim sr As System.IO.StreamReader

        counter = 0
        filename = jobdir & "\" & jobdir_rid & "\" & Convert.ToString(job) & fastaext

        While Not IO.File.Exists(filename)
            If counter > 3 Then
                MsgBox("Faled to read Data" + vbCrLf + "Waiting time out in GetData", MsgBoxStyle.Critical, "BlastStation2")
                Return Nothing
            End If
            Thread.Sleep(500)
            counter += 1
        End While

        Try
            sr = New System.IO.StreamReader(filename)
            ret = sr.ReadToEnd()
            sr.Close()
        Catch ex As Exception
            Return Nothing
        End Try

        Return ret

    End Function

    ''' <summary>
    ''' Deletes the query file at the same path that GetData reads.
    ''' </summary>
    Private Sub RemoveData(ByVal job As Integer)
        Dim filename As String
        filename = jobdir & "\" & jobdir_rid & "\" & Convert.ToString(job) & fastaext
        IO.File.Delete(filename)

    End Sub

End Class
