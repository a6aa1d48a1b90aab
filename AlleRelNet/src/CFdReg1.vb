' Supplies the logger's scoring, display and export rules for four field-day contests: the two RCC
' variants, which share a ContestName starting with "FD-RCC", plus NRRLNFD and FDREG1.
' ComputePoints scores each contact by branching first on the contest name and then, outside RCC,
' on the operator's own country prefix, using the callsign-suffix tests IAmPortable and
' IsPortable1 to IsPortable3. IsValidCty gates multipliers throughout: Nummults, MultSqlString,
' LogInfo, GenericPrintString, GenericPrintStringHeader, ComputeScore and ScoreSqlString all
' switch on it, so adding a prefix there changes columns, filters and score together. In RCC
' contests MultSqlString2 adds a second multiplier by passing the callsign through NumLtrFor and
' FedDistrForNumLtr and storing the result in the contact's MiscText. Most members read api, which
' Initialize assigns, so Initialize has to run before anything else.
Namespace AlleRel.Net
Friend Class CFdReg1
    Inherits IContest

    ''' <summary>
    ''' Registers all four contests with the logger and keeps the API handle that every later member
    ''' uses through api.
    ''' </summary>
    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed
        'Tell logger what contest data we would like to use

        api.AddChgContest("NRRLNFD", "NRRL Fieldday", "NRRL-FIELDDAY", "Both", 3, "CountryPrefix", "N/A", "N/A", 1, 1, "3.0") 'Last "3" is the field day category overlay
        ' FDREG1 differs from NRRLNFD only in its name strings and in passing 2 rather than 3 in
        ' the fifth argument.
        api.AddChgContest("FDREG1", "Internatl Amateur Radio Union, Region 1 Field Day", "FIELDDAY-REGION-1", "Both", 2, "CountryPrefix", "N/A", "N/A", 1, 1, "3.0")

        ' Only the two RCC entries pass "MiscText" in the seventh argument, the field that
        ' MultSqlString2 fills and LogInfo shows as a column.
        api.AddChgContest("FD-RCC-CW", "Russian Contest Club, Field Day CW", "FD-RCC-CW", "CW", 2, "CountryPrefix", "MiscText", "N/A", 1, 1, "3.0")
        api.AddChgContest("FD-RCC-SSB", "Russian Contest Club, Field Day SSB", "FD-RCC-SSB", "SSB", 2, "CountryPrefix", "MiscText", "N/A", 1, 1, "3.0")
        UsesDigitalTimeRoutine = False
    End Sub

    ''' <summary>
    ''' Allows self-spotting only when the active contest is NRRLNFD; the other three contests get
    ''' False.
    ''' </summary>
    Friend Overrides Function SelfSpotAllowed() As Boolean

        SelfSpotAllowed = False
        If api.ContestName = "NRRLNFD" Then
            SelfSpotAllowed = True
        End If

    End Function

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            MultWindowType = "NFD"
        End Get
    End Property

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

    ''' <summary>
    ''' Gives 0 for a country that IsValidCty rejects and 1 for one it accepts. Because IsValidCty
    ''' accepts every country in RCC contests, those contests always end at 2.
    ''' </summary>
    Friend Overrides Function Nummults() As Short
        Nummults = 0
        If IsValidCty() Then Nummults = 1
        ' The RCC contests always report two multipliers.
        If Left(api.ContestName, 6) = "FD-RCC" Then
            Nummults = 2
        End If
    End Function

    ''' <summary>
    ''' The result depends on the contest, the own country prefix, whether the other station's call
    ''' has a portable suffix and its continent. Any own prefix not listed below scores 1 point per
    ''' contact.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        ' Compute a point total for logging.
        ' Return the point total.
        ComputePoints = 0
        If Left(api.ContestName, 6) = "FD-RCC" Then
            ' RCC calls shorter than three characters score 0.
            If Len(c.Callsign) >= 3 Then
                ' IsPortable3 also accepts "/PM". A portable partner scores 5 wherever it is.
                ' Otherwise a partner inside IsIARUreg1 scores 2 and one outside scores 3, so
                ' UA3ABC/P gives 5 and a fixed station outside the region gives 3.
                If IsPortable3(c) Then
                    If IsIARUreg1(c) Then
                        ComputePoints = 5
                    Else
                        ComputePoints = 5
                    End If
                Else
                    If IsIARUreg1(c) Then
                        ComputePoints = 2
                    Else
                        ComputePoints = 3
                    End If
                End If

            End If
        Else
            'RAC version
            Select Case api.MyCountryPrefix
                Case "DL", "HB", "S5", "SV", "SV5", "SV9", "SP"
                    ' When the operator is portable, fixed partners still score 2 or 3, but only
                    ' if their received number NR is zero or more; a negative NR leaves 0.
                    If IAmPortable() Then
                        If IsPortable1(c) Then
                            If c.Country.Continent = "EU" Then
                                ComputePoints = 4
                            Else
                                ComputePoints = 6
                            End If
                        Else
                            If c.NR >= 0 Then
                                If c.Country.Continent = "EU" Then
                                    ComputePoints = 2
                                Else
                                    ComputePoints = 3
                                End If
                            End If

                        End If
                    Else
                        ' When the operator is fixed, only portable partners score (4 inside
                        ' Europe, 6 outside) and every fixed partner scores 0.
                        If IsPortable1(c) Then
                            If c.Country.Continent = "EU" Then
                                ComputePoints = 4
                            Else
                                ComputePoints = 6
                            End If
                        Else
                            ComputePoints = 0
                        End If
                    End If
                Case "EI"
                    ' Here IsPortable2 is used, so a partner ending in "/MM" or "/AM" counts as
                    ' fixed and scores 2 or 3, not 4 or 6.
                    If IsPortable2(c) Then
                        If c.Country.Continent = "EU" Then
                            ComputePoints = 4
                        Else
                            ComputePoints = 6
                        End If
                    Else
                        If c.Country.Continent = "EU" Then
                            ComputePoints = 2
                        Else
                            ComputePoints = 3
                        End If

                    End If
                Case "F", "PA"
                    If IsPortable1(c) Then
                        If c.Country.Continent = "EU" Then
                            ComputePoints = 4
                        Else
                            ComputePoints = 6
                        End If
                    Else
                        If c.Country.Continent = "EU" Then
                            ComputePoints = 2
                        Else
                            ComputePoints = 3
                        End If
                    End If
                Case "G", "GM", "GW", "GI", "GD", "GJ", "GU"
                    ' A fixed operator working a fixed partner leaves at once with 0. That also
                    ' skips the doubling below.
                    If IAmPortable() = False Then
                        If IsPortable2(c) = False Then
                            Exit Function
                        End If
                    End If

                    If IsPortable2(c) Then
                        If c.Country.Continent = "EU" Then
                            ComputePoints = 4
                        Else
                            ComputePoints = 6
                        End If
                    Else
                        If c.Country.Continent = "EU" Then
                            ComputePoints = 2
                        Else
                            ComputePoints = 3
                        End If
                    End If

                    ' Points are doubled when Freq is 2000.0 or lower. For example, a portable G
                    ' operator working DL1ABC/P at a Freq of 1840 gets 4, doubled to 8.
                    If c.Freq <= 2000.0 Then
                        ComputePoints = 2 * ComputePoints
                    End If

                Case "I", "IT9", "IS", "IG9"
                    If IsPortable1(c) Then
                        ' Unlike the other groups, this one asks the API whether the partner is on
                        ' the operator's own continent instead of testing for "EU".
                        If api.IsSameContinent(c) Then
                            ComputePoints = 4
                        Else
                            ComputePoints = 6
                        End If
                    Else
                        If api.IsSameContinent(c) Then
                            ComputePoints = 2
                        Else
                            ComputePoints = 3
                        End If
                    End If

                Case "ON"
                    If IsPortable1(c) Then
                        ' Contacts with other ON stations are scored very differently: 10 for a
                        ' portable ON partner but only 1 for a fixed one, while foreign stations
                        ' get 4 and 2.
                        If c.CountryPrefix = "ON" Then
                            ComputePoints = 10
                        Else
                            ComputePoints = 4
                        End If
                    Else
                        If c.CountryPrefix = "ON" Then
                            ComputePoints = 1
                        Else
                            ComputePoints = 2
                        End If
                    End If
                Case "LA"
                    If IsPortable1(c) Then
                        If c.Country.Continent = "EU" Then
                            ComputePoints = 3
                        Else
                            ComputePoints = 4
                        End If

                    Else
                        If c.Country.Continent = "EU" Then
                            ComputePoints = 1
                        Else
                            ComputePoints = 2
                        End If

                    End If
                Case "UA", "UA9", "UA2"
                    ' A portable partner scores a flat 4 with no continent check. Only fixed
                    ' partners are split into 2 for the same continent and 3 for others.
                    If IsPortable1(c) Then
                        ComputePoints = 4
                    Else
                        If api.IsSameContinent(c) Then
                            ComputePoints = 2
                        Else
                            ComputePoints = 3
                        End If
                    End If

                Case Else
                    ComputePoints = 1
            End Select
            Exit Function
        End If
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        ' Pads the received serial to at least four digits, so NR 57 becomes "0057"; SentExch pads
        ' the sent serial the same way.
        RcvdExch = Format(c.NR, "0000")
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        SentExch = Format(c.SentNR, "0000")
    End Function

    Friend Overrides Function SectionADIFName() As String
        SectionADIFName = ""
    End Function

    ''' <summary>
    ''' Builds a filter on the contact's country prefix. Single quotes are doubled so that a prefix
    ''' containing one can't end the SQL string literal. When IsValidCty rejects the own country,
    ''' the literal "EXIT" is returned instead of a filter.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        If IsValidCty() Then
            MultSqlString = "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
        Else
            MultSqlString = "EXIT"
        End If
    End Function

    ''' <summary>
    ''' The second multiplier applies only in RCC contests and only to callsigns that IsRu accepts
    ''' and that NumLtrFor can map. Every other case keeps the "EXIT" set on the first line.
    ''' </summary>
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        MultSqlString2 = "EXIT"
        Dim NumLtr As String

        If Left(api.ContestName, 6) = "FD-RCC" Then
            If Len(c.Callsign) >= 3 Then
                If IsRu(c) Then
                    ' For UA3ABC, NumLtrFor gives "3A" and FedDistrForNumLtr maps that to 2, so
                    ' MiscText becomes "2" and the filter is MiscText = '2'.
                    NumLtr = NumLtrFor(c)
                    If NumLtr <> "" AndAlso FedDistrForNumLtr(NumLtr) <> 0 Then
                        ' This writes into the contact as a side effect. A combination missing
                        ' from the table gives no district multiplier. The
                        ' stored text is a number, so it needs no quote doubling.
                        c.MiscText = CStr(FedDistrForNumLtr(NumLtr))
                        MultSqlString2 = "MiscText = '" & c.MiscText & "'"
                    End If
                End If
            End If
        Else
            MultSqlString2 = "EXIT"
        End If
    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""
        ' Reads the received-number box in the focused entry window instead of the contact passed
        ' in, so the check reflects what is currently typed.
        If AlleRelCommon.Station.FocusWindow.RcvNrText.Text = "" Then QsoErrorString = "Missing Serial Number"
    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        CreateKeysSQLString = ""
    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        '
        ' Define the fields to be displayed in the log window
        Dim [CObj] As LogItems = CObj_Renamed
        ' The number after each field is its width. The order of the calls sets the column order
        ' in the log window.
        [CObj].Add(LogItem.LogItemNameType.Timestamp, 1500)

        [CObj].Add(LogItem.LogItemNameType.CallSign, 1100)
        [CObj].Add(LogItem.LogItemNameType.Frequency, 900)
        [CObj].Add(LogItem.LogItemNameType.Mode, 600)
        [CObj].Add(LogItem.LogItemNameType.SentReport, 500)
        [CObj].Add(LogItem.LogItemNameType.SentNR, 600)

        [CObj].Add(LogItem.LogItemNameType.ReceiveReport, 500)
        [CObj].Add(LogItem.LogItemNameType.NR, 600)

        [CObj].Add(LogItem.LogItemNameType.CountryPrefix, 500)
        ' Multiplier columns appear only for countries IsValidCty accepts, which takes every
        ' country in the RCC contests.
        If IsValidCty() = True Then
            [CObj].Add(LogItem.LogItemNameType.IsMultiplier1, 400)
            If Left(api.ContestName, 6) = "FD-RCC" Then
                [CObj].Add(LogItem.LogItemNameType.MiscText, 300)
                [CObj].Add(LogItem.LogItemNameType.IsMultiplier2, 400)
            End If
        End If
        ' Points is added last on both paths, so it stays the final column whether or not
        ' multiplier columns appear.
        [CObj].Add(LogItem.LogItemNameType.Points, 600)
    End Sub

    ''' <summary>
    ''' The labels line up with the four entry fields that EntryWindowInfo adds in the same order.
    ''' </summary>
    Friend Overrides Function FrameText(ByRef c As Object) As String
        'Defines the entry windows text at the top
        FrameText = "Snt        SentNr       Rcv        Nr"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        'Define the fields in the data entry window
        Dim LogItemName As LogItem.LogItemNameType
        ' Adds sent report, sent number, received report and received number. QsoErrorString
        ' depends on the RcvNrText field added here.
        Dim [CObj] As LogItems = CObj_Renamed
        LogItemName = LogItem.LogItemNameType.SNTText
        [CObj].Add(LogItemName, 600)

        LogItemName = LogItem.LogItemNameType.SntNrText
        [CObj].Add(LogItemName, 700)

        LogItemName = LogItem.LogItemNameType.RCVText
        [CObj].Add(LogItemName, 600)

        LogItemName = LogItem.LogItemNameType.RcvNrText
        [CObj].Add(LogItemName, 800)

    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        ' Used to jump between the various elements of the exchange
    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)
        ' Set additional QSO items before logging.
    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub
    Friend Overrides Function Version() As String
        ' Builds the version from the major, minor and revision numbers of the running assembly;
        ' the build number is left out.
        Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        ' Return a string associated with the contest spotting.
        SpotInfo = ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        ' This determines what text output method is used in EditQsos.vb
        CabrilloFormat = 1
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        ' Returns a text character that gets placed in the exchange.

        DefaultContestExchange = "#"
    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        IsWorkable = True
    End Function

    Friend Overrides Function SpecialInstructions() As String
        ' Special text displayed during the score confirmation dialog box.
        SpecialInstructions = ""
        If Left(api.ContestName, 6) = "FD-RCC" Then
            ' The notice refers to the LOCATION: line of the report header. It is shown only in
            ' RCC contests and only when IsMeRu accepts the operator's own prefix.
            If IsMeRu() Then
                SpecialInstructions = "Участники из России в строке 'LOCATION:' шапки отчета обязаны указать аббревиатуру региона, в соответствии с положением диплома RDA."
            End If
        Else
            SpecialInstructions = ""
        End If
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        'This defines when the dupe sound is played
        DupeSqlString = ""
    End Function

    ''' <summary>
    ''' Weekday with vbSaturday numbers Saturday as 1 and Friday as 7. Subtracting that value and
    ''' adding 1 moves the date back to the latest Saturday on or before dte; a Sunday, with value
    ''' 2, goes back one day. Format and CDate drop the time of day before the shift.
    ''' </summary>
    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' FDREG1 starts at 13:00 (13/24 of a day) from month 8 onward and at 15:00 in earlier
        ' months. The other contests start at midnight on that Saturday.
        If api.ContestName = "FDREG1" Then
            If Month(dte) >= 8 Then
                StartOfContest = DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + 13 / 24)
            Else
                StartOfContest = DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + (15 / 24))
            End If
        Else
            StartOfContest = DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate() - Weekday(dte, vbSaturday) + 1)
        End If
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' Every contest is taken to last exactly 24 hours from the start that StartOfContest
        ' computes.
        EndOfContest = StartOfContest(dte).AddDays(1)
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        ' LA operators count a multiplier once per band and mode; every other prefix counts it
        ' once per band. The m argument doesn't affect the result.
        If api.MyCountryPrefix = "LA" Then
            Return MultPer.OncePerBandAndMode
        Else
            Return MultPer.Onceperband
        End If
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        ' Return the amount of time in minutes that one must be off the air
        ' to be eligible for a club multiplier.
        ' example 180 for a three hour offtime.
        MinimumOffTime = 60
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        ' Returns TRUE if the country list is DXCC and WAE countries.
        Select Case api.MyCountryPrefix
            ' Returns True for the F, DL, UA, S5, Italian, SV and SP groups listed here. Every
            ' other prefix, including those accepted by IsValidCty but not listed here, gets
            ' False.
            Case "F", "DL", "UA", "UA9", "UA2", "S5", "I", "IT9", "IS", "IG9"
                Return True
            Case "SV", "SV5", "SV9"
                Return True
            Case "SP"
                Return True
            Case Else
                Return False
        End Select
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        MultSqlString3 = "EXIT"
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        SetSentTimeForContact = ""
    End Function

    ''' <summary>
    ''' Without multipliers the score is the plain point total. With them, points are multiplied by
    ''' the sum of all three counts; for example, 120 points with 10 and 5 multipliers give 1800.
    ''' </summary>
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        If IsValidCty() Then
            ComputeScore = CDec(PointTotal * (Mult1Count + mult2Count + Mult3Count))
        Else
            ComputeScore = PointTotal
        End If
    End Function

    Friend Overrides Function ScoreSqlString() As String
        ' Mirrors ComputeScore in SQL. RCC adds both multiplier columns before multiplying by the
        ' summed points, while other valid countries use only IsMultiplier1.
        If IsValidCty() Then
            If Left(api.ContestName, 6) = "FD-RCC" Then
                ScoreSqlString = "(Sum(IsMultiplier1) + Sum(IsMultiplier2)) * Sum(Points) as TotalScore"
            Else
                ScoreSqlString = "Sum(IsMultiplier1) * Sum(Points) as TotalScore"
            End If
        Else
            ScoreSqlString = "Sum(points) as TotalScore"
        End If
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String

        ' RCC contests label both multipliers, in the order of IsMultiplier1 and IsMultiplier2.
        ' Other contests use one label chosen by the own prefix, and "Mlt" covers prefixes not
        ' listed.
        If Left(api.ContestName, 6) = "FD-RCC" Then
            ScoreSummaryMultNames = "DXC,Dst"
            Exit Function
        End If
        Select Case api.MyCountryPrefix
            Case "DL", "HB", "F", "UA", "UA9", "UA2", "S5", "I", "IT9", "IS", "IG9", "SV", "SV5", "SV9", "SP"
                ScoreSummaryMultNames = "W/D"
            Case "LA", "ON", "PA", "G", "GM", "GW", "GI", "GD", "GJ", "GU"
                ScoreSummaryMultNames = "DXC"
            Case Else
                ScoreSummaryMultNames = "Mlt"
        End Select
    End Function

    Friend Overloads Function IAmPortable() As Boolean
        Dim LastTwo As String
        Dim LastThree As String
        ' Looks at the operator's own call, while IsPortable1 tests the other station's call
        ' against the same four suffixes.
        LastTwo = Right(Station.MyCall, 2)
        LastThree = Right(Station.MyCall, 3)
        If LastTwo = "/P" Or LastTwo = "/M" Or LastThree = "/MM" Or LastThree = "/AM" Then Return True

        Return False
    End Function

    Friend Overloads Function IsPortable1(ByRef c As Object) As Boolean
        Dim LastTwo As String
        Dim LastThree As String

        LastTwo = Right(c.Callsign, 2)
        LastThree = Right(c.Callsign, 3)
        ' "/MM" and "/AM" need the three-character check because their last two characters aren't
        ' "/M".
        If LastTwo = "/P" Or LastTwo = "/M" Or LastThree = "/MM" Or LastThree = "/AM" Then Return True

        Return False
    End Function

    Friend Overloads Function IsPortable2(ByRef c As Object) As Boolean
        Dim LastTwo As String

        LastTwo = Right(c.Callsign, 2)
        ' Accepts only "/P" and "/M", so a maritime or aeronautical mobile partner counts as fixed
        ' in the EI and G scoring.
        If LastTwo = "/P" Or LastTwo = "/M" Then Return True

        Return False
    End Function

    Friend Overloads Function IsPortable3(ByRef c As Object) As Boolean
        Dim LastTwo As String
        Dim LastThree As String

        LastTwo = Right(c.Callsign, 2)
        LastThree = Right(c.Callsign, 3)
        ' Extends IsPortable1's suffixes with "/PM"; it is used for RCC scoring and by NumLtrFor.
        If LastTwo = "/P" Or LastTwo = "/M" Or LastThree = "/MM" Or LastThree = "/AM" Or LastThree = "/PM" Then Return True

        Return False
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        CabrilloString = ""

    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String

        GenericPrintString = ""


        ' Each field is padded with Space to a fixed width so that the columns line up under
        ' GenericPrintStringHeader; for example, a Freq of 7012.5 prints as "7012.50" after five
        ' spaces.
        GenericPrintString = GenericPrintString & Format(c.Timestamp, "yyyyMMdd")

        GenericPrintString = GenericPrintString & " " & Format(c.Timestamp, "HHmm")

        GenericPrintString = GenericPrintString & Space(12 - Len(Format(c.Freq, "0.00"))) &
                              Format(c.Freq, "0.00")

        GenericPrintString = GenericPrintString & Space(5 - Len(c.Mode)) & c.Mode

        GenericPrintString = GenericPrintString & "  " & Station.MyCall & Space(12 - Len(Station.MyCall))

        GenericPrintString = GenericPrintString & Space(5 - Len(Left(c.SNT, 3))) &
                             Left(c.SNT, 3)
        ' Serials below 1000 print as three digits after two spaces and larger ones as four digits
        ' after one space, so both fill five characters: 57 gives "  057" and 1234 gives " 1234".
        If c.SentNR < 1000 Then
            GenericPrintString = GenericPrintString & "  " & Format(c.SentNR, "000")
        Else
            GenericPrintString = GenericPrintString & " " & Format(c.SentNR, "0000")
        End If

        GenericPrintString = GenericPrintString & "  " & c.Callsign & Space(15 - Len(c.Callsign))
        GenericPrintString = GenericPrintString & Space(5 - Len(Left(c.RCV, 3))) &
                            Left(c.RCV, 3)
        If c.NR < 1000 Then
            GenericPrintString = GenericPrintString & "  " & Format(c.NR, "000")
        Else
            GenericPrintString = GenericPrintString & " " & Format(c.NR, "0000")
        End If
        ' The country column exists only when IsValidCty accepts the own prefix, matching the
        ' header. Within it, only contacts flagged as the first multiplier show a prefix; the
        ' others get six blanks, so the Points column stays aligned.
        If IsValidCty() = True Then
            If c.IsMultiplier1 Then
                GenericPrintString = GenericPrintString & "  " & c.CountryPrefix & Space(6 - Len(Left(c.CountryPrefix, 6)))
            Else
                GenericPrintString = GenericPrintString & "  " & Space(6)
            End If
        End If
        GenericPrintString = GenericPrintString & Space(4 - Len(CStr(c.Points))) & c.Points

        ' For LA multi-operator entries the operator of each contact is added after the points.
        If api.MyCountryPrefix = "LA" And api.IsMultiOp Then
            GenericPrintString = GenericPrintString & Space(3) & c.Operator
        End If

        Return GenericPrintString

    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        IsQsoNumbersByBand = False
        Dim ctyprefix As String = api.MyCountryPrefix
        ' Serial numbers restart per band only for PA or LA stations in multi-multi; every other
        ' case numbers contacts across all bands.
        If ctyprefix = "PA" OrElse ctyprefix = "LA" Then
            If api.IsMultiMulti = True Then IsQsoNumbersByBand = True
        End If
    End Function

    Friend Overrides Function GenericPrintStringHeader() As String

        ' The only difference is the Mult column, which matches the one GenericPrintString adds
        ' under the same IsValidCty test.
        If IsValidCty() Then
            Return "Date     Time     Freq     Md   MyCall         Exch     Call              Exch     Mult    Pts"
        Else
            Return "Date     Time     Freq     Md   MyCall         Exch     Call              Exch     Pts"
        End If
    End Function

    Friend Overrides Function MultiplierBands() As Short
        MultiplierBands = kAllHFContestBands
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub
    ''' <summary>
    ''' A station counts as inside when its continent is EU or AF, or when its IARU zone lies
    ''' between 17 and 39 inclusive, so a station in zone 30 passes even outside those continents.
    ''' </summary>
    Friend Function IsIARUreg1(ByRef c As Object) As Boolean
        IsIARUreg1 = False
        If c.Country.Continent = "EU" Or c.Country.Continent = "AF" Then Return True
        If c.Country.IARUZone >= 17 And c.Country.IARUZone <= 39 Then Return True
        Return False
    End Function

    Friend Function IsSSB() As Boolean
        IsSSB = False
        If Station.CurrentContestInstance.ModeCategory = "SSB" Then Return True
        Return False
    End Function

    ''' <summary>
    ''' ComputeScore, ScoreSqlString, Nummults, MultSqlString, LogInfo and the printed log all
    ''' depend on this list, so a prefix added here turns on multipliers everywhere together.
    ''' </summary>
    Friend Function IsValidCty() As Boolean
        ' The RCC rules give every operator both multipliers, whatever the own country.
        If Left(api.ContestName, 6) = "FD-RCC" Then Return True
        Select Case api.MyCountryPrefix()
            Case "DL", "HB", "F", "LA", "ON", "PA", "UA", "UA9", "UA2", "S5", "I", "IT9", "IS", "IG9"
                Return True
            Case "SV", "SV5", "SV9"
                Return True
            Case "SP"
                Return True
            Case "G", "GM", "GW", "GI", "GD", "GJ", "GU"

                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Returns the first digit of the callsign and the character after it, or "" for short calls,
    ''' calls that IsRu rejects and calls with no digit. With no digit the loop ends one past the
    ''' last position and Mid returns "".
    ''' </summary>
    Friend Function NumLtrFor(ByRef c As Object) As String

        NumLtrFor = ""
        If Len(c.Callsign) < 3 Then
            Exit Function
        End If

        If Not IsRu(c) Then
            Exit Function
        End If

        ' A call containing a slash must end in one of IsPortable3's suffixes; any other slash
        ' form gives "".
        If InStr(c.Callsign, "/") > 0 Then
            If Not IsPortable3(c) Then ' "/P" "/PM" "/M" "/AM" "/MM" at the end
                Return "" ' <no number letter combination>
            End If
            ' Checks the fourth character from the end. A call such as UA3ABC/9/P has a slash
            ' there and returns "", because its leading prefix can't be used. For RA9ABC/P that
            ' character is "B", so the scan below returns "9A".
            If Mid(c.Callsign, Len(c.Callsign) - 3, 1) = "/" Then
                Return "" '<call prefix need to be resolved by hands>"
            End If

            Dim L As Short = Len(c.Callsign)
            Dim PositionInStr As Short = 1
            For PositionInStr = 1 To L
                If IsNumeric(Mid(c.Callsign, PositionInStr, 1)) = True Then
                    Exit For
                End If
            Next
            Return Mid(c.Callsign, PositionInStr, 2)
        End If

        ' The scan for calls without a slash matches the one above; UA3ABC gives "3A".
        Dim L1 As Short = Len(c.Callsign)
        Dim PositionInStr1 As Short = 1
        For PositionInStr1 = 1 To L1
            If IsNumeric(Mid(c.Callsign, PositionInStr1, 1)) = True Then
                Exit For
            End If
        Next
        Return Mid(c.Callsign, PositionInStr1, 2)

    End Function

    ''' <summary>
    ''' Maps a digit-letter pair from NumLtrFor to a number from 1 to 8. A pair not listed,
    ''' including "", falls through and keeps 0, which MultSqlString2 treats as no multiplier.
    ''' Several Case lines return the same number; for example, "2A", "3A" and "5A" all give 2.
    ''' </summary>
    Friend Function FedDistrForNumLtr(ByRef NumLtr As String) As Short

        FedDistrForNumLtr = 0

        Select Case NumLtr

            Case "1A", "1B", "1C", "1D", "1E", "1F", "1I", "1K", "1L", "1M", "1N", "1O", "1P", "1Q", "1R", "1S", "1T", "1W", "1X", "1Y", "1Z", "2F", "2K", "8X", "9X"
                Return 1

            Case "2A", "2B", "2C", "2D", "2E", "2G", "2H", "2I", "2L", "2M", "2N", "2O", "2P", "2Q", "2R", "2S", "2U", "2V", "2W", "2X", "2Y", "2Z"
                Return 2

            Case "3A", "3B", "3C", "3D", "3E", "3F", "3G", "3H", "3I", "3K", "3L", "3M", "3N", "3O", "3P", "3Q", "3R", "3S", "3U", "3V", "3W", "3X", "3Y", "3Z"
                Return 2

            Case "5A", "5B", "5C", "5D", "5E", "5F", "5G", "5H", "5I", "5K", "5L", "5M", "5N", "5O", "5P", "5Q", "5R", "5S", "5U", "5V", "5W", "5X", "5Y", "5Z"
                Return 2

            Case "2T", "3T", "4C", "4D", "4F", "4G", "4H", "4I", "4K", "4L", "4M", "4N", "4O", "4P", "4Q", "4R", "4S", "4U", "4W", "4Y", "4Z"
                Return 3

            Case "5T", "8F", "8G", "8S", "8T", "8W", "9F", "9G", "9S", "9T", "9W"
                Return 3

            Case "1H", "1V", "4A", "4B", "6A", "6B", "6C", "6D", "6I", "6K", "6L", "6M", "6N", "6R", "6U", "6V", "6Y", "6O", "6S", "6Z"
                Return 4

            Case "7A", "7B", "7C", "7D", "7I", "7K", "7L", "7M", "7N", "7R", "7U", "7V", "7Y", "7O", "7S", "7Z"
                Return 4

            Case "6E", "6F", "6G", "6H", "6J", "6P", "6Q", "6T", "6W", "6X", "7E", "7F", "7G", "7H", "7J", "7P", "7Q", "7T", "7W", "7X"
                Return 5

            Case "8A", "8B", "8C", "8D", "8J", "8K", "8L", "8Q", "8R", "9A", "9B", "9C", "9D", "9J", "9K", "9L", "9Q", "9R"
                Return 6

            Case "8H", "8I", "8M", "8N", "8O", "8P", "8U", "8V", "8Y", "8Z", "9H", "9I", "9M", "9N", "9O", "9P", "9U", "9V", "9Y", "9Z"
                Return 7

            Case "0A", "0B", "0H", "0R", "0S", "0T", "0W", "0Y"
                Return 7

            Case "0C", "0D", "0F", "0I", "0J", "0K", "0L", "0M", "0N", "0O", "0Q", "0U", "0V", "0X", "0Z"
                Return 8

        End Select

    End Function

    ''' <summary>
    ''' Accepts the operator's own country only if it is one of the five prefixes listed. IsRu
    ''' applies the same five prefixes to the other station's country.
    ''' </summary>
    Friend Function IsMeRu() As Boolean
        IsMeRu = False
        If api.MyCountryPrefix = "UA" Or api.MyCountryPrefix = "UA2" Or api.MyCountryPrefix = "UA9" Or api.MyCountryPrefix = "R1FJ" Or api.MyCountryPrefix = "R1MV" Then Return True
        Return False
    End Function

    Friend Function IsRu(ByRef c As Object) As Boolean
        IsRu = False
        If c.CountryPrefix = "UA" Or c.CountryPrefix = "UA2" Or c.CountryPrefix = "UA9" Or c.CountryPrefix = "R1FJ" Or c.CountryPrefix = "R1MV" Then Return True
        Return False
    End Function

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub
End Class
End Namespace
