Partial Class ReminderForm
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents lblReminder As System.Windows.Forms.Label
    Friend WithEvents btnTry As System.Windows.Forms.Button
    Friend WithEvents btnRegister As System.Windows.Forms.Button
    Friend WithEvents btnQuit As System.Windows.Forms.Button
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblReminder = New System.Windows.Forms.Label
        Me.btnTry = New System.Windows.Forms.Button
        Me.btnRegister = New System.Windows.Forms.Button
        Me.btnQuit = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblReminder
        '
        Me.lblReminder.Location = New System.Drawing.Point(16, 24)
        Me.lblReminder.Name = "lblReminder"
        Me.lblReminder.Size = New System.Drawing.Size(320, 64)
        Me.lblReminder.TabIndex = 0
        '
        'btnTry
        '
        Me.btnTry.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnTry.Location = New System.Drawing.Point(16, 104)
        Me.btnTry.Name = "btnTry"
        Me.btnTry.Size = New System.Drawing.Size(96, 23)
        Me.btnTry.TabIndex = 1
        Me.btnTry.Text = "Try"
        '
        'btnRegister
        '
        Me.btnRegister.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.btnRegister.Location = New System.Drawing.Point(128, 104)
        Me.btnRegister.Name = "btnRegister"
        Me.btnRegister.Size = New System.Drawing.Size(96, 23)
        Me.btnRegister.TabIndex = 2
        Me.btnRegister.Text = "Register"
        '
        'btnQuit
        '
        Me.btnQuit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnQuit.Location = New System.Drawing.Point(240, 104)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New System.Drawing.Size(96, 23)
        Me.btnQuit.TabIndex = 3
        Me.btnQuit.Text = "Quit"
        '
        'ReminderForm
        '
        Me.AcceptButton = Me.btnTry
        Me.CancelButton = Me.btnQuit
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(352, 181)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnQuit)
        Me.Controls.Add(Me.btnRegister)
        Me.Controls.Add(Me.btnTry)
        Me.Controls.Add(Me.lblReminder)
        Me.Name = "ReminderForm"
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Trial Period"
        Me.ResumeLayout(False)

    End Sub

End Class
