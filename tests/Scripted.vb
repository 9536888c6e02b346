''' <summary>
''' A proxy on 127.0.0.1 that answers every request itself, one at a time, as a server that answers
''' a given way: the reply's body is what Reply gives for the request line and body, with status 200.
''' </summary>
Public Class Scripted
    Private ReadOnly listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
    Private ReadOnly Reply As Func(Of String, String)

    Public Sub New(ByVal reply As Func(Of String, String))
        Me.Reply = reply
        listener.Start()
        Dim t As New Threading.Thread(AddressOf Serve)
        t.IsBackground = True
        t.Start()
    End Sub

    Public ReadOnly Property Address As String
        Get
            Return "127.0.0.1:" & CType(listener.LocalEndpoint, Net.IPEndPoint).Port
        End Get
    End Property

    ''' <summary>A page of NCBI's with the QBlastInfo block around one line, such as "Status=READY".</summary>
    Public Shared Function Info(ByVal line As String) As String
        Return "<html><body><!--QBlastInfoBegin" & vbLf & "    " & line & vbLf & "QBlastInfoEnd" & vbLf & "--></body></html>" & vbLf
    End Function

    Private Sub Serve()
        Do
            Using client As Net.Sockets.TcpClient = listener.AcceptTcpClient()
                Dim stream As Net.Sockets.NetworkStream = client.GetStream()
                Dim reader As New IO.StreamReader(stream, Text.Encoding.ASCII)
                Dim request As String = reader.ReadLine()
                Dim length As Integer = 0
                Dim header As String = reader.ReadLine()
                Do While header <> ""
                    If header.ToLower().StartsWith("content-length:") Then length = CInt(header.Substring(15).Trim())
                    If header.ToLower().StartsWith("expect:") Then Send(stream, "HTTP/1.1 100 Continue" & vbCrLf & vbCrLf)
                    header = reader.ReadLine()
                Loop
                Dim body(Math.Max(length, 1) - 1) As Char
                reader.ReadBlock(body, 0, length)
                Dim data As String = Reply(request & " " & New String(body, 0, length))
                Send(stream, "HTTP/1.1 200 OK" & vbCrLf & "Content-Length: " & Text.Encoding.ASCII.GetByteCount(data) & vbCrLf & _
                     "Connection: close" & vbCrLf & "Proxy-Connection: close" & vbCrLf & vbCrLf & data)
            End Using
        Loop
    End Sub

    Private Shared Sub Send(ByVal stream As IO.Stream, ByVal message As String)
        Dim bytes() As Byte = Text.Encoding.ASCII.GetBytes(message)
        stream.Write(bytes, 0, bytes.Length)
    End Sub
End Class
