' Plugs an ARCI QRP contest definition into the host logging API. Initialize stores the api handle
' that later calls (ContestSentExch, IsSameContinent, ContestPower, StrPad, MyCall) depend on, so
' it must run before them. Received exchanges are split by CountryPrefix: "K" and "VE" contacts
' keep theirs in Sect, every other contact in Exchange1, and the storing, reading, checking and
' text-box methods all follow that split. MultSqlString and MultSqlString2 yield SQL filters for
' the two multiplier kinds, or "EXIT" when a contact counts toward neither. ComputePoints scores
' each contact, and ComputeScore combines the point total with the multiplier counts and a power
' factor.
Namespace AlleRel.Net
Friend Class CArci
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            ' The same name is passed as the lookup table when Exchange1Changed validates a state
            ' or province.
            Return "50S13P"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed
        ' The labels "CountryPrefix" and "Sect" name the same contact fields that the two
        ' multiplier SQL filters test.
        api.AddChgContest("ARCI", "ARCI QRP Contest", "ARCI", "BOTH", 3, "CountryPrefix", "Sect", "N/A",
                          2, 1, "3.0")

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
        Return aStr
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function

    Friend Overrides Function Nummults() As Short
        Return 2
    End Function

    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        ' Any object whose runtime type name is not exactly "Contact" earns no points.
        If TypeName(c) <> "Contact" Then Return 0

        ' A numeric Power scores 5 before the continent check is reached. Otherwise a
        ' same-continent contact scores 2 and any other scores 4.
        If IsNumeric(c.Power) Then Return 5
        If api.IsSameContinent(c) Then Return 2
        Return 4

    End Function


    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

        ' The prefix comparison is late-bound on Object. It must match RcvdExch, or text written
        ' here would be read back from the other field.
        Dim prefix As Object = c.CountryPrefix
        If prefix = "K" OrElse prefix = "VE" Then
            c.Sect = aStr
            Return
        End If
        c.Exchange1 = aStr

    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        Dim prefix As Object = c.CountryPrefix
        If prefix = "K" OrElse prefix = "VE" Then Return c.Sect
        Return c.Exchange1

    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        SentExch = api.ContestSentExch
    End Function

    Friend Overrides Function SectionADIFName() As String
        Return "SECTION"
    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String

        MultSqlString = "EXIT"
        ' An empty prefix, and US or Canadian contacts, never form a country multiplier; K and VE
        ' stations count through MultSqlString2 instead.
        If c.CountryPrefix = "" Then Return "EXIT"

        Dim CountryPrefix As Object = c.CountryPrefix
        If CountryPrefix = "K" OrElse CountryPrefix = "VE" Then Return "EXIT"

        ' Single quotes are doubled for the SQL literal, so a prefix A'B yields CountryPrefix =
        ' 'A''B'.
        MultSqlString = "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"

    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        Dim temp As String = ""
        MultSqlString2 = "EXIT"
        ' An empty Sect gives "EXIT" for every contact. A non-empty Sect counts as a multiplier
        ' only for K or VE prefixes.
        If c.Sect = "" Then Return "EXIT"

        Dim CountryPrefix As Object = c.CountryPrefix
        If CountryPrefix = "K" OrElse CountryPrefix = "VE" Then
            Return temp & "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
        End If
        Return "EXIT"

    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        ' The contest has no third multiplier.
        MultSqlString3 = "EXIT"
    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String

        ' An empty result means the contact passed every check.
        QsoErrorString = ""
        ' Each prefix checks the field its exchange is stored in, and the message names what was
        ' expected there.
        Select Case CStr(c.CountryPrefix)
            Case "K"
                If c.Sect = "" Then
                    Return "Missing/Invalid State"
                End If
            Case "VE"
                If c.Sect = "" Then
                    Return "Missing/Invalid Province"
                End If
            Case Else
                If c.Exchange1 = "" Then
                    Return "Missing/Invalid Country"
                End If
        End Select

        If Len(RcvdExch(c)) = 0 Then Return "Missing/Invalid S/P/C"

    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim la As LogItems = CObj_Renamed

        la.Add(LogItem.LogItemNameType.Timestamp, 1500)
        la.Add(LogItem.LogItemNameType.CallSign, 1200)
        la.Add(LogItem.LogItemNameType.Frequency, 900)
        la.Add(LogItem.LogItemNameType.SentReport, 500)
        la.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        la.Add(LogItem.LogItemNameType.Exchange1, 600)
        la.Add(LogItem.LogItemNameType.IsMultiplier1, 500)
        la.Add(LogItem.LogItemNameType.IsMultiplier2, 500)
        la.Add(LogItem.LogItemNameType.Power, 600)
        la.Add(LogItem.LogItemNameType.Points, 500)
    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        Return "Snt      Rcv      S/P/C        Pwr/ARCI"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim ei As LogItems = CObj_Renamed

        ei.Add(LogItem.LogItemNameType.SNTText, 500)
        ei.Add(LogItem.LogItemNameType.RCVText, 500)
        ei.Add(LogItem.LogItemNameType.Exchange1Text, 800)
        ei.Add(LogItem.LogItemNameType.PowerText, 800)
    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
        Dim CountryPrefix As Object = c.CountryPrefix
        Select Case CountryPrefix
            Case "K"

                ' The typed text is checked against the 50S13P lookup, and Sect takes whatever
                ' that helper returns.
                c.Sect = DBSupport.ValidateInLookup("50S13P", ExchTextBox.Text, "", False)

            Case "VE"

                c.Sect = DBSupport.ValidateInLookup("50S13P", ExchTextBox.Text, "", False)

            Case Else

                ' The text is stored unvalidated for all other countries.
                c.Exchange1 = ExchTextBox.Text

        End Select
    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        ' Auto-fill happens only when the box is empty, so text the operator has already typed is
        ' never overwritten.
        If Len(ExchTextBox.Text) <> 0 Then Return

        ' This is the Exchange1 value the database holds for this callsign.
        Dim exch As String = DBSupport.GetColumn(c.Callsign, "Exchange1")
        If IsDupe Then
            ' For a dupe the stored value is copied as is, even when it is numeric.
            ExchTextBox.Text = exch
            Return
        End If

        ' A numeric stored value, such as "5", is not copied for a new contact, which leaves the
        ' box empty for the next step.
        If Not IsNumeric(exch) Then
            ExchTextBox.Text = exch
        End If

        If Len(ExchTextBox.Text) <> 0 Then Return
        ' A station outside the US and Canada whose box is still empty gets its country prefix,
        ' for example "DL".
        If Not c.IsUSVE Then
            ExchTextBox.Text = c.CountryPrefix
        End If

    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)
        Dim CountryPrefix As String = c.CountryPrefix
        ' Or evaluates both sides, but the result is the same as the OrElse used elsewhere.
        If CountryPrefix = "K" Or CountryPrefix = "VE" Then
            ExchTextBox.Text = c.Sect
        Else
            ExchTextBox.Text = c.Exchange1
        End If
    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
    End Sub

    Friend Overrides Function Version() As String
        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        Return 99
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        Return ""
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        ' Each multiplier value can be counted again on every band and mode.
        Return MultPer.OncePerBandAndMode

    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        Return True

    End Function

    Friend Overrides Function SpecialInstructions() As String
        Return "Note: Cabrillo has one QRP level. If QRP is selected in the" & vbCrLf &
            "contest setup a power multiplier of 7 is applied to the score." & vbCrLf &
            "If you are running less than 1 watt, the score will not include" & vbCrLf &
            "the X10 to X20 multiplier for lower power." & vbCrLf &
            "Power exchanges less than 1 w need to be entered in mW (100mW)."
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' Format drops the time of day. Weekday with Saturday first runs from 1 for Saturday to 7
        ' for Friday, so subtracting it and adding 1 steps back to the most recent Saturday at
        ' midnight. For a Monday, Weekday is 3, and the date moves back 2 days.
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate() - Weekday(dte, FirstDayOfWeek.Saturday) + 1)

    End Function
    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' The end is 48 hours after the Saturday start, which is Monday at midnight.
        Return DateTime.FromOADate(StartOfContest(dte).ToOADate() + 2)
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

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' For example, 100 points with 10 country and 5 section multipliers under QRP gives 100 *
        ' 15 * 7 = 10500. Mult3Count is ignored.
        Return PointTotal * (Mult1Count + mult2Count) * PwrMultiplier()
    End Function

    Private Function PwrMultiplier() As Short
        Dim power As String = api.ContestPower
        ' The factor applies only on an exact "QRP" match; every other power setting uses 1.
        If power = "QRP" Then
            Return 7
        End If
        Return 1
    End Function

    Friend Overrides Function ScoreSqlString() As String
        ' This SQL expression sums the multiplier flags and points over the rows and has no power
        ' factor.
        Return "(sum(IsMultiplier1) + sum(IsMultiplier2)) * sum(Points) as TotalScore"
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Return "DXC,Are"
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        ' Each field is padded to a fixed width. RcvdExch supplies the state or province for K and
        ' VE contacts and the country text for all others.
        Return api.StrPad(api.MyCall, 13) &
            api.StrPad(c.SNT, 4) &
            api.StrPad(api.ContestSentExch(), 8) &
            api.StrPad(c.Callsign, 13) &
            api.StrPad(c.RCV, 4) &
            api.StrPad(RcvdExch(c), 4) &
            api.StrPad(c.Power, 6)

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
    End Sub
    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
    End Sub

End Class
End Namespace
