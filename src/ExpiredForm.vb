' A form whose buy button opens the purchase page through MainForm.OpenDocument.
Option Strict On

Public Class ExpiredForm

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化処理を追加します。

    End Sub

    Private Sub btnBuy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBuy.Click
        MainForm.OpenDocument("http://www.vendor.example/en/purchase.html")
    End Sub
End Class
