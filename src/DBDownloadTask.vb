Imports System.IO

Public Class DBDownloadTask

    Public Event UpdateStatus(ByVal num As Integer)

    ' hInternet Session handle
    Private Const INTERNET_OPEN_TYPE_PRECONFIG As Short = 0 ' // use registry configuration
    Private Const INTERNET_OPEN_TYPE_DIRECT As Short = 1 ' // direct to net
    Private Const INTERNET_OPEN_TYPE_PROXY As Short = 3 ' // via named proxy
    Private Const INTERNET_INVALID_PORT_NUMBER As Short = 0 ' // use the proto- default

    ' HttpOpenRequest flags

    Private Const INTERNET_FLAG_RELOAD As Integer = -2147483648 ' // retrieve the original item
    Private Const INTERNET_FLAG_RAW_DATA As Integer = &H40000000 ' // FTP/gopher find: receive the item as raw (structured) data
    Private Const INTERNET_FLAG_EXISTING_CONNECT As Integer = &H20000000 ' // FTP: use existing InternetConnect handle
    Private Const INTERNET_FLAG_ASYNC As Integer = &H10000000 ' // this request is asynchronous (where supported)
    Private Const INTERNET_FLAG_PASSIVE As Integer = &H8000000 ' // used for FTP connections

    'MSB values
    Private Const INTERNET_FLAG_NO_CACHE_WRITE As Integer = &H4000000   ' // don't write this item to the cache
    Private Const INTERNET_FLAG_DONT_CACHE As Integer = INTERNET_FLAG_NO_CACHE_WRITE

    '
    ' additional cache flags
    '

    Private Const INTERNET_FLAG_MAKE_PERSISTENT As Integer = &H2000000 ' // make this item persistent in cache
    Private Const INTERNET_FLAG_FROM_CACHE As Integer = &H1000000 ' // use offline semantics
    Private Const INTERNET_FLAG_OFFLINE As Integer = INTERNET_FLAG_FROM_CACHE
    Private Const INTERNET_FLAG_SECURE As Integer = &H800000 ' // use PCT/SSL if applicable (HTTP)
    Private Const INTERNET_FLAG_KEEP_CONNECTION As Integer = &H400000 ' // use keep-alive semantics
    Private Const INTERNET_FLAG_NO_AUTO_REDIRECT As Integer = &H200000 ' // don't handle redirections automatically
    Private Const INTERNET_FLAG_READ_PREFETCH As Integer = &H100000 ' // Win32 only. Causes the download of an entire object

    '
    ' flags for cookie control
    '

    Private Const INTERNET_FLAG_NO_COOKIES As Integer = &H80000 ' // do not automatically add cookie header data
    Private Const INTERNET_FLAG_NO_AUTH As Integer = &H40000 ' // no automatic authentication handling
    Private Const INTERNET_FLAG_CACHE_IF_NET_FAIL As Integer = &H10000 ' // if failure, retrieve from cache

    '
    ' additional flags
    '

    Private Const INTERNET_FLAG_IGNORE_REDIRECT_TO_HTTP As Short = -32768 ' // ignore redirects from HTTPS to HTTP
    Private Const INTERNET_FLAG_IGNORE_REDIRECT_TO_HTTPS As Short = &H4000 ' // ignore redirects from HTTP to HTTPS
    Private Const INTERNET_FLAG_IGNORE_CERT_DATE_INVALID As Short = &H2000 ' // expired X509 cert. is OK
    Private Const INTERNET_FLAG_IGNORE_CERT_CN_INVALID As Short = &H1000 ' // bad common name in X509 cert. is OK

    '
    ' flags to control history, cache and security
    '
    Private Const INTERNET_FLAG_RESYNCHRONIZE As Short = &H800 ' // asking wininet to update an item if it is newer
    Private Const INTERNET_FLAG_HYPERLINK As Short = &H400 ' // asking wininet to do hyperlink semantic, which follows
    Private Const INTERNET_FLAG_NO_UI As Short = &H200 ' // no cookie popup
    Private Const INTERNET_FLAG_PRAGMA_NOCACHE As Short = &H100 ' // asking wininet to add "pragma: no-cache"
    Private Const INTERNET_FLAG_CACHE_ASYNC As Short = &H80 ' // ok to perform lazy cache-write
    Private Const INTERNET_FLAG_FORMS_SUBMIT As Short = &H40 ' // this is a forms submit
    Private Const INTERNET_FLAG_NEED_FILE As Short = &H10
    Private Const INTERNET_FLAG_MUST_CACHE_REQUEST As Short = INTERNET_FLAG_NEED_FILE


    Private Const INTERNET_OPTION_HANDLE_TYPE As Short = 9
    Private Const INTERNET_HANDLE_TYPE_HTTP_REQUEST As Short = 13
    Private Const INTERNET_HANDLE_TYPE_CONNECT_HTTP As Short = 4


    ' //////////////////////////////////////////////////////////////////
    '' API Declares
    ' //////////////////////////////////////////////////////////////////
    Private Declare Function InternetOpen Lib "wininet.dll" _
            Alias "InternetOpenA" (ByVal sAgent As String, _
            ByVal lAccessType As Integer, _
            ByVal sProxyName As String, _
            ByVal sProxyBypass As String, _
    ByVal lFlags As Integer) As Integer

    Private Declare Function InternetOpenUrl Lib "wininet.dll" _
            Alias "InternetOpenUrlA" (ByVal hInternetSession As Integer, _
            ByVal sUrl As String, _
            ByVal sHeaders As String, _
            ByVal lHeadersLength As Integer, _
            ByVal lFlags As Integer, _
    ByVal lContext As Integer) As Integer

    Private Declare Function InternetReadFile Lib "wininet.dll" _
            (ByVal hFile As Integer, _
            ByVal sBuffer() As Byte, _
            ByVal lNumBytesToRead As Integer, _
    ByRef lNumberOfBytesRead As Integer) As Short

    Private Declare Function InternetCloseHandle Lib "wininet.dll" _
    (ByVal hInet As Integer) As Short

    Friend url, fn As String
    Dim minitar As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ProgramFiles) & "\BlastStation2\minitar.exe"
    Public gotodbbat As String = "\gotodb.bat"

    Friend FtpProxyEnabled As Boolean

    Public Sub download()

        Dim hInternetSession As Long
        Dim handle As Long
        Dim i As Integer
        Dim reading, readOk As Boolean
        Dim command As String
        Dim archive As System.IO.FileStream

        Dim bsread(2048) As Byte  ' buffer

        RaiseEvent UpdateStatus(0)

        archive = New System.IO.FileStream(fn, FileMode.Create, FileAccess.Write)

        Try

            ' "" stands for no string: Mono cannot hand a null string to a Declare's ByVal String.
            If FtpProxyEnabled Then
                hInternetSession = InternetOpen("BS2 Ftp", INTERNET_OPEN_TYPE_PRECONFIG, "", "", 0)
            Else
                hInternetSession = InternetOpen("BS2 Ftp", INTERNET_OPEN_TYPE_DIRECT, "", "", 0)
            End If

            handle = InternetOpenUrl(CInt(hInternetSession), url, "", 0, _
                                INTERNET_FLAG_RELOAD Or INTERNET_FLAG_NO_CACHE_WRITE Or INTERNET_FLAG_KEEP_CONNECTION, _
                                0)

            reading = True
            While reading
                readOk = InternetReadFile(CInt(handle), _
                            bsread, _
                            2048, _
                            i) <> 0
                archive.Write(bsread, 0, i)
                If (i = 0) Then
                    reading = False
                End If
            End While

            InternetCloseHandle(CInt(handle))
            InternetCloseHandle(CInt(hInternetSession))
            archive.Close()

        Catch e1 As Exception
            ' A cancel (thread abort) ends the download here; any other failure is told below.
            InternetCloseHandle(CInt(handle))
            InternetCloseHandle(CInt(hInternetSession))
            archive.Close()
            readOk = False
        End Try

        ' The last read of a whole download succeeds with no bytes; a failed open or read leaves
        ' no archive to extract.
        If Not readOk Then
            File.Delete(fn)
            RaiseEvent UpdateStatus(3)
            Exit Sub
        End If

        command = """" & Startup.BSForm.gotodbbat & """" & " & " & """" & minitar & """" & " -x --display-dialog=0 " & """" & """" & """" & fn & """" & """" & """"

        RaiseEvent UpdateStatus(1)

        Shell(command, AppWinStyle.Hide, True)

        RaiseEvent UpdateStatus(2)


    End Sub

End Class
