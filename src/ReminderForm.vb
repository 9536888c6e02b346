Option Strict On

''' <summary>
''' Trial reminder shown at start. Try closes with OK, Register with Yes and Quit with Cancel.
''' </summary>
Public Class ReminderForm

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

End Class
