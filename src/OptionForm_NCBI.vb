' Edits the search settings held on the owning MainForm. Load copies them into the controls,
' Default refills the controls from MainForm's shared defaults, and OK parses the controls back
' and sets EverChangedFlag. Default touches only the controls, so nothing reaches MainForm until
' OK is pressed.
Option Strict Off
Option Explicit On
''' <summary>
''' Options of NCBI and Local searches. It reads and writes search settings on the owning MainForm,
''' so it must be shown with a MainForm as Owner.
''' </summary>
Public Class OptionForm_NCBI
	Inherits System.Windows.Forms.Form

	Private Sub OptionForm_NCBI_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Dim MF As MainForm = CType(Owner, MainForm)
		txtFrom.Text = CStr(MF.subfrom)
		txtTo.Text = CStr(MF.subto)
		cbLimit.Text = MF.limit
		cbExpect.Text = CStr(MF.expect)
		cbWordsize.Text = CStr(MF.wordsize)
		cbMatrix.Text = MF.matrix
		cbGapcosts.Text = MF.gapcosts
		chkFilter.Checked = (MF.filter = 1)
		txtOption.Text = MF.addoption
	End Sub

	Private Sub btnDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDefault.Click
		txtFrom.Text = CStr(MainForm.default_subfrom)
		txtTo.Text = CStr(MainForm.default_subto)
		cbLimit.Text = MainForm.default_limit
		cbExpect.Text = CStr(MainForm.default_expect)
		' The word-size default follows the owner's current database type: dna takes the DNA
		' default, and every other type takes the protein default.
		If CType(Owner, MainForm).dbtype = MainForm.DbTypeEnum.dna Then
			cbWordsize.Text = CStr(MainForm.default_wordsize_dna)
		Else
			cbWordsize.Text = CStr(MainForm.default_wordsize_p)
		End If
		cbMatrix.Text = MainForm.default_matrix
		cbGapcosts.Text = ""
		chkFilter.Checked = (MainForm.default_filter = 1)
		txtOption.Text = MainForm.default_option
	End Sub

	Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
		Dim MF As MainForm = CType(Owner, MainForm)
		' Val reads only the leading number, so "12abc" gives 12 and "abc" gives 0, and CInt then
		' rounds the result.
		MF.subfrom = CInt(Val(txtFrom.Text))
		MF.subto = CInt(Val(txtTo.Text))
		MF.limit = cbLimit.Text
		MF.expect = Val(cbExpect.Text)
		MF.wordsize = CInt(Val(cbWordsize.Text))
		MF.matrix = cbMatrix.Text
		MF.gapcosts = cbGapcosts.Text
		' Filter is stored as 1 or 0, which matches the = 1 tests in Load and Default.
		MF.filter = IIf(chkFilter.Checked, 1, 0)
		MF.addoption = txtOption.Text
		MF.EverChangedFlag = True
	End Sub
End Class
