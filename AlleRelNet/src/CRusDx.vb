' Applies the scoring, exchange and logging rules for a family of Russian contests, each selected
' by the key that Initialize registers and later compared against api.ContestName: Russian DX and
' its RTTY and PSK keys, Kulikovo Polye (KPC) and the RUS WW MM, DIGI and PSK keys. Initialize
' must run first, because almost every member reads the contest name, the operator's call and the
' country data through the stored api. Most decisions hinge on two tests. IsMeRus asks whether the
' operator counts as Russian, and IsRus asks the same of the worked station. From those, the code
' chooses between an oblast exchange and a serial-number exchange, the point values and whether an
' oblast multiplier applies. The oblast is taken from the typed exchange, from the Exchange1
' column already stored for the call, or from OblastFor's guess from the callsign.
Option Explicit On

Imports NorveNix
Namespace AlleRel.Net

Friend Class CRusDx
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            ' The same "OBLAST" name is returned by SectionADIFName and is the lookup type that
            ' OblastFor and ExchLookupQuery query.
            Return "OBLAST"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)

        ' The api is kept in the inherited field, and every other member reads contest and station
        ' data through it.
        api = interface_Renamed

        ' The first argument of each call is the key that later comparisons test, such as "KPC" or
        ' "RUS-WW-MM".
        api.AddChgContest("RUSSIANDX", "Russian DX", "RDXC", "Both", 3, "CountryPrefix", "Sect", "N/A", 1, 1, "3.0")
        api.AddChgContest("RUSDXRTTY", "Russian DX RTTY", "RADIO-WW-RTTY", "RTTY", 2, "CountryPrefix", "Sect", "N/A", 1, 1, "3.0")
        api.AddChgContest("RUSDXPSK", "Russian DX PSK", "RUS-DX-PSK", "RTTY", 3, "CountryPrefix", "Sect", "N/A", 1, 1, "3.0")
        api.AddChgContest("KPC", "KULIKOVO POLYE", "KPC", "CW", 2, "Sect", "N/A", "N/A", 1, 1, "3.0")
        api.AddChgContest("RUS-WW-MM", "RUS WW MM", "RUS-WW-MM", "BOTH", 3, "CountryPrefix", "Sect", "N/A", 1, 1, "3.0")
        api.AddChgContest("RUS-WW-DIG", "RUS WW DIGI", "RUS-WW-DIGI", "RTTY", 3, "CountryPrefix", "Sect", "N/A", 1, 1, "3.0")
        api.AddChgContest("RUS-WW-PSK", "Russian WW PSK", "RUS-WW-PSK", "RTTY", 3, "CountryPrefix", "Sect", "N/A", 1, 1, "3.0")


        UsesDigitalTimeRoutine = False

    End Sub

    Friend Overrides Function SelfSpotAllowed() As Boolean

        Return True

    End Function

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

        ' The sent exchange sits in a fixed-column record: 6 characters starting at column 49.
        Return Mid(CStr(aStr), 49, 6)

    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

        ' In the same fixed-column record, the callsign is 13 characters from column 56 and the
        ' exchange is 6 characters from column 74. Trim strips the padding.
        c.Callsign = Trim(Mid(aStr, 56, 13))

        ' The branch depends on the operator, not on the contact. A Russian operator's records
        ' keep the exchange as an oblast, while other operators' records turn it into a number
        ' with Val, which yields 0 for text.
        If IsMeRus() Then
            c.Exchange1 = Trim(Mid(aStr, 74, 6))
            c.Sect = c.Exchange1
        ElseIf IsThisRTTY() Then
            c.Exchange1 = Trim(Mid(aStr, 74, 6))
            c.ZN = Val(c.Exchange1)
        Else
            c.Exchange1 = Trim(Mid(aStr, 74, 6))
            c.NR = Val(c.Exchange1)
        End If

    End Sub

    Friend Overrides Function IsCQZoneMultContest() As Boolean

        Return False

    End Function

    Friend Overrides Function Nummults() As Short

        Return 2

    End Function
    Friend Overrides Function SentExch(ByRef c As Object) As String

        If IsMeRus() Then
            ' A Russian operator sends the configured exchange, an oblast. Others send the serial
            ' number padded to four digits, so 7 becomes "0007".
            Return api.ContestSentExch()
        ElseIf IsThisRTTY() Then
            Return api.ContestSentExch()
        Else
            Return Format(c.SentNR, "0000")
        End If

    End Function

    Friend Overrides Function RcvdExch(ByRef c As Object) As String

        ' A Russian contact shows its oblast. Any other contact shows its serial number in four
        ' digits, so NR 12 becomes "0012".
        If IsRus(c) Then
            Return CStr(c.Sect)
        ElseIf IsThisRTTY() Then
            Return CStr(c.ZN)
        Else
            Return Format(c.NR, "0000")
        End If

    End Function

    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer

        Dim NumPts As Integer = 0

        ' Contests whose name contains "PSK", plus RUS-WW-MM and RUS-WW-DIG, use a flat table:
        ' same country 1, same continent 3, otherwise 5. Select Case True takes the first true
        ' case, so a same-country contact never reaches the continent test.
        If IsPSK() Or IsRUSWWMM() Then
            Select Case True
                Case api.IsSameCountry(c) = True
                    NumPts = 1
                Case api.IsSameContinent(c) = True
                    NumPts = 3
                Case Else
                    NumPts = 5
            End Select

            Select Case c.Band
                ' On 1.8, 3.5 and 7 MHz the points are doubled. For example, a DX contact on 7 MHz
                ' scores 5 × 2 = 10.
                Case 1.8F, 3.5, 7
                    NumPts *= 2
            End Select
            Return NumPts
        End If

        Select Case True
            Case api.ContestName = "RUSSIANDX", api.ContestName = "RUSDXRTTY"

                ' Maritime mobile stations score 5 for any operator, and this check comes before
                ' all the location tests.
                If Right(c.Callsign, 3) = "/MM" Then
                    NumPts = 5
                    Return NumPts
                End If

                If IsMeRus() Then

                    ' In VB, And binds tighter than Or, so this reads "same country prefix, or
                    ' (Russian contact and same continent)". For example, two UA stations score 2
                    ' here.
                    If (c.Country.CountryPrefix = api.MyCountryPrefix()) Or IsRus(c) And c.Country.Continent = api.MyContinent() Then
                        Return 2
                    End If

                    ' A D0 or D1 contact worked by a European Russian operator also scores 2, even
                    ' when the continent comparison above fails.
                    If (IsRus(c) And (api.MyContinent() = "EU" And (Left(c.Callsign, 2) = "D0" Or Left(c.Callsign, 2) = "D1"))) Then
                        Return 2
                    End If

                    ' All remaining contacts of a Russian operator score 3 on the same continent
                    ' and 5 otherwise.
                    Select Case c.Country.Continent = api.MyContinent()
                        Case True
                            Return 3
                        Case False
                            Return 5
                    End Select
                End If

                ' For a non-Russian operator, any Russian contact scores 10, own country 2, same
                ' continent 3, elsewhere 5. For example, a DL operator scores 10 for a UA contact,
                ' 2 for another DL, 3 for F and 5 for W.
                If IsRus(c) Then
                    Return 10
                End If

                If c.Country.CountryPrefix = api.MyCountryPrefix() Then
                    Return 2
                End If

                Select Case c.Country.Continent = api.MyContinent()
                    Case True
                        Return 3
                    Case False
                        Return 5
                End Select

            ' KPC scoring, in order: a "KP" exchange scores 30. Contacts whose guessed oblast is
            ' in the IsHOFRL list, or LY stations, score 3. A Russian operator then scores 1 for a
            ' Russian contact on the same continent and 2 for any other contact. A non-Russian
            ' operator scores 2 for Russian contacts and 1 for the rest.
            Case api.ContestName = "KPC"
                'KP ON/DX

                If c.Exchange1 = "KP" Then
                    Return 30
                End If

                If IsHOFRL(c) Or c.Country.CountryPrefix = "LY" Then

                    Return 3
                End If

                If IsMeRus() Then
                    If IsRus(c) Then
                        If c.Country.Continent = api.MyContinent() Then
                            Return 1
                        Else
                            Return 2
                        End If
                    Else

                        Return 2
                    End If
                Else
                    If IsRus(c) Then
                        Return 2
                    End If

                    Return 1
                End If

        End Select

        ' A contest name that matches no case falls through here with 0 points.
        Return NumPts

    End Function


    Friend Overrides Function SectionADIFName() As String

        Return "OBLAST"

    End Function

    ''' <summary>
    ''' Builds the SQL filter for the country multiplier. "EXIT" means this contact gives no country
    ''' multiplier.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String

        If Right(c.Callsign, 3) = "/MM" Then Return "EXIT"
        ' KPC never counts a country multiplier. ComputeScore and ScoreSummaryMultNames treat KPC
        ' the same way.
        If api.ContestName = "KPC" Then Return "EXIT" 'No mult for KPC

        Dim temp As String = "EXIT"

        ' The UR calls with I, G, Q or M as the fourth character, and D0/D1 calls, fall into empty
        ' cases and keep "EXIT". These are the patterns that IsRus counts as Russian, so such
        ' stations count only through the oblast multiplier.
        Select Case True
            Case c.Country.CountryPrefix = "UR" And Mid(c.Callsign, 4, 1) = "I"
            Case c.Country.CountryPrefix = "UR" And Mid(c.Callsign, 4, 1) = "G"
            Case c.Country.CountryPrefix = "UR" And Mid(c.Callsign, 4, 1) = "Q"
            Case c.Country.CountryPrefix = "UR" And Mid(c.Callsign, 4, 1) = "M"
            Case Left(c.Callsign, 2) = "D0" Or Left(c.Callsign, 2) = "D1"
            Case Else
                ' Single quotes are doubled so that the prefix stays one SQL string literal.
                temp = "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"

        End Select

        Return temp

    End Function

    ''' <summary>
    ''' Builds the oblast multiplier filter, and only for Russian contacts. As a side effect it
    ''' fills c.Sect first. A two-letter, non-numeric exchange on a Contact object is used as is.
    ''' Otherwise, when c.Sect is still empty and suffix(c.Callsign) is non-empty, the code uses the
    ''' call's stored Exchange1 and then falls back to the OblastFor guess.
    ''' </summary>
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String

        If Right(c.Callsign, 3) = "/MM" Then Return "EXIT"

        Dim temp As String = "EXIT"

        If IsRus(c) Then
            If TypeName(c) = "Contact" And Len(c.Exchange1) = 2 And Not IsNumeric(c.Exchange1) Then c.Sect = c.Exchange1
            If Len(suffix(c.Callsign)) > 0 And c.Sect = "" Then
                Dim s As String = ""
                s = DBSupport.GetColumn(c.Callsign, "Exchange1")
                If s <> "" Then c.Sect = s Else c.Sect = OblastFor(c)
            End If

            ' This test runs after c.Sect is filled, so the contact keeps its oblast even when KPC
            ' grants no multiplier for an oblast outside the IsHOFRL list.
            If api.ContestName = "KPC" And IsHOFRL(c) = False Then Return "EXIT" 'No mult for worked KP ON/DX stns in KPC

            temp = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
        End If

        Return temp

    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String

        ' There is no third multiplier.
        Return "EXIT"

    End Function

    ''' <summary>
    ''' Returns an empty string when the contact is acceptable, otherwise a message. In the KPC
    ''' branch a later message overwrites an earlier one, so an exchange problem is reported in
    ''' place of the band or mode message.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String

        Dim temp As String = ""

        If api.ContestName = "KPC" Then 'KulikovoPole
            ' This parses as ((band = 20) = False) Or (mode is neither CW nor CW-R), because
            ' comparisons chain left to right and And binds tighter than Or.
            If MeterBandFor(c.Freq) = 20 = False Or c.Mode <> "CW" And c.Mode <> "CW-R" Then temp = "QSO on 20 meters CW only for this contest!"
            If Len(c.Exchange1) = 0 Then
                temp = "Missing serial # or KP."
            ElseIf IsNumeric(c.Exchange1) = False And c.Exchange1 <> "KP" Then
                temp = "Invalid Exchange, enter serial # or KP."
            End If
        Else
            ' Non-Russian and /MM contacts must give a numeric serial number. Russian contacts
            ' must give exactly two non-numeric characters, so "MO" passes and "12" returns at
            ' once.
            If IsRus(c) = False Or Right(c.Callsign, 3) = "/MM" Then
                If (Len(c.Exchange1) = 0 Or IsNumeric(c.Exchange1) = False) Then
                    Return "Missing/Invalid NR"
                Else
                    If IsThisRTTY() Then
                        If (c.Exchange1 = 0 Or c.Exchange1 > 40) Then
                            Return "Missing/Invalid Zone"
                        End If
                    End If
                End If
            Else
                If Len(c.Exchange1) <> 2 Or IsNumeric(c.Exchange1) Then Return "Missing/Invalid Oblast"
            End If

            ' In PSK contests, a non-dupe contact is flagged when DBSupport reports a QSO with
            ' this call within the last 3 minutes.
            If IsPSK() And Not c.IsDupe Then
                If DBSupport.IsDupeQSOMinutesAgo(CStr(c.Callsign), CStr(c.Freq), GMTNow(), 3, True, False, False, "") = True Then temp = "You cannot work this station yet (3 minutes rule)."
            End If

            ' The code reaches this point only after validation, and it copies a valid oblast into
            ' c.Sect so that MultSqlString2 sees it.
            If (Len(c.Exchange1) = 2 And IsNumeric(c.Exchange1) = False) Then
                c.Sect = c.Exchange1
            End If

            If IsRUSWWMM() And Not c.IsDupe Then
                If DBSupport.IsDupeQSOMinutesAgo(CStr(c.Callsign), CStr(c.Freq), GMTNow(), 3, True, False, False, "") = True Then temp = "You can not work this station yet (3 minutes rule)."
            End If
        End If

        Return temp

    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean

        Return True

    End Function

    Friend Overrides Function CabrilloFormat() As Short

        Return 99

    End Function

    ''' <summary>
    ''' Picks the operator's default sent exchange. The fixed prefixes and call patterns give the
    ''' same oblasts that OblastFor gives to contacts. Other Russian operators get "OBL", or "#" in
    ''' KPC, and everyone else gets "#".
    ''' </summary>
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String

        Select Case True
            Case api.MyCountryPrefix = "UA2"
                Return "KA"
            Case api.MyCountryPrefix = "R1MV"
                Return "MV"
            Case api.MyCountryPrefix = "R1FJ"
                Return "FJ"

            Case Left(api.MyCall, 4) = "R1AN"
                Return "AN"
            Case Right(api.MyCall, 4) = "/ANT" And (Left(api.MyCall, 1) = "R" Or IsMeRusU())
                Return "AN"

            Case IsMeRus()
                If api.ContestName = "KPC" Then
                    Return "#"
                Else
                    Return "OBL"
                End If
            Case Else
                Return "#"
        End Select

    End Function

    Friend Overrides Function FrameText(ByRef c As Object) As String

        ' This header must match the fields that EntryWindowInfo adds. Russian operators outside
        ' KPC have no sent-number field.
        If IsMeRus() And api.ContestName <> "KPC" Then
            Return " Snt         Rcv      Exch "
        Else
            Return " Snt       SentNr     Rcv       Exch "
        End If

    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)

        ' CType raises InvalidCastException if the host passes anything other than LogItems.
        Dim items As LogItems = CType(CObj_Renamed, LogItems)

        ' This is the same condition as FrameText, so the entry fields line up with its header
        ' text.
        If IsMeRus() And api.ContestName <> "KPC" Then
            items.Add(LogItem.LogItemNameType.SNTText, 600)
            items.Add(LogItem.LogItemNameType.RCVText, 600)
            items.Add(LogItem.LogItemNameType.Exchange1Text, 600)
        Else
            items.Add(LogItem.LogItemNameType.SNTText, 600)
            items.Add(LogItem.LogItemNameType.SntNrText, 600)
            items.Add(LogItem.LogItemNameType.RCVText, 600)
            items.Add(LogItem.LogItemNameType.Exchange1Text, 600)
        End If

    End Sub

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)

        Dim items As LogItems = CType(CObj_Renamed, LogItems)
        If IsThisRTTY() Then
            items.Add(LogItem.LogItemNameType.Timestamp, 1500)
            items.Add(LogItem.LogItemNameType.CallSign, 1200)
            items.Add(LogItem.LogItemNameType.Frequency, 900)
            items.Add(LogItem.LogItemNameType.SentReport, 500)
            items.Add(LogItem.LogItemNameType.ReceiveReport, 500)
            items.Add(LogItem.LogItemNameType.Exchange1, 500)
            items.Add(LogItem.LogItemNameType.IsMultiplier1, 500)
            items.Add(LogItem.LogItemNameType.IsMultiplier2, 500)
            items.Add(LogItem.LogItemNameType.Points, 600)
            Exit Sub
        End If
        items.Add(LogItem.LogItemNameType.Timestamp, 1500)
        items.Add(LogItem.LogItemNameType.CallSign, 1200)
        items.Add(LogItem.LogItemNameType.Frequency, 900)
        items.Add(LogItem.LogItemNameType.Mode, 600)
        items.Add(LogItem.LogItemNameType.SentReport, 500)
        ' A sent-number column appears only when the operator sends serial numbers, that is, a
        ' non-Russian operator or the KPC contest.
        If (Not IsMeRus()) Or api.ContestName = "KPC" Then
            items.Add(LogItem.LogItemNameType.SentNR, 600)
        End If
        items.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        items.Add(LogItem.LogItemNameType.Exchange1, 500)
        ' The multiplier columns are left out for KPC, which scores points only.
        If api.ContestName <> "KPC" Then
            items.Add(LogItem.LogItemNameType.IsMultiplier2, 500)
            items.Add(LogItem.LogItemNameType.IsMultiplier1, 500)
        End If
        items.Add(LogItem.LogItemNameType.Points, 600)
    End Sub

    ''' <summary>
    ''' Stores the typed exchange. Outside KPC it goes to c.Sect for a Russian contact and to c.NR
    ''' through Val otherwise. In KPC, "KP" goes to c.Sect, and any other entry becomes the serial
    ''' number, with c.Sect set from the callsign guess for oblasts in the IsHOFRL list.
    ''' </summary>
    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

        If api.ContestName <> "KPC" Then 'kulikovopole
            If IsRus(c) Then
                c.Sect = ExchTextBox.Text
            Else
                c.NR = Val(ExchTextBox.Text)
            End If
        Else 'KPC
            If ExchTextBox.Text = "KP" Then
                c.Sect = ExchTextBox.Text
            Else
                c.NR = Val(ExchTextBox.Text)
                If IsHOFRL(c) = True Then c.Sect = OblastFor(c)
            End If
        End If

    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)

        If api.ContestName = "KPC" Then Exit Sub
        If Right(c.Callsign, 3) = "/MM" Then Exit Sub

        ' The exchange box is prefilled for Russian contacts in this order: the Exchange1 value
        ' already stored for the call, then the call-history oblast when lookups are on and the
        ' box is empty, then the OblastFor guess. Each prefilled value is passed to
        ' SetForOverwrite.
        If IsRus(c) Then

            If DBSupport.GetColumn(c.Callsign, "Exchange1") <> "" Then
                ExchTextBox.Text = DBSupport.GetColumn(c.Callsign, "Exchange1")
            Else
                If Len(ExchTextBox.Text) = 0 And AlleRelCommon.IsCallHistoryLookup Then
                    ExchTextBox.Text = AlleRelCommon.Station.ActiveContact().CallHist.Sect
                    If Len(ExchTextBox.Text) > 0 Then SetForOverwrite(ExchTextBox, "")
                End If
                ' Try to guess
                If Len(ExchTextBox.Text) = 0 Then
                    ExchTextBox.Text = OblastFor(c)
                    If Len(ExchTextBox.Text) > 0 Then SetForOverwrite(ExchTextBox, "")
                End If
            End If

        End If

        ' These are the same 3-minute repeat checks as in QsoErrorString, raised here as status
        ' messages while the operator is still typing.
        If IsPSK() = True And IsDupe = False Then
            If DBSupport.IsDupeQSOMinutesAgo(CStr(c.Callsign), CStr(c.Freq), GMTNow(), 3, True, False, False, "") = True Then ShowStatus("You can not work this station yet (3 minutes rule).", True, False, 1, False)
        End If

        If IsRUSWWMM() And Not c.IsDupe Then
            If DBSupport.IsDupeQSOMinutesAgo(CStr(c.Callsign), CStr(c.Freq), GMTNow(), 3, True, False, False, "") = True Then ShowStatus("You can not work this station yet (3 minutes rule).", False, False, 1, False)
        End If

    End Sub
    ''' <summary>
    ''' Guesses an oblast from a callsign. Fixed prefixes and patterns map straight to codes. Other
    ''' calls take the two characters starting at the first digit and check them against the OBLAST
    ''' lookup. For example, "UA3ABC" gives "3A".
    ''' </summary>
    Friend Function OblastFor(ByRef c As Object) As String
        Select Case True
            Case Left(c.Callsign, 2) = "D1"
                Return "DO"
            Case Left(c.Callsign, 2) = "D0"
                Return "DO"

            Case c.Country.CountryPrefix = "UR" And Mid(c.Callsign, 4, 1) = "I"
                Return "DO"
            Case c.Country.CountryPrefix = "UR" And Mid(c.Callsign, 4, 1) = "G"
                Return "HE"
            Case c.Country.CountryPrefix = "UR" And Mid(c.Callsign, 4, 1) = "Q"
                Return "ZP"
            Case c.Country.CountryPrefix = "UR" And Mid(c.Callsign, 4, 1) = "M"
                Return "LU"

            Case c.Country.CountryPrefix = "UA2"
                Return "KA"
            Case c.Country.CountryPrefix = "R1MV"
                Return "MV"
            Case c.Country.CountryPrefix = "R1FJ"
                Return "FJ"

            Case Left(c.Callsign, 4) = "R1AN"
                Return "AN"
            Case Right(c.Callsign, 4) = "/ANT" And (Left(c.Callsign, 1) = "R" Or IsRusU(c))
                Return "AN"
            ' A call containing "/" is looked up only for the /P, /M and /A suffixes. Any other
            ' portable form returns "".
            Case InStr(c.Callsign, "/") > 0
                If IsPortable1(c) = False Then Return ""
                If Mid(c.Callsign, Len(c.Callsign) - 3, 1) = "/" Then
                    Return "" 'Don't lookup audit log suffix

                Else
                    Dim i As Short
                    ' If the call has no digit, the loop ends with i one past the last character,
                    ' so Mid returns "" and "" is looked up.
                    For i = 1 To Len(c.Callsign)
                        If IsNumeric(Mid(c.Callsign, i, 1)) Then
                            Exit For
                        End If
                    Next
                    Return DBSupport.ValidateInLookup("OBLAST", Mid(c.Callsign, i, 2), "", False)
                End If

            Case Else
                Dim i As Short
                For i = 1 To Len(c.Callsign)
                    If IsNumeric(Mid(c.Callsign, i, 1)) Then
                        Exit For
                    End If
                Next
                Return DBSupport.ValidateInLookup("OBLAST", Mid(c.Callsign, i, 2), "", False)
        End Select

    End Function

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)

    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub

    Friend Overrides Function Version() As String

        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision

    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String

        Return ""

    End Function

    ''' <summary>
    ''' Weekday counted from Saturday gives 1 for Saturday up to 7 for Friday, so subtracting it and
    ''' adding 1 steps back to the latest Saturday. The OADate fraction then sets the start time.
    ''' For example, a Sunday date gives Weekday 2, which moves back one day to Saturday. That
    ''' Saturday becomes 00:00 for RTTY and KPC, 21:00 (+0.875) for PSK and 12:00 (+0.5) for the
    ''' rest.
    ''' </summary>
    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date

        If IsThisRTTY() Then
            Return DateTime.FromOADate(CDate(uDate(dte)).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1)
        End If

        If IsPSK() Then
            Return DateTime.FromOADate(CDate(uDate(dte)).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1 + 0.875)
        End If

        If api.ContestName = "KPC" Then 'KulikovoPole
            Return DateTime.FromOADate(CDate(uDate(dte)).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1)
        End If

        Return DateTime.FromOADate(CDate(uDate(dte)).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1 + 0.5)

    End Function


    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date

        ' Every contest runs exactly one OADate day, 24 hours, from its start.
        Return DateTime.FromOADate(StartOfContest(dte).ToOADate + 1)

    End Function

    Friend Overrides Function MinimumOffTime() As Short

        Return 30

    End Function

    Friend Overrides Function SpecialInstructions() As String
        Dim temp As String = ""

        If IsRUSWWMM() Then
            temp = "This contest is using Categories that are not listed in the Cabrillo Specification. Please correct them manually before submitting your log."
        End If

        Return temp
    End Function

    ''' <summary>
    ''' For PSK and RUS WW contests, a Contact counts as a dupe only when its Mode also matches. The
    ''' single quotes are escaped for SQL.
    ''' </summary>
    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        Dim temp As String = ""
        If IsPSK() Or IsRUSWWMM Then
            If TypeName(c) = "Contact" Then temp = " and Mode = '" & Replace(CStr(c.Mode), "'", "''") & "' "
        End If

        Return temp
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer

        ' RUS WW multipliers count once per band and mode, which matches the mode-aware dupe
        ' filter. All the others count once per band.
        If IsRUSWWMM() Then
            Return MultPer.OncePerBandAndMode
        End If
        Return MultPer.Onceperband

    End Function

    Friend Overrides Function UsesWAECountries() As Boolean

        Return True

    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String

        Return ""

    End Function

    ''' <summary>
    ''' KPC scores its points total only. The other contests multiply points by the sum of all
    ''' multiplier counts, so 500 points with 40 countries and 30 oblasts gives 500 × 70 = 35000.
    ''' </summary>
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        If api.ContestName = "KPC" Then
            Return CDec(PointTotal)
        Else
            Return CDec(PointTotal * (Mult1Count + mult2Count + Mult3Count))
        End If
    End Function

    Friend Overrides Function ScoreSqlString() As String

        ' This SQL mirrors the non-KPC formula: the summed multiplier flags times the summed
        ' points.
        Return "(Sum(IsMultiplier1) + Sum(IsMultiplier2)) * Sum(Points) as TotalScore"

    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String

        Dim temp As String = "DXC, OBL"
        If api.ContestName = "KPC" Then 'KulikovoPole
            ' KPC has no multipliers, so its labels are blank.
            temp = " , "
        End If

        Return temp

    End Function

    ''' <summary>
    ''' Builds a Cabrillo QSO body in this order: own call padded to 13, RST to 3, sent exchange to
    ''' 5, a space, their call to 13, RST to 3, received exchange to 5, and then a station number
    ''' for multi-operator entries.
    ''' </summary>
    Friend Overrides Function CabrilloString(ByRef c As Object) As String

        Dim temp As String
        temp = api.StrPad(api.MyCall, 13)

        temp = temp & api.StrPad(c.SNT, 3)


        If IsMeRus() And api.ContestName <> "KPC" Then
            ' A Russian operator sends the last space-separated token of the configured exchange,
            ' uppercased, as the oblast.
            temp = temp & api.StrPad(Trim(UCase(AlleRelCommon.LastToken(api.ContestSentExch(), " "))), 5)
        Else
            If api.ContestName = "KPC" And api.ContestSentExch = "KP" Then
                temp = temp & api.StrPad("KP", 5)
            Else
                ' Serial numbers are written with three digits, so 7 becomes "007". Numeric
                ' received exchanges below get the same format.
                temp = temp & api.StrPad(Format(Val(c.SentNR), "000"), 5)
            End If
        End If
        temp = temp & " "
        temp = temp & api.StrPad(c.Callsign, 13)

        temp = temp & api.StrPad(c.RCV, 3)
        If IsAllNumeric(c.Exchange1) Then
            temp = temp & api.StrPad(Format(Val(c.Exchange1), "000"), 5)
        Else
            temp = temp & api.StrPad(c.Exchange1, 5)
        End If

        Select Case True
            Case api.IsMultiMulti()
                temp = temp & c.ContactNetworkedCompNr
            Case api.IsMultiOneOrTwo()
                ' The minus binds tighter than &, so run 1 is written as 0 and run 2 as 1.
                temp = temp & c.Run1Run2 - 1
        End Select

        Return temp

    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String

        Return ""

    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean

        ' The Russian DX keys number QSOs by band for multi-one/two and multi-multi entries. The
        ' other keys do so only for multi-two.
        If api.ContestName = "RUSSIANDX" Or api.ContestName = "RUSDXRTTY" Then
            Return Station.CurrentContestInstance.IsMultiOneOrTwo Or Station.CurrentContestInstance.IsMultiMulti
        End If

        Return Station.CurrentContestInstance.IsMultiTwo()

    End Function

    Friend Overrides Function GenericPrintStringHeader() As String

        Return ""

    End Function

    Friend Overrides Function MultiplierBands() As Short

        Return kAllHFContestBands

    End Function


    Private Function IsPSK() As Boolean

        ' This test matches both RUSDXPSK and RUS-WW-PSK, so both get the PSK points, dupe and
        ' 3-minute rules.
        Return InStr(api.ContestName, "PSK") > 0

    End Function

    Private Function IsThisRTTY() As Boolean
        Return False
    End Function

    Private Function IsRUSWWMM() As Boolean

        ' RUS-WW-DIG shares all the RUS-WW-MM rules.
        Return api.ContestName = "RUS-WW-MM" Or api.ContestName = "RUS-WW-DIG"

    End Function

    Friend Function GetVeZoneFromCall(ByRef szCall As String) As String

        ' Returns the CQZone to use for purposes of determining QSO Points.
        ' Uses this table:
        ' #VE1: 5.
        ' #VE2: 5.
        ' #VE3: 4.
        ' #VE3: 4.
        ' #VE3: 4.
        ' #VE3: 4.
        ' #VE3: 4.
        ' #VE4: 4.
        ' #VE5: 4.
        ' #VE6: 4.
        ' #VE7: 3.
        ' #VO1: 5. (also VE1)
        ' #VO2: 2.
        ' #VY1: 1.
        ' #VY2: 5. (also VE1)
        ' #XJ1: 5. (also VE1)

        Select Case api.VEBasePrefix(AlleRelCommon.WpxPrefixFromCall(szCall))
            Case "VY1"
                Return "1"
            Case "VE2"
                Return "5"
            Case "VO2"
                Return "2"
            Case "VE7", "VC7"
                Return "3"
            Case "VE3", "VE4", "VE5", "VE6", "VA3"
                Return "4"
            Case "VO1", "VE1", "XJ1", "VY2"
                Return "5"
            ' A prefix not in the table gives an empty string.
            Case Else
                Return ""
        End Select

    End Function

    ''' <summary>
    ''' Treats the operator as Russian in two cases. The first is a country prefix of UA, UA2, UA9,
    ''' R1MV or R1FJ. The second is a call that matches any listed pattern. Empty case bodies keep
    ''' temp True, and only Case Else sets it False. These rules must stay in step with IsRus, which
    ''' applies them to contacts.
    ''' </summary>
    Private Function IsMeRus() As Boolean

        Dim temp As Boolean = True

        Select Case api.MyCountryPrefix
            Case "UA", "UA2", "UA9", "R1MV", "R1FJ"
                Return temp
        End Select

        Select Case True

            ' The comparisons chain left to right, so the result of the Left test is compared with
            ' True.
            Case Left(api.MyCall, 4) = "R1AN" = True
            Case Left(api.MyCall, 5) = "RI1AN" = True
            Case Right(api.MyCall, 4) = "/ANT" And (Left(api.MyCall, 1) = "R" Or IsMeRusU())
            Case api.MyCountryPrefix = "UR" And Mid(api.MyCall, 4, 1) = "I"
            Case api.MyCountryPrefix = "UR" And Mid(api.MyCall, 4, 1) = "G"
            Case api.MyCountryPrefix = "UR" And Mid(api.MyCall, 4, 1) = "Q"
            Case api.MyCountryPrefix = "UR" And Mid(api.MyCall, 4, 1) = "M"
            Case Left(api.MyCall, 2) = "D0" Or Left(api.MyCall, 2) = "D1"
            Case Else
                temp = False
        End Select

        Return temp

    End Function

    ''' <summary>
    ''' Applies the IsMeRus rules to a contact's country prefix and callsign.
    ''' </summary>
    Private Function IsRus(ByRef c As Object) As Boolean

        Dim temp As Boolean = True

        Select Case c.Country.CountryPrefix
            Case "UA", "UA2", "UA9", "R1MV", "R1FJ"
                Return temp
        End Select

        Select Case True

            Case Left(c.Callsign, 4) = "R1AN" = True
            Case Left(c.Callsign, 5) = "RI1AN" = True
            Case Right(c.Callsign, 4) = "/ANT" And (Left(c.Callsign, 1) = "R" Or IsRusU(c))

            Case c.Country.CountryPrefix = "UR" And Mid(c.Callsign, 4, 1) = "I"
            Case c.Country.CountryPrefix = "UR" And Mid(c.Callsign, 4, 1) = "G"
            Case c.Country.CountryPrefix = "UR" And Mid(c.Callsign, 4, 1) = "Q"
            Case c.Country.CountryPrefix = "UR" And Mid(c.Callsign, 4, 1) = "M"

            Case Left(c.Callsign, 2) = "D0" Or Left(c.Callsign, 2) = "D1"
            Case Else
                temp = False

        End Select

        Return temp

    End Function

    '************************* IsRusU 

    Private Function IsMeRusU() As Boolean

        Dim temp As Boolean = True

        ' The call counts as a U-call when its first two letters run from UA to UI.
        Select Case Left(api.MyCall, 2)
            Case "UA", "UB", "UC", "UD", "UE", "UF", "UG", "UH", "UI"
            Case Else
                temp = False
        End Select
        Return temp

    End Function

    Private Function IsRusU(ByRef c As Object) As Boolean

        Dim temp As Boolean = True

        Select Case Left(c.Callsign, 2)
            Case "UA", "UB", "UC", "UD", "UE", "UF", "UG", "UH", "UI"
            Case Else
                temp = False
        End Select

        Return temp

    End Function

    Friend Function IsPortable1(ByRef c As Object) As Boolean
        Dim s As String = Right(c.Callsign, 2)
        ' A call counts as portable when it ends in /P, /M or /A.
        If s = "/P" Or s = "/M" Or s = "/A" Then Return True Else Return False
    End Function

    ''' <summary>
    ''' True for Russian contacts whose call has at least 4 characters and whose guessed oblast is
    ''' one of the eleven listed codes. The guess comes from the callsign, not from the logged
    ''' exchange. KPC scoring, multipliers and Exchange1Changed use this test.
    ''' </summary>
    Friend Function IsHOFRL(ByRef c As Object) As Boolean
        Dim temp As Boolean = False
        If Len(c.Callsign) < 4 Then Return temp
        If IsRus(c) = False Then Return temp
        Select Case OblastFor(c)
            Case "AR", "BR", "MO", "NN", "NV", "PS", "RO", "TV", "TL", "MA", "SM"
                Return True
        End Select

        Return False
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub

    Friend Overrides Function IsMixedSerialNumberContest() As Boolean

        Return (api.ContestName = "RUSSIANDX") Or (api.ContestName = "RUS-WW-PSK") Or (api.ContestName = "RUSDXPSK") _
                                                        Or (api.ContestName = "RUSDXRTTY")

    End Function

    Friend Overrides Function ExchLookupQuery() As String
        ' Lists the same OBLAST keys that OblastFor validates against.
        Return "Select Key from lookup where type = 'OBLAST'"
    End Function
    Friend Overrides Function SCPTextBoxName() As String
        Return "EXCHANGE1"
    End Function
End Class
End Namespace
