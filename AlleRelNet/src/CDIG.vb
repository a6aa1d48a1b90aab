' Defines the scoring and logging rules for a contest with CW and phone variants, built around one
' received field, Sect, that is a number or "NM". Initialize must run first, because it stores the
' api handle that SentExch and CabrilloString read later. Sect drives most of the class: it sets
' the points in ComputePoints, validity in QsoErrorString, the first multiplier filter in
' MultSqlString, and the Cabrillo and print columns. The second multiplier is the country prefix
' per band. ComputeScore and ScoreSqlString apply the same points-times-multipliers formula, and
' StartOfContest and EndOfContest give a one-day window.
Namespace AlleRel.Net
Class CDIG
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return "N/A"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)

        api = interface_Renamed

        ' The two registrations differ only in identifier, display name and mode. Both declare
        ' Sect and CountryPrefix as the multiplier fields, matching the two multipliers Nummults
        ' reports.
        api.AddChgContest("DIGCW", "German Amateur Radio Club, DIG - CW", "DIG-CW", "CW", 2, "Sect", "CountryPrefix", "N/A", 2, 2, "3.0")
        api.AddChgContest("DIGSSB", "German Amateur Radio Club, DIG - Phone", "DIG-SSB", "SSB", 2, "Sect", "CountryPrefix", "N/A", 2, 2, "3.0")

        AlleRelCommon.UsesDigitalTimeRoutine = False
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

    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String

        Return CStr(aStr)

    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean

        Return False

    End Function

    Friend Overrides Function Nummults() As Short

        Return 2

    End Function

    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer

        Dim sect As Short = 1
        ' Sect only affects the points if it is numeric. A numeric Sect such as "0815" earns 10
        ' points, while "" or "NM" earns 1, so this method never gives 0.
        If IsNumeric(c.Sect) Then
            sect = 10
        End If

        Return sect

    End Function

    Friend Overrides Function RcvdExch(ByRef c As Object) As String

        ' Val drops any trailing text before padding, so an Exchange1 of "7" becomes "0007", and
        ' an empty or non-numeric value becomes "0000".
        Return Format(Val(c.Exchange1), "0000")

    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String

        ' A numeric sent exchange is padded the same way as the received one ("42" gives "0042").
        ' Any other text is passed through unchanged.
        If IsNumeric(api.ContestSentExch) Then
            Return Format(CInt(api.ContestSentExch), "0000")
        End If
        Return api.ContestSentExch

    End Function

    Friend Overrides Function SectionADIFName() As String

        Return "DIG"

    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String

        ' "EXIT" is kept unless Sect is non-empty, numeric and non-zero. So "", "NM" and "0" all
        ' leave the first multiplier filter as "EXIT", and "123" produces Sect = '123'.
        Dim Result As String = "EXIT"

        If c.Sect <> "" Then
            If IsNumeric(c.Sect) Then
                If Val(c.sect) <> 0 Then
                    Result = "Sect = '" & c.Sect & "'"
                End If
            End If
        End If

        Return Result

    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        ' Single quotes in the prefix are doubled so the value stays one SQL string literal. The
        ' band term makes a prefix match count only on the same band as this contact.
        Return "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'" &
               " and band = " & uNum(BandFor(c.Freq))
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String

        ' Returns the same "EXIT" value that MultSqlString uses when it builds no filter, because
        ' this contest has no third multiplier.
        Return "EXIT"

    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String

        QsoErrorString = ""

        ' An empty Sect and "NM" are both accepted without error. Anything else must be numeric
        ' and at least 1, so "ABC", "0" and "-5" each return "Invalid Exchange", while "12"
        ' returns "".
        If c.Sect = "" Then
            Return ""
        End If

        If c.Sect = "NM" Then
            Return ""
        End If

        QsoErrorString = "Invalid Exchange"

        If Not IsNumeric(c.Sect) Then
            Return QsoErrorString
        End If

        If Val(c.sect) < 1 Then
            Return QsoErrorString
        End If

        Return ""

    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        Return ""

    End Function
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)

        Dim c = CType(CObj_Renamed, LogItems)

        ' Each column is added with a width, in the order the columns appear. The Section column
        ' sits just before IsMultiplier1, and CountryPrefix sits just before IsMultiplier2,
        ' pairing each multiplier flag with its field.
        c.Add(LogItem.LogItemNameType.Timestamp, 1500)
        c.Add(LogItem.LogItemNameType.CallSign, 1200)
        c.Add(LogItem.LogItemNameType.Frequency, 900)
        c.Add(LogItem.LogItemNameType.SentReport, 500)
        c.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        c.Add(LogItem.LogItemNameType.Section, 500)
        c.Add(LogItem.LogItemNameType.IsMultiplier1, 500)
        c.Add(LogItem.LogItemNameType.CountryPrefix, 600)
        c.Add(LogItem.LogItemNameType.IsMultiplier2, 500)
        c.Add(LogItem.LogItemNameType.Points, 550)

    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String

        ' The labels line up with the three entry fields added in EntryWindowInfo: sent report,
        ' received report, and the number typed into the section box.
        FrameText = "Snt             Rcv           DIG Nr"

    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)

        Dim c = CType(CObj_Renamed, LogItems)

        c.Add(LogItem.LogItemNameType.SNTText, 600)
        c.Add(LogItem.LogItemNameType.RCVText, 600)
        c.Add(LogItem.LogItemNameType.SectionText, 850)

    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean,
                                      ByRef ExchTextBox As Object,
                                      ByRef SectionTextBox As Object,
                                      ByRef CQZoneTextBox As Object,
                                      ByRef GridSquareTextBox As Object)

        ' The section box is filled from call history only when it is still empty, so a number the
        ' operator has already typed is never overwritten. A negative CK value is skipped.
        If Len(SectionTextBox.Text) = 0 And IsCallHistoryLookup Then
            If Station.ActiveContact.CallHist.CK >= 0 Then
                SectionTextBox.Text = Station.ActiveContact.CallHist.CK
            End If
        End If
    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)
    End Sub
    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
    End Sub
    Friend Overrides Function Version() As String

        ' The build number is left out, so the result has the form Major.Minor.Revision.
        Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision

    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String


        Return ""

    End Function

    Friend Overrides Function CabrilloFormat() As Short

        Return 99

    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        Return "1234"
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

    Friend Overrides Function StartOfContest(ByRef dte As DateTime) As DateTime

        ' Formatting to a date string and back drops the time of day. Weekday counts from Saturday
        ' as 1, so a Monday gives 3, and subtracting 3 then adding 1 moves back two days to the
        ' preceding Saturday at midnight. A Saturday input stays on the same day.
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1)

    End Function
    Friend Overrides Function EndOfContest(ByRef dte As DateTime) As DateTime


        ' In OLE Automation dates, 1.0 is one day, so the window ends at midnight starting the
        ' following Sunday.
        Return DateTime.FromOADate(StartOfContest(dte).ToOADate + 1)

    End Function
    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer

        Return MultPer.OncePerContest

    End Function

    Friend Overrides Function MinimumOffTime() As Short

        Return 30

    End Function

    Friend Overrides Function UsesWAECountries() As Boolean

        Return False

    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String

        Return ""

    End Function
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer,
                                           ByRef mult2Count As Integer,
                                           ByRef Mult3Count As Integer) As Decimal

        ' This is the total points multiplied by the sum of all multiplier counts. For example, 50
        ' points with 10 section and 5 country multipliers gives 50 × 15 = 750.
        Return PointTotal * (Mult1Count + mult2Count + Mult3Count)

    End Function

    Friend Overrides Function ScoreSqlString() As String

        ' This repeats ComputeScore in SQL, using sums of the two multiplier flags. The third
        ' count has no column here.
        Return "(sum(isMultiplier1) + sum(IsMultiplier2)) * sum(Points) as TotalScore"

    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String

        ' The order follows multiplier 1 (section) then multiplier 2 (country).
        ScoreSummaryMultNames = "DIG,DXC"

    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String

        Dim Result As String

        ' The fields go in this order: my call, sent report, the first part of the sent exchange,
        ' their call, received report, and section. Each is passed to StrPad with the widths
        ' shown. Sect is turned into three digits, so "7" gives "007" and "" gives "000".
        Result = api.StrPad(api.MyCall, 13)
        Result += api.StrPad(c.SNT, 3)
        Result += api.StrPad(Trim(FirstToken(api.ContestSentExch, " ")), 6)
        Result += api.StrPad(c.Callsign, 13)
        Result += api.StrPad(c.RCV, 3)
        Result += api.StrPad(Format(Val(c.Sect), "000"), 4)

        ' Only "MULTI-OP" adds a suffix. With the multi-two flag it appends Run1Run2 minus 1. With
        ' the multi-multi flag it appends the networked computer number. If both flags are set,
        ' both values are appended.
        Select Case api.OperatorCategory
            Case "MULTI-OP"
                If api.IsMultiTwo Then
                    Result &= c.Run1Run2 - 1
                End If
                If api.IsMultiMulti Then
                    Result &= c.ContactNetworkedCompNr
                End If
        End Select

        Return Result

    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String

        Dim Result As String = ""

        Result &= Format(c.Timestamp, "yyyyMMdd")
        Result = Result & " " & Format(c.Timestamp, "HHmm")
        ' The frequency is right-aligned in nine characters with one decimal place. For example,
        ' 14025.5 is seven characters, so two spaces come before it.
        Result = Result & Space(9 - Len(Format(c.Freq, "0.0"))) & Format(c.Freq, "0.0")
        Result = Result & " " & Left(c.Mode & Space(4), 4)
        Result = Result & "  " & Station.MyCall & Space(12 - Len(Station.MyCall))
        Result = Result & Space(4 - Len(Left(c.SNT, 3))) & Left(c.SNT, 3)

        ' When there is no sent exchange, seven blanks keep the later columns in line. This is the
        ' same width as a separator space plus six characters.
        If Station.CurrentContestInstance.SentExchange = "" Then
            Result &= "       "
        Else
            Result = Result & " " & Left(Station.CurrentContestInstance.SentExchange & Space(6), 6)
        End If

        Result &= "  " & c.Callsign & Space(15 - Len(c.Callsign))
        Result = Result & Space(4 - Len(Left(c.RCV, 3))) & Left(c.RCV, 3)
        Result = Result & Right(Space(6) & Format(Val(c.Sect), "000"), 6)

        ' The DIG column repeats the three-digit section only for contacts flagged as multiplier
        ' 1. Otherwise it prints blanks of the same width.
        If c.IsMultiplier1 Then
            Result &= "   " & Right(Space(6) & Format(Val(c.Sect), "000"), 6)
        Else
            Result &= "   " & Space(6)
        End If

        If c.IsMultiplier2 Then
            ' The padding is worked out from at most six characters of the prefix, but the prefix
            ' itself is appended in full.
            Result &= "  " & c.CountryPrefix & Space(6 - Len(Left(c.CountryPrefix, 6)))
        Else
            Result &= "  " & Space(6)
        End If

        ' Points are right-aligned in three characters, and a zero-point contact is marked " DUPE"
        ' after the number.
        Result &= Space(3 - Len(CStr(c.Points))) & c.Points

        If c.Points = 0 Then
            Result &= " DUPE"
        End If

        Return Result

    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean

        Return False

    End Function

    Friend Overrides Function GenericPrintStringHeader() As String

        ' The column titles follow the order that GenericPrintString writes its fields.
        Return "Date     Time   Freq   Mode  MyCall       Exchange    Call            Exchange      DIG  Cty    Pts"

    End Function

    Friend Overrides Function MultiplierBands() As Short

        Return kAllHFContestBands

    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)
    End Sub

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
    End Sub

End Class
End Namespace
