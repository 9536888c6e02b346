Option Strict Off
Option Explicit On 
Imports System.IO.Path
Partial Public Class MainForm
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Goes into slot 0 of a local database list when no database file is found. Callers test slot
	''' 0 before adding the list.
	''' </summary>
	Private Const nodb As String = "NO DB"

	Public Enum DbTypeEnum
		dna
		protein
	End Enum

	''' <summary>
	''' Writes alignTable as CSV. The first line holds "Query Desc" and every column name, and each
	''' row then follows, led by the query description.
	''' </summary>
	Private Sub mnuFileExportOne_Click( _
	ByVal sender As System.Object,  _
	ByVal e As System.EventArgs) _
	Handles mnuFileExportOne.Click

		SaveFileDialog1.Filter =  _
			"CSV File (*.csv)|*.csv"
		SaveFileDialog1.DefaultExt = "csv"
		SaveFileDialog1.FilterIndex = 1
		Dim sw As System.IO.StreamWriter = Nothing
		Try
			If SaveFileDialog1.ShowDialog() _
			 = DialogResult.OK Then
				Dim filename As String = _
							SaveFileDialog1.FileName
				sw = New System.IO.StreamWriter( _
				filename)
				Dim col As DataColumn
				Dim row As DataRow
				Dim line As System.Text.StringBuilder
				line = New System.Text.StringBuilder("")
				'write headings
				line.Append("""")
				line.Append("Query Desc")
				line.Append("""")
				line.Append(",")
				For Each col In alignTable.Columns
					line.Append("""")
					line.Append(col.ColumnName)
					line.Append("""")
					line.Append(",")
				Next
				' Drops the comma left after the last heading.
				line.Remove(line.ToString.Length - 1, 1)
				sw.WriteLine(line.ToString)

				'write data lines
				For Each row In alignTable.Rows
					line = New System.Text.StringBuilder("")
					line.Append("""")
					line.Append(Replace(Qdesc, """", """"""))
					line.Append("""")
					line.Append(",")
					For Each col In alignTable.Columns
						'Add quot to
						'ID, Accession, Descriptions column's data
						If col.ColumnName = "ID" Or _
						col.ColumnName = "Accession" Or _
						col.ColumnName = "Definition" _
						Then
							line.Append("""")
						End If
						' A quote in the data is doubled, as CSV reads it back.
						line.Append(Replace(row(col).ToString(), """", """"""))
						If col.ColumnName = "ID" Or _
						col.ColumnName = "Accession" Or _
						col.ColumnName = "Definition" _
						Then
							line.Append("""")
						End If
						line.Append(",")
					Next
					line.Remove(line.ToString.Length - 1, 1)
					sw.WriteLine(line.ToString)
				Next
				sw.Close()
			End If
		Catch ex As Exception
			' The writer is closed on failure as well, but a partly written file is left in place.
			If Not sw Is Nothing Then sw.Close()
			MsgBox("Failed to export file" & vbCrLf & ex.Message, _
				MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, _
				program_name)
		End Try
	End Sub

	''' <summary>
	''' Same layout as mnuFileExportOne_Click, but a heading line and rows are written for every
	''' output page counted by CountOutput.
	''' </summary>
	Private Sub mnuFileExportAll_Click( _
	ByVal sender As System.Object,  _
	ByVal e As System.EventArgs) _
	Handles mnuFileExportAll.Click
	
		SaveFileDialog1.Filter =  _
			"CSV File (*.csv)|*.csv"
		SaveFileDialog1.DefaultExt = "csv"
		SaveFileDialog1.FilterIndex = 1
		Dim sw As System.IO.StreamWriter = Nothing
		Try
			If SaveFileDialog1.ShowDialog() _
			 = DialogResult.OK Then
				Dim filename As String = _
							SaveFileDialog1.FileName
				sw = New System.IO.StreamWriter( _
				filename)
				Dim col As DataColumn
				Dim row As DataRow
				Dim line As System.Text.StringBuilder
				Dim pages As Integer = CountOutput()
				Dim n As Integer
				For n = 0 To pages - 1
					' SetupResults replaces alignTable and Qdesc, so each page carries its own
					' query description.
					SetupResults(n)
					line = New System.Text.StringBuilder("")
					'write headings
					line.Append("""")
					line.Append("Query Desc")
					line.Append("""")
					line.Append(",")
					For Each col In alignTable.Columns
						line.Append("""")
						line.Append(col.ColumnName)
						line.Append("""")
						line.Append(",")
					Next
					line.Remove(line.ToString.Length - 1, 1)
					sw.WriteLine(line.ToString)

					'write data lines
					For Each row In alignTable.Rows
						line = New System.Text.StringBuilder("")
						line.Append("""")
						line.Append(Replace(Qdesc, """", """"""))
						line.Append("""")
						line.Append(",")
						For Each col In alignTable.Columns
							'Add quot to
							'ID, Accession, Descriptions column's data
							If col.ColumnName = "ID" Or _
							col.ColumnName = "Accession" Or _
							col.ColumnName = "Definition" _
							Then
								line.Append("""")
							End If
							line.Append(Replace(row(col).ToString(), """", """"""))
							If col.ColumnName = "ID" Or _
							col.ColumnName = "Accession" Or _
							col.ColumnName = "Definition" _
							Then
								line.Append("""")
							End If
							line.Append(",")
						Next
						line.Remove(line.ToString.Length - 1, 1)
						sw.WriteLine(line.ToString)
					Next
				Next
				sw.Close()
				' Page 0 is reloaded so the view shows the first result again. An exception skips
				' this, leaving the last page read loaded.
				SetupResults(0)
			End If
		Catch ex As Exception
			If Not sw Is Nothing Then sw.Close()
			MsgBox("Failed to export file" & vbCrLf & ex.Message, _
				MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, _
				program_name)
		End Try
	End Sub
	Private Sub SetupResults(ByVal n As Integer)
		' NCBI and Local results are read by one XML reader and EBI results by another. With no
		' source checked, nothing is read.
		If radNCBI.Checked Or radLocal.Checked Then
			ReadNCBIXML(n)
		ElseIf radEBIWU.Checked Then
			ReadWUXML(n)
		End If
	End Sub

	Private Sub ContextUndo_Click( _
	ByVal sender As System.Object,  _
	ByVal e As System.EventArgs) _
	Handles ContextUndo.Click
		' Each context command acts only while tbxSeq holds focus and does nothing for other
		' controls.
		If ActiveControl.Name = "tbxSeq" Then
			Dim tbx As RichTextBox = ActiveControl
			tbx.Undo()
		End If
	End Sub

	Private Sub ContextCut_Click( _
	ByVal sender As System.Object,  _
	ByVal e As System.EventArgs) _
	Handles ContextCut.Click
		If ActiveControl.Name = "tbxSeq" Then
			Dim tbx As RichTextBox = ActiveControl
			tbx.Cut()
		End If
	End Sub

	Private Sub ContextPaste_Click( _
	ByVal sender As System.Object,  _
	ByVal e As System.EventArgs) _
	Handles ContextPaste.Click
		If ActiveControl.Name = "tbxSeq" Then
			Dim tbx As RichTextBox = ActiveControl
			tbx.Paste()
		End If
	End Sub

	Private Sub ContextSelectAll_Click( _
	ByVal sender As System.Object,  _
	ByVal e As System.EventArgs) _
	Handles ContextSelectAll.Click
		If ActiveControl.Name = "tbxSeq" Then
			Dim tbx As RichTextBox = ActiveControl
			tbx.SelectAll()
		End If
	End Sub

	Private Sub ContextCopy_Click( _
	ByVal sender As System.Object,  _
	ByVal e As System.EventArgs) _
	Handles ContextCopy.Click
		If ActiveControl.Name = "tbxSeq" Then
			Dim tbx As RichTextBox = ActiveControl
			tbx.Copy()
		End If
	End Sub

	Private Sub ContextDelete_Click( _
	ByVal sender As System.Object,  _
	ByVal e As System.EventArgs) _
	Handles ContextDelete.Click
		If ActiveControl.Name = "tbxSeq" Then
			Dim tbx As RichTextBox = ActiveControl
			' Delete clears the selection without touching the clipboard.
			tbx.SelectedText = ""
		End If
	End Sub

	Private Sub radLocal_CheckedChanged( _
	ByVal sender As System.Object, _
	ByVal e As System.EventArgs) Handles radLocal.CheckedChanged
		' When LocalBlast is missing, the search falls back to NCBI. Unchecking radLocal re-enters
		' this handler, which then loads the NCBI list.
		If radLocal.Checked And Not _
				IO.File.Exists(LocalBlast) Then
			radLocal.Checked = False
			radNCBI.Checked = True
			MsgBox(LocalBlast & _
				" is not found." & vbCrLf & _
				"Start Installer again to fix this problem.", _
			MsgBoxStyle.OKOnly + _
			MsgBoxStyle.Critical, _
			program_name)
			Exit Sub
		End If
		cbDbname_NCBI.Enabled = True
		'get the value of dbname list for Local BLAST
		CreateDBList()
		'add dbname list for local Blast
		cbDbname_NCBI.Items.Clear()
		If radLocal.Checked Then
			_localmachine = True
			If db_org_type = DbTypeEnum.dna _
			Then
				' A list whose slot 0 is nodb is not added, so cbDbnameOK finds the list empty and
				' warns.
				If dnadbname_local(0) = nodb Then
				Else
					cbDbname_NCBI.Items.AddRange( _
					dnadbname_local)
				End If
			Else
				If proteindbname_local(0) = nodb Then
				Else
					cbDbname_NCBI.Items.AddRange( _
					proteindbname_local)
				End If
			End If
		Else
			' This branch also runs when radLocal is being unchecked, whichever source is chosen
			' next.
			_localmachine = False
			'add dbname list for NCBI Blast
			If db_org_type = DbTypeEnum.dna _
			Then
				cbDbname_NCBI.Items.AddRange(dnadbname_NCBI)
			Else
				cbDbname_NCBI.Items.AddRange( _
				proteindbname_NCBI)
			End If
		End If
		cbDbnameOK()
		' Any switch of source marks the job as changed.
		EverChanged = True
	End Sub
	''' <summary>
	''' With an empty list, the database and genetic code controls are hidden, a warning is shown,
	''' and the search falls back to NCBI. Otherwise the first database is selected, and the genetic
	''' code shows only for tblastx or blastx outside EBI.
	''' </summary>
	Private Sub cbDbnameOK()
		If cbDbname_NCBI.Items.Count = 0 Then
			cbDbname_NCBI.Visible = False
			cbGeneticCode.Visible = False
			Label2.Visible = False
			Dim msg As String = _
"No database for Local search found.  " & _
"Download or Create database from Tools menu."
			MsgBox(msg, _
				MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, _
				program_name)
			' Unchecking radLocal re-enters radLocal_CheckedChanged, which loads NCBI names before
			' radNCBI is checked.
			radLocal.Checked = False
			radNCBI.Checked = True
		Else
			cbDbname_NCBI.Visible = True
			cbDbname_NCBI.SelectedIndex = 0
			If (radTblastx_NCBI.Checked Or _
			radBlastx_NCBI.Checked) AndAlso Not _
			radEBIWU.Checked Then
				'for NCBI tblastx and blast
				cbGeneticCode.Visible = True
				Label2.Visible = True
			End If
		End If
	End Sub

	''' <summary>
	''' Fills dnadbname_local from .nsq files and proteindbname_local from .psq files in
	''' DB_directory, keeping only base names. Example: "C:\db\est.nsq" becomes "est".
	''' </summary>
	Private Sub CreateDBList()
		Dim dnadbfiles() As String = _
			IO.Directory.GetFiles( _
			DB_directory, _
			"*.nsq")
		Dim p As String
		Dim ix As Integer
		Dim output As String
		Dim dnapath As String

		Dim proteindbfiles() As String = _
			IO.Directory.GetFiles( _
			DB_directory, _
			"*.psq")
		Dim proteinpath As String
		' With no files the array keeps its size, and only slot 0 is set to nodb.
		If dnadbfiles.Length > 0 Then
			ReDim dnadbname_local( _
			dnadbfiles.Length - 1)
			ix = 0
			For Each p In dnadbfiles
				'retrieve filename from the fullpath (under Mono the folder ends in "/")
				output = _
				System.Text.RegularExpressions.Regex. _
				Replace(p, ".nsq$", "")
				dnapath = _
				output. _
				Substring(output.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1)
				dnadbname_local(ix) = dnapath
				ix += 1
			Next
		Else
			dnadbname_local(0) = nodb
		End If
		'for Local protein DBs
		If proteindbfiles.Length > 0 Then
			ReDim proteindbname_local( _
			proteindbfiles.Length - 1)
			ix = 0
			For Each p In proteindbfiles
				'retrieve filename from the fullpath (under Mono the folder ends in "/")
				output = _
				System.Text.RegularExpressions.Regex. _
				Replace(p, ".psq$", "")
				proteinpath = _
				output. _
				Substring(output.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1)
				proteindbname_local(ix) = _
				proteinpath
				ix += 1
			Next
Else
			proteindbname_local(0) = nodb
		End If
	End Sub

	Private Sub mnuToolDBCreate_Click( _
	ByVal sender As System.Object, _
	ByVal e As System.EventArgs) _
	Handles mnuToolDBCreate.Click
		Dim f As New FormatdbForm
		f.ShowDialog(Me)
	End Sub

	Private Sub mnuToolDBDownload_Click( _
	ByVal sender As System.Object,  _
	ByVal e As System.EventArgs) _
	Handles mnuToolDBDownload.Click
		Dim w As New DBDownloadForm
		w.ShowDialog(Me)
	End Sub

	Private Sub mnuToolDBMaint_Click( _
	ByVal sender As System.Object, _
	ByVal e As System.EventArgs) _
	Handles mnuToolDBMaint.Click
		Dim m As New DBMaintainForm
		m.ShowDialog(Me)
	End Sub

	Private Sub radNCBI_CheckedChanged( _
ByVal sender As System.Object, _
ByVal e As System.EventArgs) Handles radNCBI.CheckedChanged
		' Unchecking NCBI does nothing here. The list is refilled by the handler of the source
		' being checked.
		If radNCBI.Checked Then
			cbDbname_NCBI.Enabled = True
			cbDbname_NCBI.Visible = True
			cbDbname_NCBI.Items.Clear()
			If db_org_type = DbTypeEnum.dna _
			Then
				cbDbname_NCBI.Items.AddRange( _
				dnadbname_NCBI)
			Else
				cbDbname_NCBI.Items.AddRange( _
				proteindbname_NCBI)
			End If
			cbDbname_NCBI.SelectedIndex = 0
			' This branch can only show the genetic code controls, never hide them.
			If radTblastx_NCBI.Checked Or _
			radBlastx_NCBI.Checked Then
				cbGeneticCode.Visible = True
				Label2.Visible = True
			End If
		End If
	End Sub

	Private Sub radEBIWU_CheckedChanged( _
	ByVal sender As System.Object,  _
	ByVal e As System.EventArgs) _
	Handles radEBIWU.CheckedChanged
		' EBI always hides the genetic code choice, whatever program is chosen.
		If radEBIWU.Checked Then
			cbDbname_NCBI.Enabled = True
			cbDbname_NCBI.Items.Clear()
			If db_org_type = DbTypeEnum.dna _
			Then
				cbDbname_NCBI.Items.AddRange( _
				dnadbname_EBI)
			Else
				cbDbname_NCBI.Items.AddRange( _
				proteindbname_EBI)
			End If
			cbDbname_NCBI.SelectedIndex = 0
			cbGeneticCode.Visible = False
			Label2.Visible = False
		End If
	End Sub

	Public Delegate Sub DetectTimerDelegate(ByVal num As Integer)

	Public Enum FastaTypeEnum
		dna
		protein
		mixed
		invalidchar
	End Enum

	Public Structure HighScoringPair
		Public hitnum As Integer
		Public hspnum As Integer
		Public score As Single
		Public evalue As Double
		Public identity As Integer
		Public Qfrom As Integer
		Public Qto As Integer
		Public Hfrom As Integer
		Public Hto As Integer
	End Structure

	Public Delegate Sub RaiseErrDelegate(ByVal which As Integer, ByVal num As Integer)
	Public Delegate Sub UpdateSBDelegate(ByVal which As Integer, ByVal num As Integer)
	Public Delegate Sub UpdateSSDelegate(ByVal which As Integer, ByVal num As Integer)

	Public Structure pageRange
		Public fromthis As Integer
		Public tothis As Integer
	End Structure

End Class
