Partial Class ExpiredForm
    Inherits System.Windows.Forms.Form

    'フォームをクリーンアップするために Dispose がオーバーロードされました。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents btnBuy As System.Windows.Forms.Button
    Friend WithEvents btnRegister As System.Windows.Forms.Button
    Friend WithEvents btnTry As System.Windows.Forms.Button
    Friend WithEvents lblExp As System.Windows.Forms.Label
    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタは使用しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btnBuy = New System.Windows.Forms.Button
        Me.btnRegister = New System.Windows.Forms.Button
        Me.lblExp = New System.Windows.Forms.Label
        Me.btnTry = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'btnBuy
        '
        Me.btnBuy.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnBuy.Location = New System.Drawing.Point(208, 104)
        Me.btnBuy.Name = "btnBuy"
        Me.btnBuy.Size = New System.Drawing.Size(96, 23)
        Me.btnBuy.TabIndex = 2
        Me.btnBuy.Text = "Buy License"
        '
        'btnRegister
        '
        Me.btnRegister.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.btnRegister.Location = New System.Drawing.Point(48, 144)
        Me.btnRegister.Name = "btnRegister"
        Me.btnRegister.Size = New System.Drawing.Size(256, 23)
        Me.btnRegister.TabIndex = 5
        Me.btnRegister.Text = "Register"
        '
        'lblExp
        '
        Me.lblExp.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExp.Location = New System.Drawing.Point(16, 24)
        Me.lblExp.Name = "lblExp"
        Me.lblExp.Size = New System.Drawing.Size(320, 64)
        Me.lblExp.TabIndex = 6
        '
        'btnTry
        '
        Me.btnTry.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnTry.Location = New System.Drawing.Point(48, 104)
        Me.btnTry.Name = "btnTry"
        Me.btnTry.Size = New System.Drawing.Size(72, 23)
        Me.btnTry.TabIndex = 7
        Me.btnTry.Text = "Cancel"
        '
        'ExpiredForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(352, 181)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnTry)
        Me.Controls.Add(Me.lblExp)
        Me.Controls.Add(Me.btnRegister)
        Me.Controls.Add(Me.btnBuy)
        Me.Name = "ExpiredForm"
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Trial Period Expired"
        Me.ResumeLayout(False)

    End Sub

End Class
