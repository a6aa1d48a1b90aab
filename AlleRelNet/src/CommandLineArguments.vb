Namespace AlleRel.Net
''' <summary>
''' The program's command line: arguments of the form /Name=value (or -Name=value), names in any
''' case, e.g. "/UserDir=D:\Logs" and "/Ini=Field Day.ini". Kept apart from the big modules so the
''' start can read it before anything else is set up.
''' </summary>
Module CommandLineArguments

    ''' <summary>
    ''' True, with the value, when the program was started with the named argument; the first one
    ''' given counts.
    ''' </summary>
    Public Function TryGetCommandLineArgumentValue(ByVal name As String, ByRef value As String) As Boolean
        Dim args() As String = Environment.GetCommandLineArgs()
        ' Entry 0 is the program itself.
        For i As Integer = 1 To args.Length - 1
            Dim arg As String = args(i).Trim()
            If arg.Length > 1 AndAlso (arg(0) = "/"c OrElse arg(0) = "-"c) Then
                Dim eq As Integer = arg.IndexOf("="c)
                If eq > 1 AndAlso String.Equals(arg.Substring(1, eq - 1), name, StringComparison.OrdinalIgnoreCase) Then
                    value = arg.Substring(eq + 1).Trim(""""c)
                    Return True
                End If
            End If
        Next
        Return False
    End Function

End Module
End Namespace
