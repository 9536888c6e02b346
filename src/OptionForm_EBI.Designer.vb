Option Strict Off
Option Explicit On
Partial Class OptionForm_EBI
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()

		InitializeComponent()
	End Sub

	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.cbMatrix = New System.Windows.Forms.ComboBox
		Me.cbStrand = New System.Windows.Forms.ComboBox
		Me.cbFilter = New System.Windows.Forms.ComboBox
		Me.cbEXP = New System.Windows.Forms.ComboBox
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.cbSensitibity = New System.Windows.Forms.ComboBox
		Me.cbViewFilter = New System.Windows.Forms.ComboBox
		Me.Label5 = New System.Windows.Forms.Label
		Me.Label6 = New System.Windows.Forms.Label
		Me.cbTop = New System.Windows.Forms.ComboBox
		Me.cbStats = New System.Windows.Forms.ComboBox
		Me.Label7 = New System.Windows.Forms.Label
		Me.Label8 = New System.Windows.Forms.Label
		Me.cbAlign = New System.Windows.Forms.ComboBox
		Me.cbScores = New System.Windows.Forms.ComboBox
		Me.Label9 = New System.Windows.Forms.Label
		Me.Label10 = New System.Windows.Forms.Label
		Me.btnDefault = New System.Windows.Forms.Button
		Me.btnCancel = New System.Windows.Forms.Button
		Me.btnOK = New System.Windows.Forms.Button
		Me.SuspendLayout()
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(8, 16)
		Me.Label1.Name = "Label1"
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "MATRIX"
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(152, 16)
		Me.Label2.Name = "Label2"
		Me.Label2.TabIndex = 1
		Me.Label2.Text = "DNA STRAND"
		'
		'cbMatrix
		'
		Me.cbMatrix.Location = New System.Drawing.Point(8, 40)
		Me.cbMatrix.Name = "cbMatrix"
		Me.cbMatrix.Size = New System.Drawing.Size(121, 21)
		Me.cbMatrix.TabIndex = 2
		Me.cbMatrix.Text = "ComboBox1"
		'
		'cbStrand
		'
		Me.cbStrand.Location = New System.Drawing.Point(152, 40)
		Me.cbStrand.Name = "cbStrand"
		Me.cbStrand.Size = New System.Drawing.Size(121, 21)
		Me.cbStrand.TabIndex = 3
		Me.cbStrand.Text = "ComboBox2"
		'
		'cbFilter
		'
		Me.cbFilter.Location = New System.Drawing.Point(152, 104)
		Me.cbFilter.Name = "cbFilter"
		Me.cbFilter.Size = New System.Drawing.Size(121, 21)
		Me.cbFilter.TabIndex = 7
		Me.cbFilter.Text = "ComboBox3"
		'
		'cbEXP
		'
		Me.cbEXP.Items.AddRange(New Object() {"1", "10", "100", "1000"})
		Me.cbEXP.Location = New System.Drawing.Point(8, 104)
		Me.cbEXP.Name = "cbEXP"
		Me.cbEXP.Size = New System.Drawing.Size(121, 21)
		Me.cbEXP.TabIndex = 6
		'
		'Label3
		'
		Me.Label3.Location = New System.Drawing.Point(152, 80)
		Me.Label3.Name = "Label3"
		Me.Label3.TabIndex = 5
		Me.Label3.Text = "FILTER"
		'
		'Label4
		'
		Me.Label4.Location = New System.Drawing.Point(8, 80)
		Me.Label4.Name = "Label4"
		Me.Label4.TabIndex = 4
		Me.Label4.Text = "EXP. THR"
		'
		'cbSensitibity
		'
		Me.cbSensitibity.Items.AddRange(New Object() {"very low", "low", "medium", "normal", "high"})
		Me.cbSensitibity.Location = New System.Drawing.Point(152, 168)
		Me.cbSensitibity.Name = "cbSensitibity"
		Me.cbSensitibity.Size = New System.Drawing.Size(121, 21)
		Me.cbSensitibity.TabIndex = 11
		'
		'cbViewFilter
		'
		Me.cbViewFilter.Items.AddRange(New Object() {"no", "yes"})
		Me.cbViewFilter.Location = New System.Drawing.Point(8, 168)
		Me.cbViewFilter.Name = "cbViewFilter"
		Me.cbViewFilter.Size = New System.Drawing.Size(121, 21)
		Me.cbViewFilter.TabIndex = 10
		'
		'Label5
		'
		Me.Label5.Location = New System.Drawing.Point(152, 144)
		Me.Label5.Name = "Label5"
		Me.Label5.TabIndex = 9
		Me.Label5.Text = "SENSITIBITY"
		'
		'Label6
		'
		Me.Label6.Location = New System.Drawing.Point(8, 144)
		Me.Label6.Name = "Label6"
		Me.Label6.TabIndex = 8
		Me.Label6.Text = "VIEW FILTER"
		'
		'cbTop
		'
		Me.cbTop.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "50", "100", "1000"})
		Me.cbTop.Location = New System.Drawing.Point(152, 232)
		Me.cbTop.Name = "cbTop"
		Me.cbTop.Size = New System.Drawing.Size(121, 21)
		Me.cbTop.TabIndex = 15
		'
		'cbStats
		'
		Me.cbStats.AllowDrop = True
		Me.cbStats.Items.AddRange(New Object() {"sump", "poisson", "kap"})
		Me.cbStats.Location = New System.Drawing.Point(8, 232)
		Me.cbStats.Name = "cbStats"
		Me.cbStats.Size = New System.Drawing.Size(121, 21)
		Me.cbStats.TabIndex = 14
		'
		'Label7
		'
		Me.Label7.Location = New System.Drawing.Point(152, 208)
		Me.Label7.Name = "Label7"
		Me.Label7.TabIndex = 13
		Me.Label7.Text = "topcomboN"
		'
		'Label8
		'
		Me.Label8.Location = New System.Drawing.Point(8, 208)
		Me.Label8.Name = "Label8"
		Me.Label8.TabIndex = 12
		Me.Label8.Text = "STATS"
		'
		'cbAlign
		'
		Me.cbAlign.Items.AddRange(New Object() {"5", "10", "20", "50", "100", "150", "200", "250", "300", "350", "400", "450", "500"})
		Me.cbAlign.Location = New System.Drawing.Point(152, 296)
		Me.cbAlign.Name = "cbAlign"
		Me.cbAlign.Size = New System.Drawing.Size(121, 21)
		Me.cbAlign.TabIndex = 19
		'
		'cbScores
		'
		Me.cbScores.Items.AddRange(New Object() {"5", "10", "20", "50", "100", "150", "200", "250", "300", "350", "400", "450", "500"})
		Me.cbScores.Location = New System.Drawing.Point(8, 296)
		Me.cbScores.Name = "cbScores"
		Me.cbScores.Size = New System.Drawing.Size(121, 21)
		Me.cbScores.TabIndex = 18
		'
		'Label9
		'
		Me.Label9.Location = New System.Drawing.Point(152, 272)
		Me.Label9.Name = "Label9"
		Me.Label9.TabIndex = 17
		Me.Label9.Text = "ALIGNMENTS"
		'
		'Label10
		'
		Me.Label10.Location = New System.Drawing.Point(8, 272)
		Me.Label10.Name = "Label10"
		Me.Label10.TabIndex = 16
		Me.Label10.Text = "SCORES"
		'
		'btnDefault
		'
		Me.btnDefault.Location = New System.Drawing.Point(107, 344)
		Me.btnDefault.Name = "btnDefault"
		Me.btnDefault.Size = New System.Drawing.Size(75, 25)
		Me.btnDefault.TabIndex = 22
		Me.btnDefault.Text = "Default"
		'
		'btnCancel
		'
		Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btnCancel.Location = New System.Drawing.Point(200, 344)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Size = New System.Drawing.Size(75, 25)
		Me.btnCancel.TabIndex = 21
		Me.btnCancel.Text = "Cancel"
		'
		'btnOK
		'
		Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.btnOK.Location = New System.Drawing.Point(16, 344)
		Me.btnOK.Name = "btnOK"
		Me.btnOK.Size = New System.Drawing.Size(75, 25)
		Me.btnOK.TabIndex = 20
		Me.btnOK.Text = "OK"
		'
		'OptionForm_EBI
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(288, 381)
		Me.ControlBox = False
		Me.Controls.Add(Me.btnDefault)
		Me.Controls.Add(Me.btnCancel)
		Me.Controls.Add(Me.btnOK)
		Me.Controls.Add(Me.cbAlign)
		Me.Controls.Add(Me.cbScores)
		Me.Controls.Add(Me.Label9)
		Me.Controls.Add(Me.Label10)
		Me.Controls.Add(Me.cbTop)
		Me.Controls.Add(Me.cbStats)
		Me.Controls.Add(Me.Label7)
		Me.Controls.Add(Me.Label8)
		Me.Controls.Add(Me.cbSensitibity)
		Me.Controls.Add(Me.cbViewFilter)
		Me.Controls.Add(Me.Label5)
		Me.Controls.Add(Me.Label6)
		Me.Controls.Add(Me.cbFilter)
		Me.Controls.Add(Me.cbEXP)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.Label4)
		Me.Controls.Add(Me.cbStrand)
		Me.Controls.Add(Me.cbMatrix)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Name = "OptionForm_EBI"
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Options"
		Me.TopMost = True
		Me.ResumeLayout(False)

	End Sub

	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents Label5 As System.Windows.Forms.Label
	Friend WithEvents Label6 As System.Windows.Forms.Label
	Friend WithEvents Label7 As System.Windows.Forms.Label
	Friend WithEvents Label8 As System.Windows.Forms.Label
	Friend WithEvents Label9 As System.Windows.Forms.Label
	Friend WithEvents Label10 As System.Windows.Forms.Label
	Friend WithEvents btnDefault As System.Windows.Forms.Button
	Friend WithEvents btnCancel As System.Windows.Forms.Button
	Friend WithEvents btnOK As System.Windows.Forms.Button
	Friend WithEvents cbEXP As System.Windows.Forms.ComboBox
	Friend WithEvents cbSensitibity As System.Windows.Forms.ComboBox
	Friend WithEvents cbViewFilter As System.Windows.Forms.ComboBox
	Friend WithEvents cbStats As System.Windows.Forms.ComboBox
	Friend WithEvents cbTop As System.Windows.Forms.ComboBox
	Friend WithEvents cbAlign As System.Windows.Forms.ComboBox
	Friend WithEvents cbScores As System.Windows.Forms.ComboBox
	Friend WithEvents cbMatrix As System.Windows.Forms.ComboBox
	Friend WithEvents cbStrand As System.Windows.Forms.ComboBox
	Friend WithEvents cbFilter As System.Windows.Forms.ComboBox
#End Region
End Class
