' Implements the contest rules for a Japan-versus-world DX contest behind the IContest plug-in
' interface: it registers CW and SSB variants, checks each contact's exchange, assigns points,
' builds multiplier and score SQL fragments, and formats log, print and Cabrillo lines. Almost
' every choice branches on IsMeJA: a JA-side operator works only non-JA stations, receives a CQ
' zone and counts country prefix and zone as two multipliers, while a DX operator works only JA
' stations and counts the numeric exchange kept in Sect as the single multiplier. QsoErrorString
' copies the checked Exchange1 into Sect or ZN, and MultSqlString, MultSqlString2 and
' GenericPrintString read those fields, so validation has to run first. The api reference stored
' by Initialize is shared by the other methods.
Namespace AlleRel.Net
Class CJIDX
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            ' The same key is passed to api.ValidateViaLookup in QsoErrorString, so both places
            ' must stay in step if it changes.
            Return "0150"
        End Get
    End Property

    ''' <summary>
    ''' Stores the plug-in API used by every later api call, so it must run before any other member,
    ''' then registers the CW and SSB variants with identical arguments apart from their identifiers
    ''' and mode.
    ''' </summary>
    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)

        api = interface_Renamed
        api.AddChgContest("JIDXCW", "Japan International DX Contest - CW", "JIDX-CW", "CW", 2, "Sect", "ZN", "CountryPrefix", 1, 1, "3.0")
        api.AddChgContest("JIDXSSB", "Japan International DX Contest - SSB", "JIDX-SSB", "SSB", 2, "Sect", "ZN", "CountryPrefix", 1, 1, "3.0")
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

        Return CStr(aStr)

    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean

        Return False

    End Function

    ''' <summary>
    ''' Matches the split used by ScoreSqlString and ScoreSummaryMultNames: two multipliers (country
    ''' prefix and zone) for a JA-side operator, one for everyone else.
    ''' </summary>
    Friend Overrides Function Nummults() As Short

        If IsMeJA() Then
            Return 2
        Else
            Return 1
        End If

    End Function

    ''' <summary>
    ''' The BandIndexFor test is checked first, so a frequency in band index 1 earns 4 points even
    ''' though it also falls under 7000. Otherwise, for example, 28500 and 3510 both give 2, while
    ''' 14025 falls through both limits and gives 1.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer

        If BandIndexFor(c.Freq) = 1 Then
            Return 4
        ElseIf c.Freq >= 28000 Then
            Return 2
        ElseIf c.Freq < 7000 Then
            Return 2
        Else
            Return 1
        End If

    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

    End Sub


    Friend Overrides Function RcvdExch(ByRef c As Object) As String

        Return c.Sect

    End Function


    Friend Overrides Function SentExch(ByRef c As Object) As String
        Return api.ContestSentExch()

    End Function

    Friend Overrides Function SectionADIFName() As String

        Return "SECTION"

    End Function

    ''' <summary>
    ''' "EXIT" is the default result whenever no clause is built. A DX operator gets a Sect clause
    ''' only when Sect is non-empty and all digits, so "13" gives (Sect = '13') while "" or "1A"
    ''' give EXIT. A JA-side operator gets a CountryPrefix clause unless the call ends in /MM.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String

        Dim tbuf As String
        MultSqlString = "EXIT"
        tbuf = ""
        If Not IsMeJA() Then
            If Len(c.Sect) <> 0 Then
                If IsAllNumeric(c.Sect) Then
                    tbuf = tbuf & "(Sect = '" & c.Sect & "')"
                    MultSqlString = tbuf
                End If
            End If
        Else
            If Right(c.Callsign, 3) = "/MM" Then
                MultSqlString = "EXIT"
                Exit Function
            Else
                MultSqlString = "CountryPrefix = '" & c.CountryPrefix & "'"
            End If
        End If

    End Function

    ''' <summary>
    ''' The second multiplier, the zone, exists only for a JA-side operator. Str adds a leading
    ''' space for positive numbers, for example "ZN =  25 ".
    ''' </summary>
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String

        If IsMeJA() Then
            MultSqlString2 = "ZN = " & Str(c.ZN) & " "
        Else
            MultSqlString2 = "EXIT"
        End If

    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String

        MultSqlString3 = "EXIT"

    End Function

    ''' <summary>
    ''' The Static flag lives across calls and records that the prefecture error was shown in the
    ''' status line, so the line is cleared only once, on the first valid entry after it. Checks run
    ''' in order: the station pairing, then a numeric exchange, then the lookup for JA contacts or
    ''' the 1–40 zone range for others.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String

        Static OpenPrefectureMissing As Boolean = False

        QsoErrorString = ""
        If Not IsMeJA() And Not IsJA(c) Then
            QsoErrorString = "Only JA stations allowed"
            Exit Function
        End If
        If IsMeJA And IsJA(c) Then
            QsoErrorString = "Only DX stations allowed"
            Exit Function
        End If
        If Not IsNumeric(c.Exchange1) Then
            QsoErrorString = "Only Numbers allowed!"
            Exit Function
        End If

        ' Sect is written only after the lookup returns a non-empty result, so a rejected
        ' prefecture never reaches the multiplier query.
        If IsJA(c) Then
            Dim Result As String = api.ValidateViaLookup("0150", c.Exchange1)
            If Len(Result) = 0 Then
                QsoErrorString = "Missing/Invalid Prefecture (only 01-50 valid)"
                ShowStatus(QsoErrorString, True, , , False)
                OpenPrefectureMissing = True
                Exit Function
            Else
                If OpenPrefectureMissing Then
                    ShowStatus("", False, , , False)
                    OpenPrefectureMissing = False
                End If
            End If
            c.Sect = c.Exchange1
        Else
            ' By this point Exchange1 is known to be numeric, so 0 or 41 are rejected and 1
            ' through 40 are stored in ZN for MultSqlString2.
            If c.Exchange1 = 0 Or c.Exchange1 > 40 Then
                QsoErrorString = "Missing/Invalid Zone"
                Exit Function
            End If
            c.ZN = c.Exchange1
        End If

    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String

        CreateKeysSQLString = ""

    End Function

    ''' <summary>
    ''' Column widths are paired with each item. Only the JA-side log adds the IsMultiplier2 column,
    ''' because only that side has a second multiplier.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)

        Dim CurrentItems As LogItems = CObj_Renamed

        If IsMeJA() Then
            CurrentItems.Add(LogItem.LogItemNameType.Timestamp, 1500)
            CurrentItems.Add(LogItem.LogItemNameType.CallSign, 1200)
            CurrentItems.Add(LogItem.LogItemNameType.Frequency, 900)
            CurrentItems.Add(LogItem.LogItemNameType.SentReport, 500)
            CurrentItems.Add(LogItem.LogItemNameType.ReceiveReport, 500)
            CurrentItems.Add(LogItem.LogItemNameType.Exchange1, 600)
            CurrentItems.Add(LogItem.LogItemNameType.IsMultiplier1, 400)
            CurrentItems.Add(LogItem.LogItemNameType.IsMultiplier2, 400)
            CurrentItems.Add(LogItem.LogItemNameType.Points, 500)
        Else
            CurrentItems.Add(LogItem.LogItemNameType.Timestamp, 1500)
            CurrentItems.Add(LogItem.LogItemNameType.CallSign, 1200)
            CurrentItems.Add(LogItem.LogItemNameType.Frequency, 900)
            CurrentItems.Add(LogItem.LogItemNameType.SentReport, 500)
            CurrentItems.Add(LogItem.LogItemNameType.ReceiveReport, 500)
            CurrentItems.Add(LogItem.LogItemNameType.Exchange1, 600)
            CurrentItems.Add(LogItem.LogItemNameType.IsMultiplier1, 400)
            CurrentItems.Add(LogItem.LogItemNameType.Points, 500)
        End If

    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String

        Return "Snt    Rcv      Exchange"

    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)

        ' This routine adds/changes the details about the screen entry items

        Dim CurrentItems As LogItems = CObj_Renamed

        CurrentItems.Add(LogItem.LogItemNameType.SNTText, 500)
        CurrentItems.Add(LogItem.LogItemNameType.RCVText, 500)
        CurrentItems.Add(LogItem.LogItemNameType.Exchange1Text, 850)

    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

    End Sub

    ''' <summary>
    ''' Fills an empty exchange box in stages: first the stored Exchange1 column for the call, then
    ''' an estimate from the country (JA side) or the call-history section (DX side). Each stage
    ''' runs only while the box is still empty, so typed text is never overwritten.
    ''' </summary>
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)

        ' Routine used to place the exchange field in the next box when the space bar
        ' is pressed.

        If Len(c.Callsign) = 0 Then Exit Sub


        If Len(ExchTextBox.Text) = 0 Then
            ExchTextBox.Text = GetColumn(c.Callsign, "Exchange1")
        End If
        If Len(ExchTextBox.Text) = 0 Then
            If IsMeJA() Then
                Dim zone As Short = c.Country.CQZone
                ' A zero zone counts as False, which leaves the box empty rather than showing 0.
                If zone Then
                    ExchTextBox.Text = zone
                    ' For a "K" country without a fixed zone, the last digit of the WPX prefix
                    ' picks the zone. For example, W1 and W4 give 5, W5 and W0 give 4, and W6 and
                    ' W7 fall to Case Else and give 3.
                    If c.CountryPrefix = "K" And Not c.Country.IsSpecificCQZone And Len(c.WPXPrefix) > 0 Then
                        Select Case Mid(c.WPXPrefix, Len(c.WPXPrefix))
                            Case "1", "2", "3", "4"
                                ExchTextBox.Text = "5"
                            Case "5", "8", "9", "0"
                                ExchTextBox.Text = "4"
                            Case Else
                                ExchTextBox.Text = "3"
                        End Select
                        Exit Sub
                    End If
                    If c.CountryPrefix = "VE" And Not c.Country.IsSpecificCQZone Then
                        ' GetVeZoneFromCall returns "" for an unknown base prefix, which leaves
                        ' the box empty.
                        ExchTextBox.Text = GetVeZoneFromCall(c.Callsign)
                        Exit Sub
                    End If
                End If
            Else
                ExchTextBox.Text = GetColumn(c.Callsign, "Exchange1")
                If Len(ExchTextBox.Text) = 0 Then
                    If IsCallHistoryLookup Then
                        ExchTextBox.Text = Station.ActiveContact.CallHist.Sect
                    End If
                End If
            End If
        End If

    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)

    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub

    Friend Overrides Function Version() As String

        ' Takes major, minor and revision from the assembly version and skips the build number.
        Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision

    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String

        Return ""

    End Function

    Friend Overrides Function CabrilloFormat() As Short

        Return 99

    End Function

    ''' <summary>
    ''' A JA-side operator gets the literal text "Prefecture" as the default, while others get their
    ''' own zone from the API.
    ''' </summary>
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String

        If IsMeJA() Then
            Return "Prefecture"
        Else
            Return api.MyZone()
        End If

    End Function

    ''' <summary>
    ''' Returns False for a same-side pairing (JA with JA, or non-JA with non-JA), matching the
    ''' first two rejections in QsoErrorString.
    ''' </summary>
    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean

        ' Routine return False if we already have non-JA in non-JA
        '               and we already have JA in JA contacts.
        '               It returns true otherwise.
        IsWorkable = True

        If IsMeJA() Then
            If IsJA(c) Then IsWorkable = False
        Else
            If Not IsJA(c) Then IsWorkable = False
        End If

    End Function

    Friend Overrides Function SpecialInstructions() As String

        Return ""

    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String

        DupeSqlString = ""

    End Function

    ''' <summary>
    ''' Weekday with Saturday as the first day gives Saturday=1 through Friday=7, so subtracting it
    ''' and adding 1 moves back to the Saturday on or before dte. The time is dropped by formatting
    ''' the date, and 0.2916666666666667 days adds 7 hours. For example, a Monday gives the previous
    ''' Saturday at 07:00.
    ''' </summary>
    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date

        Return Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1 + 0.2916666666666667)

    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date

        ' 1.25 days after the start, so a Saturday 07:00 start ends on Sunday at 13:00.
        Return Date.FromOADate(StartOfContest(dte).ToOADate + 1.25)

    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer

        Return IContest.MultPer.Onceperband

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

    ''' <summary>
    ''' Points are multiplied by the sum of all three multiplier counts. This matches the SQL in
    ''' ScoreSqlString, which adds the two multiplier sums only for the JA side.
    ''' </summary>
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal

        Return PointTotal * (Mult1Count + mult2Count + Mult3Count)

    End Function

    Friend Overrides Function ScoreSqlString() As String
        If IsMeJA() Then
            Return "(sum(isMultiplier1) + sum(IsMultiplier2)) * sum(Points) as TotalScore"
        Else
            Return "sum(isMultiplier1) * sum(Points) as TotalScore"
        End If

    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String

        If IsMeJA() Then
            Return "DXC, Zn"
        Else
            Return "Pfx"
        End If

    End Function

    ''' <summary>
    ''' Builds fixed-width fields through api.StrPad: own call 13, sent RST 3, sent exchange 3,
    ''' worked call 13, received RST 3, received exchange 3. Multi-op logs then append either the
    ''' networked computer number (multi-multi) or Run1Run2 minus one.
    ''' </summary>
    Friend Overrides Function CabrilloString(ByRef c As Object) As String

        Dim tbuf As String
        tbuf = api.StrPad(api.MyCall(), 13)
        tbuf = tbuf & api.StrPad(c.SNT, 3)
        tbuf = tbuf & api.StrPad(Trim(UCase(api.ContestSentExch())), 3)
        tbuf = tbuf & api.StrPad(c.Callsign, 13)
        tbuf = tbuf & api.StrPad(c.RCV, 3)
        tbuf = tbuf & api.StrPad(c.Exchange1, 3)
        Select Case api.OperatorCategory()
            Case "MULTI-OP"
                If api.IsMultiMulti() Then
                    tbuf = tbuf & c.ContactNetworkedCompNr
                Else
                    tbuf = tbuf & c.Run1Run2 - 1
                End If
        End Select

        CabrilloString = tbuf

    End Function

    ''' <summary>
    ''' Each field is padded to line up with the column titles in GenericPrintStringHeader. For
    ''' example, a frequency of 14025 formats as "14025.0", seven characters, and gets two leading
    ''' spaces to fill nine.
    ''' </summary>
    Friend Overrides Function GenericPrintString(ByRef c As Object) As String

        Dim tbuf As String = ""

        tbuf = Format(c.Timestamp, "yyyyMMdd")
        tbuf = tbuf & " " & Format(c.Timestamp, "HHmm")
        tbuf = tbuf & Space(9 - Len(Format(c.Freq, "0.0"))) & Format(c.Freq, "0.0")
        tbuf = tbuf & " " & Microsoft.VisualBasic.Left(c.Mode & Space(4), 4)
        tbuf = tbuf & " " & Station.MyCall & Space(12 - Len(Station.MyCall))
        tbuf = tbuf & Space(4 - Len(Microsoft.VisualBasic.Left(c.SNT, 3))) & Microsoft.VisualBasic.Left(c.SNT, 3)
        If Len(api.ContestSentExch) = 0 Then
            tbuf = tbuf & Space(6)
        Else
            tbuf = tbuf & "  " & Trim(api.ContestSentExch) & Space(4 - Len(Trim(api.ContestSentExch)))
        End If
        tbuf = tbuf & "  " & c.Callsign & Space(15 - Len(c.Callsign))
        tbuf = tbuf & Space(4 - Len(Microsoft.VisualBasic.Left(c.RCV, 3))) & Microsoft.VisualBasic.Left(c.RCV, 3)
        tbuf = tbuf & "   " & c.Exchange1 & Space(3 - Len(Microsoft.VisualBasic.Left(c.Exchange1, 3)))

        ' Multiplier values are printed only on contacts flagged as multipliers, otherwise blanks
        ' of the same width keep the Pts column aligned. The JA side prints Cty and Zn, the DX
        ' side prints Sect under Mult.
        If IsMeJA() Then
            If c.IsMultiplier1 Then
                tbuf = tbuf & "  " & c.CountryPrefix & Space(Math.Max(0, 4 - Len(CStr(c.CountryPrefix))))
            Else
                tbuf = tbuf & "  " & Space(4)
            End If
            If c.IsMultiplier2 Then
                tbuf = tbuf & " " & c.ZN & Space(2 - Len(c.ZN))
            Else
                tbuf = tbuf & " " & Space(2)
            End If
        Else
            If c.IsMultiplier1 Then
                tbuf = tbuf & "  " & c.Sect & Space(2 - Len(c.Sect))
            Else
                tbuf = tbuf & "  " & Space(2)
            End If
        End If

        tbuf = tbuf & "  " & c.Points

        GenericPrintString = tbuf

    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean

        Return True

    End Function

    ''' <summary>
    ''' The two headers must stay in step with the JA and non-JA branches of GenericPrintString.
    ''' </summary>
    Friend Overrides Function GenericPrintStringHeader() As String

        If IsMeJA() Then
            Return "Date     Time   Freq   Mode MyCall       Snt Exch   Call            Rcvd Exch  Cty  Zn Pts"
        Else
            Return "Date     Time   Freq   Mode MyCall       Snt Exch   Call            Rcvd Exch Mult Pts"
        End If

    End Function

    Friend Overrides Function MultiplierBands() As Short

        Return kAllHFContestBands  'ops have stated this is a HF contest, no WARC bands please.

    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub

    ''' <summary>
    ''' Checks the worked station's country. IsMeJA tests the operator's own country against the
    ''' same three prefixes, so a change to the set has to be made in both.
    ''' </summary>
    Private Function IsJA(ByRef c As Object) As Boolean

        Select Case c.Country.CountryPrefix
            Case "JA", "JD/M", "JD/O"
                IsJA = True
            Case Else
                IsJA = False
        End Select

    End Function

    Private Function IsMeJA() As Boolean

        Select Case Station.MyCountry.CountryPrefix
            Case "JA", "JD/M", "JD/O"
                IsMeJA = True
            Case Else
                IsMeJA = False
        End Select

    End Function

    ''' <summary>
    ''' Maps the Canadian base prefix of a call to a zone string, and any prefix not listed gives
    ''' "". VE2 shares zone 5 with the eastern prefixes in the last case.
    ''' </summary>
    Friend Function GetVeZoneFromCall(ByRef szCall As String) As String

        Select Case api.VEBasePrefix(WpxPrefixFromCall(szCall))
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
            Case Else
                Return ""
        End Select

    End Function

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub

End Class
End Namespace
