''' <summary>
''' Downloads url to the file fn, shows a message on any failure, then always calls
''' Startup.fm.Finish.
''' </summary>
Public Class DownloadTask
    Friend url As String
    Friend fn As String

    Sub download()
        Try
            Using wc As New System.Net.WebClient()
                wc.DownloadFile(url, fn)
            End Using
        Catch ex As Exception
            MsgBox("Download Failed", MsgBoxStyle.Critical)
        End Try
        Startup.fm.Finish()
    End Sub
End Class
