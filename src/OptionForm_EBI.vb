' Lets the user edit EBI search options that are held on the owning MainForm. On load, the matrix,
' strand and filter combos get DNA or protein choices according to the owner's dbtype, and every
' combo then selects the owner's current value. The Default button reselects the MainForm shared
' defaults, and OK copies all selections back to the owner. Owner must be a MainForm before the
' form loads, because each handler casts it and reads from it. Option Strict Off lets the Object
' values from SelectedItem be assigned to the owner's fields without explicit casts.
Option Strict Off
Option Explicit On
Public Class OptionForm_EBI
	Inherits System.Windows.Forms.Form

#Region "初期値設定"
	''' <summary>
	''' Choice lists for the three combos whose content depends on the sequence type; the other
	''' combos are not filled here.
	''' </summary>
	Dim DNAMatrix_EBI() As String = {"default", "identity.4.2", "identity.4.4"}
	Dim ProteinMatrix_EBI() As String = {"blosum62", "blosum30", "blosum35", "blosum40", "blosum45", _
	"blosum50", "blosum65", "blosum70", "blosum75", "blosum80", "blosum85", "blosum90", "blosum100", _
	"GONNET", "pam10", "pam20", "pam30", "pam40", "pam50", _
	"pam60", "pam70", "pam80", "pam90", "pam100", "pam110", _
	"pam120", "pam130", "pam140", "pam150", "pam160", "pam170", _
	"pam180", "pam190", "pam200", "pam210", "pam220", "pam230", _
	"pam240", "pam250", "pam260", "pam270", "pam280", "pam290", _
	"pam300", "pam310", "pam320", "pam330", "pam340", "pam350", _
	"pam360", "pam370", "pam380", "pam390", "pam400", "pam410", _
	"pam420", "pam430", "pam440", "pam450", "pam460", "pam470", _
	"pam480", "pam490", "pam500"}

	Dim DNAStrand_EBI() As String = {"both", "top", "bottom"}
	''' <summary>
	''' Protein searches offer a single strand choice, so cbStrand holds only "none".
	''' </summary>
	Dim ProteinStrand_EBI() As String = {"none"}

	Dim DNAFilter_EBI() As String = {"none", "dust"}
	Dim ProteinFilter_EBI() As String = {"none", "seg", "xnu", "seg+xnu"}
#End Region

	Private Sub OptionForm_EBI_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Dim MF As MainForm = CType(Owner, MainForm)
		Dim dbtype As Integer = MF.dbtype
		If dbtype = MainForm.DbTypeEnum.dna Then
			cbMatrix.Items.AddRange(DNAMatrix_EBI)
			cbStrand.Items.AddRange(DNAStrand_EBI)
			cbFilter.Items.AddRange(DNAFilter_EBI)
		Else
			cbMatrix.Items.AddRange(ProteinMatrix_EBI)
			cbStrand.Items.AddRange(ProteinStrand_EBI)
			cbFilter.Items.AddRange(ProteinFilter_EBI)
		End If
		' The lists are added first because SelectedItem can only pick an item already in the
		' combo.
		cbMatrix.SelectedItem = MF.Matrix_EBI
		cbStrand.SelectedItem = MF.Strand_EBI
		' Numeric settings are converted with CStr so they compare equal to the string items of
		' these combos.
		cbEXP.SelectedItem = CStr(MF.Exp_EBI)
		cbFilter.SelectedItem = MF.Filter_EBI
		cbViewFilter.SelectedItem = MF.Viewfilter_EBI
		cbSensitibity.SelectedItem = MF.Sensitibity_EBI
		cbStats.SelectedItem = MF.Stats_EBI
		cbTop.SelectedItem = CStr(MF.Topcombo_EBI)
		cbScores.SelectedItem = CStr(MF.Scores_EBI)
		cbAlign.SelectedItem = CStr(MF.Align_EBI)
	End Sub

	''' <summary>
	''' Only changes what is shown; nothing reaches the owner until OK is clicked.
	''' </summary>
	Private Sub btnDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDefault.Click
		Dim dbtype As Int32 = CType(Owner, MainForm).dbtype
		If dbtype = MainForm.DbTypeEnum.dna Then
			cbMatrix.SelectedItem = MainForm.default_DNAMatrix
			cbStrand.SelectedItem = MainForm.default_DNAStrand
			cbFilter.SelectedItem = MainForm.default_DNAFilter
		Else
			cbMatrix.SelectedItem = MainForm.default_ProteinMatrix
			cbStrand.SelectedItem = MainForm.default_ProteinStrand
			cbFilter.SelectedItem = MainForm.default_ProteinFilter
		End If
		cbEXP.SelectedItem = CStr(MainForm.default_expthr)
		cbViewFilter.SelectedItem = MainForm.default_viewfilter
		cbSensitibity.SelectedItem = MainForm.default_sensitibity
		cbStats.SelectedItem = MainForm.default_stats
		cbTop.SelectedItem = CStr(MainForm.default_topcombo)
		cbScores.SelectedItem = CStr(MainForm.default_scores)
		cbAlign.SelectedItem = CStr(MainForm.default_align)
	End Sub

	Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
		Dim MF As MainForm = CType(Owner, MainForm)

		MF.Matrix_EBI = cbMatrix.SelectedItem
		MF.Strand_EBI = cbStrand.SelectedItem
		MF.Filter_EBI = cbFilter.SelectedItem
		MF.Exp_EBI = CType(cbEXP.SelectedItem, String)
        MF.Viewfilter_EBI = cbViewFilter.SelectedItem
        MF.Sensitibity_EBI = cbSensitibity.SelectedItem
        MF.Stats_EBI = cbStats.SelectedItem
        MF.Topcombo_EBI = cbTop.SelectedItem
        MF.Scores_EBI = cbScores.SelectedItem
        MF.Align_EBI = cbAlign.SelectedItem
        ' Set on every OK, even when no selection was changed.
        MF.EverChangedFlag = True
    End Sub
End Class
