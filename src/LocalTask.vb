Option Strict Off
Option Explicit On 
'
'Class for Task Manager
'
Public Class LocalTask
	Inherits System.Windows.Forms.Control

#Region "Public members"
	Public Event RaiseErr(ByVal which As Integer, ByVal num As Integer)
	Public Event UpdateSB(ByVal which As Integer, ByVal num As Integer)
#End Region
#Region "Private members"
	'
	'defines
	'
	Const ThreadSleepTime As Integer = 1000 '1 sec
	Const ErrWaitTime As Integer = 1000     'for try again
	Const errString As String = "ERROR"
	'
	'public members
	'
	Friend blastexe As String
	Friend sbPostData As System.Text.StringBuilder
	Friend jobdir As String
	Friend bsjfile As String
	Friend ridext As String
	Friend outputext As String
	Friend xmlext As String
	Friend fastaext As String
	Friend jobdir_rid As String
	Friend jobdir_output As String
	Friend jobdir_xml As String

#End Region
#Region "Local Task"
	''' <summary>
	''' Runs queued queries one after another until GetNextData returns a negative number. Each
	''' query n gets a command line of blastexe, sbPostData and quoted input, output and XML paths
	''' named after n. The input file is deleted when the program exits, and the query is counted as
	''' finished.
	''' </summary>
	Public Sub LocalJob()
		Dim proc As String
		Dim n As Integer
		Dim max As Integer
		Dim ctr As Integer = 0
		max = 0
		' max is never changed, so UpdateSB(1, ...) passes -1 here and 0 after every job.
		RaiseEvent UpdateSB(1, max - 1)

		n = Startup.BSForm.GetNextData
		Do Until n < 0
			' Each path is wrapped in Chr(34) so folders with spaces stay one argument. Example
			' for n = 3: -i "jobdir\jobdir_rid\3" with fastaext appended.
			Dim blast_options As String = " -i "
			blast_options &= Chr(34)
			blast_options &= jobdir
			blast_options &= "\"
			blast_options &= jobdir_rid
			blast_options &= "\"
			blast_options &= Convert.ToString(n)
			blast_options &= fastaext
			blast_options &= Chr(34)
			blast_options &= " -o "
			blast_options &= Chr(34)
			blast_options &= jobdir
			blast_options &= "\"
			blast_options &= jobdir_output
			blast_options &= "\"
			blast_options &= Convert.ToString(n)
			blast_options &= outputext
			blast_options &= Chr(34)
			blast_options &= " -x "
			blast_options &= Chr(34)
			blast_options &= jobdir
			blast_options &= "\"
			blast_options &= jobdir_xml
			blast_options &= "\"
			blast_options &= Convert.ToString(n)
			blast_options &= xmlext
			blast_options &= Chr(34)
			Dim post_options As String = sbPostData.ToString
			proc = blastexe & " " & post_options & blast_options
			RaiseEvent UpdateSB(0, n)
			' With Wait set to True, Shell blocks this thread until the process exits, so one
			' LocalJob call never overlaps its jobs.
			Shell(proc, AppWinStyle.Hide, True)
			RemoveData(n)
			Startup.BSForm.IncFinished()
			RaiseEvent UpdateSB(1, max)
			n = Startup.BSForm.GetNextData
		Loop
		RaiseEvent UpdateSB(2, 1)
	End Sub

	''' <summary>
	''' The path is built the same way as the -i argument, so the file read by the finished job is
	''' removed.
	''' </summary>
	Private Sub RemoveData(ByVal job As Integer)
		Dim fastaname As String
		fastaname = jobdir & "\" & _
		jobdir_rid & _
		"\" & _
		Convert.ToString(job) & fastaext
		IO.File.Delete(fastaname)
	End Sub
#End Region
End Class
