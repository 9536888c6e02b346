''' <summary>
''' Download closes with DialogResult.OK, Later or Esc with Cancel; there is no close box.
''' </summary>
Public Class UpdateForm

    Public Sub New()
        MyBase.New()

        '此為 Windows 窗體設計工具所需的呼叫。
        InitializeComponent()

        '在 InitializeComponent() 呼叫之後加入任何初始設定

    End Sub

End Class
