' Defines the rules for a 50 MHz contest whose multipliers are 4-character grid squares and
' departments, as a plug-in over the shared contest API. Initialize must run first, because it
' stores the api object that SentExch, QsoErrorString, DefaultContestExchange and CabrilloString
' use. QsoErrorString relies on IsREF to decide whether a contact must or must not carry a
' department. The grid and department then feed the two multiplier filters, MultSqlString and
' MultSqlString2. They also feed the score, which ComputeScore and ScoreSqlString each compute as
' points times the sum of both multiplier counts.
Namespace AlleRel.Net
Friend Class CDDFM50 : Inherits IContest
    Public Sub New()
    End Sub

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return "REF"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed
        ' Registers the contest and its exchange fields (GridSquare, Sect) with the host; later
        ' calls through api depend on this assignment.
        api.AddChgContest("DDFM50", "French Amateur Radio, REF Depts, 50 MHz", "DDFM50", "BOTH",
                          2, "GridSquare", "Sect", "N/A", 1, 1, "3.0")
        UsesDigitalTimeRoutine = False

    End Sub

    Friend Overrides Function IsShowMyCountryStations() As Boolean
        Return True
    End Function

    Friend Overrides Function IsShowWARCBands() As Boolean
        Return False
    End Function

    Friend Overrides Function ZoneType() As String
        Return "CQ"
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Two multipliers, matching the two names in ScoreSummaryMultNames and the
    ''' IsMultiplier1/IsMultiplier2 columns.
    ''' </summary>
    Friend Overrides Function Nummults() As Short
        Return 2
    End Function


    ''' <summary>
    ''' Each contact scores one point.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        Return 1
    End Function

    ''' <summary>
    ''' Joins the received grid and department with a space; when Sect is empty, only the grid and a
    ''' trailing space remain.
    ''' </summary>
    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        Return c.GridSquare & " " & c.Sect
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        Return Trim(api.ContestSentExch())
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

    End Sub

    ''' <summary>
    ''' Names COMMENT as the ADIF field that carries the department value.
    ''' </summary>
    Friend Overrides Function SectionADIFName() As String
        Return "COMMENT"
    End Function

    ''' <summary>
    ''' Checks run in order and the first failure wins, so a contact with both a zero serial and a
    ''' bad grid reports only the serial.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""
        If c.NR = 0 Then QsoErrorString = "Missing/Invalid Serial Number" : Exit Function
        If api.IsValidGrid(c.GridSquare, 4) = False Then QsoErrorString = "Grid range is: AA00 - RR99" : Exit Function
        ' Stations from the IsREF prefixes must give a department that the REF lookup accepts; all
        ' other stations must leave it blank.
        If IsREF(c) Then
            If Len(api.ValidateViaLookup("REF", c.Sect)) = 0 Then QsoErrorString = "Missing/Invalid department" : Exit Function
            ' Mainland prefix F needs a numeric department, while the other REF prefixes need a
            ' non-numeric one. For example, an FG station sending 75 passes the lookup check only
            ' if the lookup accepts it, and then fails here.
            If (c.CountryPrefix = "F") And (Not IsNumeric(c.Sect)) Then QsoErrorString = "Invalid department, must be a 2-digit nr" : Exit Function
            If (c.CountryPrefix <> "F") And IsNumeric(c.Sect) Then QsoErrorString = "Invalid department" : Exit Function
        Else
            If c.Sect <> "" Then QsoErrorString = "Department not allowed" : Exit Function
        End If

    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        Return ""
    End Function

    ''' <summary>
    ''' Column widths of the log view, listed in display order, with each multiplier flag placed
    ''' beside the field it marks.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim c As LogItems
        c = CObj_Renamed
        c.Add(LogItem.LogItemNameType.Timestamp, 1700)
        c.Add(LogItem.LogItemNameType.CallSign, 1200)
        c.Add(LogItem.LogItemNameType.Frequency, 900)
        c.Add(LogItem.LogItemNameType.Mode, 500)
        c.Add(LogItem.LogItemNameType.SentReport, 500)
        c.Add(LogItem.LogItemNameType.SentNR, 500)
        c.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        c.Add(LogItem.LogItemNameType.NR, 500)
        c.Add(LogItem.LogItemNameType.GridSquare, 500)
        c.Add(LogItem.LogItemNameType.IsMultiplier1, 400)
        c.Add(LogItem.LogItemNameType.Section, 400)
        c.Add(LogItem.LogItemNameType.IsMultiplier2, 400)
        c.Add(LogItem.LogItemNameType.Points, 200)

    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        Return "Snt   SentNr   Rcv     Nr       Grid(4)        Dpt"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim c As LogItems
        c = CObj_Renamed
        ' Entry boxes follow the same order as the labels in FrameText: sent report, sent number,
        ' received report, received number, grid and department.
        c.Add(LogItem.LogItemNameType.SNTText, 470)
        c.Add(LogItem.LogItemNameType.SntNrText, 500)
        c.Add(LogItem.LogItemNameType.RCVText, 470)
        c.Add(LogItem.LogItemNameType.RcvNrText, 500)
        c.Add(LogItem.LogItemNameType.GridSquareText, 800)
        c.Add(LogItem.LogItemNameType.SectionText, 400)

    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)

    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)

    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)


    End Sub

    Friend Overrides Function Version() As String
        ' Builds major.minor.revision; the build part is skipped.
        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        Return 99
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        ' Suggests serial 001 followed by the first four characters of the station's own grid, so
        ' a six-character locator is cut to four.
        Return "001 " & Left(api.MyGridSquare, 4)
    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        Return True
    End Function

    Friend Overrides Function SpecialInstructions() As String
        Return "DDFM50 contest: test version, bug reports to contest-bugs@mail.example"
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' Start is 22:00 (0.91666 of a day) on the Friday on or before dte.
        ' Format and CDate drop the time of day first. Weekday with Saturday first gives
        ' Saturday 1 through Friday 7, taken Mod 7. For Sunday that is 2, so the date minus 2 is
        ' Friday 22:00. For a Friday it is 0, so the start is that Friday.
        Return Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - (Weekday(dte, FirstDayOfWeek.Saturday) Mod 7) + 0.9166666666666666)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' Adds 1.75 days (42 hours) to the Friday 22:00 start, so the contest ends on Sunday at
        ' 16:00.
        Return Date.FromOADate(StartOfContest(dte).ToOADate + 1.75)
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        ' Every multiplier counts once for the whole contest, whatever m is.
        Return MultPer.OncePerContest
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        Return 30
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Return False
    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        MultSqlString = "EXIT"
        ' Filters earlier contacts by identical grid; single quotes are doubled so a quote in the
        ' text cannot break the SQL literal.
        MultSqlString = "GridSquare = '" & Replace(c.GridSquare, "'", "''") & "'"
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        ' Without a department there is no second-multiplier filter, and the function returns the
        ' same EXIT value that MultSqlString3 always returns.
        If c.Sect <> "" Then
            MultSqlString2 = "Sect = '" & Replace(c.Sect, "'", "''") & "'"
        Else
            MultSqlString2 = "EXIT"
        End If
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        MultSqlString3 = "EXIT"
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""
    End Function

    ''' <summary>
    ''' For example, 40 points with 15 grids and 10 departments gives 40 × 25 = 1000; ScoreSqlString
    ''' computes the same product in SQL.
    ''' </summary>
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        Return PointTotal * (Mult1Count + mult2Count)
    End Function

    Friend Overrides Function ScoreSqlString() As String
        Return "(sum(isMultiplier1) + sum(IsMultiplier2)) * sum(Points) as TotalScore"
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Return "Grd,Dpt"
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        ' Fixed-width columns padded by StrPad. Right(ContestSentExch, 4) takes the last four
        ' characters of the sent exchange, which for the default "001 " plus grid is the
        ' 4-character grid.
        CabrilloString = api.StrPad(api.MyCall(), 13) & " " & api.StrPad(c.SNT, 3) & " " & api.StrPad(c.SentNR, 3) & " " & Right(api.ContestSentExch, 4) & " " & api.StrPad(c.CallSign, 13) & " " & api.StrPad(c.RCV, 3) & " " & api.StrPad(c.NR, 3) & " " & c.GridSquare & " " & c.Sect
    End Function

    ''' <summary>
    ''' Returns True only for the listed prefixes. CE9 counts only when the callsign starts with F;
    ''' any other prefix leaves the initial False.
    ''' </summary>
    Friend Function IsREF(ByRef c As Object) As Boolean
        IsREF = False
        Select Case c.CountryPrefix
            Case "F", "TK" : Return True
            Case "FG", "FH", "FJ", "FM", "FP", "FS", "FW", "FY" : Return True
            Case "FK", "FK/C", "TX0" : Return True
            Case "FO", "FO/A", "FO/C", "FT/M" : Return True
            Case "FR", "FR/G", "FR/J", "FR/T" : Return True
            Case "FT5X", "FT5Y", "FT5Z", "FT5W" : Return True
            Case "FT8X", "FT8Y", "FT8Z", "FT8W" : Return True
            Case "CE9" ' Antarctica
                If Left(c.CallSign, 1) = "F" Then
                    Return True
                End If
        End Select
    End Function

    ''' <summary>
    ''' Same prefix test as IsREF, applied to the station's own country and callsign instead of a
    ''' contact.
    ''' </summary>
    Friend Function IsMeREF() As Boolean
        IsMeREF = False
        Select Case AlleRelCommon.Station.MyCountry.CountryPrefix
            Case "F", "TK" : Return True
            Case "FG", "FH", "FJ", "FM", "FP", "FS", "FW", "FY" : Return True
            Case "FK", "FK/C", "TX0" : Return True
            Case "FO", "FO/A", "FO/C", "FT/M" : Return True
            Case "FR", "FR/G", "FR/J", "FR/T" : Return True
            Case "FT5X", "FT5Y", "FT5Z", "FT5W" : Return True
            Case "FT8X", "FT8Y", "FT8Z", "FT8W" : Return True
            Case "CE9" ' Antarctica
                If Left(AlleRelCommon.Station.MyCall, 1) = "F" Then
                    Return True
                End If
        End Select
    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        Return False
    End Function

    Friend Overrides Function GenericPrintStringHeader() As String
        Return ""
    End Function

    Friend Overrides Function MultiplierBands() As Short
        ' Multipliers count only on the band index that contains 50100.
        Return (BandIndexFor(50100))
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)
    End Sub

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
    End Sub
End Class
End Namespace
