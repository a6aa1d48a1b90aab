Public Module SharedCode
    Function ElapsedNanoSeconds(ByVal watch As Stopwatch) As Long
        ' Converting to Double before multiplying keeps ticks times 1e9 from overflowing Long. At
        ' 10,000,000 ticks per second, 25 ticks give 2,500 ns.
        Return CDbl(watch.ElapsedTicks) * 1000000000 / Stopwatch.Frequency
    End Function

    Public Function ElapsedMicroSeconds(ByVal watch As Stopwatch) As Long
        ' At 10,000,000 ticks per second, 25 ticks give 2.5, which becomes 2 when rounded to Long.
        Return watch.ElapsedTicks * 1000000L / Stopwatch.Frequency
    End Function

    ' ===================================================================
    ' * ReplaceWithStringComparison function
    ' *
    ' * Replace each substring of this string that matches the given sub with the given replacement. The string is processed using the specified StringComparison method.
    ' * This is used like REPLACE function in .Net.
    ' *
    ' * <param name="originalString">string that is having the substring replaced</param>
    ' * <param name="oldValue">substring that is being replaced</param>
    ' * <param name="newValue">value that is replacing the substring</param>
    ' * <param name="comparisonType">StringComparison used in the Replace</param>
    ' * <returns>
    ' * If no substring of this instance matches sub, then a copy of the original string is returned.
    ' * </returns>
    ' * 
    ' * ===============================================================
    Public Function ReplaceWithStringComparison(ByVal originalString As String, ByVal oldValue As String, ByVal newValue As String, ByVal comparisonType As StringComparison) As String
            Dim startingPos As Integer = 0
            Do
                startingPos = originalString.IndexOf(oldValue, startingPos, comparisonType)
                If startingPos <> -1 Then
                    originalString = originalString.Substring(0, startingPos) + newValue + originalString.Substring(startingPos + oldValue.Length)
                    ' Searching resumes after the inserted text, so a newValue that contains
                    ' oldValue is not matched again.
                    startingPos += newValue.Length
                Else
                    Exit Do
                End If
            Loop
            Return originalString
        End Function

    ''' <summary>
    ''' The seconds as a time of day on 1 January of year 1, for display as HH:mm:ss.
    ''' </summary>
    Public Function SecondsToTime(ByVal seconds As Long) As Date
        Return Date.MinValue.AddSeconds(seconds)
    End Function

    Public Sub InvokeIfRequired(ByVal control As Control, ByVal action As Action)
        If control.InvokeRequired Then
            control.Invoke(action)
        Else
            action()
        End If
    End Sub

    Public Sub ForEach(Of T)(ByVal items As IEnumerable(Of T), ByVal action As Action(Of T))
        For Each item As T In items
            action(item)
        Next
    End Sub

    ''' <summary>
    ''' Writes the error with program, system and call stack to LogError.txt in the current folder
    ''' (the program works in its user folder) and tells the user where it is.
    ''' </summary>
    Public Sub HandleError(ByVal e As Exception)
        Dim text As String = String.Format("{0}{1}{2}, 64 bit:{3}{1}Error occurred at: {4}{1}{5}{1}{1}Call Stack before the runtime error:{6}",
                                           SharedLib.AppInfo(), vbCrLf, Environment.OSVersion, Environment.Is64BitOperatingSystem, Now, SharedLib.FlattenExceptionForLogging(e), SharedLib.CallStackString())
        Dim fileName As String = IO.Path.Combine(Environment.CurrentDirectory, "LogError.txt")
        SharedLib.LogError(fileName, text)
        MsgBox($"An error has occurred. {vbCrLf}{vbCrLf}See {fileName}")
    End Sub

End Module
