#Region " Imports Lists "

Imports System.Drawing.Printing
Imports System.Drawing.Imaging
Imports System.Web
Imports Microsoft.Win32
Imports WinformsExt
Imports RichTextBoxPrintCtrl

#End Region

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form


    Private Sub ShowResults()
        Throw New NotImplementedException("issue 6")
    End Sub

    Private Function CountOutput() As Integer
        Throw New NotImplementedException("issue 6")
    End Function

    Private Sub ReadNCBIXML(ByVal n As Integer)
        Throw New NotImplementedException("issue 6")
    End Sub

    Private Sub ReadWUXML(ByVal n As Integer)
        Throw New NotImplementedException("issue 6")
    End Sub

    Private Function GetbarColor(ByVal identity As Integer) As Brush
        Throw New NotImplementedException("issue 6")
    End Function

End Class
