Option Strict On

''' <summary>
''' Shown when the annual license ends within 30 days. Renew closes with Yes, Later with OK.
''' </summary>
Public Class RenewalReminderForm

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

End Class
