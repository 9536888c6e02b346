Option Strict On

''' <summary>
''' Asks for the renewed license key. OK and Cancel close the dialog.
''' </summary>
Public Class RenewalForm

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

End Class
