' Scores a grid-square digital contest. Each contact's four-character grid is validated, and its
' points come from the distance between the station's grid and the contact's grid; RTTY and some
' bands earn nothing. SetMiscText keeps MiscText in step with the grid on each entry event and in
' QsoErrorString and ComputePoints. ComputePoints treats an empty MiscText as an invalid grid. The
' score is the plain sum of points, with no multiplier applied.
Namespace AlleRel.Net
Class CARRLIDC
    Inherits IContest

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed
        api.AddChgContest("ARRLIDC", "ARRL International Digital Contest ", "ARRL-DIGI", "DIGITAL", 2, "N/A", "N/A", "N/A", 1, 1, "3.0")
        ' The shared flag is cleared each time this contest is set up, so a value left by another
        ' contest does not carry over.
        AlleRelCommon.UsesDigitalTimeRoutine = False
    End Sub

    Friend Overrides ReadOnly Property MultWindowType As String
        Get
            Return ""
        End Get
    End Property

    Friend Overrides Function SelfSpotAllowed() As Boolean
        Return True
    End Function

    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        ' The stored grid is cut to four characters on the contact itself, so a six-character
        ' entry is shortened before it is validated or scored.
        c.GridSquare = Left(c.GridSquare, 4)
        SetMiscText(c)
        ' The grid is compared only after truncation, so a stored "RR73" or "RRR" matches here and
        ' earns zero.
        If c.gridsquare = "" Or c.gridsquare = "RR73" Or c.gridsquare = "RRR" Then Return 0
        ' MiscText is empty exactly when SetMiscText found no valid four-character grid, so this
        ' rejects malformed grids.
        If c.MiscText = "" Then Return 0
        If c.mode = SharedCode.UCase("RTTY") Then Return 0
        If Not IsWorkable(c) Then Return 0
        Dim grid1, grid2 As String
        ' Appending the fixed "MM" gives both ends the same position inside their squares, so the
        ' distance depends only on the four-character squares.
        grid1 = Left(AlleRelCommon.Station.GridSquare, 4) & "MM"
        grid2 = Left(c.Gridsquare, 4) & "MM"
        ' Points are one plus the distance in steps of 500, rounded up. Distance 1234 gives
        ' 1234/500 = 2.468, ceiling 3, plus 1 = 4. Two contacts in the same square give 0, ceiling
        ' 0, plus 1 = 1.
        Return Math.Ceiling(CInt(AlleRelCommon.DistanceFrom(AlleRelCommon.LatFromGrid(grid1), AlleRelCommon.LongFromGrid(grid1), AlleRelCommon.LatFromGrid(grid2), AlleRelCommon.LongFromGrid(grid2))) / 500) + 1
    End Function

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        ' The text is padded with seven spaces and then cut to seven characters, so "FN31" becomes
        ' "FN31" followed by three spaces, and anything longer is truncated.
        Return Left(c.GridSquare & "       ", 7)
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        Return Left(Trim(api.ContestSentExch) & "       ", 7)
    End Function

    Friend Overrides Function SectionADIFName() As String
        Return "GRID"
    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        Return "EXIT"
    End Function
    Private Sub SetMiscText(ByRef c As Object)
        c.MiscText = ""
        ' MiscText holds the first two letters of the grid only when the grid is valid; otherwise
        ' it stays empty after the reset above.
        If api.IsValidGrid(c.GridSquare, 4) Then c.MiscText = Left(c.GridSquare, 2)
    End Sub

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        Dim Result As String = ""

        SetMiscText(c)

        ' An invalid grid is reported before the mode is checked, so a contact with both problems
        ' shows only the grid message.
        If Not api.IsValidGrid(c.GridSquare, 4) Then
            Result = "Grid range is: AA00 - RR99"
        Else
            If c.mode = SharedCode.UCase("RTTY") Then
                Result = "RTTY Mode is not Allowed!"
            Else
                Result = ""
            End If
        End If

        Return Result

    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim LogInfoItems As LogItems = CObj_Renamed
        LogInfoItems.Add(LogItem.LogItemNameType.Timestamp, 1500)
        LogInfoItems.Add(LogItem.LogItemNameType.CallSign, 1200)
        LogInfoItems.Add(LogItem.LogItemNameType.Frequency, 900)
        LogInfoItems.Add(LogItem.LogItemNameType.GridSquare, 1000)
        LogInfoItems.Add(LogItem.LogItemNameType.Mode, 600)
        LogInfoItems.Add(LogItem.LogItemNameType.Points, 600)
    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        Return "Grid"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim EntryWindowLayout As LogItems = CObj_Renamed
        EntryWindowLayout.Add(LogItem.LogItemNameType.GridSquareText, 900)
    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        SetMiscText(c)
    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)
        SetMiscText(c)
    End Sub

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        Return 7
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        Dim result As String
        ' A station grid is cut to four characters. With no grid set, the prompt text itself
        ' becomes the default exchange.
        If Len(api.MyGridSquare) > 0 Then
            result = Trim(Left(api.MyGridSquare, 4))
        Else
            result = "4 digit Grid"
        End If

        Return result
    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        ' The mode is upper-cased here, so any letter case of RTTY is refused. ComputePoints also
        ' compares c.mode itself against the upper-case text.
        If SharedCode.UCase(c.mode) = "RTTY" Then
            Return False
        ElseIf c.band > 54 Then
            Return False
        ElseIf c.band < 1.7 Then
            Return False
        ElseIf c.band = 5 Then
            Return False
        ElseIf c.band = 10 Then
            Return False
        ElseIf c.band = 18 Then
            Return False
        ElseIf c.band = 24 Then
            Return False
        End If
        Return True
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' Weekday counted from Saturday gives Saturday 1 through Friday 7, so subtracting it and
        ' adding 1.75 lands at 18:00 on the Saturday on or before dte. A Sunday gives -2 + 1.75,
        ' which is Saturday 18:00, and a Friday goes back 5.25 days.
        Return dte.Date.AddDays(-1 * Weekday(dte, FirstDayOfWeek.Saturday) + 1.75)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' Adds 1.25 days (30 hours) to the start, so a Saturday 18:00 start ends at Monday 00:00.
        Return Date.FromOADate(StartOfContest(dte).ToOADate + 1.25)
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' The multiplier counts are ignored, so the score equals the point total, matching the
        ' plain sum in ScoreSqlString.
        Return PointTotal
    End Function

    Friend Overrides Function ScoreSqlString() As String
        Return "sum(points) as TotalScore"
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Return "Mults"
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        Return MultPer.Onceperband
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        Return 60
    End Function
End Class
End Namespace
