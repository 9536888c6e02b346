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


End Class
