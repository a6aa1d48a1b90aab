' A contest plug-in that registers four RTTY and PSK sprint variants and answers each host
' question by branching on api.ContestName. Initialize must run before anything else, because it
' stores api, which nearly every other member reads. Every QSO scores one point. ComputePoints and
' MultSqlString2 fill c.Sect from the "BARTG" lookup, but only for stations that IsBARTG accepts,
' and ComputePoints and MultSqlString3 fill c.Continent from the contact's country. DMCRTTY
' differs throughout: it has one multiplier keyed on WPXPrefix, shows signal reports, and its
' score drops the continent factor, while the other variants use country, area and continent
' multipliers.
Namespace AlleRel.Net
Friend Class CBARTGSprint
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return "BARTG"
        End Get
    End Property

    ''' <summary>
    ''' Registers the four contest keys handled here; the same key strings are compared in many
    ''' Select Case and If tests below, so a renamed or added key must be matched in each of them.
    ''' </summary>
    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed

        api.AddChgContest("BARTGRTTYS", "BARTG RTTY Sprint contest (January)", "BARTG-SPRINT", "RTTY", 2, "CountryPrefix", "Sect", "Continent", 2, 1, "3.0")
        api.AddChgContest("DMCRTTY", "Digital Modes Club, DMC RTTY (July)", "DMC-RTTY", "RTTY", 2, "CountryPrefix", "Sect", "Continent", 2, 1, "3.0")
        api.AddChgContest("BAR75RTTYS", "BARTG Sprint 75 Baud (April, September)", "BARTG-SPRINT", "RTTY", 2, "CountryPrefix", "Sect", "Continent", 2, 1, "3.0")
        api.AddChgContest("BARTGPSKS", "BARTG Sprint PSK63 (December)", "BARTG-PSK63", "RTTY", 2, "CountryPrefix", "Sect", "Continent", 2, 1, "3.0")
        UsesDigitalTimeRoutine = False
    End Sub

    ''' <summary>
    ''' Self-spotting is allowed for the three BARTG variants only; DMCRTTY and any unknown key
    ''' return False.
    ''' </summary>
    Friend Overrides Function SelfSpotAllowed() As Boolean
        Select Case api.ContestName
            Case "BARTGRTTYS", "BAR75RTTYS", "BARTGPSKS"
                Return True
            Case Else
                Return False
        End Select
    End Function


    Friend Overrides Function IsShowMyCountryStations() As Boolean
        Return True
    End Function

    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
        Return aStr
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' The count matches the multiplier queries: DMCRTTY uses one (WPXPrefix in MultSqlString), and
    ''' the others use three (country, area, continent).
    ''' </summary>
    Friend Overrides Function Nummults() As Short
        If api.ContestName = "DMCRTTY" Then
            Return 1
        Else
            Return 3
        End If
    End Function

    ''' <summary>
    ''' Each contact is worth exactly one point. Calls of two characters or fewer still get that
    ''' point but skip the Sect and Continent fill, and longer calls have c.Sect overwritten on
    ''' every call.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        Dim TempSect As String
        ComputePoints = 1
        If Len(c.CallSign) > 2 Then
            If IsBARTG(c) Then
                ' The area comes from the "BARTG" lookup keyed on the WPX prefix, and is stored so
                ' that MultSqlString2 can query on it.
                TempSect = DBSupport.ValidateInLookup("BARTG", c.WPXPrefix, "", False)
                c.Sect = TempSect
            Else
                c.Sect = ""
            End If

            c.Continent = c.Country.Continent
        End If
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

    End Sub

    ''' <summary>
    ''' Zero-pads the received serial to the width the variant uses, e.g. NR 7 gives "0007" for
    ''' BARTGRTTYS or DMCRTTY and "007" for BAR75RTTYS or BARTGPSKS; an unknown key yields "".
    ''' </summary>
    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        RcvdExch = ""
        Select Case api.ContestName
            Case "BARTGRTTYS", "DMCRTTY"
                RcvdExch = Format(c.NR, "0000")
            Case "BAR75RTTYS", "BARTGPSKS"
                RcvdExch = Format(c.NR, "000")
            Case Else
        End Select
    End Function

    ''' <summary>
    ''' Same widths as RcvdExch, applied to the sent serial.
    ''' </summary>
    Friend Overrides Function SentExch(ByRef c As Object) As String
        SentExch = ""
        Select Case api.ContestName
            Case "BARTGRTTYS", "DMCRTTY"
                SentExch = Format(c.SentNR, "0000")
            Case "BAR75RTTYS", "BARTGPSKS"
                SentExch = Format(c.SentNR, "000")
        End Select
    End Function


    Friend Overrides Function SectionADIFName() As String
        Return "COMMENT"
    End Function

    ''' <summary>
    ''' Builds a WHERE fragment for the first multiplier. Appending "" turns a null field into an
    ''' empty string, and single quotes are doubled, so a prefix O'X becomes 'O''X'.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        If api.ContestName = "DMCRTTY" Then
            Return "WPXPrefix = '" & Replace(c.WPXPrefix & "", "'", "''") & "'"
        Else
            Return "CountryPrefix = '" & Replace(c.CountryPrefix & "", "'", "''") & "'"
        End If
    End Function

    ''' <summary>
    ''' A serial of zero is the only condition reported as a QSO error.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""
        If c.NR = 0 Then
            QsoErrorString = "Missing/Invalid Serial Number"
        End If
    End Function


    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        CreateKeysSQLString = ""
    End Function

    ''' <summary>
    ''' Column set for the log view. Both branches share the time, call, frequency and both serials;
    ''' DMCRTTY then shows only the prefix and its flag, while the others show country, area and
    ''' continent, each followed by its multiplier flag.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim li As LogItems = CObj_Renamed
        li.Add(LogItem.LogItemNameType.Timestamp, 1500)
        li.Add(LogItem.LogItemNameType.CallSign, 1200)
        li.Add(LogItem.LogItemNameType.Frequency, 900)
        li.Add(LogItem.LogItemNameType.SentNR, 600)
        li.Add(LogItem.LogItemNameType.NR, 600)

        If api.ContestName = "DMCRTTY" Then
            li.Add(LogItem.LogItemNameType.WPXPrefix, 600)
            li.Add(LogItem.LogItemNameType.IsMultiplier1, 500)
        Else

            li.Add(LogItem.LogItemNameType.CountryPrefix, 600)
            li.Add(LogItem.LogItemNameType.IsMultiplier1, 500)
            li.Add(LogItem.LogItemNameType.Section, 500)
            li.Add(LogItem.LogItemNameType.IsMultiplier2, 500)
            li.Add(LogItem.LogItemNameType.Continent, 500)
            li.Add(LogItem.LogItemNameType.IsMultiplier3, 500)

        End If

        li.Add(LogItem.LogItemNameType.Points, 500)
    End Sub

    ''' <summary>
    ''' Header text for the entry frame; only DMCRTTY adds report columns, matching the SNT and RCV
    ''' boxes that EntryWindowInfo adds for that key.
    ''' </summary>
    Friend Overrides Function FrameText(ByRef c As Object) As String
        If api.ContestName = "BARTGRTTYS" Or api.ContestName = "BAR75RTTYS" Or api.ContestName = "BARTGPSKS" Then
            FrameText = "SntNR     RcvNR"
        Else
            FrameText = "Snt    Rcv    SntNR     RcvNR"
        End If
    End Function

    ''' <summary>
    ''' Entry boxes: report fields for DMCRTTY only, then the sent and received number boxes for
    ''' every variant.
    ''' </summary>
    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim li As LogItems = CObj_Renamed

        If api.ContestName = "DMCRTTY" Then
            li.Add(LogItem.LogItemNameType.SNTText, 500)
            li.Add(LogItem.LogItemNameType.RCVText, 500)
        End If
        li.Add(LogItem.LogItemNameType.SntNrText, 700)
        li.Add(LogItem.LogItemNameType.RcvNrText, 700)
    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

    End Sub


    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)

    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)

    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub

    ''' <summary>
    ''' Builds Major.Minor.Revision from the assembly version; the Build part is left out.
    ''' </summary>
    Friend Overrides Function Version() As String
        Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        Return 99
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        Return "#"
    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        Return True
    End Function

    Friend Overrides Function SpecialInstructions() As String
        Return ""
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        Return ""
    End Function

    ''' <summary>
    ''' Formatting with "yyyy-MM-dd" and parsing back strips the time of day, so the arithmetic
    ''' below works on whole days in OADate units.
    ''' </summary>
    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        Dim result, dtest As Date
        Select Case api.ContestName
            Case "BAR75RTTYS", "BARTGPSKS"
                dtest = CDate(Format(dte, "yyyy-MM-dd"))
                ' Sunday-first Weekday gives Sunday=1, so subtracting it and adding 1 lands on the
                ' same or previous Sunday, then adds 17 hours; e.g. a Wednesday (4) moves back 3
                ' days to Sunday 17:00.
                result = Date.FromOADate(dtest.ToOADate - Weekday(dte, Microsoft.VisualBasic.FirstDayOfWeek.Sunday) + 1 + 17 / 24)
            Case Else
                dtest = CDate(Format(dte, "yyyy-MM-dd"))
                ' Saturday-first Weekday gives Saturday=1 and Friday=7. The literal is OADate 1.5,
                ' since day 0 is 30 Dec 1899 at midnight, so the start is the same or previous
                ' Saturday at 12:00; e.g. Sunday (2) becomes -2+1.5 = -0.5 days, which is Saturday
                ' noon.
                result = Date.FromOADate(dtest.ToOADate - Weekday(dte, Microsoft.VisualBasic.FirstDayOfWeek.Saturday) + #12/31/1899 12:00:00 PM#.ToOADate())
        End Select

        Return result
    End Function

    ''' <summary>
    ''' Length is added to StartOfContest, so both must use the same branch keys: four hours (Sunday
    ''' 21:00) for the 75 baud and PSK63 sprints, and one day (Sunday 12:00) otherwise.
    ''' </summary>
    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        Dim result As Date
        Select Case api.ContestName
            Case "BAR75RTTYS", "BARTGPSKS"
                result = Date.FromOADate(StartOfContest(dte).ToOADate + 4 / 24)
            Case Else
                result = Date.FromOADate(StartOfContest(dte).ToOADate + 1)
        End Select
        Return result

    End Function

    ''' <summary>
    ''' Multiplier indexes 0 through 3 count once per contest; any other index has no multipliers.
    ''' </summary>
    Friend Overrides Function IsMultPer(ByRef m As Short) As IContest.MultPer
        Select Case m
            Case 0 To 3
                Return IContest.MultPer.OncePerContest
            Case Else
                Return IContest.MultPer.NoMults
        End Select
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        MinimumOffTime = 30
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' "EXIT" means no area query. It is returned for DMCRTTY and for any station IsBARTG rejects,
    ''' and an empty Sect is looked up first so that the query uses a filled value.
    ''' </summary>
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        Dim shortstr As String
        MultSqlString2 = "EXIT"
        If api.ContestName = "DMCRTTY" Then Exit Function

        If Len(c.Sect) = 0 Then
            If IsBARTG(c) Then
                shortstr = DBSupport.ValidateInLookup("BARTG", c.WPXPrefix, "", False)
                c.Sect = shortstr
            Else
                c.Sect = ""
            End If
        End If
        If IsBARTG(c) Then
            shortstr = "Sect = '" & Replace(c.Sect & "", "'", "''") & "'"
        Else
            shortstr = "EXIT"
        End If
        MultSqlString2 = shortstr
    End Function

    ''' <summary>
    ''' An empty continent is filled from the country before the query is built, with quotes escaped
    ''' as in MultSqlString.
    ''' </summary>
    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        If Len(c.Continent) = 0 Then
            c.Continent = c.Country.Continent
        End If
        Return "Continent = '" & Replace(c.Continent & "", "'", "''") & "'"
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""
    End Function

    ''' <summary>
    ''' Score is points times the sum of the first two multiplier counts, times the continent count
    ''' outside DMCRTTY; e.g. 100 points, 20 countries, 5 areas and 4 continents give 100 × 25 × 4 =
    ''' 10000.
    ''' </summary>
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        If api.ContestName = "DMCRTTY" Then
            Return (PointTotal * (Mult1Count + mult2Count))
        Else
            Return (PointTotal * (Mult1Count + mult2Count) * Mult3Count)
        End If
    End Function

    ''' <summary>
    ''' SQL form of the score, applied to every variant. The CASE uses 1 when no continent flags are
    ''' summed, so 50 points with 3+0 multipliers and no continents gives 150.
    ''' </summary>
    Friend Overrides Function ScoreSqlString() As String
        Dim SSCmd As String
        SSCmd = "((sum(isMultiplier1) + sum(isMultiplier2)) * sum(points))* "
        SSCmd = SSCmd & "case (sum(isMultiplier3)) when 0 then 1 else sum(isMultiplier3) end as TotalScore"
        Return SSCmd
    End Function

    ''' <summary>
    ''' Comma-separated labels in multiplier order 1, 2, 3; DMCRTTY has one.
    ''' </summary>
    Friend Overrides Function ScoreSummaryMultNames() As String
        If api.ContestName = "DMCRTTY" Then Return "Pfx"
        Return "DXC,Are,Con"
    End Function

    ''' <summary>
    ''' Builds one Cabrillo QSO line. BARTGRTTYS pads the calls to 10 characters for fixed columns,
    ''' DMCRTTY puts a three-wide report directly before each four-digit number, and the other
    ''' variants use three-digit numbers. Each line may end with a transmitter field.
    ''' </summary>
    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Dim TempStr As String
        Select Case api.ContestName
            Case "BARTGRTTYS"
                TempStr = api.StrPad(api.MyCall, 10) & " "
                If api.ContestName = "DMCRTTY" Then
                    TempStr = TempStr & api.StrPad(c.SNT, 3)
                End If
                TempStr = TempStr & Format(c.SentNR, "0000") & " "
                TempStr = TempStr & api.StrPad(c.CallSign, 10)
                TempStr = TempStr & " "
                If api.ContestName = "DMCRTTY" Then
                    TempStr = TempStr & api.StrPad(c.RCV, 3)
                End If
                TempStr = TempStr & api.StrPad(Format(c.NR, "0000"), 4) & " "
                ' Transmitter field: the networked computer number in multi-multi, Run1Run2 minus
                ' 1 in multi-two, and nothing otherwise.
                Select Case True
                    Case api.IsMultiMulti
                        TempStr = TempStr & c.ContactNetworkedCompNr
                    Case api.IsMultiTwo
                        TempStr = TempStr & c.Run1Run2 - 1
                    Case Else
                End Select

            Case "DMCRTTY"
                TempStr = api.MyCall & " "
                TempStr = TempStr & api.StrPad(c.SNT, 3)
                TempStr = TempStr & Format(c.SentNR, "0000") & " "
                TempStr = TempStr & c.CallSign
                TempStr = TempStr & " "
                TempStr = TempStr & api.StrPad(c.RCV, 3)
                TempStr = TempStr & Format(c.NR, "0000") & " "
                Select Case True
                    Case api.IsMultiMulti
                        TempStr = TempStr & c.ContactNetworkedCompNr
                    Case api.IsMultiTwo
                        TempStr = TempStr & c.Run1Run2 - 1
                    Case Else
                End Select
            Case Else
                TempStr = api.MyCall & " "
                TempStr = TempStr & Format(c.SentNR, "000") & " "
                TempStr = TempStr & c.CallSign
                TempStr = TempStr & " "
                TempStr = TempStr & Format(c.NR, "000") & " "
                Select Case True
                    Case api.IsMultiMulti
                        TempStr = TempStr & c.ContactNetworkedCompNr
                    Case api.IsMultiTwo
                        TempStr = TempStr & c.Run1Run2 - 1
                    Case Else
                End Select

        End Select
        Return TempStr
    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' True only when CountryPrefix is exactly K, VE, JA or VK; these stations are the ones that
    ''' get an area from the lookup and count for the second multiplier.
    ''' </summary>
    Friend Function IsBARTG(ByRef c As Object) As Boolean
        Dim ctry As Object
        IsBARTG = False
        ctry = c.CountryPrefix
        If ctry = "K" OrElse ctry = "VE" OrElse ctry = "JA" OrElse ctry = "VK" Then
            IsBARTG = True
        Else
            IsBARTG = False
        End If
    End Function

    Friend Overrides Function GenericPrintStringHeader() As String
        Return ""
    End Function

    Friend Overrides Function MultiplierBands() As Short
        Return kAllHFContestBands
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub

    Friend Overrides Function DigitalModeSqlString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub
End Class
End Namespace
