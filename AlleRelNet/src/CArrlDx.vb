' Scores a contest split between US/VE stations and everyone else. Each side earns points only for
' contacts on the other side, and the received exchange means something different per side. Every
' method branches on api.IsUSVE: US/VE operators log the received text as Power and count country
' prefixes as multipliers, while others log it as a section. That section is validated against the
' "48SDC14P" lookup list. IsWorkable, ComputePoints and MultSqlString apply the same cross-side
' rule, and the score multiplies total points by the summed multiplier counts.
Namespace AlleRel.Net
Class CArrlDx
    Inherits IContest
    Friend Overrides ReadOnly Property MultWindowType As String
        Get
            Return "48SDC14P"
        End Get
    End Property

    Friend Overrides ReadOnly Property CabrilloSubmissionEmailAddress() As String
        Get
            ' Picks the sponsor address by the current contest instance's mode category: "CW" gets
            ' the CW address, and any other value gets the phone address.
            If AlleRelCommon.Station.CurrentContestInstance.ModeCategory = "CW" Then
                Return "Contest Sponsor <DXCW@arrl.org>"
            End If
            Return "Contest sponsor <DXPhone@arrl.org>"
        End Get
    End Property

    Friend Overrides Function SelfSpotAllowed() As Boolean
        Return True
    End Function

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        Dim MenuText As String, ShortName As String, LongName As String, Mode As String
        Dim UsesTimer As Short
        Dim ExchangeType As String, Text2 As String, Text1 As String, MultDisplayType As String
        Dim Multi1 As Short, Multi2 As Short
        Dim MultiInstance As String

        api = interface_Renamed

        ' The two branches register the same CW and SSB contests and differ only in ExchangeType:
        ' country prefix for US/VE operators, section for others.
        If api.IsUSVE Then
            MenuText = "ARRLDXCW"
            LongName = "ARRL DX CW"
            ShortName = "ARRL-DX-CW"
            Mode = "CW"

            UsesTimer = 2
            ExchangeType = "CountryPrefix"
            Text1 = "N/A"
            Text2 = "N/A"
            Multi1 = 2
            Multi2 = 3
            MultiInstance = "3.0"
            api.AddChgContest(MenuText, LongName, ShortName, Mode, UsesTimer, ExchangeType, Text1,
                              Text2, Multi1, Multi2, MultiInstance)

            ' The second call reuses the variables in other argument positions, so the names no
            ' longer match their roles. MultiInstance carries the menu text, Text1 and Text2 the
            ' long and short names, MultDisplayType the mode, and Multi1 the timer value.
            ' ShortName and LongName carry "N/A", and MenuText carries "3.0". Read this call by
            ' position, not by name.
            MultiInstance = "ARRLDXSSB"
            Text1 = "ARRL DX SSB"
            Text2 = "ARRL-DX-SSB"
            MultDisplayType = "SSB"

            Multi1 = 2
            ExchangeType = "CountryPrefix"
            ShortName = "N/A"
            LongName = "N/A"

            Multi1 = 2
            Multi2 = 3
            MenuText = "3.0"
            api.AddChgContest(MultiInstance, Text1, Text2, MultDisplayType, Multi1,
                              ExchangeType, ShortName, LongName, Multi1, Multi2, MenuText)
        Else
            MenuText = "ARRLDXCW"
            LongName = "ARRL DX CW"
            ShortName = "ARRL-DX-CW"
            Mode = "CW"

            UsesTimer = 2
            ExchangeType = "Sect"
            Text1 = "N/A"
            Text2 = "N/A"
            Multi1 = 2
            Multi2 = 3
            MultiInstance = "3.0"
            api.AddChgContest(MenuText, LongName, ShortName, Mode, UsesTimer, ExchangeType, Text1,
                              Text2, Multi1, Multi2, MultiInstance)

            MultiInstance = "ARRLDXSSB"
            Text1 = "ARRL DX SSB"
            Text2 = "ARRL-DX-SSB"
            MultDisplayType = "SSB"

            Multi1 = 2
            ExchangeType = "Sect"
            ShortName = "N/A"
            LongName = "N/A"

            Multi1 = 2
            Multi2 = 3
            MenuText = "3.0"
            api.AddChgContest(MultiInstance, Text1, Text2, MultDisplayType, Multi1,
                              ExchangeType, ShortName, LongName, Multi1, Multi2, MenuText)
        End If
        AlleRelCommon.UsesDigitalTimeRoutine = False
    End Sub

    Friend Overrides Function IsShowMyCountryStations() As Boolean
        ' Operators outside US/VE see stations of their own country, which for them are the US/VE
        ' stations they can work.
        Return Not api.IsUSVE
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
        Return True
    End Function

    Friend Overrides Function Nummults() As Short
        Return 1
    End Function

    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        Dim Result As Integer
        ' Points are given only across the divide. A US/VE operator working a non-US/VE contact
        ' scores ContestPointsPerContact, and working another US/VE contact scores 0. This matches
        ' IsWorkable.
        If (api.IsUSVE) Then
            If (Not c.IsUSVE) Then
                Result = api.ContestPointsPerContact
            Else
                Result = 0
            End If
        Else
            If (c.IsUSVE) Then
                Result = api.ContestPointsPerContact
            Else
                Result = 0
            End If
        End If
        Return Result
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        ' The same received text goes to Power or Sect depending on the operator's side, and
        ' RcvdExch reads back the same field.
        If api.IsUSVE Then
            c.Power = Trim(aStr)
        Else
            c.Sect = Trim(aStr)
        End If
    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        Dim Result As String
        If api.IsUSVE Then
            Result = c.Power
        Else
            Result = c.Sect
        End If
        Return Result
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        Return api.ContestSentExch
    End Function

    Friend Overrides Function SectionADIFName() As String
        Return "STATE"
    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        Dim Result = "EXIT"

        If api.IsUSVE Then
            If (Not c.IsUSVE) Then
                ' Single quotes are doubled so the value stays one SQL string literal; a prefix
                ' written O'X becomes 'O''X'.
                Result = "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
            End If
        Else
            ' A US/VE contact with an empty section gets no multiplier condition and falls back to
            ' "EXIT". So do same-side contacts.
            If (c.IsUSVE AndAlso Len(c.Sect) <> 0) Then
                Result = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
            End If
        End If
        Return Result
    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        Dim MultListFile As String
        Dim tempString As String
        Dim Result = ""
        If api.IsUSVE Then
            If Len(c.Power) = 0 Then
                Result = "Missing/Invalid Power"
            End If
        Else
            tempString = c.Sect
            ' The section is checked against the same "48SDC14P" list named by MultWindowType. An
            ' empty result means it was not found.
            MultListFile = api.ValidateViaLookup("48SDC14P", tempString)
            ' tempString is written back to c.Sect, so any change the lookup makes through its
            ' argument reaches the contact before the result is checked.
            c.Sect = tempString
            If Len(MultListFile) = 0 Then
                Result = "Missing/Invalid Section"
            ElseIf (Not c.IsUSVE) Then
                Result = "Missing/Invalid Country"
            Else
                ' Only a found section on a US/VE contact is kept, and it is replaced by the value
                ' the lookup returned.
                c.Sect = MultListFile
            End If
        End If

        Return Result
    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        ' The leading and trailing spaces let the fragment be appended directly to a query; it
        ' excludes the keys 'HI' and 'AK'.
        Return " and key <> 'HI' and key <> 'AK' "
    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim LogInfoItems As LogItems = CObj_Renamed
        ' The column sets differ only in the exchange column: US/VE operators see Power plus
        ' CountryPrefix, and others see Section.
        If api.IsUSVE Then
            LogInfoItems.Add(LogItem.LogItemNameType.Timestamp, 1500)
            LogInfoItems.Add(LogItem.LogItemNameType.CallSign, 1200)
            LogInfoItems.Add(LogItem.LogItemNameType.Frequency, 900)
            LogInfoItems.Add(LogItem.LogItemNameType.SentReport, 500)
            LogInfoItems.Add(LogItem.LogItemNameType.ReceiveReport, 500)
            LogInfoItems.Add(LogItem.LogItemNameType.Power, 500)
            LogInfoItems.Add(LogItem.LogItemNameType.IsMultiplier1, 400)
            LogInfoItems.Add(LogItem.LogItemNameType.CountryPrefix, 400)
            LogInfoItems.Add(LogItem.LogItemNameType.Points, 500)
        Else
            LogInfoItems.Add(LogItem.LogItemNameType.Timestamp, 1500)
            LogInfoItems.Add(LogItem.LogItemNameType.CallSign, 1200)
            LogInfoItems.Add(LogItem.LogItemNameType.Frequency, 900)
            LogInfoItems.Add(LogItem.LogItemNameType.SentReport, 500)
            LogInfoItems.Add(LogItem.LogItemNameType.ReceiveReport, 500)
            LogInfoItems.Add(LogItem.LogItemNameType.Section, 500)
            LogInfoItems.Add(LogItem.LogItemNameType.IsMultiplier1, 400)
            LogInfoItems.Add(LogItem.LogItemNameType.Points, 500)
        End If
    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        If api.IsUSVE Then
            ' The label text is spaced to sit over the three entry fields that EntryWindowInfo
            ' adds for the same side.
            Return "Snt        Rcv        Pwr"
        Else
            Return "Snt        Rcv        State"
        End If
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim EntryWindowLayout As LogItems = CObj_Renamed
        If (api.IsUSVE) Then
            EntryWindowLayout.Add(LogItem.LogItemNameType.SNTText, 600)
            EntryWindowLayout.Add(LogItem.LogItemNameType.RCVText, 600)
            EntryWindowLayout.Add(LogItem.LogItemNameType.PowerText, 600)
        Else
            EntryWindowLayout.Add(LogItem.LogItemNameType.SNTText, 600)
            EntryWindowLayout.Add(LogItem.LogItemNameType.RCVText, 600)
            EntryWindowLayout.Add(LogItem.LogItemNameType.SectionText, 615)
        End If
    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        Dim result As String
        ' For an operator outside US/VE, an empty section on a VE contact is pre-filled by looking
        ' up the contact's WPX prefix in the section list. The box is set only when the lookup
        ' finds a match.
        If Not api.IsUSVE Then
            If (Len(c.Sect) = 0 And c.IsVE) Then
                result = c.WPXPrefix
                result = api.ValidateViaLookup("48SDC14P", result)
                If Len(result) > 0 Then
                    SectionTextBox.Text = result
                End If
            End If
        End If
    End Sub

    Friend Overrides Function CabrilloFormat() As Short
        Return 1
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        Dim result As String = ""
        If api.IsUSVE() Then
            ' US/VE operators default to sending their state; others get the fixed "KW".
            result = api.MyState
        Else
            result = "KW"
        End If
        Return result
    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        If api.IsUSVE() Then
            Return Not c.IsUSVE
        Else
            Return c.IsUSVE
        End If
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        Dim Dow As Integer
        Dow = Weekday(dte, FirstDayOfWeek.Saturday)

        ' Formatting to a date-only string and parsing it back drops the time. Subtracting the
        ' Saturday-based weekday and adding 1 gives Saturday 00:00 on or before dte. A Monday
        ' (weekday 3) goes back 2 days.
        Return Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Dow + 1)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' The contest window is 48 hours, from Saturday 00:00 to Monday 00:00.
        Return Date.FromOADate(StartOfContest(dte).ToOADate + 2)
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        Return MultPer.Onceperband
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        Return 30
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Return False
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' Points are multiplied by the sum of all three multiplier counts; 300 points with counts
        ' 50, 0 and 0 give 15000. A zero total of multipliers gives a zero score.
        Return PointTotal * (Mult1Count + mult2Count + Mult3Count)
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        ' The label follows the multiplier kind: countries for US/VE operators, sections for
        ' others.
        If api.IsUSVE() Then
            Return "Cty"
        Else
            Return "Sec"
        End If
    End Function
End Class
End Namespace
