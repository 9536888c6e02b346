Option Strict Off
Option Explicit On
Partial Class OptionForm_NCBI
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

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.Label1 = New System.Windows.Forms.Label
		Me.txtFrom = New System.Windows.Forms.TextBox
		Me.Label2 = New System.Windows.Forms.Label
		Me.txtTo = New System.Windows.Forms.TextBox
		Me.Label3 = New System.Windows.Forms.Label
		Me.cbLimit = New System.Windows.Forms.ComboBox
		Me.Label4 = New System.Windows.Forms.Label
		Me.cbExpect = New System.Windows.Forms.ComboBox
		Me.Label5 = New System.Windows.Forms.Label
		Me.cbWordsize = New System.Windows.Forms.ComboBox
		Me.Label6 = New System.Windows.Forms.Label
		Me.cbMatrix = New System.Windows.Forms.ComboBox
		Me.Label7 = New System.Windows.Forms.Label
		Me.cbGapcosts = New System.Windows.Forms.ComboBox
		Me.chkFilter = New System.Windows.Forms.CheckBox
		Me.Label8 = New System.Windows.Forms.Label
		Me.txtOption = New System.Windows.Forms.TextBox
		Me.btnOK = New System.Windows.Forms.Button
		Me.btnDefault = New System.Windows.Forms.Button
		Me.btnCancel = New System.Windows.Forms.Button
		Me.SuspendLayout()
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(8, 16)
		Me.Label1.Name = "Label1"
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "QUERY FROM"
		'
		'txtFrom
		'
		Me.txtFrom.Location = New System.Drawing.Point(8, 40)
		Me.txtFrom.Name = "txtFrom"
		Me.txtFrom.Size = New System.Drawing.Size(121, 20)
		Me.txtFrom.TabIndex = 1
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(152, 16)
		Me.Label2.Name = "Label2"
		Me.Label2.TabIndex = 2
		Me.Label2.Text = "QUERY TO"
		'
		'txtTo
		'
		Me.txtTo.Location = New System.Drawing.Point(152, 40)
		Me.txtTo.Name = "txtTo"
		Me.txtTo.Size = New System.Drawing.Size(121, 20)
		Me.txtTo.TabIndex = 3
		'
		'Label3
		'
		Me.Label3.Location = New System.Drawing.Point(8, 80)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(265, 23)
		Me.Label3.TabIndex = 4
		Me.Label3.Text = "LIMIT BY ENTREZ QUERY"
		'
		'cbLimit
		'
		Me.cbLimit.Items.AddRange(New Object() {"All organisms", "Homo sapiens[ORGN]", "Mus musculus[ORGN]", "Drosophila melanogaster[ORGN]", "Arabidopsis thaliana[ORGN]", "Escherichia coli[ORGN]"})
		Me.cbLimit.Location = New System.Drawing.Point(8, 104)
		Me.cbLimit.Name = "cbLimit"
		Me.cbLimit.Size = New System.Drawing.Size(265, 21)
		Me.cbLimit.TabIndex = 5
		'
		'Label4
		'
		Me.Label4.Location = New System.Drawing.Point(8, 144)
		Me.Label4.Name = "Label4"
		Me.Label4.TabIndex = 6
		Me.Label4.Text = "EXPECT"
		'
		'cbExpect
		'
		Me.cbExpect.Items.AddRange(New Object() {"0.0001", "0.01", "1", "10", "100", "1000"})
		Me.cbExpect.Location = New System.Drawing.Point(8, 168)
		Me.cbExpect.Name = "cbExpect"
		Me.cbExpect.Size = New System.Drawing.Size(121, 21)
		Me.cbExpect.TabIndex = 7
		'
		'Label5
		'
		Me.Label5.Location = New System.Drawing.Point(152, 144)
		Me.Label5.Name = "Label5"
		Me.Label5.TabIndex = 8
		Me.Label5.Text = "WORD SIZE"
		'
		'cbWordsize
		'
		Me.cbWordsize.Items.AddRange(New Object() {"2", "3", "7", "11", "15"})
		Me.cbWordsize.Location = New System.Drawing.Point(152, 168)
		Me.cbWordsize.Name = "cbWordsize"
		Me.cbWordsize.Size = New System.Drawing.Size(121, 21)
		Me.cbWordsize.TabIndex = 9
		'
		'Label6
		'
		Me.Label6.Location = New System.Drawing.Point(8, 208)
		Me.Label6.Name = "Label6"
		Me.Label6.TabIndex = 10
		Me.Label6.Text = "MATRIX"
		'
		'cbMatrix
		'
		Me.cbMatrix.Items.AddRange(New Object() {"BLOSUM62", "BLOSUM45", "BLOSUM80", "PAM30", "PAM70"})
		Me.cbMatrix.Location = New System.Drawing.Point(8, 232)
		Me.cbMatrix.Name = "cbMatrix"
		Me.cbMatrix.Size = New System.Drawing.Size(121, 21)
		Me.cbMatrix.TabIndex = 11
		'
		'Label7
		'
		Me.Label7.Location = New System.Drawing.Point(152, 208)
		Me.Label7.Name = "Label7"
		Me.Label7.TabIndex = 12
		Me.Label7.Text = "GAP COSTS"
		'
		'cbGapcosts
		'
		Me.cbGapcosts.Items.AddRange(New Object() {"11 1", "10 1", "9 2", "5 2", "4 4"})
		Me.cbGapcosts.Location = New System.Drawing.Point(152, 232)
		Me.cbGapcosts.Name = "cbGapcosts"
		Me.cbGapcosts.Size = New System.Drawing.Size(121, 21)
		Me.cbGapcosts.TabIndex = 13
		'
		'chkFilter
		'
		Me.chkFilter.Location = New System.Drawing.Point(8, 272)
		Me.chkFilter.Name = "chkFilter"
		Me.chkFilter.Size = New System.Drawing.Size(265, 24)
		Me.chkFilter.TabIndex = 14
		Me.chkFilter.Text = "Low complexity filter"
		'
		'Label8
		'
		Me.Label8.Location = New System.Drawing.Point(8, 304)
		Me.Label8.Name = "Label8"
		Me.Label8.Size = New System.Drawing.Size(265, 23)
		Me.Label8.TabIndex = 15
		Me.Label8.Text = "OTHER OPTIONS"
		'
		'txtOption
		'
		Me.txtOption.Location = New System.Drawing.Point(8, 328)
		Me.txtOption.Name = "txtOption"
		Me.txtOption.Size = New System.Drawing.Size(265, 20)
		Me.txtOption.TabIndex = 16
		'
		'btnOK
		'
		Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.btnOK.Location = New System.Drawing.Point(16, 368)
		Me.btnOK.Name = "btnOK"
		Me.btnOK.Size = New System.Drawing.Size(75, 25)
		Me.btnOK.TabIndex = 17
		Me.btnOK.Text = "OK"
		'
		'btnDefault
		'
		Me.btnDefault.Location = New System.Drawing.Point(107, 368)
		Me.btnDefault.Name = "btnDefault"
		Me.btnDefault.Size = New System.Drawing.Size(75, 25)
		Me.btnDefault.TabIndex = 18
		Me.btnDefault.Text = "Default"
		'
		'btnCancel
		'
		Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btnCancel.Location = New System.Drawing.Point(200, 368)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Size = New System.Drawing.Size(75, 25)
		Me.btnCancel.TabIndex = 19
		Me.btnCancel.Text = "Cancel"
		'
		'OptionForm_NCBI
		'
		Me.AcceptButton = Me.btnOK
		Me.CancelButton = Me.btnCancel
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(288, 405)
		Me.ControlBox = False
		Me.Controls.Add(Me.btnCancel)
		Me.Controls.Add(Me.btnDefault)
		Me.Controls.Add(Me.btnOK)
		Me.Controls.Add(Me.txtOption)
		Me.Controls.Add(Me.Label8)
		Me.Controls.Add(Me.chkFilter)
		Me.Controls.Add(Me.cbGapcosts)
		Me.Controls.Add(Me.Label7)
		Me.Controls.Add(Me.cbMatrix)
		Me.Controls.Add(Me.Label6)
		Me.Controls.Add(Me.cbWordsize)
		Me.Controls.Add(Me.Label5)
		Me.Controls.Add(Me.cbExpect)
		Me.Controls.Add(Me.Label4)
		Me.Controls.Add(Me.cbLimit)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.txtTo)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.txtFrom)
		Me.Controls.Add(Me.Label1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Name = "OptionForm_NCBI"
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Options"
		Me.TopMost = True
		Me.ResumeLayout(False)

	End Sub

	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents txtFrom As System.Windows.Forms.TextBox
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents txtTo As System.Windows.Forms.TextBox
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents cbLimit As System.Windows.Forms.ComboBox
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents cbExpect As System.Windows.Forms.ComboBox
	Friend WithEvents Label5 As System.Windows.Forms.Label
	Friend WithEvents cbWordsize As System.Windows.Forms.ComboBox
	Friend WithEvents Label6 As System.Windows.Forms.Label
	Friend WithEvents cbMatrix As System.Windows.Forms.ComboBox
	Friend WithEvents Label7 As System.Windows.Forms.Label
	Friend WithEvents cbGapcosts As System.Windows.Forms.ComboBox
	Friend WithEvents chkFilter As System.Windows.Forms.CheckBox
	Friend WithEvents Label8 As System.Windows.Forms.Label
	Friend WithEvents txtOption As System.Windows.Forms.TextBox
	Friend WithEvents btnOK As System.Windows.Forms.Button
	Friend WithEvents btnDefault As System.Windows.Forms.Button
	Friend WithEvents btnCancel As System.Windows.Forms.Button
#End Region
End Class
