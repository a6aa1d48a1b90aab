' Classifies an incoming spot by querying earlier spots stored in SQLite through PacketDb.
' SpotQuality picks a table, stores its name in the shared TableName field, then tries IsGoodSpot,
' IsGoodCallNewFreq and IsBustedSpot in that order, returning the first category that matches and
' NewSpot otherwise. IsBustedSpot relies on IsSimilarSpot, an edit-distance comparison of
' callsigns. A nonzero t switches every query to the PacketSpotTest table, where rows are filtered
' by a numeric TS and by nr instead of by timestamp and band, and TestSpotQualityFilter replays
' that table through SpotQuality.
Imports System.Data.SQLite

Namespace AlleRel.Net
Public Class CYLAVEX_Filter

#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
    ''' <summary>
    ''' Shared between calls: SpotQuality sets it and the three Is* queries read it, so calling an
    ''' Is* method directly uses whichever table the last SpotQuality call chose.
    ''' </summary>
    Dim TableName As String = "PacketSpots"
    ''' <summary>
    ''' GoodSpot is the first member and so has the value 0, which is what the live-table queries
    ''' match with SpotQuality = 0.
    ''' </summary>
    Enum PacketSpotQuality
        GoodSpot
        GoodCallNewFreq
        BustedSpot
        NewSpot
    End Enum
    Function SpotQuality(callsign As String, ts As Date, freq As Double, Optional t As Int32 = 0, Optional nr As Int32 = 0) As PacketSpotQuality
        ' t = 0 means live mode against PacketSpots; any other t selects PacketSpotTest and is
        ' also passed on as the numeric time bound for the test queries.
        If t = 0 Then
            TableName = "PacketSpots"
        Else
            TableName = "PacketSpotTest"
        End If
        If nr = 189 Then
            TableName = TableName
        End If
        ' Order matters: a callsign already seen near this frequency is GoodSpot even if other
        ' similar calls exist, and the busted check runs only when neither earlier check holds.
        Try
            If IsGoodSpot(callsign, ts, freq, t, nr) Then Return PacketSpotQuality.GoodSpot
            If IsGoodCallNewFreq(callsign, ts, freq, t, nr) Then Return PacketSpotQuality.GoodCallNewFreq
            If IsBustedSpot(callsign, ts, freq, t, nr) Then
                Return PacketSpotQuality.BustedSpot
            End If
            Return PacketSpotQuality.NewSpot
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
        ' Reached only after an exception; -1 is not one of the four members, so SQtoCT1BOHSQ maps
        ' it to "Unknown spot quality".
        Return CType(-1, PacketSpotQuality)
    End Function
    Function IsGoodSpot(callsign As String, ts As Date, freq As Double, t As Int32, nr As Int32) As Boolean
        '
        '   Returns True if this is some other spot of this callsign on this frequency in the past 25 minutes
        '
        Dim sql As String = ""
        Dim rdr As SQLiteDataReader
        Dim spots As Int32 = 0

        Try
            ' Quotes in the callsign are doubled so the value stays inside the SQL string literal;
            ' the closing quote is added by whichever branch follows.
            sql = "Select call, freq, nr from " & TableName & " where Call = '" & Replace(callsign, "'", "''")
            If t = 0 Then
                ' Live mode keeps rows newer than ts minus 25 minutes on the same band as freq.
                sql = sql & "' and TS > '" & uTS(DateAdd(DateInterval.Minute, -25, ts)) & "'"
                sql = sql & " and band = " & BandFor(freq).ToString(System.Globalization.CultureInfo.InvariantCulture)
            Else
                ' Test mode compares TS as a number against t - 25 and keeps only rows whose nr is
                ' below the current row's, so a test row sees only earlier rows.
                sql = sql & "' and TS > " & (t - 25)
                sql = sql & " and nr < " & nr
            End If
            ' Frequencies are in kHz; for freq 14025.0 the window is 14024.7 to 14025.3 inclusive.
            sql = sql & " and freq >= " & (freq - 0.3).ToString(System.Globalization.CultureInfo.InvariantCulture)
            sql = sql & " and freq <= " & (freq + 0.3).ToString(System.Globalization.CultureInfo.InvariantCulture)
            rdr = PacketDb.ExecuteQuery(sql)

            While rdr.Read
                Dim aFreq As Double = CDbl(rdr("Freq"))
                ' The slightly wider 0.3005 tolerance absorbs floating-point error in the SQL
                ' bounds; a row outside it resets the count, so the result depends only on rows
                ' read after the last such reset.
                If aFreq >= freq - 0.3005 And aFreq <= freq + 0.3005 Then
                    spots = spots + 1
                Else
                    spots = 0
                End If
            End While
            rdr.Close()
            Return spots > 0

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
        ' Reached only after an exception, in which case the spot is reported as good.
        Return True

    End Function
    Function IsGoodCallNewFreq(callsign As String, ts As Date, freq As Double, t As Int32, nr As Int32) As Boolean
        '
        '  Returns True if this is some other spot of this callsign with different frequency in the past 25 minutes
        '  AND it is marked as a good spot at that time
        '
        Dim sql As String

        Try
            ' Same time, band and test-row filters as IsGoodSpot, but counting rows instead of
            ' reading them.
            sql = "Select count(*) from  " & TableName & "  where Call = '" & Replace(callsign, "'", "''")
            If t = 0 Then
                sql = sql & "' and TS > '" & uTS(DateAdd(DateInterval.Minute, -25, ts)) & "'"
                sql = sql & " and band = " & BandFor(freq).ToString(System.Globalization.CultureInfo.InvariantCulture)
            Else
                sql = sql & "' and TS > " & (t - 25)
                sql = sql & " and nr < " & nr
            End If
            ' Requires a gap of at least 0.4 kHz either way; for freq 14025.0 that means 14025.4
            ' and up or 14024.6 and down, so spots between 0.3 and 0.4 away match neither this
            ' check nor IsGoodSpot.
            sql = sql & " and (freq >= " & (freq + 0.4).ToString(System.Globalization.CultureInfo.InvariantCulture)
            sql = sql & " Or freq <= " & (freq - 0.4).ToString(System.Globalization.CultureInfo.InvariantCulture)
            ' The earlier spot must itself have been classed as good: GoodSpot (value 0) in the
            ' live table, or the "Good Call" tag in the test table.
            If t = 0 Then
                sql = sql + ") and SpotQuality = 0"
            Else
                sql = sql + ") and QualityTag = 'Good Call'"

            End If
            Dim rdr As SQLiteDataReader
            rdr = PacketDb.ExecuteQuery(sql)
            rdr.Read()
            ' count(*) always returns one row, so the single Read is enough.
            Dim found As Boolean = rdr.Item(0) > 0
            rdr.Close()
            Return found
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
        ' Reached only after an exception, which is reported as True.
        Return True
    End Function
    Function IsBustedSpot(callsign As String, ts As Date, freq As Double, t As Int32, nr As Int32) As Boolean
        '
        '   Returns true if two or more similar spots of other
        '    callsigns exist within a 0.2 kHz range centered on the spot's
        '   frequency in the past 25 minutes
        '

        Dim sql As String
        Dim rdr As SQLiteDataReader
        Dim spots As Int32 = 0
        Try
            ' No callsign filter here: every recent good spot near the frequency is fetched and
            ' compared by IsSimilarSpot.
            sql = "Select * from  " & TableName & "  where "
            If t = 0 Then
                sql = sql & " TS > '" & uTS(DateAdd(DateInterval.Minute, -25, ts)) & "'"
            Else
                sql = sql & " TS > " & (t - 25)
                sql = sql & " and nr < " & nr
            End If
            ' The window is plus or minus 0.1005 kHz; for freq 7010.0 rows from 7009.8995 to
            ' 7010.1005 qualify.
            sql = sql & " and freq >= " & (freq - 0.1005).ToString(System.Globalization.CultureInfo.InvariantCulture)
            sql = sql & " and freq <= " & (freq + 0.1005).ToString(System.Globalization.CultureInfo.InvariantCulture)
            If t = 0 Then
                sql = sql & " and SpotQuality = 0"
            Else
                sql = sql & " and QualityTag = 'Good Call'"
            End If

            rdr = PacketDb.ExecuteQuery(sql)
            While rdr.Read
                ' IsSimilarSpot rejects identical calls, so the spotted callsign's own earlier
                ' spots never count.
                If IsSimilarSpot(CStr(rdr("Call")), callsign) Then
                    spots = spots + 1
                End If
                ' Stops reading at the second similar call, closing the reader before returning.
                If spots >= 2 Then
                    rdr.Close()
                    Return True
                End If
            End While
            rdr.Close()
            Return False

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
        ' After an exception the spot is not treated as busted.
        Return False

    End Function


    ''' <summary>
    ''' Compares two callsigns case-insensitively by edit distance and returns True when they are
    ''' close but not identical. D(x, y) holds the distance between the first x characters of
    ''' string1 and the first y of string2; string1 may have at most 60 characters and string2 at
    ''' most 50, the bounds of D, S and T.
    ''' </summary>
    Function IsSimilarSpot(string1 As String, string2 As String) As Boolean
        ' Levenshtein Distance Algorithm
        Dim x As Long
        Dim y As Long
        Dim n As Long
        Dim m As Long
        Dim D(60, 50) As Long  'This to cover truncated callsigns in a buffer
        Dim S(60) As Long
        Dim T(50) As Long
        Dim Cost As Long
        Dim Result As Long
        Dim MaxLen As Long
        Dim q As Long
        '
        '   Tests this call vs base for closeness.
        '


        Try
            ' Step 1
            n = Len(string1)
            m = Len(string2)

            D(0, 0) = 0

            ' Step 2
            For x = 1 To n
                D(x, 0) = x
                ' Characters are lowered before Asc so case never affects the distance.
                S(x) = Asc(LCase(Mid(string1, x, 1)))
            Next

            For x = 1 To m
                D(0, x) = x
                T(x) = Asc(LCase(Mid(string2, x, 1)))
            Next

            ' Step 3
            For x = 1 To n
                ' Step 4
                For y = 1 To m
                    ' Step 5
                    If (S(x) = T(y)) Then
                        ' Matching characters carry the diagonal distance over at no cost.
                        D(x, y) = D(x - 1, y - 1)
                    Else
                        ' Step 6
                        Cost = 1
                        ' Step 7
                        Dim vmin1 As Long = D(x - 1, y) + 1
                        Dim vmin2 As Long = D(x, y - 1) + 1
                        Dim vmin3 As Long = D(x - 1, y - 1) + 1

                        ' vmin1 is a deletion, vmin2 an insertion and vmin3 a substitution; the
                        ' nested tests keep the smallest of the three.
                        If vmin2 < vmin1 Then
                            If vmin3 < vmin2 Then
                                Result = vmin3
                            Else
                                Result = vmin2
                            End If
                        Else
                            If vmin3 < vmin1 Then
                                Result = vmin3
                            Else
                                Result = vmin1
                            End If
                        End If

                        D(x, y) = Result
                    End If
                Next
            Next
            If m > n Then
                MaxLen = m
            Else
                MaxLen = n
            End If
            ' Similarity as a percentage of the longer length: W1AW against W1AX has distance 1
            ' and length 4, so q = 100 - 25 = 75 and the calls count as similar; a distance of
            ' half the length gives q = 50, which fails.
            q = 100 - CLng((D(n, m) * 100) / MaxLen)
            ' q = 100 means the strings are identical apart from case, which is excluded.
            Return (q > 50) And (q < 100)

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Function
    ''' <summary>
    ''' Replays every row of PacketSpotTest through SpotQuality, using the row's TS as t and its nr
    ''' as the position, so each row is judged only against rows with a lower nr. TestTime is only
    ''' passed as ts, which the test-mode queries do not use; a row whose TS is 0 would be judged in
    ''' live mode against PacketSpots.
    ''' </summary>
    Sub TestSpotQualityFilter()
        Dim Spot As New PacketSpot
        Dim rdr As SQLiteDataReader
        Dim sql As String
        Dim sq As PacketSpotQuality
        Static TestTime As Date = GMTNow()
        Dim OldSQ As String = ""


        sql = "Select * from PacketSpotTest"
        rdr = PacketDb.ExecuteQuery(sql)
        While rdr.Read
            sq = SpotQuality(CStr(rdr.Item("Call")), TestTime,
                           CDbl(rdr.Item("Freq")), CInt(rdr.Item(("TS"))), CInt(rdr.Item(("nr"))))
            ' Trimmed so the stored tag can be compared with the exact strings SQtoCT1BOHSQ
            ' produces.
            OldSQ = Trim(rdr.Item("QualityTag"))
            Dim success = True
            If success = (sq = PacketSpotQuality.NewSpot And OldSQ = "?") Then
            ElseIf success = (sq = PacketSpotQuality.GoodSpot And OldSQ = "Good Call") Then
            ElseIf success = (sq = PacketSpotQuality.GoodCallNewFreq And OldSQ = "Good Call new freq?") Then
            ElseIf success = (sq = PacketSpotQuality.BustedSpot And OldSQ = "Busted") Then
            End If
        End While
        rdr.Close()

    End Sub

    ''' <summary>
    ''' Maps each category to the QualityTag text stored in PacketSpotTest; the "Good Call" string
    ''' is also what the test-mode queries filter on.
    ''' </summary>
    Private Function SQtoCT1BOHSQ(sq As PacketSpotQuality) As String
        'Returns the quality text used in the spot test reports
        Select Case sq
            Case PacketSpotQuality.NewSpot
                Return "?"
            Case PacketSpotQuality.GoodSpot
                Return "Good Call"
            Case PacketSpotQuality.GoodCallNewFreq
                Return "Good Call new freq?"
            Case PacketSpotQuality.BustedSpot
                Return "Busted"
            Case Else
                Return "Unknown spot quality"
        End Select
    End Function
End Class
End Namespace
