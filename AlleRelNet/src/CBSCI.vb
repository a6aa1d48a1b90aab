' Contest plug-in for the Black Sea Cup International: it scores contacts, builds the SQL filters
' for two multipliers, and formats the exchange for the entry window, the log and the Cabrillo
' export. Initialize must run first because the scoring, exchange and export methods read the
' stored api reference. The received exchange lives in Sect as a zone number or text and also
' feeds IARUZone. ComputePoints and MultSqlString both test the prefix list in IsBSCountry. The
' entry window fills an empty section from the database, then from call history, then from
' ConvertZone.
Namespace AlleRel.Net
Class CBSCI
    Inherits IContest
    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return "Section"
        End Get
    End Property
    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed

        api.AddChgContest("BSCI", "Black Sea Cup International", "BSCI-HF", _
                    "Both", 3, "CountryPrefix", "Sect", "N/A", 2, 1, "3.0")

        ' Cleared each time this contest is initialized, so a value left by a previously loaded
        ' contest does not carry over.
        AlleRelCommon.UsesDigitalTimeRoutine = False
    End Sub

    Friend Overrides Function IsShowMyCountryStations() As Boolean
        Return True
    End Function

    Friend Overrides Function IsShowWARCBands() As Boolean
        Return False
    End Function


    Friend Overrides Function ZoneType() As String
        Return "IARU"
    End Function


    ''' <summary>
    ''' Passes the sent exchange through unchanged.
    ''' </summary>
    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
        SetSentExch = aStr
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function

    Friend Overrides Function Nummults() As Short
        Return 2
    End Function

    ''' <summary>
    ''' Tests run in order and the first match wins, so a listed country scores 10 whatever its Sect
    ''' holds. Otherwise Sect decides: text such as "BS5" scores 10 and "HQ" scores 1. A numeric
    ''' zone like "28" scores 5 if the contact is on another continent and in another zone, 3 on the
    ''' same continent but another zone, and 1 in our own zone.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer

        With c
            If IsBSCountry(.CountryPrefix) Then
                Return 10
            ElseIf Not IsNumeric(.Sect) Then
                ' Uses And rather than AndAlso, so both sides are always evaluated; the value must
                ' start with "BS" and end in a digit.
                If (Left(.Sect, 2) = "BS" And IsNumeric(Right(.Sect, 1)) = True) Then Return 10 Else Return 1
            ElseIf True = (Not api.IsSameContinent(c) And Not (api.IARUZone = CShort(.Sect))) Then
                Return 5
            ElseIf True = (api.IsSameContinent(c) And Not (api.IARUZone = CShort(.Sect))) Then
                Return 3
            Else
                Return 1
            End If
        End With
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        ' Val of a text value such as "HQ" gives 0, so only numeric exchanges give a real zone;
        ' the raw text is still kept in Sect.
        c.IARUZone = Val(aStr)
        c.Sect = aStr
    End Sub


    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        Return c.Sect
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        Dim ExchSent As String = ""
        ' Any {0} placeholder in the configured sent exchange becomes "00"; a string with no
        ' placeholder comes back unchanged.
        ExchSent = String.Format(api.ContestSentExch, "00")
        Return ExchSent
    End Function

    Friend Overrides Function SectionADIFName() As String
        SectionADIFName = "ITUZ"
    End Function

    ''' <summary>
    ''' Returns "EXIT" for a prefix outside the listed countries; otherwise it returns a filter on
    ''' the country prefix, the same for either object type.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String

        Dim SQLString As String = "EXIT"
        With c
            If IsBSCountry(.CountryPrefix) Then
                If TypeName(c) = "Contact" Then
                    SQLString = "CountryPrefix = '" & c.CountryPrefix & "'"
                Else
                    SQLString = "CountryPrefix = '" & c.CountryPrefix & "'"
                End If
            End If
            MultSqlString = SQLString
        End With
    End Function

    ''' <summary>
    ''' For a Contact, a numeric Sect is written with two digits ("7" gives Sect = '07'), and text
    ''' has its quotes doubled. Any other object is filtered on its derived zone, and an empty Sect
    ''' is then filled with that zone.
    ''' </summary>
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        Dim SQLString As String = "EXIT"
        With c
            If TypeName(c) = "Contact" Then
                If IsNumeric(.Sect) = True Then
                    SQLString = "Sect = '" & Format(Val(.Sect), "00") & "'"
                Else
                    SQLString = "Sect = '" & Replace(.Sect, "'", "''") & "'"
                End If
            Else
                SQLString = "Sect = '" & (ConvertZone(c).ToString("00")) & "'"
                If Len(.Sect) = 0 Then
                    .Sect = ConvertZone(c)
                End If
            End If
        End With
        MultSqlString2 = SQLString
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        ' Always returns "EXIT", so no third multiplier filter is produced.
        Return "EXIT"
    End Function

    ''' <summary>
    ''' Both rejects and repairs Sect: empty gives "Zone is missing.", a one-character value gains a
    ''' leading zero ("7" becomes "07"), and a numeric zero such as "0" or "00" gives "Invalid
    ''' Zone".
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String

        QsoErrorString = ""
        With c
            If Len(.Sect) = 0 Then
                QsoErrorString = "Zone is missing."
                Return QsoErrorString
            End If
            If Len(.Sect) = 1 And Val(.Sect) < 10 Then .Sect = "0" & .Sect
            If IsNumeric(.Sect) And Val(.Sect) = 0 Then
                Return "Invalid Zone"
            End If
        End With
        Return QsoErrorString
    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        ' Registers the log columns with their widths, including both multiplier flags.
        With CType(CObj_Renamed, LogItems)
            .Add(LogItem.LogItemNameType.Timestamp, 1500)
            .Add(LogItem.LogItemNameType.CallSign, 1200)
            .Add(LogItem.LogItemNameType.Frequency, 900)
            .Add(LogItem.LogItemNameType.Mode, 500)
            .Add(LogItem.LogItemNameType.SentReport, 500)
            .Add(LogItem.LogItemNameType.ReceiveReport, 500)
            .Add(LogItem.LogItemNameType.Section, 1000)
            .Add(LogItem.LogItemNameType.IsMultiplier1, 400)
            .Add(LogItem.LogItemNameType.IsMultiplier2, 400)
            .Add(LogItem.LogItemNameType.Points, 500)
        End With
    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        Return "Snt    Rcv    ITU-Zone/HQ"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        With CType(CObj_Renamed, LogItems)

            .Add(LogItem.LogItemNameType.SNTText, 450)
            .Add(LogItem.LogItemNameType.RCVText, 450)
            .Add(LogItem.LogItemNameType.SectionText, 1500)
        End With
    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
        'nothing needed here
    End Sub

    ''' <summary>
    ''' Fills an empty section in three steps, each running only while the box is still empty: the
    ''' stored "Sect" column for the callsign, then call history when lookup is on and the call has
    ''' no /P, /M or /A suffix, then the zone from ConvertZone.
    ''' </summary>
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, _
                             ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, _
                             ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        If Len(SectionTextBox.Text) = 0 Then
            SectionTextBox.Text = DBSupport.GetColumn(c.Callsign, "Sect")
        End If
        If Len(SectionTextBox.Text) = 0 And Not IsPortable1(c) AndAlso AlleRelCommon.IsCallHistoryLookup Then
            SectionTextBox.Text = AlleRelCommon.Station.ActiveContact.CallHist.Sect
        End If
        If Len(SectionTextBox.Text) = 0 Then
            SectionTextBox.Text = String.Format(ConvertZone(c), "00")
        End If
    End Sub

    ''' <summary>
    ''' Starts from the country's IARU zone. For prefix "K" without a specific zone, the last
    ''' character of the WPX prefix decides: "W1" gives 8, "K0" gives 7, "N6" gives 6.
    ''' </summary>
    Friend Function ConvertZone(ByRef c As Object) As Short
        Dim pcall As String

        With c
            ' Assigning the function name sets the return value, which Exit Function or falling
            ' through will return.
            ConvertZone = .Country.IARUZone

            If .CountryPrefix = "K" And Not .Country.IsSpecificIARUZone Then
                pcall = AlleRelCommon.WpxPrefixFromCall(.Callsign)
                ' An empty prefix keeps the country's zone.
                If pcall = "" Then Exit Function
                Select Case Mid(pcall, Len(pcall))
                    Case "1", "2", "3", "4", "8", "9"
                        Return 8
                    Case "5", "0"
                        Return 7
                    Case Else
                        Return 6
                End Select
            End If
        End With
    End Function

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)
        ExchTextBox.Text = c.Sect
    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
    End Sub

    Friend Overrides Function Version() As String
        Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & _
        "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String

        Return ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        Return 99
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        ' The zone is converted to a string for the default exchange.
        Return api.IARUZone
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

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' Format drops the time of day, and Weekday counts Saturday as 1. Subtracting it and
        ' adding 1.5 days gives noon on the Saturday on or before dte: a Tuesday (weekday 4) moves
        ' back 2.5 days to Saturday 12:00.
        Return Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + Date.FromOADate(1.5).ToOADate)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' The contest window is 24 hours long.
        Return Date.FromOADate(StartOfContest(dte).ToOADate + 1)
    End Function


    ''' <summary>
    ''' Every multiplier is counted once on each band.
    ''' </summary>
    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        Return MultPer.Onceperband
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

    Friend Overrides Function ComputeScore( _
    ByRef PointTotal As Integer, _
    ByRef Mult1Count As Integer, _
    ByRef mult2Count As Integer, _
    ByRef Mult3Count As Integer) As Decimal
        ' Example: 200 points with 10 and 5 multipliers gives 200 * 15 = 3000.
        Return PointTotal * (Mult1Count + mult2Count + Mult3Count)
    End Function

    Friend Overrides Function ScoreSqlString() As String
        ' Applies the same points-times-multipliers formula in SQL, but over the two multiplier
        ' columns only.
        Return "(sum(isMultiplier1) + sum(IsMultiplier2)) * sum(Points) as TotalScore"
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Return "ZHQ,BSC"
    End Function

    ''' <summary>
    ''' Builds the line from our call (width 13), the sent report (3), the sent zone (5), a space,
    ''' their call (13), the received report (3) and Sect (9). Sect is first cut or padded to 8
    ''' characters.
    ''' </summary>
    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Dim stringToSend As String
        stringToSend = api.StrPad(api.MyCall, 13)

        stringToSend = stringToSend & api.StrPad(c.SNT, 3)
        ' Uses the last space-separated token of the sent exchange: a number is written with two
        ' digits ("599 7" gives "07"), and anything else is trimmed and uppercased.
        If IsNumeric(AlleRelCommon.LastToken(api.ContestSentExch, " ")) = True Then
            stringToSend = stringToSend & api.StrPad(Format(Val(AlleRelCommon.LastToken(api.ContestSentExch, " ")), "00"), 5)
        Else
            stringToSend = stringToSend & api.StrPad(Trim$(SharedCode.UCase(AlleRelCommon.LastToken(api.ContestSentExch, " "))), 5)
        End If
        stringToSend &= " "
        stringToSend = stringToSend & api.StrPad(c.Callsign, 13)
        stringToSend = stringToSend & api.StrPad(c.RCV, 3)
        stringToSend = stringToSend & api.StrPad(Left$(c.Sect & Space(8), 8), 9)
        Return stringToSend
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
        Return kAllHFContestBands
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)
        'nothing needed here
    End Sub

    ''' <summary>
    ''' Only the last two characters are checked, so suffixes other than /P, /M and /A do not count
    ''' as portable.
    ''' </summary>
    Friend Function IsPortable1(ByRef c As Object) As Boolean

        Dim Portable As String
        With c
            Portable = Right(.Callsign, 2)
        End With
        If Portable = "/P" Or Portable = "/M" Or Portable = "/A" Then
            IsPortable1 = True
        Else
            IsPortable1 = False
        End If
    End Function

    ''' <summary>
    ''' Exact, case-sensitive match on the country prefix; the listed prefixes score 10 points and
    ''' are the ones MultSqlString filters on.
    ''' </summary>
    Friend Function IsBSCountry(ByRef str_Renamed As String) As Boolean
        IsBSCountry = False
        Select Case str_Renamed
            Case "OE", "ZA", "EU", "LZ", "E7"
                IsBSCountry = True
            Case "HA", "DL", "4L", "I", "Z3", "ER"
                IsBSCountry = True
            Case "SP", "UA", "YO", "OM", "S5", "TA"
                IsBSCountry = True
            Case "UR", "9A", "4O", "OK", "HB", "YU"
                IsBSCountry = True
        End Select
    End Function

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
        'nothing needed here
    End Sub

End Class
End Namespace
