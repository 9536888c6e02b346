Partial Class RenewalReminderForm
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents lblRenewal As System.Windows.Forms.Label
    Friend WithEvents btnRenew As System.Windows.Forms.Button
    Friend WithEvents btnLater As System.Windows.Forms.Button
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblRenewal = New System.Windows.Forms.Label
        Me.btnRenew = New System.Windows.Forms.Button
        Me.btnLater = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblRenewal
        '
        Me.lblRenewal.Location = New System.Drawing.Point(16, 24)
        Me.lblRenewal.Name = "lblRenewal"
        Me.lblRenewal.Size = New System.Drawing.Size(320, 48)
        Me.lblRenewal.TabIndex = 0
        Me.lblRenewal.Text = "Your annual license will expire soon.  Please renew your license."
        '
        'btnRenew
        '
        Me.btnRenew.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.btnRenew.Location = New System.Drawing.Point(48, 88)
        Me.btnRenew.Name = "btnRenew"
        Me.btnRenew.Size = New System.Drawing.Size(96, 23)
        Me.btnRenew.TabIndex = 1
        Me.btnRenew.Text = "Renew"
        '
        'btnLater
        '
        Me.btnLater.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnLater.Location = New System.Drawing.Point(208, 88)
        Me.btnLater.Name = "btnLater"
        Me.btnLater.Size = New System.Drawing.Size(96, 23)
        Me.btnLater.TabIndex = 2
        Me.btnLater.Text = "Later"
        '
        'RenewalReminderForm
        '
        Me.AcceptButton = Me.btnRenew
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(352, 141)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnLater)
        Me.Controls.Add(Me.btnRenew)
        Me.Controls.Add(Me.lblRenewal)
        Me.Name = "RenewalReminderForm"
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Annual License Renewal"
        Me.ResumeLayout(False)

    End Sub

End Class
