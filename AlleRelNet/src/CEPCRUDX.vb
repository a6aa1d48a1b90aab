' Contest plug-in for a PSK63 event: it registers the contest with the host API and supplies
' per-QSO scoring, exchange parsing and validation, log and entry-window layout, Cabrillo lines,
' contest dates and multiplier SQL. Initialize must run first, because every other member reads
' the api object it stores. Exchange1Changed splits the typed exchange into NR, Exchange1 and
' GridSquare on the QSO object. QsoErrorString, ComputePoints, RcvdExch and CabrilloString read
' those fields. The three multipliers are country prefix, grid square and oblast section. IsMeRus
' and IsRus decide the Russia-to-Russia point rule, and OblastFor fills the section.
Namespace AlleRel.Net
Friend Class CEPCRUDX
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            ' Matches the lookup table name that OblastFor passes to DBSupport.ValidateInLookup.
            Return "OBLAST"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed
        ' The multiplier field names CountryPrefix, GridSquare and Sect are the same columns that
        ' MultSqlString, MultSqlString2 and MultSqlString3 filter on.
        api.AddChgContest("EPCRUDX", "EPC RU DX - PSK63", "EPC-RU-DX", "PSK", 2, "CountryPrefix", "GridSquare",
                          "Sect", 1, 1, "3.0")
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

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function

    Friend Overrides Function Nummults() As Short
        Return 3
    End Function

    ''' <summary>
    ''' Worked values: Russia to Russia gives 1 on the same continent and 2 otherwise. Any other
    ''' pair gives 4 when Exchange1 holds four characters, 1 for the same country prefix, 2 for the
    ''' same continent and 3 otherwise. Every case but the same-country one then passes through
    ''' Mult, so a 3-point QSO at Freq 1840 becomes 6.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        Dim sameCont As Object
        Dim res As Integer
        res = 0
        ' This test runs before the Exchange1 length check, so a Russian station working another
        ' Russian station never gets the 4-point value even if a four-digit number was logged.
        If IsMeRus() And IsRus(c) Then
            sameCont = c.Country.Continent = api.MyContinent
            If sameCont = True Then
                res = 1
            ElseIf sameCont = False Then
                res = 2
            End If
        Else
            If Len(c.Exchange1) = 4 Then
                res = 4
                GoTo Mult
            End If

            If c.Country.CountryPrefix = api.MyCountryPrefix Then
                res = 1
                ' Returning here skips the Mult doubling, so same-country QSOs stay at 1 point at
                ' any frequency.
                Return res
            End If
            sameCont = c.Country.Continent = api.MyContinent
            If sameCont = True Then
                res = 2
                GoTo Mult
            ElseIf sameCont = False Then
                res = 3
                GoTo Mult
            End If
        End If
Mult:
        ' Frequencies at or below 2000 double whatever the branch above chose, e.g. 2 becomes 4.
        If (c.Freq <= 2000) Then
            res = res * 2
        End If
        Return res
    End Function

    Friend Overrides Function RcvdExch(ByRef c As Object) As String

        RcvdExch = c.NR & " " & c.GridSquare
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String

        SentExch = Trim(api.ContestSentExch)

    End Function

    Friend Overrides Function SectionADIFName() As String

        Return "GRID"

    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        ' An empty result means the QSO passed. The checks run in order, and the first failing one
        ' supplies the message.
        QsoErrorString = ""
        If c.Mode <> "PSK63" Then
            Return "Wrong Mode! BPSK63 only."
        End If
        If c.NR = 0 And c.Exchange1 = "" Then
            Return "Missing Serial or EPC Number"
        End If

        ' NR = 0 means the EPC number path was taken, so Exchange1 must be exactly four numeric
        ' characters; "12A4" fails.
        If c.NR = 0 And (Len(c.Exchange1) <> 4 Or Not IsNumeric(c.Exchange1)) Then
            Return "Wrong EPC Number (4 digits needed)"
        End If

        ' Only a four-character grid reaches the range check; any other length, including empty,
        ' is rejected.
        Select Case Len(c.GridSquare)
            Case 4
                If Not IsValidGridCheck(c.GridSquare, 4) Then
                    Return "Grid range is: AA00 - RR99"
                End If
            Case Else
                Return "Grid length should be 4 digits"
        End Select
    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim LogInfoItems As LogItems = CType(CObj_Renamed, LogItems)

        LogInfoItems.Add(LogItem.LogItemNameType.Timestamp, 1500)
        LogInfoItems.Add(LogItem.LogItemNameType.CallSign, 1200)
        LogInfoItems.Add(LogItem.LogItemNameType.Frequency, 900)
        LogInfoItems.Add(LogItem.LogItemNameType.Mode, 500)
        LogInfoItems.Add(LogItem.LogItemNameType.SentNR, 500)
        LogInfoItems.Add(LogItem.LogItemNameType.NR, 500)
        LogInfoItems.Add(LogItem.LogItemNameType.Exchange1, 500)
        LogInfoItems.Add(LogItem.LogItemNameType.GridSquare, 600)
        LogInfoItems.Add(LogItem.LogItemNameType.IsMultiplier2, 400)
        LogInfoItems.Add(LogItem.LogItemNameType.CountryPrefix, 500)
        LogInfoItems.Add(LogItem.LogItemNameType.IsMultiplier1, 400)
        LogInfoItems.Add(LogItem.LogItemNameType.Section, 500)
        LogInfoItems.Add(LogItem.LogItemNameType.IsMultiplier3, 400)

        LogInfoItems.Add(LogItem.LogItemNameType.Points, 500)
    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        ' Labels line up with the three entry fields that EntryWindowInfo adds: sent number,
        ' NR/EPC number and grid.
        Return "SntNR     NR/EPCNr    Grid"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim EntryWindowInfoitems As LogItems = CType(CObj_Renamed, LogItems)

        EntryWindowInfoitems.Add(LogItem.LogItemNameType.SntNrText, 500)
        EntryWindowInfoitems.Add(LogItem.LogItemNameType.Exchange1Text, 700)
        EntryWindowInfoitems.Add(LogItem.LogItemNameType.GridSquareText, 700)

    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
        ' A four-digit entry is treated as an EPC number and clears NR, while one to three digits
        ' is a serial and clears Exchange1. Empty text is not numeric, so it changes nothing.
        If Len(ExchTextBox.Text) = 4 And IsNumeric(ExchTextBox.Text) Then
            c.Exchange1 = ExchTextBox.Text
            c.NR = 0
        End If
        If (Len(ExchTextBox.Text) <= 3) And (IsNumeric(ExchTextBox.Text)) Then
            c.NR = ExchTextBox.Text
            c.Exchange1 = ""
        End If

        ' Detects a number and grid typed together: the first three characters are digits and the
        ' first two of the last four are not. For example, "023KO85" or "0015KO85" both give the
        ' grid KO85.
        If (Len(ExchTextBox.Text) = 7 Or Len(ExchTextBox.Text) = 8) And
           Not (IsNumeric(Left(Right(ExchTextBox.Text, 4), 2))) And
           (IsNumeric(Left(ExchTextBox.Text, 3))) Then

            c.GridSquare = Right(ExchTextBox.Text, 4)

            If Len(ExchTextBox.Text) = 7 Then
                ' Seven characters means a three-digit serial plus grid, e.g. "023KO85" sets NR to
                ' 023 and leaves "023" in the box.
                c.NR = Left(ExchTextBox.Text, 3)
                c.Exchange1 = ""
                ' The grid is copied into whichever entry window has focus, window 1 or the SO2R
                ' window.
                If Station.FocusWindowNr = 1 Then
                    EntryWindow.GridSquareText.Text = Right(ExchTextBox.Text, 4)
                Else
                    ForcedSO2RWindow.GridSquareText.Text = Right(ExchTextBox.Text, 4)
                End If
                ExchTextBox.Text = Left(ExchTextBox.Text, 3)
                Exit Sub
            End If

            c.NR = 0
            ' Eight characters means a four-digit EPC number plus grid, so NR is zeroed and
            ' Exchange1 takes the first four characters.
            c.Exchange1 = Left(ExchTextBox.Text, 4)
            If Station.FocusWindowNr = 1 Then
                EntryWindow.GridSquareText.Text = Right(ExchTextBox.Text, 4)
            Else
                ForcedSO2RWindow.GridSquareText.Text = Right(ExchTextBox.Text, 4)
            End If
            ExchTextBox.Text = Left(ExchTextBox.Text, 4)
            Exit Sub
        End If

    End Sub

    Friend Overrides Function CabrilloFormat() As Short
        Return 99
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        ' For example "001 KO85". CabrilloString treats a three-character first token as a running
        ' serial.
        Return "001 " & Left(api.MyGridSquare, 4)
    End Function

    Friend Overrides Function SpecialInstructions() As String
        Return "Please make sure that information in the header of the log file is correct."
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date

        ' Weekday with vbSaturday makes Saturday 1 and Friday 7, so subtracting it and adding 1
        ' day lands on the Saturday on or before dte. The extra 4/24 sets 04:00. For a Tuesday, 4
        ' is subtracted and 1 added, giving the previous Saturday.
        StartOfContest = System.DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + (1 + 4 / 24))
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' The contest lasts exactly one day, ending Sunday at 04:00.
        Return System.DateTime.FromOADate(StartOfContest(dte).ToOADate + 1)
    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        ' Single quotes are doubled so the value stays one SQL string literal.
        MultSqlString = "CountryPrefix = '" & Replace(c.CountryPrefix, "'", "''") & "'"
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        MultSqlString2 = "GridSquare = '" & Replace(c.GridSquare, "'", "''") & "'"
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        ' "EXIT" is returned instead of a condition for maritime mobile calls and for contacts
        ' outside Russia.
        MultSqlString3 = "EXIT"
        If Right(c.Callsign, 3) = "/MM" Then Exit Function
        If IsRus(c) Then
            If Len(suffix(c.Callsign)) > 0 And c.Sect = "" Then
                ' This writes Sect back onto the QSO object, so the derived oblast stays with the
                ' contact.
                c.Sect = OblastFor(c)
            End If
            MultSqlString3 = "Sect = '" & Replace(c.Sect, "'", "''") & "'"
        End If
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer,
                                           ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal

        ' ScoreSqlString computes the same product in SQL, so both must change together. For
        ' example, 120 points × (30 + 50 + 10) gives 10800.
        Return (PointTotal * (Mult1Count + mult2Count + Mult3Count))

    End Function

    Friend Overrides Function ScoreSqlString() As String
        Return "(Sum(IsMultiplier1) + Sum(IsMultiplier2) + Sum(IsMultiplier3)) * Sum(Points) as TotalScore"
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        ' Short names are listed in multiplier order 1, 2, 3: country, grid, oblast.
        Return "DXC,Grd,OBL"
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Dim res As String
        res = api.StrPad(api.MyCall, 13) & " "
        ' A three-character first token takes the per-QSO SentNR. Otherwise the fixed token is
        ' printed as four digits, e.g. "1234 KO85" gives 1234.
        If Len(FirstToken(api.ContestSentExch, " ")) = 3 Then
            res = res & api.StrPad(Format(c.SentNR, "000"), 5) & " "
        Else
            res = res & api.StrPad(Format(Val(FirstToken(api.ContestSentExch, " ")), "0000"), 5) & " "
        End If
        res = res & Trim(UCase(LastToken(api.ContestSentExch, " "))) & " "

        res = res & api.StrPad(c.Callsign, 13) & " "

        If c.Exchange1 = "" Then
            ' A serial is zero-padded to three digits and right-aligned in five columns, e.g. NR 7
            ' gives "  007". An EPC number is right-aligned in the same five columns.
            res = res & Space(5 - Len(Format(c.NR, "000"))) & Format(c.NR, "000")
        Else
            res = res & Space(5 - Len(c.Exchange1)) & c.Exchange1
        End If
        res = res & " " & c.GridSquare

        CabrilloString = res

    End Function

    Function OblastFor(ByRef c As Object) As String
        Dim digitpos As Short

        ' The first condition that holds gives the oblast.
        If c.Country.CountryPrefix = "UA2" Then
            Return "KA"
        ElseIf c.Country.CountryPrefix = "R1MV" Then
            Return "MV"
        ElseIf c.Country.CountryPrefix = "R1FJ" Then
            Return "FJ"
        ElseIf Left(c.Callsign, 4) = "R1AN" Then
            Return "AN"
        ElseIf (Right(c.Callsign, 4) = "/ANT") And (Left(c.Callsign, 1) = "R") Then
            Return "AN"
        ElseIf InStr(c.Callsign, "/") > 0 Then
            If Not IsPortable1(c) Then Return ""
            ' A slash four characters from the end also yields no oblast.
            If Mid$(c.Callsign, Len(c.Callsign) - 3, 1) = "/" Then Return ""

            ' The scan stops at the first digit, and the two characters from there are looked up,
            ' e.g. "UA3ABC/P" looks up "3A". With no digit, digitpos ends past the end and the
            ' looked-up text is empty.
            For digitpos = 1 To Len(c.Callsign)
                If IsNumeric(Mid$(c.Callsign, digitpos, 1)) Then
                    Exit For
                End If
            Next
            Return DBSupport.ValidateInLookup("OBLAST", Mid$(c.Callsign, digitpos, 2), "", False)

        Else
            For digitpos = 1 To Len(c.Callsign)
                If IsNumeric(Mid$(c.Callsign, digitpos, 1)) Then
                    Exit For
                End If
            Next
            Return DBSupport.ValidateInLookup("OBLAST", Mid$(c.Callsign, digitpos, 2), "", False)
        End If

    End Function

    Function IsPortable1(ByRef c As Object) As Boolean
        Select Case Right$(c.Callsign, 2)
            Case "/P", "/M", "/A"
                IsPortable1 = True
            Case Else
                IsPortable1 = False
        End Select
    End Function
    ''' <summary>
    ''' Uses the same Russian rule as IsRus, applied to the operator's own prefix and call instead
    ''' of the contact's.
    ''' </summary>
    Private Function IsMeRus() As Boolean
        ' Is my station located in Russia?
        IsMeRus = True
        Select Case api.MyCountryPrefix
            ' These prefixes match through an empty Case and keep the True set above. Other
            ' prefixes stay True only for R1AN calls or calls that start with R and end in /ANT.
            Case "UA", "UA2", "UA9", "R1MV", "R1FJ"
            Case Else
                If True <> (Left(api.MyCall, 4) = "R1AN") And
                    True <> ((Right(api.MyCall, 4) = "/ANT") And (Left(api.MyCall, 1) = "R")) Then
                    Return False
                End If
        End Select
    End Function
    Private Function IsRus(ByRef c As Object) As Boolean
        ' Is this QSO in Russia?
        IsRus = True
        Select Case c.Country.CountryPrefix
            Case "UA", "UA2", "UA9", "R1MV", "R1FJ"
            Case Else
                If True <> (Left(c.Callsign, 4) = "R1AN") And
                    True <> ((Right(c.Callsign, 4) = "/ANT") And (Left(c.Callsign, 1) = "R")) Then
                    Return False
                End If
        End Select
    End Function

End Class
End Namespace
