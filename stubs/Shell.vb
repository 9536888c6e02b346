''' <summary>
''' Stand-in for Shell (Microsoft.VisualBasic.Interaction.Shell, Visual Basic's run-time library)
''' under Mono, which starts the first word of a line as a program and throws for a batch file. On
''' Windows a line whose program is a batch file runs in the command interpreter: here it goes to
''' %COMSPEC% /c followed by the line (stubs/cmd), handed over whole as one argument. Every other
''' line goes on to Interaction.Shell unchanged. The program's own unqualified Shell calls reach
''' this module before the imported one.
''' </summary>
Module ShellStandIn
    Function Shell(ByVal PathName As String, Optional ByVal Style As AppWinStyle = AppWinStyle.MinimizedFocus, _
                   Optional ByVal Wait As Boolean = False, Optional ByVal Timeout As Integer = -1) As Integer
        Dim program As String = Text.RegularExpressions.Regex.Match(PathName, "^\s*(""[^""]*""|\S*)").Groups(1).Value
        If Not program.Trim(""""c).ToLower().EndsWith(".bat") Then Return Interaction.Shell(PathName, Style, Wait, Timeout)
        Dim p As Process = Process.Start(New ProcessStartInfo(Environ("COMSPEC"), "/c '" & PathName.Replace("'", "'\''") & "'") With {.UseShellExecute = False})
        If Wait AndAlso p.WaitForExit(Timeout) Then Return 0
        Return p.Id
    End Function
End Module
