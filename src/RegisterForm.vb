Option Strict On

''' <summary>
''' Asks for the user name, e-mail address and license key. OK and Cancel close the dialog.
''' </summary>
Public Class RegisterForm

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

End Class
