' Registers and drives the RSGB UK DX contest plug-in for CW, SSB and RTTY on behalf of a host
' logging program. Initialize stores the host api, and later calls depend on that stored api.
' Scoring, the sent exchange, printing and the entry-window layout branch on whether the
' operator's own country (IsMeRSGB) or the worked station's country (IsRSGB) is in the UK prefix
' list. A single received field holds either a serial number or an area code. Exchange1Changed
' splits it into NR or Sect, and the multiplier SQL, error check and printout read those fields
' back.
Imports AlleRel.DBSupport
Imports AlleRelCommon.AlleRelCommon

Namespace AlleRel.Net
Friend Class CUKDX
    Inherits IContest
    'RSGB UK Contest

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            MultWindowType = "UKDX"
        End Get
    End Property


    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        ' Every later method that calls api relies on Initialize having run first, because this is
        ' the only place api is assigned.
        api = interface_Renamed
        ' The three registrations differ only in id, title and mode. The "CountryPrefix" and
        ' "Sect" names match the columns that MultSqlString and MultSqlString2 query.
        api.AddChgContest("UKDXCW", "United Kingdon DX - CW", "UKDX-CW", "CW", 2, "CountryPrefix", "Sect", "N/A", 1, 1, "2.0")
        api.AddChgContest("UKDXSSB", "United Kingdon DX - SSB", "UKDX-SSB", "SSB", 2, "CountryPrefix", "Sect", "N/A", 1, 1, "2.0")
        api.AddChgContest("UKDXRTTY", "United Kingdon DX - RTTY", "UKDX-RTTY", "RTTY", 2, "CountryPrefix", "Sect", "N/A", 1, 1, "2.0")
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
        SetSentExch = CStr(aStr)
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        IsCQZoneMultContest = False
    End Function

    Friend Overrides Function Nummults() As Short
        Nummults = 2
    End Function

    ''' <summary>
    ''' Later assignments overwrite earlier ones, so the /MM rule wins over the UK rule, and the UK
    ''' rule wins over distance. For example, a non-UK operator working a GM station on another
    ''' continent gets 3 and then 5, while GM/MM ends at 3. A UK operator keeps 1 for a G contact.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        If api.IsSameCountry(c) Then
            ComputePoints = 1
        ElseIf api.IsSameContinent(c) Then
            ComputePoints = 2
        Else
            ComputePoints = 3
        End If

        Select Case c.CountryPrefix
            Case "G", "GD", "GI", "GJ", "GM", "GU", "GW"
                If Not IsMeRSGB() Then ComputePoints = 5
        End Select

        '/MM station always scores 3

        If Right(c.CallSign, 3) = "/MM" Then
            ComputePoints = 3
        End If


    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String

        ' Numeric exchanges are zero-padded to at least three digits, so "7" becomes "007" and
        ' "1234" stays "1234". Area codes are returned as entered.
        If IsNumeric(c.Exchange1) Then
            RcvdExch = Format(CInt(c.Exchange1), "000")
        Else
            RcvdExch = c.Exchange1
        End If

    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        ' UK operators send the fixed contest exchange held by the host. Everyone else sends their
        ' serial number padded to three digits.
        If IsMeRSGB() Then
            SentExch = api.ContestSentExch
        Else
            SentExch = Format(c.SentNR, "000")
        End If

    End Function

    Friend Overrides Function SectionADIFName() As String
        SectionADIFName = "SECT"
    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        MultSqlString = ""
        ' A /MM contact yields an empty clause, so it never counts toward the country multiplier.
        ' Doubling single quotes keeps the prefix a valid SQL string literal.
        If Right(c.CallSign, 3) = "/MM" Then Exit Function
        MultSqlString = "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        MultSqlString2 = ""
        ' The area multiplier applies only to Contact objects with a non-empty Sect. Because
        ' Exchange1Changed clears Sect for numeric exchanges, serial-number contacts never produce
        ' this clause.
        If TypeName(c) <> "Contact" Then Exit Function
        If Right(c.CallSign, 3) = "/MM" Then Exit Function
        If c.Sect = "" Then Exit Function
        MultSqlString2 = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        ' Returns the literal "EXIT" rather than a clause or the empty string that the other
        ' multiplier methods use.
        MultSqlString3 = "EXIT"
    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""
        ' An empty result means no error. UK stations must carry an area in Sect, and every other
        ' station must give a numeric Exchange1.
        If IsRSGB(c) Then
            'RSGB - then section must be filled out
            If Len(c.Sect) = 0 Then
                QsoErrorString = "Missing/Invalid Area code!"
            End If
        Else
            If Not IsNumeric(c.Exchange1) Then
                QsoErrorString = "Missing/Invalid qsonr!!"
            End If
        End If
    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        CreateKeysSQLString = " "
    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)

        ' Adds the log-view columns with their widths in the order listed.
        With CType(CObj_Renamed, LogItems)
            .Add(LogItem.LogItemNameType.Timestamp, 1500)
            .Add(LogItem.LogItemNameType.CallSign, 1200)
            .Add(LogItem.LogItemNameType.Frequency, 900)
            .Add(LogItem.LogItemNameType.Mode, 500)
            .Add(LogItem.LogItemNameType.SentReport, 500)
            .Add(LogItem.LogItemNameType.ReceiveReport, 500)
            .Add(LogItem.LogItemNameType.SentNR, 500)
            .Add(LogItem.LogItemNameType.NR, 500)
            .Add(LogItem.LogItemNameType.CountryPrefix, 500)
            .Add(LogItem.LogItemNameType.IsMultiplier1, 400)
            .Add(LogItem.LogItemNameType.Section, 500)
            .Add(LogItem.LogItemNameType.IsMultiplier2, 400)
            .Add(LogItem.LogItemNameType.Points, 500)
        End With

    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        ' These captions must line up with the fields added in EntryWindowInfo. UK operators have
        ' no sent-number field because they send a fixed exchange.
        If IsMeRSGB() Then
            FrameText = "Snt       Rcv    Exchange"
        Else
            FrameText = "Snt      SntNr     Rcv    Exchange"
        End If

    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)

        With CType(CObj_Renamed, LogItems)
            ' Only the non-UK layout adds SntNrText, matching the serial number that SentExch
            ' returns for those operators.
            If IsMeRSGB() Then
                .Add(LogItem.LogItemNameType.SNTText, 550)
                .Add(LogItem.LogItemNameType.RCVText, 550)
                .Add(LogItem.LogItemNameType.Exchange1Text, 700)
            Else
                .Add(LogItem.LogItemNameType.SNTText, 500)
                .Add(LogItem.LogItemNameType.SntNrText, 600)
                .Add(LogItem.LogItemNameType.RCVText, 500)
                .Add(LogItem.LogItemNameType.Exchange1Text, 700)
            End If
        End With


    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

        With c
            Dim ExchangeValue As String

            ' Numbers go to NR and clear Sect. Other text is normalised through the host's "UKDX"
            ' lookup, written to both Sect and Exchange1, and NR is set to 0.
            ' UpdateContactInfoFromContact relies on NR = 0 to mean an area exchange.
            If IsNumeric(.Exchange1) Then
                .NR = .Exchange1
                .Sect = ""
            Else
                ExchangeValue = api.ValidateViaLookup("UKDX", .Exchange1)
                .Sect = ExchangeValue
                .Exchange1 = ExchangeValue
                .NR = 0
            End If
        End With

    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)

        Dim Sexch As String

        ' An exchange the operator has already typed is never overwritten. The earlier Exchange1
        ' logged for this call is always copied for a dupe, but for a new contact it is copied
        ' only when it is an area code, not a number.
        If Len(ExchTextBox.Text) > 0 Then Exit Sub

        Sexch = GetColumn(c.CallSign, "Exchange1")

        If True = IsDupe Then
            ExchTextBox.Text = Sexch
        Else
            If Not IsNumeric(Sexch) Then
                ExchTextBox.Text = Sexch
            End If
        End If
    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)

        With c
            'Cut and paste the matching QSO into the entry window

            If .NR = 0 Then
                ExchTextBox.Text = .Sect
            Else
                ExchTextBox.Text = .NR
            End If
        End With

    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
        'Nothing extra
    End Sub

    Friend Overrides Function Version() As String
        ' Builds major.minor.revision from the assembly version and leaves out the build number.
        Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        SpotInfo = ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        CabrilloFormat = 1
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        DefaultContestExchange = ""
    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        IsWorkable = True
    End Function

    Friend Overrides Function SpecialInstructions() As String
        SpecialInstructions = ""
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        DupeSqlString = ""
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As DateTime) As DateTime
        Dim aNow As Date

        ' Strips the time by formatting and reparsing the date, then steps back by Weekday(dte,
        ' vbSaturday), which is 1 on Saturday through 7 on Friday, and adds 1.5 days. Monday gives
        ' weekday 3, so Monday minus 3 is Friday, plus 1.5 is Saturday 12:00. A Friday lands on
        ' the Saturday 12:00 six days before.
        aNow = CDate(Format(dte, "yyyy-MM-dd"))
        StartOfContest = Date.FromOADate(aNow.ToOADate - Weekday(dte, vbSaturday) + Date.FromOADate(1.5).ToOADate)

    End Function

    Friend Overrides Function EndOfContest(ByRef dte As DateTime) As DateTime
        ' Adding one OLE day gives Sunday 12:00, a 24-hour window.
        EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate + 1) ' i.e., add a day

    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        ' Each multiplier counts once per band across the bands MultiplierBands returns.
        IsMultPer = MultPer.Onceperband
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        MinimumOffTime = 30
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        UsesWAECountries = False
    End Function


    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        SetSentTimeForContact = ""
    End Function


    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' Points multiply the sum of all multiplier counts, so 200 points with 30 countries, 15
        ' areas and no third multiplier gives 200 × 45 = 9000. ScoreSqlString mirrors this in SQL
        ' without a third multiplier.
        ComputeScore = (PointTotal * (Mult1Count + mult2Count + Mult3Count))
    End Function

    Friend Overrides Function ScoreSqlString() As String
        ScoreSqlString = "(sum(isMultiplier1) + sum(IsMultiplier2)) * sum(Points) as TotalScore"
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        ScoreSummaryMultNames = "DXC,Are"
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        CabrilloString = ""
    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        Dim aStr As String

        aStr = ""
        aStr = aStr & Format(c.Timestamp, "yyyyMMdd")
        aStr = aStr & " " & Format(c.Timestamp, "HHmm")

        ' Each field is padded to a fixed width so rows line up under GenericPrintStringHeader.
        ' Frequency is right-aligned in 9 columns, mode is cut or padded to 4, and MyCall is
        ' padded to 12.
        aStr = aStr & Space(9 - Len(Format(c.Freq, "0.0"))) & Format(c.Freq, "0.0")
        aStr = aStr & " " & Left(c.Mode & Space(4), 4)
        aStr = aStr & " " & Station.MyCall & Space(12 - Len(Station.MyCall))

        aStr = aStr & Space(4 - Len(Left(c.SNT, 3))) & Left(c.SNT, 3)

        If IsMeRSGB() Then
            aStr = aStr & "  " & Trim(api.ContestSentExch) & Space(4 - Len(Trim(api.ContestSentExch)))
        ElseIf c.SentNR < 1000 Then
            aStr = aStr & "  " & Format(c.SentNR, "000")
        Else
            aStr = aStr & " " & Format(c.SentNR, "0000")
        End If

        aStr = aStr & "  " & c.CallSign & Space(15 - Len(c.CallSign))

        aStr = aStr & Space(4 - Len(Left(c.RCV, 3))) & Left(c.RCV, 3)
        ' Keeps only the rightmost six characters, so the received exchange is right-aligned.
        aStr = aStr & Right(Space(6) & Format(c.Exchange1, "000"), 6)
        ' A country or area is printed only when this contact set that multiplier flag. Otherwise
        ' blanks of the same width keep later columns aligned.
        If CBool(c.IsMultiplier1) Then
            aStr = aStr & "   " & c.CountryPrefix & Space(6 - Len(Left(c.CountryPrefix, 6)))
        Else
            aStr = aStr & "   " & Space(6)
        End If

        If CBool(c.IsMultiplier2) Then
            aStr = aStr & " " & c.Sect & Space(6 - Len(Left(c.Sect, 6)))
        Else
            aStr = aStr & " " & Space(6)
        End If

        aStr = aStr & " " & c.Points

        GenericPrintString = aStr


    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        IsQsoNumbersByBand = False
    End Function

    Friend Overrides Function GenericPrintStringHeader() As String
        ' The column captions follow the field order written by GenericPrintString.
        GenericPrintStringHeader = "Date     Time  Freq    Mode MyCall       RST  Snt   Call            RST  Rcvd   Mult1  Mult2 Pts"
    End Function

    Friend Overrides Function MultiplierBands() As Short
        MultiplierBands = kAllHFContestBands
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)
        'No Op Plugin
    End Sub

    ''' <summary>
    ''' Checks the worked station's country, while IsMeRSGB checks the operator's own station. Both
    ''' accept the same eight prefixes, including "GM/S".
    ''' </summary>
    Private Function IsRSGB(ByRef c As Object) As Boolean
        IsRSGB = False
        Select Case c.Country.CountryPrefix
            Case "G", "GD", "GI", "GJ", "GM", "GM/S", "GU", "GW"
                IsRSGB = True
        End Select
    End Function
    Private Function IsMeRSGB() As Boolean
        IsMeRSGB = False
        Select Case Station.MyCountry.CountryPrefix
            Case "G", "GD", "GI", "GJ", "GM", "GM/S", "GU", "GW"
                IsMeRSGB = True
        End Select

    End Function

    Friend Overrides Function DigitalModeSqlString(ByRef c As Object) As String
        'No Op Plugin
        DigitalModeSqlString = ""
    End Function

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
        'No Op Plugin
    End Sub
End Class
End Namespace
