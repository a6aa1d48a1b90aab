' Scores and logs a Russian RTTY contest in which only Russian stations count. The operator's own
' area number comes from the operator's callsign via GetZoneFromCall. ComputePoints pairs it with
' the first digit of the received exchange to pick points from a 7-by-7 table, and stores that
' digit in MiscText and the region code from OblastFor in Sect. Those two fields feed
' MultSqlString and MultSqlString2 as the two multipliers, and ComputeScore and ScoreSqlString add
' 50 per multiplier to the point sum. IsRus gates workability, points, multipliers and error
' checks, so a contact it rejects gets no points, no multiplier filter and an error string.
Namespace AlleRel.Net
Class CRUCupRTTY
    Inherits IContest

    Public mzone As Short
    Public hzone As Short

    Friend Overrides ReadOnly Property MultWindowType As String
        Get
            Return "OBLAST"
        End Get
    End Property
    ''' <summary>
    ''' Registers the contest with the host through the plug-in API, keeps the API reference in api
    ''' for later calls and turns the digital time routine off.
    ''' </summary>
    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed
        api.AddChgContest("RUCUPRTTY", "Cup of the Russian Federation - RTTY", "RUCup RTTY", "RTTY", 2, "Sect", _
                "MiscText", "N/A", 1, 1, "3.0")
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
    ''' <summary>
    ''' Prefixes the operator's own area number to the given text; Str puts a leading space before a
    ''' positive number, so area 3 with "xyz" gives " 3xyz".
    ''' </summary>
    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
        Dim myzone = GetZoneFromCall(Station.MyCall)
        Return (Str(myzone) + aStr)
    End Function
    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
    End Sub
    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function
    ''' <summary>
    ''' Two multipliers, matching the filters built by MultSqlString and MultSqlString2.
    ''' </summary>
    Friend Overrides Function Nummults() As Short
        Return 2
    End Function

    ''' <summary>
    ''' Builds the sent exchange from the operator's area number and the serial padded to three
    ''' digits: area 1 and serial 7 give " 1007", with the leading space from Str. Serials of 1000
    ''' or more keep all their digits.
    ''' </summary>
    Friend Overrides Function SentExch(ByRef c As Object) As String
        Dim myzone = GetZoneFromCall(Station.MyCall)
        SentExch = Str(myzone) + Format(c.SentNR, "000")
    End Function
    ''' <summary>
    ''' Numeric exchanges are padded to four digits, so "107" becomes "0107"; anything non-numeric
    ''' is shown unchanged.
    ''' </summary>
    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        If IsNumeric(c.Exchange1) Then
            RcvdExch = Format(CInt(c.Exchange1), "0000")
        Else
            RcvdExch = c.Exchange1
        End If
    End Function
    ''' <summary>
    ''' Points depend only on the operator's area and the first digit of the received exchange, both
    ''' 1 to 7. Equal values score 11, and the score rises with the gap, up to 25 for areas 1 and 7.
    ''' The table is symmetric, so swapping the two values gives the same points. Example: own call
    ''' area 2 with exchange "5012" gives hisOblast 5 and 15 points. Non-Russian contacts, a
    ''' non-digit first character, a digit 0, 8 or 9, or an own area outside 1 to 7 leave the result
    ''' at 0.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        Dim hisOblast As Short = 0

        ComputePoints = 0
        If IsRus(c) Then
            Dim mzone As Short
            'Obtain the operators' own number of zones
            mzone = GetZoneFromCall(Station.MyCall)


            ' The length test only guards against an empty exchange; the digit check decides
            ' whether hisOblast changes from 0.
            If Len(Left(c.Exchange1, 1)) >= 1 Then
                If IsNumeric(Left(c.Exchange1, 1)) Then
                    hisOblast = Left(c.Exchange1, 1)
                End If
            End If

            ' Both fields are rewritten on every scoring pass for a Russian contact, so MiscText
            ' holds the scored digit (or 0) and Sect the region code that the multiplier queries
            ' read.
            c.MiscText = hisOblast
            c.Sect = OblastFor(c)
            'Find out what kind of QSO it is, assign bonuses and points.
            If mzone = 1 Then
                If hisOblast = 1 Then
                    ComputePoints = 11
                ElseIf hisOblast = 2 Then
                    ComputePoints = 12
                ElseIf hisOblast = 3 Then
                    ComputePoints = 13
                ElseIf hisOblast = 4 Then
                    ComputePoints = 14
                ElseIf hisOblast = 5 Then
                    ComputePoints = 16
                ElseIf hisOblast = 6 Then
                    ComputePoints = 20
                ElseIf hisOblast = 7 Then
                    ComputePoints = 25
                End If
            ElseIf mzone = 2 Then
                If hisOblast = 1 Then
                    ComputePoints = 12
                ElseIf hisOblast = 2 Then
                    ComputePoints = 11
                ElseIf hisOblast = 3 Then
                    ComputePoints = 12
                ElseIf hisOblast = 4 Then
                    ComputePoints = 13
                ElseIf hisOblast = 5 Then
                    ComputePoints = 15
                ElseIf hisOblast = 6 Then
                    ComputePoints = 19
                ElseIf hisOblast = 7 Then
                    ComputePoints = 23
                End If
            ElseIf mzone = 3 Then
                If hisOblast = 1 Then
                    ComputePoints = 13
                ElseIf hisOblast = 2 Then
                    ComputePoints = 12
                ElseIf hisOblast = 3 Then
                    ComputePoints = 11
                ElseIf hisOblast = 4 Then
                    ComputePoints = 12
                ElseIf hisOblast = 5 Then
                    ComputePoints = 14
                ElseIf hisOblast = 6 Then
                    ComputePoints = 18
                ElseIf hisOblast = 7 Then
                    ComputePoints = 21
                End If
            ElseIf mzone = 4 Then
                If hisOblast = 1 Then
                    ComputePoints = 14
                ElseIf hisOblast = 2 Then
                    ComputePoints = 13
                ElseIf hisOblast = 3 Then
                    ComputePoints = 12
                ElseIf hisOblast = 4 Then
                    ComputePoints = 11
                ElseIf hisOblast = 5 Then
                    ComputePoints = 12
                ElseIf hisOblast = 6 Then
                    ComputePoints = 15
                ElseIf hisOblast = 7 Then
                    ComputePoints = 18
                End If
            ElseIf mzone = 5 Then
                If hisOblast = 1 Then
                    ComputePoints = 16
                ElseIf hisOblast = 2 Then
                    ComputePoints = 15
                ElseIf hisOblast = 3 Then
                    ComputePoints = 14
                ElseIf hisOblast = 4 Then
                    ComputePoints = 12
                ElseIf hisOblast = 5 Then
                    ComputePoints = 11
                ElseIf hisOblast = 6 Then
                    ComputePoints = 12
                ElseIf hisOblast = 7 Then
                    ComputePoints = 14
                End If
            ElseIf mzone = 6 Then
                If hisOblast = 1 Then
                    ComputePoints = 20
                ElseIf hisOblast = 2 Then
                    ComputePoints = 19
                ElseIf hisOblast = 3 Then
                    ComputePoints = 18
                ElseIf hisOblast = 4 Then
                    ComputePoints = 15
                ElseIf hisOblast = 5 Then
                    ComputePoints = 12
                ElseIf hisOblast = 6 Then
                    ComputePoints = 11
                ElseIf hisOblast = 7 Then
                    ComputePoints = 12
                End If
            ElseIf mzone = 7 Then
                If hisOblast = 1 Then
                    ComputePoints = 25
                ElseIf hisOblast = 2 Then
                    ComputePoints = 23
                ElseIf hisOblast = 3 Then
                    ComputePoints = 21
                ElseIf hisOblast = 4 Then
                    ComputePoints = 18
                ElseIf hisOblast = 5 Then
                    ComputePoints = 14
                ElseIf hisOblast = 6 Then
                    ComputePoints = 12
                ElseIf hisOblast = 7 Then
                    ComputePoints = 11
                End If

            End If
        End If
    End Function
    Friend Overrides Function SectionADIFName() As String
        Return "OBLAST"
    End Function
    ''' <summary>
    ''' Russian contacts are counted by their Sect region, and a blank Sect is filled from OblastFor
    ''' first. Single quotes are doubled so the value stays inside the SQL string literal. Other
    ''' contacts get "EXIT" instead of a filter.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        If IsRus(c) Then
            If c.Sect = "" Then c.Sect = OblastFor(c)
            Return "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
        Else
            Return "EXIT"
        End If
    End Function
    ''' <summary>
    ''' The second multiplier uses the received digit stored in MiscText. When that is blank or 0,
    ''' meaning no digit was scored, the area number derived from the contacted station's own
    ''' callsign is used instead.
    ''' </summary>
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        If IsRus(c) Then
            If CStr(c.MiscText) = "" OrElse CStr(c.MiscText) = "0" Then c.MiscText = GetZoneFromCall(c.Callsign)
            Return "MiscText = '" & Replace(CStr(c.MiscText), "'", "''") & "'"
        Else
            Return "EXIT"
        End If
    End Function
    ''' <summary>
    ''' There is no third multiplier; this always returns "EXIT".
    ''' </summary>
    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        Return "EXIT"
    End Function
    ''' <summary>
    ''' The checks run in order, so a non-Russian station reports only that fault even if its
    ''' exchange is also bad. A Russian contact with a numeric exchange gets an empty string.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""
        If Not IsRus(c) Then
            Return "Only Russian Stations"
        ElseIf Not IsNumeric(c.Exchange1) Then
            Return "Missing/Invalid Exchange"
        End If
    End Function
    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        If IsRus(c) Then Return True Else Return False
    End Function
    Friend Overrides Function CabrilloFormat() As Short
        Return 1
    End Function
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        DefaultContestExchange = "#"
    End Function
    Friend Overrides Function FrameText(ByRef c As Object) As String
        FrameText = " Snt      Rcv        SentNr      Exch "
    End Function
    ''' <summary>
    ''' The entry window shows four fields, each 600 wide, in this order: sent report, received
    ''' report, sent serial and exchange.
    ''' </summary>
    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim c As LogItems = CType(CObj_Renamed, LogItems)
        c.Add(LogItem.LogItemNameType.SNTText, 600)
        c.Add(LogItem.LogItemNameType.RCVText, 600)
        c.Add(LogItem.LogItemNameType.SntNrText, 600)
        c.Add(LogItem.LogItemNameType.Exchange1Text, 600)
    End Sub
    ''' <summary>
    ''' Log columns appear in this order with these widths; the Section and MiscText columns show
    ''' the two multiplier values set in ComputePoints.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim c As LogItems = CType(CObj_Renamed, LogItems)
        c.Add(LogItem.LogItemNameType.Timestamp, 1500)
        c.Add(LogItem.LogItemNameType.CallSign, 1200)
        c.Add(LogItem.LogItemNameType.Frequency, 900)
        c.Add(LogItem.LogItemNameType.Mode, 600)
        c.Add(LogItem.LogItemNameType.SentReport, 500)
        c.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        c.Add(LogItem.LogItemNameType.SentNR, 500)
        c.Add(LogItem.LogItemNameType.Section, 500)
        c.Add(LogItem.LogItemNameType.Exchange1, 600)
        c.Add(LogItem.LogItemNameType.MiscText, 500)
        c.Add(LogItem.LogItemNameType.Points, 600)
    End Sub
    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
    End Sub
    ''' <summary>
    ''' On space, a Russian station's region is taken from the Sect value already stored for that
    ''' callsign when there is one, and is otherwise computed by OblastFor. Maritime mobile calls
    ''' ending "/MM" are left untouched.
    ''' </summary>
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        If Right(c.Callsign, 3) <> "/MM" Then
            If IsRus(c) Then
                If DBSupport.GetColumn(c.Callsign, "Sect") <> "" Then
                    c.Sect = DBSupport.GetColumn(c.Callsign, "Sect")
                Else : c.Sect = OblastFor(c)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' The first matching case wins, so the country prefixes and the R1AN and "/ANT" checks run
    ''' before the general slash test. Otherwise the two characters starting at the first digit are
    ''' looked up in the OBLAST table: "RA3XX" looks up "3X", and "RA3XX/P" looks up the same key.
    ''' </summary>
    Friend Function OblastFor(ByRef c As Object) As String
        Dim i As Short
        Select Case True
            'KALININGRAD REGION'
            Case c.Country.CountryPrefix = "UA2"
                OblastFor = "KA"
            '.MARIA EL. REP.'
            Case c.Country.CountryPrefix = "R1MV"
                OblastFor = "MV"
            '.UDMURT. REP.'
            Case c.Country.CountryPrefix = "R1FJ"
                OblastFor = "FJ"
            'NENETS AUTONOMOUS REGION'
            Case Left(c.Callsign, 4) = "R1AN"
                OblastFor = "AN"   'From AN With Luve
            Case Right(c.Callsign, 4) = "/ANT" And Left(c.Callsign, 1) = "R"
                OblastFor = "AN"   'From AN With Luve
            ' A callsign with a slash yields a blank region unless it ends in "/P", "/M" or "/A".
            ' It is also blank when the character four places from the end is a slash.
            Case InStr(c.Callsign, "/") > 0
                If IsPortable1(c) = False Then
                    OblastFor = "" 'not a recognized portable format
                ElseIf Mid(c.Callsign, Len(c.Callsign) - 3, 1) = "/" Then
                    OblastFor = "" 'make it blank
                Else
                    For i = 1 To Len(c.Callsign)
                        If IsNumeric(Mid(c.Callsign, i, 1)) Then Exit For
                    Next
                    OblastFor = DBSupport.ValidateInLookup("OBLAST", Mid(c.Callsign, i, 2), "", False)
                End If
            Case Else 'there is no portable designation
                For i = 1 To Len(c.Callsign)
                    If IsNumeric(Mid(c.Callsign, i, 1)) Then Exit For
                Next
                OblastFor = DBSupport.ValidateInLookup("OBLAST", Mid(c.Callsign, i, 2), "", False)
        End Select
    End Function
    ''' <summary>
    ''' True only when the last two characters are "/P", "/M" or "/A"; OblastFor gives a blank
    ''' region for any other slash suffix.
    ''' </summary>
    Friend Function IsPortable1(ByRef c As Object) As Boolean
        ' Tests for callsign/oblast ending with /P or /M or /A
        ' Added /A for Antarctica
        Select Case True
            Case Right(c.Callsign, 2) = "/P" Or Right(c.Callsign, 2) = "/M" Or Right(c.Callsign, 2) = "/A"
                IsPortable1 = True 'From AN With Luve
            Case Else
                IsPortable1 = False
        End Select
    End Function
    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)
    End Sub
    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
    End Sub
    ''' <summary>
    ''' Builds the version from the running application's Major, Minor and Revision numbers; the
    ''' Build part is left out.
    ''' </summary>
    Friend Overrides Function Version() As String
        Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & _
            My.Application.Info.Version.Revision

    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        SpotInfo = ""
    End Function
    ''' <summary>
    ''' Weekday counted from Saturday is 1 on Saturday and 7 on Friday. Subtracting it and adding
    ''' one therefore steps back to the Saturday on or before the date given by uDate, and the extra
    ''' 0.5 adds twelve hours. Example: for a Monday, Weekday is 3, so the start moves back two
    ''' days.
    ''' </summary>
    Friend Overrides Function StartOfContest(ByRef dte As DateTime) As DateTime
        Return DateTime.FromOADate(CDate(uDate(dte)).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1 + 0.5)
    End Function
    ''' <summary>
    ''' The contest ends exactly one day after StartOfContest.
    ''' </summary>
    Friend Overrides Function EndOfContest(ByRef dte As DateTime) As DateTime
        Return DateTime.FromOADate(StartOfContest(dte).ToOADate + 1)
    End Function
    Friend Overrides Function MinimumOffTime() As Short
        Return 30
    End Function
    Friend Overrides Function SpecialInstructions() As String
        SpecialInstructions = ""
    End Function
    ''' <summary>
    ''' Multiplier 1 (Sect) counts once per contest and multiplier 2 once per band. Any other index
    ''' falls back to once per band through the preset return value.
    ''' </summary>
    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        IsMultPer = MultPer.Onceperband
        Select Case m
            Case 1
                Return MultPer.OncePerContest
            Case 2
                Return MultPer.Onceperband
        End Select

    End Function
    Friend Overrides Function UsesWAECountries() As Boolean
        UsesWAECountries = False
    End Function
    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        SetSentTimeForContact = ""
    End Function
    ''' <summary>
    ''' The score is points plus 50 for each multiplier of the first two kinds. Example: 120 points
    ''' with 8 and 5 multipliers gives 120 + 400 + 250 = 770.
    ''' </summary>
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        Return PointTotal + (((Mult1Count * 50) + (mult2Count * 50)))
    End Function
    ''' <summary>
    ''' Uses the same formula as ComputeScore, evaluated in SQL over the Points column and the two
    ''' multiplier flag columns, so the two totals should agree.
    ''' </summary>
    Friend Overrides Function ScoreSqlString() As String
        Return "Sum(Points) + (Sum(IsMultiplier1) * 50) + (Sum(IsMultiplier2) * 50) as TotalScore"
    End Function
    Friend Overrides Function ScoreSummaryMultNames() As String
        Return "Obl,DXC"
    End Function
    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Return ""
    End Function
    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        Return ""
    End Function
    ''' <summary>
    ''' Serial numbers run per band only in the MULTI-TWO operator category.
    ''' </summary>
    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        If Station.CurrentContestInstance.OperatorCategory = "MULTI-TWO" Then Return True Else Return False
    End Function
    Friend Overrides Function GenericPrintStringHeader() As String
        Return ""
    End Function
    Friend Overrides Function MultiplierBands() As Short
        Return kAllHFContestBands 'multi-oblast contest
    End Function
    ''' <summary>
    ''' Finds the first digit in the callsign and maps it, together with the next character, to an
    ''' area from 1 to 7. Digits 1 and 2 give 1, and 3, 4 and 6 give 2; digit 9 or 0 followed by a
    ''' listed letter gives 3 to 7. Example: "UA9AA" reads "9A" and returns 3, while "RA3XX" reads
    ''' "3X" and returns 2. Digits 5, 7 and 8, and unlisted 9 or 0 pairs, return 0.
    ''' </summary>
    Friend Function GetZoneFromCall(ByRef GzCall As String) As Short
        ' Get first number in call
        Dim letter As String
        Dim numZone As Short

        GetZoneFromCall = 0
        For numZone = 1 To Len(GzCall)
            If IsNumeric(Mid(GzCall, numZone, 1)) Then Exit For
        Next
        ' letter holds the first digit and the character after it. The first Select sets a default
        ' from the digit alone, and the second overrides it only for the listed pairs.
        letter = Mid(GzCall, numZone, 2)

        Dim zone As String = Left(letter, 1)
        Select Case Val(zone)
            Case 1 : GetZoneFromCall = 1
            Case 2 : GetZoneFromCall = 1
            Case 3 : GetZoneFromCall = 2
            Case 4 : GetZoneFromCall = 2
            Case 6 : GetZoneFromCall = 2

        End Select
        Select Case letter

            Case "9A"
                Return 3
            Case "9B"
                Return 3
            Case "9C"
                Return 3
            Case "9D"
                Return 3
            Case "9E"
                Return 3
            Case "9F"
                Return 3
            Case "9G"
                Return 3
            Case "9L"
                Return 3
            Case "9Q"
                Return 3
            Case "9R"
                Return 3
            Case "9S"
                Return 3
            Case "9T"
                Return 3
            Case "9W"
                Return 3
            Case "9X"
                Return 3
            Case "9H"
                Return 4
            Case "9I"
                Return 4
            Case "9J"
                Return 4
            Case "9K"
                Return 4
            Case "9M"
                Return 4
            Case "9N"
                Return 4
            Case "9O"
                Return 4
            Case "9P"
                Return 4
            Case "9U"
                Return 4
            Case "9V"
                Return 4
            Case "9Y"
                Return 4
            Case "9Z"
                Return 4
            Case "0A"
                Return 4
            Case "0W"
                Return 4
            Case "0Y"
                Return 4
            Case "0B"
                Return 5
            Case "0H"
                Return 5
            Case "0O"
                Return 5
            Case "0S"
                Return 5
            Case "0T"
                Return 5
            Case "0U"
                Return 5
            Case "0V"
                Return 5
            Case "0J"
                Return 6
            Case "0C"
                Return 6
            Case "0D"
                Return 6
            Case "0E"
                Return 6
            Case "0F"
                Return 6
            Case "0Q"
                Return 6
            Case "0L"
                Return 6
            Case "0M"
                Return 6
            Case "0N"
                Return 6
            Case "0I"
                Return 7
            Case "0K"
                Return 7
            Case "0X"
                Return 7
            Case "0Z"
                Return 7
        End Select
    End Function
    ''' <summary>
    ''' Country prefixes UA, UA2, UA9, R1MV and R1FJ count as Russian. Otherwise a callsign starting
    ''' "R1AN", or starting with R and ending "/ANT", matches the empty first case and falls through
    ''' to the final Return True; all other callsigns return False.
    ''' </summary>
    Private Function IsRus(ByRef c As Object) As Boolean
        Select Case c.Country.CountryPrefix
            Case "UA", "UA2", "UA9", "R1MV", "R1FJ"
                Return True
        End Select
        Select Case True
            ' The comma lets either condition match the same empty case.
            Case (Left(c.Callsign, 4) = "R1AN"), (Right(c.Callsign, 4) = "/ANT") And (Left(c.Callsign, 1) = "R")
            Case Else
                Return False

        End Select
        Return True
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)
    End Sub

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
    End Sub

End Class
End Namespace
