Module sharedCode
    Function ElapsedNanoSeconds(ByVal watch As Stopwatch) As Long
        ' Converting to Double before multiplying keeps ticks times 1e9 from overflowing Long. At
        ' 10,000,000 ticks per second, 25 ticks give 2,500 ns.
        Return CDbl(watch.ElapsedTicks) * 1000000000 / Stopwatch.Frequency
    End Function

    Function ElapsedMicroSeconds(ByVal watch As Stopwatch) As Long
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
    Function ReplaceWithStringComparison(ByVal originalString As String, ByVal oldValue As String, ByVal newValue As String, ByVal comparisonType As StringComparison) As String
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


End Module
