' Implements the North American Sprint contest rules for the host logger, covering one SSB variant
' and three variants that the code groups together as "NS" (SPRINTNS, SPRINTLADD and NSRTTYDUPE).
' Almost every rule branches on the active contest name through the IsSPRINTSSB, IsSprintNsLadd
' and IsSPRINTLADD helpers, so behaviour depends on which of the four ids Initialize registered
' was chosen. Multipliers, dupes and validation are expressed as SQL fragments or error strings
' that the host runs or shows. Initialize must run first, because every method that reads api
' needs the interface it stores.
Imports AlleRel.Net.AlleRelCommon

Namespace AlleRel.Net
Class CNASprint
    Inherits IContest

    ''' <summary>
    ''' Registers four contest ids with the host, each with its own display name and mode.
    ''' SPRINTLADD and SPRINTNS share the Cabrillo name NS-SPRINT-CW and differ only in how dupes
    ''' are handled.
    ''' </summary>
    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed
        api.AddChgContest("SPRINTSSB", "North American Sprint - SSB", "NA-SPRINT-SSB", "SSB", 2, "Sect", "N/A", "N/A", 2, 2, "3.0")
        api.AddChgContest("SPRINTLADD", "NS with Same-Band Dupes Allowed", "NS-SPRINT-CW", "CW", 2, "Sect", "N/A", "N/A", 2, 2, "3.0")
        api.AddChgContest("NSRTTYDUPE", "NS RTTY with Same-Band Dupes Allowed", "NS-SPRINT-RTTY", "RTTY", 2, "Sect", "N/A", "N/A", 2, 2, "3.0")
        api.AddChgContest("SPRINTNS", "NS with No Same-Band Dupes Allowed", "NS-SPRINT-CW", "CW", 2, "Sect", "N/A", "N/A", 2, 2, "3.0")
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

    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
        Return aStr
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function

    Friend Overrides Function Nummults() As Short
        Return 1
    End Function

    ''' <summary>
    ''' Each contact scores exactly one point, so the point total equals the contact count.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        Return 1
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        ' Builds the received exchange from the serial padded to four digits, then name and
        ' section, so NR 7, name JOE, section OH gives "0007 JOE OH".
        RcvdExch = Format$(c.NR, "0000") & " " & c.name & " " & c.Sect
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        ' Mid from position 4 drops the leading three-digit serial of the configured exchange and
        ' keeps its leading space. With the default "001 BOB OH" and SentNR 57, the result is
        ' "0057 BOB OH".
        SentExch = Format$(c.SentNR, "0000") & Mid(api.ContestSentExch, 4)
    End Function

    Friend Overrides Function SectionADIFName() As String
        Return "STATE"
    End Function

    ''' <summary>
    ''' "EXIT" is the value returned when the contact counts for no multiplier, and it stays the
    ''' result unless every check below passes.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        MultSqlString = "EXIT"
        If Len(c.Sect) < 2 Then
            Exit Function
        End If
        ' Which stations count as multipliers depends on the variant: NA plus KH6 for SSB, NA plus
        ' five listed prefixes for the NS variants, and NA only otherwise.
        Select Case True
            Case IsSPRINTSSB()
                If c.Country.Continent <> "NA" AndAlso c.CountryPrefix <> "KH6" Then
                    Exit Function
                End If
            Case IsSprintNsLadd()
                If (c.Country.Continent <> "NA") And (c.CountryPrefix <> "KH6") And (c.CountryPrefix <> "9Y") And (c.CountryPrefix <> "PJ4") And (c.CountryPrefix <> "P4") And (c.CountryPrefix <> "PJ2") Then
                    Exit Function
                End If

            Case Else
                If c.Country.Continent <> "NA" Then
                    Exit Function
                End If
        End Select

        ' Section HI is split by country prefix, so a KH6 station and any other station giving HI
        ' count as separate multipliers.
        If c.Sect = "HI" Then
            If c.Country.CountryPrefix = "KH6" Then
                MultSqlString = "Sect = 'HI' AND CountryPrefix='KH6'"
            Else
                MultSqlString = "Sect = 'HI' AND CountryPrefix='HI'"
            End If
        Else
            ' Single quotes in the section are doubled so the value cannot end the SQL string
            ' literal early.
            MultSqlString = "Sect = '" & CStr(c.Sect).Replace("'", "''") & "'"
        End If
    End Function

    ''' <summary>
    ''' Checks run in a fixed order and the first failure is the message returned; an empty string
    ''' means no error found. Objects that are not of type Contact are never checked.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""

        If TypeName(c) <> "Contact" Then
            Exit Function
        End If

        If c.NR = 0 Then
            QsoErrorString = "Missing/Invalid Serial Number"
            Exit Function
        End If

        If Len(c.Name) = 0 Then
            QsoErrorString = "Missing Name"
            Exit Function
        End If

        Select Case True
            Case IsSPRINTSSB()
                If c.name.ToString.Length = 0 Then
                    QsoErrorString = "Missing/Invalid Name"
                    Exit Function
                End If
                ' US, VE and KL stations, plus KH6 in this variant, must give a section found in
                ' the variant's lookup list. Any other station must send its own country prefix as
                ' its section.
                If c.IsUSVEKL OrElse c.CountryPrefix = "KH6" Then
                    If api.ValidateViaLookup(StateProvinceListName(), c.Sect).Length = 0 Then
                        QsoErrorString = "Missing/Invalid Section"
                        Exit Function
                    End If
                ElseIf c.CountryPrefix <> c.Sect Then
                    QsoErrorString = "Invalid country prefix as section"
                End If
            Case IsSprintNsLadd()
                If c.IsUSVEKL OrElse c.CountryPrefix = "KH6" Then
                    ' The NS variants also accept DX as a section for US, VE, KL and KH6 stations.
                    If Len(api.ValidateViaLookup(StateProvinceListName(), c.Sect)) = 0 And (c.Sect <> "DX") Then
                        QsoErrorString = "Missing/Invalid Section"
                        Exit Function
                    End If
                ElseIf c.CountryPrefix <> c.Sect Then
                    QsoErrorString = "Invalid country prefix as section"
                End If
            Case Else
                If c.IsUSVEKL Then
                    If Len(api.ValidateViaLookup(StateProvinceListName(), c.Sect)) = 0 And (c.Sect <> "DX") Then
                        QsoErrorString = "Missing/Invalid Section"
                        Exit Function
                    End If
                ElseIf c.CountryPrefix <> c.Sect Then
                    QsoErrorString = "Invalid country prefix as section"
                End If
        End Select
    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        CreateKeysSQLString = ""
        If IsRTTY() Then
            ' In RTTY the key HI is left out of the generated key query.
            CreateKeysSQLString = " and key <> 'HI' "
        End If
    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim items = DirectCast(CObj_Renamed, LogItems)

        ' Each column is added with a width, and columns appear in the order they are added.
        items.Add(LogItem.LogItemNameType.Timestamp, 1500)
        items.Add(LogItem.LogItemNameType.CallSign, 1200)
        items.Add(LogItem.LogItemNameType.Frequency, 900)
        items.Add(LogItem.LogItemNameType.SentNR, 400)
        items.Add(LogItem.LogItemNameType.NR, 400)
        items.Add(LogItem.LogItemNameType.opname, 1400)
        items.Add(LogItem.LogItemNameType.Section, 500)
        items.Add(LogItem.LogItemNameType.IsMultiplier1, 500)
        items.Add(LogItem.LogItemNameType.Points, 500)
    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        FrameText = "Snt Rcv    Name                               Sect"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim items = DirectCast(CObj_Renamed, LogItems)

        items.Add(LogItem.LogItemNameType.SntNrText, 900)
        items.Add(LogItem.LogItemNameType.RcvNrText, 900)
        items.Add(LogItem.LogItemNameType.NameText, 1650)
        items.Add(LogItem.LogItemNameType.SectionText, 600)

    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
    End Sub

    ''' <summary>
    ''' Fills the section box only when it is still empty, so a value typed by the operator is never
    ''' overwritten.
    ''' </summary>
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        Dim OldVal As String

        If Len(SectionTextBox.Text) > 0 Then
            Exit Sub
        End If

        If (IsSprintNsLadd() Or IsSPRINTSSB()) And c.CountryPrefix = "KH6" Then
            SectionTextBox.Text = "HI"
            Exit Sub
        End If

        ' For VE stations the WPX prefix is looked up in the section list, and a match becomes the
        ' section. Otherwise the code falls through to the rule below.
        If c.IsVE Then
            OldVal = DBSupport.ValidateInLookup(StateProvinceListName(), c.WPXPrefix, "", False)
            If OldVal.Length > 0 Then
                SectionTextBox.Text = OldVal
                Exit Sub
            End If
        End If
        ' Stations outside the US, VE and KL default to their country prefix, which matches the
        ' section rule in QsoErrorString.
        If Not (c.IsUSVEKL) Then
            SectionTextBox.Text = c.CountryPrefix
        End If

    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)
    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub

    Friend Overrides Function Version() As String
        Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision

    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String

        Return ""

    End Function

    Friend Overrides Function CabrilloFormat() As Short
        Return 3
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        Dim bStr As String
        ' The operator's first name is taken as the first space-separated token of the station
        ' name, in upper case. So a station name "Bob Smith" in state OH gives "001 BOB OH".
        bStr = FirstToken(Station.Name, " ")
        DefaultContestExchange = "001 " & Trim(SharedCode.UCase(bStr)) & " " & api.MyState
    End Function

    ''' <summary>
    ''' Cache for IsWorkable in the NS variants. It holds the last callsign checked and its result,
    ''' and is keyed only on callsign.
    ''' </summary>
    Dim WorkableCallsign As String
    Dim WorkableResult As Boolean
    ''' <summary>
    ''' The SSB and default branches return True only when the operator or the contacted station
    ''' meets the rule. A branch that reaches no Return leaves the function at its Boolean default
    ''' of False.
    ''' </summary>
    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean

        Select Case True
            Case IsSPRINTSSB()
                If api.MyContinent() = "NA" OrElse api.MyCountryPrefix = "KH6" Then
                    Return True
                End If
                If c.IsUSVEKL Then
                    Return True
                End If
            Case IsSprintNsLadd()
                If c.CallSign = WorkableCallsign Then
                    Return WorkableResult
                End If
                ' The result is set to False before the checks, so a call that matches neither
                ' rule is cached as not workable.
                WorkableResult = False
                WorkableCallsign = c.CallSign
                If api.MyContinent() = "NA" Or api.MyCountryPrefix = "KH6" Or api.MyCountryPrefix = "9Y" Or api.MyCountryPrefix = "PJ4" Or api.MyCountryPrefix = "P4" Or api.MyCountryPrefix = "PJ2" Then
                    IsWorkable = True
                    WorkableResult = True
                    Exit Function
                End If

                If c.Country.Continent = "NA" Or
                        c.CountryPrefix = "KH6" Or
                        c.CountryPrefix = "9Y" Or
                        c.CountryPrefix = "PJ4" Or
                        c.CountryPrefix = "P4" Or
                        c.CountryPrefix = "PJ2" Then
                    IsWorkable = True
                    WorkableResult = True
                    Exit Function
                End If
            Case Else
                If api.MyContinent() = "NA" Then
                    Return True
                End If
                If c.IsUSVEKL Then
                    Return True
                End If
        End Select
    End Function

    Friend Overrides Function SpecialInstructions() As String
        Return ""
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        DupeSqlString = ""
        ' Only SPRINTLADD and NSRTTYDUPE allow same-band dupes, so only these two change the dupe
        ' query.
        If IsSPRINTLADD() Then
            If TypeName(c) <> "Contact" Then
                Exit Function
            End If
            Dim r = DBSupport.PriorContact(c.Timestamp)
            ' If the contact just before this timestamp is not the same call on the same band, the
            ' host's dupe query gets a condition no row can satisfy, so nothing is flagged as a
            ' dupe. Only an immediate repeat on the same band still counts as a dupe.
            If Not ((r.CallSign = c.CallSign) And (r.Band = c.Band)) Then
                DupeSqlString = " and 1 <> 1"
            End If
        End If
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' Removes the time of day by formatting to a date only, then moves back to the most recent
        ' Saturday. Weekday with Saturday as the first day gives 1 for Saturday and 3 for Monday,
        ' so a Monday steps back 2 days; a Saturday stays the same day.
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' One sixth of a day is four hours, so the contest window ends four hours after the start.
        Return StartOfContest(dte).AddDays(1 / 6)
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        ' NS multipliers count once per band, while SSB and any other name count once per contest.
        If IsSprintNsLadd() Then
            Return MultPer.Onceperband
        Else
            Return MultPer.OncePerContest
        End If

    End Function

    Friend Overrides Function MinimumOffTime() As Short
        Return 15
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Return False
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        MultSqlString2 = "EXIT"
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        MultSqlString3 = "EXIT"
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        SetSentTimeForContact = ""
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' The score is the point total times the sum of all three multiplier counts. With 300
        ' points and 45 section multipliers it is 13500; the second and third counts add to the
        ' multiplier sum as well.
        Return PointTotal * (Mult1Count + mult2Count + Mult3Count)
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Return "Sec"
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        CabrilloString = ""
    End Function

    ''' <summary>
    ''' The multiplier window uses the same section list that validation and the space-bar fill use.
    ''' </summary>
    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return StateProvinceListName()
        End Get
    End Property

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        GenericPrintString = ""
    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        Return False
    End Function

    Friend Overrides Function GenericPrintStringHeader() As String
        GenericPrintStringHeader = ""
    End Function

    Friend Overrides Function MultiplierBands() As Short
        Return kAllHFContestBands
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)
    End Sub

    Friend Function IsSPRINTLADD() As Boolean
        ' SPRINTLADD and NSRTTYDUPE form the subset where same-band dupes are allowed;
        ' IsSprintNsLadd adds SPRINTNS to this set.
        Return api.ContestName() = "NSRTTYDUPE" OrElse api.ContestName = "SPRINTLADD"
    End Function

    Friend Function IsSPRINTNS() As Boolean
        Return api.ContestName() = "SPRINTNS"
    End Function

    Friend Function IsSprintNsLadd() As Boolean
        Return api.ContestName() = "SPRINTNS" OrElse api.ContestName = "SPRINTLADD" OrElse api.ContestName = "NSRTTYDUPE"
    End Function

    Friend Function IsSPRINTSSB() As Boolean
        Return api.ContestName() = "SPRINTSSB"
    End Function

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
    End Sub

    ''' <summary>
    ''' Chooses the section lookup list for the active variant: one for SSB, one for the three NS
    ''' ids, and a third for any other contest name.
    ''' </summary>
    Private Function StateProvinceListName() As String
        Select Case True
            Case IsSPRINTSSB()
                Return "50S14PNT"
            Case IsSprintNsLadd()
                Return "50SDC8P"
            Case Else
                Return "49S8P"
        End Select
    End Function

End Class
End Namespace
