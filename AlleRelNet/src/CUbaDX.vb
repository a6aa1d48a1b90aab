' Implements the UBA DX contest (CW and SSB variants) for the logging host, with rules that change
' according to whether the operator's own country prefix is "ON". Initialize stores the host
' interface in api, and every later call that reads the sent exchange, validates a section or pads
' Cabrillo fields depends on that field, so Initialize must run first. Points and multipliers are
' split three ways: ON contacts, non-ON contacts whose prefix is in the European Union list, and
' all others. Each multiplier is reported as an SQL filter, or "EXIT" when the contact cannot
' count for it. The score is the point total times the summed multiplier counts.
Namespace AlleRel.Net
Friend Class CUbaDx
    Inherits IContest

    ''' <summary>
    ''' "UBASECT" is the same lookup type that QsoErrorString validates against and that
    ''' ExchLookupQuery selects, so the three must change together.
    ''' </summary>
    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return "UBASECT"
        End Get
    End Property

    Friend Overrides ReadOnly Property MultType() As String
        Get
            Return "Exchange1"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed
        ' The two registrations differ only in key, title and mode; EntryWindowInfo tells them
        ' apart by comparing api.ContestName with "UBASSB".
        api.AddChgContest("UBACW", "Belgium Amateur Radio, UBA DX - CW", "UBA-DX-CW", "CW", 2, "Sect", "N/A",
                          "N/A", 1, 1, "3.0")
        api.AddChgContest("UBASSB", "Belgium Amateur Radio, UBA DX - SSB", "UBA-DX-SSB", "SSB", 2, "Sect", "N/A",
                          "N/A", 1, 1, "3.0")
        UsesDigitalTimeRoutine = False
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
        'Just set the exchange to what we show in the dialog
        SetSentExch = aStr
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        IsCQZoneMultContest = False
    End Function

    ''' <summary>
    ''' An ON operator has one multiplier (countries); everyone else has three (ON sections, ON
    ''' prefixes, EU countries). This count matches ScoreSummaryMultNames, the extra LogInfo columns
    ''' and which MultSqlString functions can return something other than "EXIT".
    ''' </summary>
    Friend Overrides Function Nummults() As Short
        If IsMeON() Then
            Nummults = 1
        Else
            Nummults = 3
        End If
    End Function

    ''' <summary>
    ''' The table is reversed depending on the operator's country. A non-ON operator gets 10 for an
    ''' ON station, 3 for an EU station and 1 otherwise. An ON operator gets 1, 2 and 3
    ''' respectively. IsON is tested before the EU list, so ON contacts never reach IsEuropeanUnion
    ''' here.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        If IsMeON() Then
            If IsON(c) Then
                ComputePoints = 1
            Else
                If IsEuropeanUnion(c) Then
                    ComputePoints = 2
                Else
                    ComputePoints = 3
                End If
            End If
        Else
            If IsON(c) Then
                ComputePoints = 10
            Else
                If IsEuropeanUnion(c) Then
                    ComputePoints = 3
                Else
                    ComputePoints = 1
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' The result starts as True, and each matching ElseIf branch is empty so it stays True. Only a
    ''' prefix absent from every list reaches the Else and clears it. Matching is an exact string
    ''' comparison on the contact's country prefix, so "ON" itself returns False.
    ''' </summary>
    Private Function IsEuropeanUnion(ByRef c As Object) As Boolean
        Dim EUPrefixes As Object
        IsEuropeanUnion = True
        EUPrefixes = c.Country.CountryPrefix
        If EUPrefixes = "5B" OrElse EUPrefixes = "9A" OrElse EUPrefixes = "9H" OrElse EUPrefixes = "CT" OrElse
            EUPrefixes = "CT3" OrElse EUPrefixes = "CU" OrElse EUPrefixes = "DL" OrElse EUPrefixes = "EA" OrElse
            EUPrefixes = "EA6" OrElse EUPrefixes = "EA8" OrElse EUPrefixes = "EI" Then
        ElseIf EUPrefixes = "ES" OrElse EUPrefixes = "F" OrElse EUPrefixes = "FG" OrElse EUPrefixes = "FM" OrElse
            EUPrefixes = "FR" OrElse EUPrefixes = "FY" Then
        ElseIf EUPrefixes = "HA" OrElse EUPrefixes = "I" OrElse EUPrefixes = "IS" OrElse EUPrefixes = "LX" OrElse
            EUPrefixes = "LY" OrElse EUPrefixes = "LZ" OrElse EUPrefixes = "OE" Then
        ElseIf EUPrefixes = "OH" OrElse EUPrefixes = "OH0" OrElse EUPrefixes = "OJ0" OrElse EUPrefixes = "OK" OrElse
            EUPrefixes = "OM" OrElse EUPrefixes = "OZ" OrElse EUPrefixes = "PA" OrElse EUPrefixes = "S5" Then
        ElseIf EUPrefixes = "SM" OrElse EUPrefixes = "SP" OrElse EUPrefixes = "SV" OrElse EUPrefixes = "SV5" OrElse
            EUPrefixes = "SV9" OrElse EUPrefixes = "SY" OrElse EUPrefixes = "TK" OrElse EUPrefixes = "YL" OrElse
            EUPrefixes = "YO" Then
        Else
            IsEuropeanUnion = False
        End If
    End Function

    ''' <summary>
    ''' The text is stored as typed, without checks; QsoErrorString is where it gets validated.
    ''' </summary>
    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

        c.Exchange1 = aStr

    End Sub

    ''' <summary>
    ''' The serial is zero-padded to four digits, for example 7 becomes "0007". Non-ON contacts get
    ''' three spaces in place of a section, so both forms end at the same width.
    ''' </summary>
    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        If IsON(c) Then
            RcvdExch = c.RCV & " " & Format(c.NR, "0000") & " " & c.Exchange1
        Else
            RcvdExch = c.RCV & " " & Format(c.NR, "0000") & "   "
        End If
    End Function

    ''' <summary>
    ''' Only a "?" triggers the message. The ON default "# MySec?" contains one, so it keeps failing
    ''' until the placeholder is replaced.
    ''' </summary>
    Friend Overrides Function ExchangeErrorString(ByVal aContestName As String, ByVal aSentExch As String) As String
        If aSentExch.Contains("?") Then
            ExchangeErrorString = "The Sent Exchange needs to be corrected for this contest!" & vbCr & vbCr & "  " &
                                  aSentExch
        Else
            ExchangeErrorString = ""
        End If
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        Return api.ContestSentExch()
    End Function

    Friend Overrides Function SectionADIFName() As String
        SectionADIFName = "SECTION"
    End Function

    ''' <summary>
    ''' Multiplier 1 means countries for an ON operator and ON sections for others. A section of
    ''' "XXX" is left out. Single quotes are doubled for the SQL literal, so O'X becomes O''X.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        'ON multiplier is Sections (multiplier1)
        MultSqlString = "EXIT"

        If IsMeON() Then
            MultSqlString = "CountryPrefix = '" & Replace(c.CountryPrefix, "'", "''") & "'"
        ElseIf IsON(c) Then
            If c.Exchange1 <> "XXX" Then
                MultSqlString = "Exchange1 = '" & Replace(c.Exchange1, "'", "''") & "'"
            End If
        End If
    End Function

    ''' <summary>
    ''' Multiplier 2 exists only for non-ON operators and counts distinct WPX prefixes of ON
    ''' stations.
    ''' </summary>
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        MultSqlString2 = "EXIT"
        If Not IsMeON() Then
            If IsON(c) Then
                MultSqlString2 = "WPXPrefix = '" & Replace(c.WPXPrefix, "'", "''") & "'"
            End If
        End If
    End Function

    ''' <summary>
    ''' Multiplier 3 counts EU countries for non-ON operators, and only from contacts that are not
    ''' ON.
    ''' </summary>
    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        MultSqlString3 = "EXIT"
        If Not IsMeON() Then
            If Not IsON(c) Then
                If IsEuropeanUnion(c) Then
                    MultSqlString3 = "CountryPrefix = '" & Replace(c.CountryPrefix, "'", "''") & "'"
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' The serial is checked first. Val returns 0 for empty or non-numeric text, which gives
    ''' "Missing NR" before any section check. An ON contact needs a section the UBASECT lookup
    ''' recognises (a non-empty result). A non-ON contact must leave the section blank.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        Dim aCheckString As String
        QsoErrorString = ""
        If Val(c.NR) < 1 Then
            QsoErrorString = "Missing NR"
        Else
            If IsON(c) Then
                aCheckString = api.ValidateViaLookup("UBASECT", c.Exchange1)
                If Len(aCheckString) = 0 Then
                    QsoErrorString = "Not a valid Section"
                End If
            Else
                If Len(c.Exchange1) > 0 Then
                    QsoErrorString = "ON Section not allowed"
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' The multiplier 2 and 3 columns are added only for non-ON operators, so the column set
    ''' matches Nummults.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim LogItems As LogItems

        LogItems = CObj_Renamed
        LogItems.Add(LogItem.LogItemNameType.Timestamp, 1500)
        LogItems.Add(LogItem.LogItemNameType.CallSign, 1200)
        LogItems.Add(LogItem.LogItemNameType.Frequency, 900)
        LogItems.Add(LogItem.LogItemNameType.SentReport, 500)
        LogItems.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        LogItems.Add(LogItem.LogItemNameType.SentNR, 600)
        LogItems.Add(LogItem.LogItemNameType.NR, 600)
        LogItems.Add(LogItem.LogItemNameType.Exchange1, 400)
        LogItems.Add(LogItem.LogItemNameType.IsMultiplier1, 400)
        If Not IsMeON() Then
            LogItems.Add(LogItem.LogItemNameType.IsMultiplier2, 400)
        End If
        If Not IsMeON() Then
            LogItems.Add(LogItem.LogItemNameType.IsMultiplier3, 400)
        End If
        LogItems.Add(LogItem.LogItemNameType.Points, 400)
    End Sub


    ''' <summary>
    ''' The header labels follow the field order that EntryWindowInfo adds.
    ''' </summary>
    Friend Overrides Function FrameText(ByRef c As Object) As String
        FrameText = "Snt        Rcv        SentNr          Nr   Sec "
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim LogItems As LogItems
        LogItems = CObj_Renamed

        If api.ContestName = "UBASSB" Then
            LogItems.Add(LogItem.LogItemNameType.SNTText, 1200)
            LogItems.Add(LogItem.LogItemNameType.RCVText, 1200)
        Else
            LogItems.Add(LogItem.LogItemNameType.SNTText, 1200)
            LogItems.Add(LogItem.LogItemNameType.RCVText, 1200)
        End If
        ' Serial fields are slightly wider than the report fields, and the section entry is the
        ' widest.
        LogItems.Add(LogItem.LogItemNameType.SntNrText, 1300)
        LogItems.Add(LogItem.LogItemNameType.RcvNrText, 1300)
        LogItems.Add(LogItem.LogItemNameType.Exchange1Text, 2000)
    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
        ' Keeps Sect equal to whatever is typed in the exchange field.
        c.Sect = c.Exchange1
    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object,
                                      ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object,
                                      ByRef GridSquareTextBox As Object)
    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)
    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
    End Sub

    Friend Overrides Function Version() As String
        Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." &
                  My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        SpotInfo = ""
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' With Saturday as the first day of the week, Weekday gives 1 for Saturday. Subtracting
        ' Weekday minus 1 therefore lands on the Saturday on or before the date. Adding 0.5416666
        ' of a day adds 13 hours. Example: for a Monday, Weekday is 3, so two days are subtracted,
        ' giving Saturday 13:00.
        StartOfContest = Date.FromOADate(CDate(AlleRelCommon.uDate(dte)).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) +
                                         1 + 0.5416666666666666)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' The end is exactly one whole day (24 hours) after StartOfContest for the same date.
        EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate + 1)
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        MinimumOffTime = 30
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        CabrilloFormat = 99
    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        IsWorkable = True
    End Function

    Friend Overrides Function SpecialInstructions() As String
        SpecialInstructions = ""
    End Function

    ''' <summary>
    ''' For ON operators the default carries a "MySec?" placeholder. Both ExchangeErrorString and
    ''' CabrilloString reject it until the operator replaces it.
    ''' </summary>
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        If IsMeON() Then
            DefaultContestExchange = "# MySec?"
        Else
            DefaultContestExchange = "#"
        End If
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        ' Every multiplier is counted once per band, across the bands given by MultiplierBands.
        IsMultPer = MultPer.Onceperband
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        UsesWAECountries = False
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer,
                                           ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' Example: 120 points with 5+3+2 multipliers gives 1200. With no multipliers at all, the
        ' point total is returned rather than 0. For ON operators the second and third counts come
        ' from filters that are always "EXIT".
        ComputeScore = If(Mult1Count + mult2Count + Mult3Count = 0, PointTotal, PointTotal * (Mult1Count + mult2Count + Mult3Count))
    End Function

    ''' <summary>
    ''' The name order follows multiplier numbering: Sec is multiplier 1, Pfx is 2 and EU is 3.
    ''' </summary>
    Friend Overrides Function ScoreSummaryMultNames() As String

        If IsMeON() Then
            ScoreSummaryMultNames = "DXC"
        Else
            ScoreSummaryMultNames = "Sec,Pfx,EU"
        End If
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        ' Static keeps the flag for the life of the process and nothing resets it. The warning
        ' therefore appears once, however many lines or exports follow.
        Static InvalidCabrilloExchangeAlerted As Boolean
        Dim tempstr As String

        ' When the sent exchange still contains "?", every QSO line is replaced by an error line.
        ' This makes the bad output visible in the file itself.
        If api.ContestSentExch().Contains("?") Then
            CabrilloString = "    User error, correct contest dialog Sent Exchange:  " & api.ContestSentExch()

            If Not InvalidCabrilloExchangeAlerted Then AlleRelCommon.Station.EntryWindowFor(1).NIMBAppendTextInvoke(
                vbCr & "Invalid Cabrillo generated." & vbCr &
                "View the output file then correct contest dialog Sent Exchange!!",
                                                                                 AlleRelCommon.ForeColorFor(AlleRelCommon.AppStyles.GridAlternateColor), True)
            InvalidCabrilloExchangeAlerted = True
            Exit Function
        End If

        ' Fields are fixed width: the call is padded to 13 characters, the report to 3 and the
        ' serial to 4, giving aligned Cabrillo columns.
        tempstr = api.StrPad(api.MyCall(), 13)
        tempstr = tempstr & api.StrPad(c.SNT, 3)
        tempstr = tempstr & api.StrPad(Format(c.SentNR, "0000"), 4)

        If IsMeON() Then
            ' An ON operator's own section is the last space-separated token of the sent exchange.
            ' It is used only if it is exactly three characters and is neither "001" nor "#";
            ' otherwise "???" is written. Example: "# ANT" yields "ANT", while "# 001" yields
            ' "???".
            If Len(AlleRelCommon.LastToken(api.ContestSentExch(), " ")) <> 3 OrElse AlleRelCommon.LastToken(
                api.ContestSentExch(),
                " ") = "001" OrElse AlleRelCommon.LastToken(api.ContestSentExch(), " ") = "#" Then
                tempstr = tempstr & api.StrPad("???", 3)
            Else
                tempstr = tempstr & api.StrPad(Trim(AlleRelCommon.LastToken(api.ContestSentExch(), " ")), 3)
            End If
        End If
        tempstr = tempstr & api.StrPad(c.Callsign, 13)
        tempstr = tempstr & api.StrPad(c.RCV, 3)
        tempstr = tempstr & api.StrPad(Format(c.NR, "0000"), 4)
        ' Non-ON contacts get three blanks, so each line keeps the same length as an ON line.
        If IsON(c) Then
            tempstr = tempstr & api.StrPad(c.Exchange1, 3)

        Else
            tempstr = tempstr & api.StrPad("", 3)
        End If

        Return tempstr
    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        GenericPrintString = ""
    End Function


    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        IsQsoNumbersByBand = False
    End Function

    Friend Overrides Function GenericPrintStringHeader() As String
        GenericPrintStringHeader = ""
    End Function

    Friend Overrides Function MultiplierBands() As Short
        MultiplierBands = kAllHFContestBands
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)
        'not used
    End Sub

    ''' <summary>
    ''' The contact's country prefix is read on every call, so a corrected country immediately
    ''' changes points, multipliers and validation.
    ''' </summary>
    Private Function IsON(ByRef c As Object) As Boolean
        If c.Country.CountryPrefix = "ON" Then
            IsON = True
        Else
            IsON = False
        End If
    End Function

    ''' <summary>
    ''' The operator's own country is re-read on each call, so changing the station's country
    ''' changes the multiplier count and scoring without reinitialising.
    ''' </summary>
    Private Function IsMeON() As Boolean
        If AlleRelCommon.Station.MyCountry.CountryPrefix = "ON" Then
            IsMeON = True
        Else
            IsMeON = False
        End If
    End Function


    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub
    ''' <summary>
    ''' Selects section keys using the same 'UBASECT' type that QsoErrorString validates against.
    ''' </summary>
    Friend Overrides Function ExchLookupQuery() As String
        ExchLookupQuery = "Select Key from lookup where type = 'UBASECT'"
    End Function

    Friend Overrides Function SCPTextBoxName() As String
        SCPTextBoxName = "EXCHANGE1"
    End Function


End Class
End Namespace
