' Handles the rules for zone-and-country contests for the logging host by overriding IContest:
' four contests are registered, and the logic covers exchange text, validation, multiplier SQL,
' points, score and printout. Initialize must run before anything else, because it stores the
' plug-in API that nearly every member later reads for the operator's continent, zone, country,
' state and contest name. Most members branch on IsRTTY. In RTTY a third multiplier is added, held
' in Sect for US and VE stations, and it shows up in the entry window, log columns, score SQL and
' printout. A received contact passes from SpacePressed, which fills zone and section, through
' QsoErrorString or CheckForIsFilled validation to ComputePoints and the multiplier SQL strings,
' and ComputeScore multiplies the point total by the multiplier total.
#Region "Imports"

Imports AlleRel.Net

#End Region

Namespace AlleRel.Net

    Friend Class CCqWw : Inherits IContest

        Public Sub New()
        End Sub

        Friend Overrides ReadOnly Property MultWindowType As String
            Get
                ' RTTY multiplier windows use the same "48SDC14P" lookup that QsoErrorString and
                ' CheckForIsFilled use to check sections.
                If IsRTTY() Then
                    Return "48SDC14P"
                Else
                    Return "Section"
                End If
            End Get
        End Property
        Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
            ' api is kept for every later call, so it must be set before any other override runs.
            api = interface_Renamed
            ' Each call registers one contest key. IsGACW compares api.ContestName with the "GACW"
            ' key registered here.
            api.AddChgContest("CQWWCW", "CQ WorldWide CW", "CQ-WW-CW", "CW", 2, "ZN", "CountryPrefix", "N/A", 2, 3, "3.0")
            api.AddChgContest("CQWWSSB", "CQ WorldWide SSB", "CQ-WW-SSB", "SSB", 2, "ZN", "CountryPrefix", "N/A", 2, 3, "3.0")
            ' Only the RTTY entry passes "Sect" where the others pass "N/A", which lines up with
            ' Nummults returning 3 multipliers only for RTTY.
            api.AddChgContest("CQWWRTTY", "CQ WorldWide RTTY", "CQ-WW-RTTY", "RTTY", 2, "ZN", "CountryPrefix", "Sect", 2, 3, "3.0")
            api.AddChgContest("GACW", "WorldWide South America DX contest - CW", "GACW", "CW", 2, "ZN", "CountryPrefix", "N/A", 2, 3, "3.0")
            UsesDigitalTimeRoutine = False
        End Sub

        Friend Overrides ReadOnly Property CabrilloSubmissionEmailAddress As String
            Get
                ' Only a ModeCategory of exactly "CW" gets the first address, so RTTY and SSB
                ' contests both get the second.
                If Station.CurrentContestInstance.ModeCategory = "CW" Then
                    Return "Contest Sponsor <cw@cqww.com>"
                Else
                    Return "Contest sponsor <ssb@cqww.com>"
                End If
            End Get
        End Property

        Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
            ' The sent exchange is stored as given, with no padding or parsing.
            Return CStr(aStr)
        End Function

        Friend Overrides Function IsCQZoneMultContest() As Boolean
            Return True
        End Function

        Friend Overrides Function Nummults() As Short
            If IsRTTY() Then
                ' The RTTY count of 3 covers zone, country and section, matching ScoreSqlString
                ' and ScoreSummaryMultNames.
                Nummults = 3
            Else
                Nummults = 2
            End If
        End Function

        Friend Overrides Function ComputePoints(ByRef c As Object) As Integer

            ' Calls ending in "/MM" are scored from the received zone, with each zone range mapped
            ' to a continent, rather than from IsSameCountry or IsSameContinent.
            If Right(c.CallSign, 3) = "/MM" Then
                ' Val reads the leading number of the sent exchange, so a sent "05 MA" gives 5,
                ' and a /MM contact in zone 5 then scores 1 in RTTY.
                If IsRTTY() And c.ZN = Val(Station.CurrentContestInstance.SentExchange) Then
                    Return 1
                Else
                    Select Case c.ZN
                        ' Zones 1 to 8 count as NA. An NA operator gets 2 in every mode, and
                        ' anyone else gets 3.
                        Case 1 To 8
                            If api.MyContinent = "NA" Then
                                Return 2
                            Else
                                Return 3
                            End If
                        ' For zones 9 to 13 an SA operator gets 2 in RTTY or 1 otherwise. A GACW
                        ' operator elsewhere gets 5 instead of 3.
                        Case 9 To 13
                            If api.MyContinent = "SA" Then
                                If IsRTTY() Then
                                    Return 2
                                Else
                                    Return 1
                                End If
                            ElseIf IsGACW() Then
                                Return 5
                            Else
                                Return 3
                            End If
                        Case 14 To 16
                            If api.MyContinent = "EU" Then
                                If IsRTTY() Then
                                    Return 2
                                Else
                                    Return 1
                                End If
                            Else
                                Return 3
                            End If
                        ' Zones 17 to 19 and 21 to 26 count as AS. Zone 20 is handled separately
                        ' below because it is shared with EU.
                        Case 17 To 19, 21 To 26
                            If api.MyContinent = "AS" Then
                                If IsRTTY() Then
                                    Return 2
                                Else
                                    Return 1
                                End If
                            Else
                                Return 3
                            End If
                        Case 29 To 32
                            If api.MyContinent = "OC" Then
                                If IsRTTY() Then
                                    Return 2
                                Else
                                    Return 1
                                End If
                            Else
                                Return 3
                            End If
                        Case 33 To 39
                            If api.MyContinent = "AF" Then
                                If IsRTTY() Then
                                    Return 2
                                Else
                                    Return 1
                                End If
                            Else
                                Return 3
                            End If
                        Case 20
                            If api.MyContinent = "EU" Or api.MyContinent = "AS" Then
                                If IsRTTY() Then
                                    Return 2
                                Else
                                    Return 1
                                End If
                            Else
                                Return 3
                            End If
                        Case 27, 28
                            If api.MyContinent = "OC" Or api.MyContinent = "AS" Then
                                If IsRTTY() Then
                                    Return 2
                                Else
                                    Return 1
                                End If
                            Else
                                Return 3
                            End If
                        ' Zone 40 splits by operator: 2 for NA, 2 or 1 for EU depending on RTTY,
                        ' and 3 for the rest.
                        Case 40
                            If api.MyContinent = "NA" Then
                                Return 2
                            ElseIf api.MyContinent = "EU" Then
                                If IsRTTY() Then
                                    Return 2
                                Else
                                    Return 1
                                End If
                            Else
                                Return 3
                            End If
                        Case Else
                            ' Any zone outside 1 to 40, including an unset zone 0, scores 0
                            ' points.
                            Return 0
                    End Select
                End If
            Else
                ' RTTY scores 1 for own country, 2 for own continent and 3 otherwise. Other modes
                ' score 0 for own country and 1 for own continent (2 when the operator is in NA).
                ' Other continents score 3, or 5 in GACW for zones 9 to 13.
                If IsRTTY() Then
                    ' In RTTY a contact in the operator's own country still scores 1, unlike other
                    ' modes, which score 0.
                    If api.IsSameCountry(c) Then
                        Return 1
                    ElseIf api.IsSameContinent(c) Then
                        Return 2
                    Else
                        Return 3
                    End If
                Else
                    If api.IsSameCountry(c) Then
                        Return 0
                    ElseIf api.IsSameContinent(c) Then
                        ' For example, an NA operator working a CW contact on the same continent
                        ' but in another country scores 2, and an EU operator scores 1.
                        If api.MyContinent = "NA" Then
                            Return 2
                        Else
                            Return 1
                        End If
                    Else
                        If IsGACW() Then
                            ' Only zones 10, 11 and 12 pass both tests here. Zones 9 and 13 get 3
                            ' even in GACW, unlike the /MM branch, which gives 5 for 9 to 13.
                            If c.ZN > 8 And c.ZN < 14 Then
                                Return 5
                            Else
                                Return 3
                            End If
                        Else
                            Return 3
                        End If
                    End If
                End If
            End If
        End Function

        Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
            ' Received exchange text goes into Sect trimmed, and QsoErrorString and
            ' CheckForIsFilled later check it.
            c.Sect = Trim(aStr)
        End Sub

        Friend Overrides Function RcvdExch(ByRef c As Object) As String
            If IsRTTY() Then
                If c.IsUSVE Then
                    ' Format pads the zone to two digits, so zone 7 from a US or VE station reads
                    ' "07 TX" and from anywhere else "07 DX".
                    Return Format(c.ZN, "00") & " " & c.Sect
                Else
                    Return Format(c.ZN, "00") & " DX"
                End If
            Else
                ' Outside RTTY, "00" & ZN is cut to its last two characters: zone 7 gives "07" and
                ' zone 14 gives "14".
                Return Right("00" & c.ZN, 2)
            End If
        End Function

        Friend Overrides Function SentExch(ByRef c As Object) As String
            Dim s As String

            s = api.ContestSentExch
            If IsRTTY() Then
                If api.IsUSVE Then
                    s = api.ContestSentExch
                Else
                    ' Outside US and VE, only the leading token of the stored sent exchange is
                    ' kept, with "DX" appended in place of a state.
                    s = FirstToken(api.ContestSentExch, " ") & " DX"
                End If
            End If
            Return s
        End Function

        Friend Overrides Function SectionADIFName() As String
            If IsRTTY() Then
                ' In RTTY the section is exported under the ADIF STATE field, and other modes
                ' export no section field.
                Return "STATE"
            Else
                Return ""
            End If
        End Function

        Friend Overrides Function MultSqlString(ByRef c As Object) As String
            Dim s As String

            ' A zero zone yields the literal "EXIT" instead of a clause. Zone 14 yields "ZN = 14".
            s = "EXIT"
            If c.ZN <> 0 Then
                s = "ZN = " & c.ZN
            End If
            Return s
        End Function

        Friend Overrides Function MultSqlString2(ByRef c As Object) As String
            Dim s As String

            If IsRTTY() Then
                If TypeName(c) = "PacketSpot" Then
                    ' Single quotes are doubled before the prefix is placed in the SQL literal, so
                    ' a quote in the prefix cannot end the string early.
                    s = "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
                Else
                    s = "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
                End If
            Else
                s = "EXIT"
                ' Outside RTTY, /MM calls get "EXIT" instead of a country clause, so they never
                ' produce a country condition.
                If Right(c.CallSign, 3) <> "/MM" Then
                    s = "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
                End If
            End If
            Return s
        End Function

        Friend Overrides Function QsoErrorString(ByRef c As Object) As String
            Dim sect As String

            QsoErrorString = ""
            sect = ""
            ' Zone 0 fails this range check.
            If c.ZN < 1 Or c.ZN > 40 Then
                QsoErrorString = "Missing/Invalid Zone"
            ElseIf IsRTTY() Then
                ' For stations that are not US or VE, any section text at all is reported as
                ' invalid.
                If Not c.IsUSVE Then
                    If Len(c.Sect) <> 0 Then
                        QsoErrorString = "Missing/Invalid Section"
                    End If
                Else
                    If Len(sect) = 0 Then
                        ' The section is checked through the "48SDC14P" lookup. An empty result is
                        ' an error, and any other result is written back into Sect.
                        sect = api.ValidateViaLookup("48SDC14P", c.Sect)
                    End If
                    If Len(sect) = 0 Then
                        QsoErrorString = "Missing/Invalid Section"
                    Else
                        c.Sect = sect
                    End If
                End If
            End If
        End Function

        Friend Overrides Function CheckForIsFilled(ByRef c As Object, Optional ByRef f As Object = Nothing) As String
            Dim sect As String

            CheckForIsFilled = ""
            sect = ""
            ' The zone is checked only when a form is passed, and then only for an empty
            ' CQZoneText box, not for its range.
            If f IsNot Nothing Then
                If Len(f.CQZoneText.Text) = 0 Then
                    CheckForIsFilled = "Missing/Invalid Zone"
                End If
            End If
            ' The section check runs after the zone check and assigns the same return value, so a
            ' section error replaces a zone error.
            If IsRTTY() Then
                If Not c.IsUSVE Then
                    If Len(c.Sect) <> 0 Then
                        CheckForIsFilled = "Missing/Invalid Section"
                    End If
                Else
                    If Len(sect) = 0 Then
                        sect = api.ValidateViaLookup("48SDC14P", c.Sect)
                    End If
                    If Len(sect) = 0 Then
                        CheckForIsFilled = "Missing/Invalid Section"
                    Else
                        c.Sect = sect
                    End If
                End If
            End If
        End Function

        Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
            If IsRTTY() Then
                ' In RTTY, keys HI and AK are excluded, the same two states DefaultContestExchange
                ' leaves without a state exchange.
                Return " and key <> 'HI' and key <> 'AK' "
            Else
                Return ""
            End If
        End Function

        Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
            Dim c As LogItems

            c = CObj_Renamed
            ' Every contest gets timestamp, call, frequency and both reports first and points
            ' last. Only the multiplier columns in between depend on the mode.
            c.Add(LogItem.LogItemNameType.Timestamp, 1500)
            c.Add(LogItem.LogItemNameType.CallSign, 1200)
            c.Add(LogItem.LogItemNameType.Frequency, 900)
            c.Add(LogItem.LogItemNameType.SentReport, 500)
            c.Add(LogItem.LogItemNameType.ReceiveReport, 500)
            If IsRTTY() Then
                ' In RTTY each value column is followed by its multiplier flag: zone, country,
                ' then section. Other modes put the two flags before their values.
                c.Add(LogItem.LogItemNameType.Zone, 500)
                c.Add(LogItem.LogItemNameType.IsMultiplier1, 350)
                c.Add(LogItem.LogItemNameType.CountryPrefix, 500)
                c.Add(LogItem.LogItemNameType.IsMultiplier2, 350)
                c.Add(LogItem.LogItemNameType.Section, 600)
                c.Add(LogItem.LogItemNameType.IsMultiplier3, 350)
            Else
                c.Add(LogItem.LogItemNameType.IsMultiplier1, 350)
                c.Add(LogItem.LogItemNameType.Zone, 500)
                c.Add(LogItem.LogItemNameType.IsMultiplier2, 350)
                c.Add(LogItem.LogItemNameType.CountryPrefix, 500)
            End If
            c.Add(LogItem.LogItemNameType.Points, 500)
        End Sub

        Friend Overrides Function FrameText(ByRef c As Object) As String
            If IsRTTY() Then
                ' The RTTY label line adds a State/RAC caption for the extra SectionText field
                ' that EntryWindowInfo adds only in RTTY.
                Return "Snt        Rcv       CQ-Zone        State/RAC"
            Else
                Return "Snt        Rcv       CQ-Zone"
            End If
        End Function
        Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
            Dim c As LogItems

            c = CObj_Renamed
            c.Add(LogItem.LogItemNameType.SNTText, 600)
            c.Add(LogItem.LogItemNameType.RCVText, 600)
            c.Add(LogItem.LogItemNameType.CQZoneText, 600)
            If IsRTTY() Then
                ' The section entry box exists only in RTTY, which SpacePressed relies on when it
                ' reads SectionTextBox.
                c.Add(LogItem.LogItemNameType.SectionText, 600)
            End If
        End Sub

        Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
        End Sub

        Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
            Dim zn As Short
            Dim s As String

            If IsRTTY() Then
                If Len(SectionTextBox.Text) = 0 AndAlso c.IsVE Then
                    ' An empty section for a VE call is filled from the "48S14P" lookup, keyed by
                    ' VEBasePrefixPrim of the call's WPX prefix.
                    SectionTextBox.Text = ValidateInLookup("48S14P", VEBasePrefixPrim(c.WPXPrefix), "", False)
                End If
                ' For US calls with at least two characters of section, the section is normalised
                ' through the lookup. The zone box is then overwritten with GetZoneFromState's
                ' result, even if it already held a value.
                If c.IsUS AndAlso Len(SectionTextBox.Text) > 1 Then
                    s = ValidateInLookup("48SDC14P", SectionTextBox.Text, "", False)
                    If s <> SectionTextBox.Text Then
                        SectionTextBox.Text = s
                    End If
                    s = GetZoneFromState(SectionTextBox.Text)
                    If s <> CQZoneTextBox.text Then
                        CQZoneTextBox.text = s
                    End If
                End If
            End If

            ' In any mode, an empty zone box is filled from the country's CQ zone once a call is
            ' entered. Zone 0 leaves it blank, so QsoErrorString will still flag it.
            If Len(CQZoneTextBox.Text) = 0 AndAlso Len(c.CallSign) <> 0 Then
                zn = c.Country.CQZone
                If zn <> 0 Then
                    CQZoneTextBox.Text = zn
                    ' Pass an empty string to SetForOverwrite whenever a zone is filled in.
                    Station.FocusWindow.SetForOverwrite(CQZoneTextBox, "")
                End If
            End If
            Return
        End Sub
        Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
            Dim s As String
            DefaultContestExchange = ""

            s = ""
            ' The mode is taken from ci.ContestName here rather than IsRTTY, so the default
            ' follows the contest instance passed in.
            If InStr(ci.ContestName, "RTTY") > 0 Then
                s = api.MyState
                If s <> "HI" AndAlso s <> "AK" AndAlso s <> "" Then
                    ' The zone is padded to two digits: zone 5 in state MA gives "05 MA". An empty
                    ' state, HI or AK leaves the default empty.
                    DefaultContestExchange = Right("0" & api.MyZone, 2) & " " & api.MyState
                End If
            Else
                ' Non-RTTY defaults are the operator's zone alone, unpadded.
                DefaultContestExchange = api.MyZone
            End If
        End Function

        Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean

            If IsRTTY() Then
                IsWorkable = True
            Else
                ' Outside RTTY the operator's own country is unworkable, matching the 0 points
                ' ComputePoints gives it, unless the checks below find it is a multiplier.
                IsWorkable = Not (api.MyCountryPrefix = c.CountryPrefix)
            End If

            ' Contact objects carry separate multiplier flags, and other objects are read through
            ' IsMult, so either kind can make a station workable.
            If TypeName(c) = "Contact" Then
                If c.IsMultiplier1 OrElse c.IsMultiplier2 Then
                    IsWorkable = True
                End If
            Else
                If c.IsMult Then
                    IsWorkable = True
                End If
            End If
        End Function

        Friend Overrides Function UsesWAECountries() As Boolean
            Return True
        End Function

        Friend Overrides Function MultSqlString3(ByRef c As Object) As String
            Dim s As String

            s = "EXIT"
            If IsRTTY() Then
                ' A section clause is built only in RTTY, for K or VE prefixes with a non-empty
                ' Sect. Every other case returns "EXIT".
                Select Case c.CountryPrefix
                    Case "K", "VE"
                        If c.Sect <> "" Then
                            Select Case c.CountryPrefix
                                Case "K", "VE"
                                    ' Single quotes in Sect are doubled so the value stays one SQL
                                    ' string literal.
                                    s = "sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
                            End Select
                        End If
                End Select
            End If
            Return s
        End Function

        Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
            Return ""
        End Function

        Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
            ' Points are multiplied by the sum of all multipliers, for example 1000 × (30 + 100 +
            ' 0) = 130000. Outside RTTY the third count should be zero to match ScoreSqlString.
            Return PointTotal * (Mult1Count + mult2Count + Mult3Count)
        End Function

        Friend Overrides Function ScoreSqlString() As String
            Dim s As String

            s = ""
            If IsRTTY() Then
                ' This is the SQL form of ComputeScore. Only RTTY adds the IsMultiplier3 sum.
                s = "(sum(IsMultiplier1) + sum(IsMultiplier2) + sum(IsMultiplier3))  * sum(points) as TotalScore"
            Else
                s = "(sum(IsMultiplier1) + sum(IsMultiplier2))  * sum(points) as TotalScore"
            End If
            Return s
        End Function

        Friend Overrides Function ScoreSummaryMultNames() As String
            If IsRTTY() Then
                ' The names follow multiplier order 1 to 3: zone, country, section.
                Return "ZN,Cty,SP"
            Else
                Return "ZN,Cty"
            End If
        End Function

        Friend Overrides Function CabrilloString(ByRef c As Object) As String
            Return ""
        End Function


        Friend Overrides Function GenericPrintString(ByRef c As Object) As String
            Dim s As String

            s = ""
            ' Only RTTY has a printed log line, and other modes get an empty string, as in
            ' GenericPrintStringHeader.
            If Not IsRTTY() Then
                Return ""
            Else
                s = ""
                'Date Time    Freq Mode
                s = s & Format(c.Timestamp, "yyyyMMdd")
                s = s & " " & Format(c.Timestamp, "HHmm")
                'MyCall
                s = s & Space(12 - Len(Format(c.Freq, "0.00"))) & Format(c.Freq, "0.00")
                s = s & Space(5 - Len(c.Mode)) & c.Mode
                s = s & " " & Station.MyCall & Space(12 - Len(Station.MyCall))
                'Rst Nr
                s = s & Space(5 - Len(Left(c.SNT, 3))) & Left(c.SNT, 3)
                ' Serial numbers below 1000 get a space and three digits, so 7 prints " 007" and
                ' 1234 prints "1234", both 4 characters.
                If c.SentNR < 1000 Then
                    s = s & " " & Format(c.SentNR, "000")
                Else
                    s = s & Format(c.SentNR, "0000")
                End If
                'Zn 
                s = s & Space(3 - Len(api.MyZone)) & api.MyZone
                'Call RST Zone
                s = s & "  " & c.CallSign & Space(15 - Len(c.CallSign))
                s = s & Space(5 - Len(Left(c.RCV, 3))) & Left(c.RCV, 3)
                'Zone
                s = s & " " & c.ZN & Space(7 - Len(Left(c.ZN.ToString, 6)))
                'M1 M2 M3 Pts
                If c.IsMultiplier1 Then
                    ' Each multiplier column holds its value only when that flag is set, and
                    ' blanks of the same width otherwise, so later columns stay aligned.
                    s = s & Space(3 - Len(c.ZN.ToString)) & c.ZN
                Else
                    s = s & Space(3)
                End If
                If c.IsMultiplier2 Then
                    s = s & Space(5 - Len(c.CountryPrefix)) & c.CountryPrefix
                Else
                    s = s & Space(5)
                End If
                If c.IsMultiplier3 Then
                    s = s & Space(3 - Len(c.Sect)) & c.Sect
                Else
                    s = s & Space(3)
                End If
                s = s & Space(4 - Len(CStr(c.Points))) & c.Points
                ' A contact with 0 points is marked DUPE, although ComputePoints also returns 0
                ' for own-country and out-of-range contacts outside RTTY.
                If c.Points = 0 Then s = s & " DUPE"
                ' R Station Name / Run2Stop1
                Select Case True
                    ' Multi-multi logs print the computer name, and multi-one or multi-two logs
                    ' print Run1Run2 minus 1. These match the ComputerName and R header columns.
                    Case api.IsMultiMulti
                        s = s & " " & c.NetBiosName
                    Case api.IsMultiOneOrTwo
                        s = s & " " & c.Run1Run2 - 1
                    Case Else
                        'nothing to add
                End Select
                s = s & " " & Trim(c.Comment)
                Return s
            End If
        End Function

        Friend Overrides Function GenericPrintStringHeader() As String
            If Not IsRTTY() Then
                Return ""
            Else
                If api.IsMultiMulti Then
                    ' The header's column captions follow the field order and widths built in
                    ' GenericPrintString. Only the last station column changes with the
                    ' multi-operator type.
                    Return "Date     Time    Freq     Mode MyCall        Rst  Nr Zn  Call             RST Zn      M1   M2 M3 Pts ComputerName Comment"
                Else
                    Return "Date     Time    Freq     Mode MyCall        Rst  Nr Zn  Call             RST Zn      M1   M2 M3 Pts R Comment"
                End If
            End If
        End Function
        Friend Function IsGACW() As Boolean
            ' GACW is recognised only by the exact contest key registered in Initialize.
            ' ComputePoints uses it to award 5 points.
            Return api.ContestName = "GACW"
        End Function

        Friend Overrides Function MinimumOffTime() As Short
            Return 60
        End Function

    End Class
End Namespace
