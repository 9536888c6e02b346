Imports System.Text
Imports System.Text.RegularExpressions
Imports System.IO

Public Class SplitFasta

    ''' <summary>
    ''' Raised with which = 0 and num = 0 before splitting starts, and with which = 1 and the number
    ''' of chunks once every file has been attempted.
    ''' </summary>
    Public Delegate Sub UpdateSSEventHandler(ByVal which As Integer, ByVal num As Integer)
    Public Event UpdateSS As UpdateSSEventHandler

    ''' <summary>
    ''' Whole multi-FASTA text to split; jobdir, jobdir_rid and fastaext must also be set before
    ''' SplitMultiFasta, as they form the output folder and file suffix.
    ''' </summary>
    Friend seq As String
    Friend jobdir As String
    Friend bsjfile As String
    Friend fastaext As String
    Friend jobdir_rid As String

    Public Sub New()

    End Sub

    Public Sub SplitMultiFasta()

        Dim minArray() As String
        Dim intArray() As Integer
        Dim fcount As Integer
        Dim fastaArray() As String
        Dim membercount As Object
        Dim line As String
        Dim doneflag As Boolean
        Dim fastastr As StringBuilder

        RaiseEvent UpdateSS(0, 0)
        ClearFiles()
        ' Boundaries arrive as line indices such as "0 2 4"; chunk k covers lines intArray(k) to
        ' intArray(k+1)-1, so there is one chunk fewer than boundaries.
        minArray = Split(GetDescLine, " ")
        ReDim intArray(UBound(minArray))
        For stc As Integer = 0 To UBound(minArray)
            intArray(stc) = Convert.ToInt32(minArray(stc))
        Next
        ReDim fastaArray(UBound(minArray) - 1)
        membercount = 0
        fcount = 0
        doneflag = False

        Dim mseq As StringReader = New StringReader(seq)
        fastastr = New StringBuilder("")

        line = mseq.ReadLine
        Do
            If Not doneflag And (membercount >= intArray(fcount)) Then doneflag = True
            If doneflag Then
                line &= vbCrLf
                fastastr.Append(line)
            End If
            If doneflag And (membercount >= intArray(fcount + 1) - 1) Then
                fastaArray(fcount) = fastastr.ToString
                fastastr.Remove(0, fastastr.Length)
                doneflag = False
                fcount += 1
                If fcount > UBound(intArray) Then Exit Do
            End If
            line = mseq.ReadLine
            membercount += 1

        Loop Until line Is Nothing

        mseq.Close()

        Dim outStream As StreamWriter
        Dim splitFile As String
        For fc As Integer = 0 To UBound(fastaArray)
            splitFile = jobdir & "\" & jobdir_rid & "\" & Convert.ToString(fc) & fastaext
            Try
                outStream = New StreamWriter(splitFile)
                outStream.Write(fastaArray(fc))
                outStream.Close()
            Catch exn1 As Exception
                ' A file that cannot be written is reported and skipped, and the remaining chunks
                ' are still written.
                MsgBox("Faled to split Fasta" & vbCrLf & exn1.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "BlastStation2")
            End Try
        Next fc
        RaiseEvent UpdateSS(1, fastaArray.Length)

    End Sub

    ''' <summary>
    ''' Empties the output folder first so that files from an earlier split with more chunks don't
    ''' remain beside the new ones.
    ''' </summary>
    Private Sub ClearFiles()

        For Each fn As String In System.IO.Directory.GetFiles(jobdir & "\" & jobdir_rid & "\", "*")
            File.Delete(fn)
        Next

    End Sub

    Private Function GetDescLine() As String

        Dim fcount As Integer = 0
        Dim line As String
        Dim fbuffer As StringBuilder = New StringBuilder("")

        Dim mseq As StringReader = New StringReader(seq)

        line = mseq.ReadLine
        Do
            If Regex.IsMatch(line, "^>") Then
                fbuffer.Append(" " & Convert.ToString(fcount))
            End If
            line = mseq.ReadLine
            fcount += 1
        Loop Until line Is Nothing

        mseq.Close()
        If fbuffer.ToString = "" Then fbuffer.Append(" 0")
        If fbuffer.ToString.Substring(0, 2) <> " 0" Then fbuffer.Insert(0, " 0")
        fbuffer.Append(" " & Convert.ToString(fcount))

        Return LTrim(fbuffer.ToString)

    End Function

End Class
