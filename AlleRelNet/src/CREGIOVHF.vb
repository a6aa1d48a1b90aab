' Defines the rules of a grid-locator contest as a plug-in to the host logging program. The host
' calls Initialize first; it stores the API object that SentExch and CabrilloString read later.
' Contacts arrive as late-bound objects whose fields (CountryPrefix, GridSquare, NR, SentNR,
' Callsign and others) are read directly. There are two multipliers per band: six-character grids
' worked by PA stations, and country prefixes. The score is points times the sum of the multiplier
' counts.
Namespace AlleRel.Net
Friend Class CREGIOVHF
    Inherits IContest

    Public Sub New()
    End Sub

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)

        ' Keep this assignment first: SentExch and CabrilloString dereference api, so calling them
        ' before Initialize has run would fail.
        api = interface_Renamed

        ' Registers the contest under the key REGIOVHF; the Gridsquare and CountryPrefix names
        ' match the fields that MultSqlString and MultSqlString2 filter on.
        api.AddChgContest("REGIOVHF",
                          "WANLC, VRZA - Netherland Locator Contest",
                          "NED-LOC", "BOTH", 2, "Gridsquare", "CountryPrefix", "N/A", 1, 1, "3.0")
        ' This flag lives in the shared AlleRelCommon module, so it changes behaviour for every
        ' reader, not only this instance.
        AlleRelCommon.UsesDigitalTimeRoutine = False

    End Sub

    Friend Overrides Function IsShowMyCountryStations() As Boolean
        IsShowMyCountryStations = True
    End Function

    Friend Overrides Function IsShowWARCBands() As Boolean
        IsShowWARCBands = False
    End Function

    Friend Overrides Function ZoneType() As String
        ZoneType = "CQ"
    End Function

    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
        SetSentExch = CStr(aStr)
    End Function


    Friend Overrides Function IsCQZoneMultContest() As Boolean
        IsCQZoneMultContest = False
    End Function

    Friend Overrides Function Nummults() As Short
        Nummults = 2
    End Function

    ''' <summary>
    ''' Stations with prefix PA score 1, unless their call ends in /AM or /MM, which scores 3. Every
    ''' other country scores 3. For example, PA1ABC gives 1, PA1ABC/MM gives 3 and ON4XYZ gives 3.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer


        If c.CountryPrefix = "PA" Then
            If Right(c.Callsign, 3) = "/AM" Or Right(c.Callsign, 3) = "/MM" Then
                ComputePoints = 3
            Else
                ComputePoints = 1
            End If
        Else
            ComputePoints = 3
        End If

    End Function

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        ' Pads the serial to three digits, so NR 7 with grid JO22AB gives "007 JO22AB"; serials of
        ' 1000 or more print in full.
        RcvdExch = Format(c.NR, "000") & " " & c.GridSquare
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        ' Takes the host's sent-exchange text from its sixth character on; if that text is shorter
        ' than six characters, only the padded serial remains.
        SentExch = Format(c.SentNR, "000") & Mid(api.ContestSentExch, 6)
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

    End Sub

    Friend Overrides Function SectionADIFName() As String
        SectionADIFName = "GRID"
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)


    End Sub

    ''' <summary>
    ''' Only six-character grids yield a result, and shorter or longer ones return the empty string.
    ''' A PA station gives a filter such as GridSquare = 'JO22AB', with any single quote doubled. A
    ''' non-PA station gives the marker EXIT instead.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        MultSqlString = ""
        If Len(c.GridSquare) = 6 Then
            If c.CountryPrefix = "PA" Then
                MultSqlString = "GridSquare = '" & Replace(CStr(c.GridSquare), "'", "''") & "'"
            Else
                MultSqlString = "EXIT"
            End If
        End If
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        ' Filters on the country prefix with single quotes doubled, for example CountryPrefix =
        ' 'PA'.
        MultSqlString2 = "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        ' There is no third multiplier, so this always returns the EXIT marker.
        MultSqlString3 = "EXIT"
    End Function

    ''' <summary>
    ''' The checks run in order and the first failure wins. A zero serial is reported before any
    ''' grid problem, and IsValidGridCheck only ever sees a six-character grid. Returns empty when
    ''' all checks pass.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""
        If c.NR = 0 Then
            QsoErrorString = "Missing Serial Number!"
        ElseIf Len(c.GridSquare) <> 6 Then
            QsoErrorString = "6 character grid required!"
        ElseIf Not AlleRelCommon.IsValidGridCheck(CStr(c.GridSquare), 6) Then
            QsoErrorString = "Wrong format grid. Format = AA##AA"
        End If
    End Function


    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        CreateKeysSQLString = ""
    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim c As LogItems = CObj_Renamed
        c.Add(LogItem.LogItemNameType.Timestamp, 1500)
        c.Add(LogItem.LogItemNameType.CallSign, 1200)
        c.Add(LogItem.LogItemNameType.Frequency, 900)
        c.Add(LogItem.LogItemNameType.SentReport, 500)
        c.Add(LogItem.LogItemNameType.SentNR, 500)
        c.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        c.Add(LogItem.LogItemNameType.NR, 500)
        c.Add(LogItem.LogItemNameType.GridSquare, 800)
        c.Add(LogItem.LogItemNameType.IsMultiplier1, 400)
        c.Add(LogItem.LogItemNameType.IsMultiplier2, 400)
        c.Add(LogItem.LogItemNameType.Points, 600)
    End Sub

    ''' <summary>
    ''' These labels line up with the five entry fields that EntryWindowInfo adds, in the same
    ''' order.
    ''' </summary>
    Friend Overrides Function FrameText(ByRef c As Object) As String
        FrameText = "Snt        Nr         Rcv      Nr       Locator"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim c As LogItems = CObj_Renamed

        c.Add(LogItem.LogItemNameType.SNTText, 500)
        c.Add(LogItem.LogItemNameType.SntNrText, 500)
        c.Add(LogItem.LogItemNameType.RCVText, 500)
        c.Add(LogItem.LogItemNameType.RcvNrText, 500)
        c.Add(LogItem.LogItemNameType.GridSquareText, 1000)

    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)

    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)
    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub

    Friend Overrides Function Version() As String
        ' Built from the assembly's Major, Minor and Revision parts; the Build part is left out.
        Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        SpotInfo = ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        CabrilloFormat = 99
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        DefaultContestExchange = "#"
    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        IsWorkable = True
    End Function

    Friend Overrides Function SpecialInstructions() As String
        ' The Dutch text tells the user that second contacts with /M and /P stations are not
        ' scored automatically. It also says to choose SINGLE-OP-ASSISTED for numbering that runs
        ' across bands, which is the case IsQsoNumbersByBand handles.
        SpecialInstructions = "De multipliers en punten voor /M en /P stations gewerkt voor een tweede keer worden NIET door het programma automatisch bepaald. Dit dient u dus zelf achteraf te doen!" & vbCrLf & "Selecteer SINGLE-OP-ASSISTED indien doorlopende nummering over de banden heen is gewenst!"
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        DupeSqlString = ""
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' Drops the time of day, then steps back Weekday(dte, Tuesday) - 1 days to reach the
        ' Tuesday on or before dte. For example, a Thursday gives 3, so it steps back 2 days; a
        ' Monday gives 7, so it steps back 6 days.
        StartOfContest = Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Tuesday) + 1)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' 0.125 of a day is 3 hours, so the window runs from midnight to 03:00 on that Tuesday.
        EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate + 0.125)
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As IContest.MultPer
        ' Each multiplier counts once per band.
        IsMultPer = IContest.MultPer.Onceperband
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        MinimumOffTime = 60
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        UsesWAECountries = False
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String

        SetSentTimeForContact = ""
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' Points times the sum of all three multiplier counts. For example, 40 points with 12
        ' grids, 3 countries and 0 third multipliers gives 40 × 15 = 600.
        ComputeScore = CDec(PointTotal * (Mult1Count + mult2Count + Mult3Count))
    End Function

    Friend Overrides Function ScoreSqlString() As String
        ' The SQL form sums only the two multiplier flags, matching MultSqlString3, which never
        ' creates a third multiplier.
        ScoreSqlString = "(Sum(IsMultiplier1) + Sum(IsMultiplier2)) * Sum(Points) as TotalScore"
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        ' The label order matches the multipliers: first grid, then country.
        ScoreSummaryMultNames = "Grd,DXC"
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Dim cbr() As String
        Dim multstring As String
        ' Holds twelve parts: own call padded to 13, sent report, sent serial, their call padded
        ' to 13, received report and received serial, each followed by one space.
        ReDim cbr(11)

        cbr(0) = api.StrPad(api.MyCall, 13)
        cbr(1) = " "
        cbr(2) = api.StrPad(c.SNT, 3)
        cbr(3) = " "
        cbr(4) = api.StrPad(Format(c.SentNR, "000"), 3)
        cbr(5) = " "
        cbr(6) = api.StrPad(c.Callsign, 13)
        cbr(7) = " "
        cbr(8) = api.StrPad(c.RCV, 3)
        cbr(9) = " "
        cbr(10) = api.StrPad(Format(c.NR, "000"), 3)
        cbr(11) = " "
        CabrilloString = String.Concat(cbr) & c.GridSquare & " " & c.Sect
        multstring = api.OperatorCategory

        ' Only MULTI-OP entries get extra columns. If both IsMultiTwo and IsMultiMulti are true,
        ' both values are appended, directly after Sect with no separator.
        If multstring = "MULTI-OP" Then
            If api.IsMultiTwo Then
                CabrilloString = CabrilloString & (c.Run1Run2 - 1)
            End If
            If api.IsMultiMulti Then
                CabrilloString = CabrilloString & c.ContactNetworkedCompNr
            End If
        End If
    End Function

    ''' <summary>
    ''' Builds a fixed-width line laid out under the columns of GenericPrintStringHeader, padding
    ''' each field with Space(width - length).
    ''' </summary>
    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        Dim s As String = ""
        s = s & Format(c.Timestamp, "yyyyMMdd")
        s = s & " " & Format(c.Timestamp, "HHmm")

        s = s & "  " & c.Band & Space(3 - Len(Left(c.Band, 3)))
        s = s & "  " & c.Callsign & Space(15 - Len(c.Callsign))
        s = s & Space(4 - Len(Left(c.SNT, 3))) & Left(c.SNT, 3)
        s = s & " " & Format(c.SentNR, "000")
        s = s & Space(7 - Len(AlleRelCommon.Station.GridSquare)) & AlleRelCommon.Station.GridSquare
        s = s & Space(4 - Len(Left(c.RCV, 3))) & Left(c.RCV, 3)
        s = s & " " & Format(c.NR, "000")
        s = s & "  " & c.GridSquare & Space(7 - Len(Left(c.GridSquare, 6)))

        ' The grid is repeated in the multiplier column only when it counted as a new multiplier.
        ' Otherwise 8 spaces (1 + 7) keep the later columns aligned.
        If c.IsMultiplier1 Then
            s = s & " " & c.GridSquare & Space(7 - Len(Left(c.GridSquare, 6)))
        Else
            s = s & Space(8)
        End If
        ' Six spaces (2 + 4) stand in for a country that was not a multiplier.
        If c.IsMultiplier2 Then
            s = s & "  " & c.CountryPrefix & Space(4 - Len(Left(c.CountryPrefix, 4)))
        Else
            s = s & Space(6)
        End If

        s = s & " " & c.Points
        GenericPrintString = s

    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        ' Serials restart on each band, except under SINGLE-OP-ASSISTED, where one sequence runs
        ' across all bands.
        If AlleRelCommon.Station.CurrentContestInstance.OperatorCategory = "SINGLE-OP-ASSISTED" Then
            IsQsoNumbersByBand = False
        Else
            IsQsoNumbersByBand = True
        End If
    End Function

    Friend Overrides Function GenericPrintStringHeader() As String
        GenericPrintStringHeader = "Date     UTC   Band Call            -----Sent----  ---Received---   Multipliers  Pts"
    End Function

    Friend Overrides Function MultiplierBands() As Short
        MultiplierBands = kAllVHFBands
    End Function

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub
End Class
End Namespace
