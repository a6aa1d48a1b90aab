' Implements two contests in one module, a CW contest and a DX contest, and picks between them at
' run time by the contest name the plug-in API reports. Initialize registers both contests with
' the host and stores the api reference; nearly every other member calls Is9ACW or Is9ADX through
' that reference, so Initialize must run first. Each member then branches on the contest to choose
' scoring, exchange text, multiplier SQL, log and entry columns, Cabrillo lines and contest
' timing. Many DX rules also depend on whether the operator's own country prefix is "9A". Option
' Strict Off lets members read fields of the late-bound contact object c by name.
Option Strict Off
Option Explicit On

Namespace AlleRel.Net
Friend Class C9ACW
    Inherits IContest

    ''' <summary>
    ''' Any contest name other than 9ACW falls into the Else branch, not only 9ADX.
    ''' </summary>
    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            If Is9ACW() Then
                MultWindowType = "Section"
            Else
                MultWindowType = "9ADX"
            End If
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)

        ' Stored before anything else because every Is9ACW/Is9ADX check reads api.ContestName.
        api = interface_Renamed
        api.AddChgContest("9ACW", "Croatian CW Contest", "9A-CW", "CW", 2, "CountryPrefix", "N/A", "N/A", 1, 2, "3.0")
        ' The DX contest's second multiplier field depends on the operator's own country: 9A
        ' operators count by CountryPrefix, everyone else by Exchange1. This matches the two
        ' branches of MultSqlString2.
        If AlleRelCommon.Station.MyCountry.CountryPrefix = "9A" Then
            api.AddChgContest("9ADX", "Croatian DX Contest", "9A-DX", "Both", 3, "ZN", "CountryPrefix", "N/A", 1, 2, "3.0")
        Else
            api.AddChgContest("9ADX", "Croatian DX Contest", "9A-DX", "Both", 3, "ZN", "Exchange1", "N/A", 1, 2, "3.0")
        End If

        AlleRelCommon.UsesDigitalTimeRoutine = False
    End Sub
    Friend Overrides Function IsShowMyCountryStations() As Boolean
        IsShowMyCountryStations = True ' default to TRUE
    End Function
    Friend Overrides Function IsShowWARCBands() As Boolean
        IsShowWARCBands = False
    End Function
    ''' <summary>
    ''' Only an operating-mode string of exactly "CW" blocks self-spotting; any other mode string
    ''' allows it.
    ''' </summary>
    Friend Overrides Function SelfSpotAllowed() As Boolean

        If AlleRelCommon.Station.ActiveRadio.GetOperatingModeStr = "CW" Then
            SelfSpotAllowed = False
            Exit Function
        End If

        SelfSpotAllowed = True
    End Function
    Friend Overrides Function ZoneType() As String
        ZoneType = "IARU"
    End Function
    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
        SetSentExch = aStr
    End Function
    Friend Overrides Function IsCQZoneMultContest() As Boolean
        IsCQZoneMultContest = False
    End Function
    ''' <summary>
    ''' Gives 1 for the CW contest and 2 otherwise, in line with LogInfo adding an IsMultiplier2
    ''' column and ScoreSummaryMultNames listing two names only for the DX contest.
    ''' </summary>
    Friend Overrides Function Nummults() As Short

        ' returns the number of multipliers used by the contest.  For example,
        ' a test with two mults (ITU Zones and County Prefixes), would return 2
        ' CQWW with ITU zones, AR Sections and Countries would return 3
        If Is9ACW() Then
            Nummults = 1
        Else
            Nummults = 2
        End If

    End Function
    ''' <summary>
    ''' Starts at 0 and picks a value from the operator's country, the contact's country and
    ''' continent, and c.Freq against fixed band edges. Example for the CW contest: a 9A operator
    ''' working another continent at 7025 gets 10, and at 21025 gets 6.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        ComputePoints = 0

        If Is9ACW() Then
            If AlleRelCommon.Station.MyCountry.CountryPrefix = "9A" Then
                If api.IsSameContinent(c) Then
                    If c.Freq >= 14000 Then
                        ComputePoints = 2
                    ElseIf c.Freq < 14000 Then
                        ComputePoints = 4
                    End If
                Else
                    If c.Freq >= 14000 Then
                        ComputePoints = 6
                    ElseIf c.Freq < 14000 Then
                        ComputePoints = 10
                    End If
                End If
            Else
                ' For a non-9A operator a 9A contact outranks the continent test, and Exit
                ' Function stops the continent branch below from overwriting its 6 or 10.
                If c.CountryPrefix = "9A" Then
                    If c.Freq >= 14000 Then
                        ComputePoints = 6
                        Exit Function
                    ElseIf c.Freq < 14000 Then
                        ComputePoints = 10
                        Exit Function
                    End If
                End If
                If api.IsSameContinent(c) Then
                    If c.Freq >= 14000 Then
                        ComputePoints = 1
                    ElseIf c.Freq < 14000 Then
                        ComputePoints = 2
                    End If
                Else
                    If c.Freq >= 14000 Then
                        ComputePoints = 3
                    ElseIf c.Freq < 14000 Then
                        ComputePoints = 6
                    End If
                End If
            End If
        Else   '9ADX
            Dim SpecialTimestart As Date
            Dim SpecialTimeend As Date
            If AlleRelCommon.Station.MyCountry.CountryPrefix = "9A" Then

                ' Select Case True runs only the first case that holds, so a 9A contact scores 1
                ' whatever its continent.
                Select Case True
                    Case c.CountryPrefix = "9A"
                        ComputePoints = 1
                    Case api.IsSameContinent(c)
                        If c.Freq >= 7000 Then ComputePoints = 2
                        If c.Freq < 7000 Then ComputePoints = 4
                    Case Else
                        ' The 7000 test runs after this one and overrides it. Example: 3550 first
                        ' gets 8 and then 10, 10120 stays at 8, and 14025 gets 6.
                        If (c.Freq < 14000) Then
                            ComputePoints = 8
                        Else
                            ComputePoints = 6
                        End If
                        If c.Freq < 7000 Then ComputePoints = 10
                End Select
            Else
                ' Non-9A operator: 9A contacts score 10 below 14000 and 6 otherwise,
                ' same-continent contacts 2 or 1, and all others 6 or 3.
                Select Case True
                    Case c.CountryPrefix = "9A"
                        If (c.Freq < 14000) Then
                            ComputePoints = 10
                        Else
                            ComputePoints = 6
                        End If
                    Case api.IsSameContinent(c)
                        If (c.Freq < 14000) Then
                            ComputePoints = 2
                        Else
                            ComputePoints = 1
                        End If
                    Case Else
                        If (c.Freq < 14000) Then
                            ComputePoints = 6
                        Else
                            ComputePoints = 3
                        End If
                End Select
            End If

            ' The window is counted from StartDate itself, so it begins at 0900 only when
            ' StartDate holds midnight. It is half-open, so a contact at exactly StartDate plus 15
            ' hours gets no bonus.
            SpecialTimestart = AlleRelCommon.Station.CurrentContestInstance.StartDate.AddHours(9)
            SpecialTimeend = SpecialTimestart.AddHours(6)

            '+2 points for contacts made in the six hours from 0900 Z of the start date
            If c.timestamp >= SpecialTimestart AndAlso c.timestamp < SpecialTimeend Then
                ' The bonus is added to whatever base was chosen. Example: a non-9A operator
                ' working another continent at 14025 inside the window scores 3 + 2 = 5.
                ComputePoints += 2
            End If
        End If
    End Function
    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        'Empty
    End Sub

    ''' <summary>
    ''' CW contest: the serial is formatted to at least three digits, so 7 becomes "007" while 1234
    ''' stays "1234". DX contest: 9A stations give their Exchange1 text and everyone else the
    ''' numeric ZN.
    ''' </summary>
    Friend Overrides Function RcvdExch(ByRef c As Object) As String

        If Is9ACW() Then
            RcvdExch = Format(c.NR, "000")
            Exit Function
        End If

        If c.CountryPrefix = "9A" Then
            RcvdExch = c.exchange1
        Else
            RcvdExch = c.ZN
        End If
    End Function
    ''' <summary>
    ''' The sent serial uses the same three-digit padding in both contests.
    ''' </summary>
    Friend Overrides Function SentExch(ByRef c As Object) As String
        SentExch = Format(c.SentNR, "000")
    End Function
    Friend Overrides Function SectionADIFName() As String
        SectionADIFName = "COMMENT"
    End Function
    ''' <summary>
    ''' "EXIT" is the value returned when no multiplier test applies. In the CW contest the country
    ''' prefix is quoted with any single quote doubled. In the DX contest only a positive ZN gives a
    ''' test, and Str puts a leading space before positive numbers, so ZN 28 gives "ZN =  28 ".
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String

        MultSqlString = "EXIT"

        If Is9ACW() Then
            MultSqlString = "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
        ElseIf c.ZN > 0 Then
            MultSqlString = "ZN = " & Str(c.ZN) & " "
        End If

    End Function
    ''' <summary>
    ''' Only the DX contest has a second multiplier. For a non-9A operator only 9A contacts produce
    ''' a test, on their Exchange1 text; every other contact gets "EXIT".
    ''' </summary>
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String

        MultSqlString2 = "EXIT"

        If Is9ADX() Then
            If AlleRelCommon.Station.MyCountry.CountryPrefix = "9A" Then
                MultSqlString2 = "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
            Else
                If c.CountryPrefix = "9A" Then
                    MultSqlString2 = "Exchange1 = '" & Replace(CStr(c.exchange1), "'", "''") & "'"
                End If
            End If
        End If

    End Function
    Friend Overrides Function MultSqlString3(ByRef c As Object) As String

        ' returns a sql string that corresponds to a mult test.  For example, the
        ' CQWW contest has ITU Zones, States and Countries (as defined in the Country
        ' file).  If the c object was a Japanese station, this would return
        ' "(state = 'JA' or country = 'JAPAN')"

        MultSqlString3 = "EXIT"

    End Function
    ''' <summary>
    ''' An empty result means no error was found. In the CW contest only a serial of 0 is flagged.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""
        If Is9ACW() Then
            If c.NR = 0 Then QsoErrorString = "Missing/Invalid Serial Number"
        Else
            If c.CountryPrefix <> "9A" Then
                ' The IsNumeric test runs first, so CInt never sees text such as "AB". "0" and
                ' "95" fail the 1 to 90 range. "1.5" passes IsNumeric and CInt rounds it to 2, so
                ' it is accepted.
                If Not IsNumeric(c.Exchange1) Then
                    QsoErrorString = "Invalid ITU Zone"
                ElseIf CInt(c.Exchange1) < 1 OrElse CInt(c.Exchange1) > 90 Then
                    QsoErrorString = "Invalid ITU Zone"
                End If
            Else
                ' 9A contacts are checked through the "9ADX" lookup type, the same one
                ' ExchLookupQuery reads, and only a result exactly two characters long counts as
                ' valid.
                If Len(DBSupport.ValidateInLookup("9ADX", c.Exchange1, "", False)) <> 2 Then
                    QsoErrorString = "Invalid Exchange"
                End If
            End If
        End If


    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        CreateKeysSQLString = ""
    End Function
    ''' <summary>
    ''' Adds log columns with their widths. The shared columns come first, then a second multiplier
    ''' column for the DX contest only, then either the serial-number columns (CW contest) or the
    ''' Exchange1 column.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim logItemList As LogItems = CType(CObj_Renamed, LogItems)

        logItemList.Add(LogItem.LogItemNameType.Timestamp, 1500)
        logItemList.Add(LogItem.LogItemNameType.CallSign, 1200)
        logItemList.Add(LogItem.LogItemNameType.Frequency, 900)
        logItemList.Add(LogItem.LogItemNameType.SentReport, 500)
        logItemList.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        logItemList.Add(LogItem.LogItemNameType.CountryPrefix, 600)
        logItemList.Add(LogItem.LogItemNameType.IsMultiplier1, 500)
        If Is9ADX() Then logItemList.Add(LogItem.LogItemNameType.IsMultiplier2, 500)
        logItemList.Add(LogItem.LogItemNameType.Points, 500)

        If Is9ACW() Then
            logItemList.Add(LogItem.LogItemNameType.SentNR, 600)
            logItemList.Add(LogItem.LogItemNameType.NR, 600)
        Else
            logItemList.Add(LogItem.LogItemNameType.Exchange1, 700)
        End If


    End Sub
    ''' <summary>
    ''' These header strings line up with the entry fields that EntryWindowInfo adds for each
    ''' contest.
    ''' </summary>
    Friend Overrides Function FrameText(ByRef c As Object) As String
        If Is9ACW() Then
            FrameText = "Snt        SntNr       Rcv        RcvNR"
        Else
            FrameText = "Snt        Rcv         ITU/Abbr"
        End If
    End Function
    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim logItemList As LogItems = CType(CObj_Renamed, LogItems)

        If Is9ACW() Then
            logItemList.Add(LogItem.LogItemNameType.SNTText, 600)
            logItemList.Add(LogItem.LogItemNameType.SntNrText, 700)
            logItemList.Add(LogItem.LogItemNameType.RCVText, 600)
            logItemList.Add(LogItem.LogItemNameType.RcvNrText, 700)
        Else
            logItemList.Add(LogItem.LogItemNameType.SNTText, 600)
            logItemList.Add(LogItem.LogItemNameType.RCVText, 600)
            logItemList.Add(LogItem.LogItemNameType.Exchange1Text, 700)
        End If

    End Sub
    ''' <summary>
    ''' Copies a numeric exchange into zn so that MultSqlString and RcvdExch see the zone. A
    ''' non-numeric exchange such as a 9A abbreviation leaves zn unchanged.
    ''' </summary>
    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
        If IsNumeric(c.Exchange1) Then
            c.zn = CInt(c.exchange1)
        End If
    End Sub
    ''' <summary>
    ''' Starts from the country's IARU zone. Only "K" stations without a country-specific zone are
    ''' refined, using the last character of the WPX prefix: 1, 2, 3, 4, 8 or 9 give 8, 5 or 0 give
    ''' 7, and anything else gives 6. An empty prefix keeps the country zone.
    ''' </summary>
    Friend Function ConvertZone(ByRef c As Object) As Short
        Dim call_renamed As String
        ConvertZone = CShort(c.Country.IARUZone)
        With c
            If (.CountryPrefix = "K" And Not .Country.IsSpecificIARUZone) Then
                call_renamed = AlleRelCommon.WpxPrefixFromCall(.CallSign)
                If call_renamed = "" Then Exit Function

                Select Case Mid(call_renamed, Len(call_renamed))
                    Case "1", "2", "3", "4", "8", "9" : ConvertZone = 8
                    Case "5", "0" : ConvertZone = 7
                    Case Else : ConvertZone = 6
                End Select
            End If
        End With

    End Function
    ''' <summary>
    ''' Acts only in the DX contest. 9A contacts get zn 28, and other contacts get an empty exchange
    ''' box filled with their zone padded to two digits, so zone 8 shows "08". A box that already
    ''' holds text is left alone.
    ''' </summary>
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        ' this gets called when spacebar is pressed.  Gives the contest module a change to
        ' replace what is in the exchange window with a default value
        If Is9ADX() Then
            If c.CountryPrefix = "9A" Then
                c.zn = 28
            ElseIf Len(ExchTextBox.Text) = 0 Then
                ExchTextBox.Text = Format(ConvertZone(c), "00")
                AlleRelCommon.Station.FocusWindow.SetForOverwrite(ExchTextBox, "")
            End If
        End If
        Exit Sub
    End Sub
    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)
        ' this gets called when a callsign is entered so that the sent number can be
        ' incremented, or taken from the current dupe contact
        ' call with a blank contactinfo class to get a default for a new contact
        ' this would be called when the user enters a dupe (an existing callsign)

    End Sub
    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub
    ''' <summary>
    ''' Builds Major.Minor.Revision and leaves out the Build number.
    ''' </summary>
    Friend Overrides Function Version() As String
        Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function
    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        SpotInfo = ""
    End Function
    ''' <summary>
    ''' Gives 1 for the CW contest and 99 otherwise. CabrilloString itself builds lines only for the
    ''' DX contest.
    ''' </summary>
    Friend Overrides Function CabrilloFormat() As Short
        If Is9ACW() Then
            CabrilloFormat = 1
            Exit Function
        End If
        CabrilloFormat = 99
    End Function
    ''' <summary>
    ''' Gives the exchange hint: "#" for a serial in the CW contest, "Abbr" for 9A operators in the
    ''' DX contest, and otherwise the operator's own IARU zone.
    ''' </summary>
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        If Is9ACW() Then
            DefaultContestExchange = "#"
        Else
            If AlleRelCommon.Station.MyCountry.CountryPrefix = "9A" Then
                DefaultContestExchange = "Abbr"
            Else
                DefaultContestExchange = CStr(api.IARUZone)
            End If
        End If

    End Function
    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        'Determine if the callsign may be worked again on a new band or mode.  This is 
        'dependent on the contest rules

        IsWorkable = True
    End Function
    Friend Overrides Function SpecialInstructions() As String
        SpecialInstructions = ""
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        'return a string with the where clause that determines a dupe for the specific switch
        DupeSqlString = ""
    End Function
    ''' <summary>
    ''' Formatting and re-parsing dte drops its time of day. Weekday counted from Saturday gives 1
    ''' for Saturday through 7 for Friday, so subtracting it lands on the Friday before the latest
    ''' Saturday on or before dte. Adding about 1.583 days, or 1 day plus 14/24, gives that Saturday
    ''' near 14:00. In the CW branch 1.58333 days falls about 0.3 seconds short of 14:00.
    ''' </summary>
    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        If Is9ACW() Then
            Return System.DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + System.DateTime.FromOADate(1.58333).ToOADate)

        Else
            Return System.DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1 + 14 / 24)
        End If
    End Function
    ''' <summary>
    ''' CW contest: ends exactly one day after its start, on Sunday. DX contest: 1.99930555 days is
    ''' 47 hours 59 minutes, so a Saturday 14:00 start ends Monday at 13:59.
    ''' </summary>
    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        If Is9ACW() Then
            Return System.DateTime.FromOADate(StartOfContest(dte).ToOADate + 1)
        Else
            Return StartOfContest(dte).AddDays(1.9993055555555557)
        End If
    End Function
    ''' <summary>
    ''' The CW contest counts each multiplier once per band; the DX contest counts it again on each
    ''' mode of a band.
    ''' </summary>
    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        If Is9ACW() Then
            IsMultPer = MultPer.Onceperband
        Else
            IsMultPer = MultPer.OncePerBandAndMode
        End If

    End Function
    Friend Overrides Function MinimumOffTime() As Short
        If Is9ACW() Then
            MinimumOffTime = 60
        Else
            MinimumOffTime = 30
        End If
    End Function
    Friend Overrides Function UsesWAECountries() As Boolean
        UsesWAECountries = True
    End Function
    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        SetSentTimeForContact = ""
    End Function

    ''' <summary>
    ''' Points are multiplied by the sum of all three multiplier counts. Example: 500 points with 40
    ''' and 25 multipliers gives 500 × 65 = 32500.
    ''' </summary>
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        Return PointTotal * (Mult1Count + mult2Count + Mult3Count)
    End Function
    ''' <summary>
    ''' The number of names matches Nummults: one for the CW contest and two for the DX contest, the
    ''' second name depending on the operator's country.
    ''' </summary>
    Friend Overrides Function ScoreSummaryMultNames() As String

        If Is9ACW() Then
            Return "DX"
        End If

        If AlleRelCommon.Station.MyCountry.CountryPrefix = "9A" Then
            Return "ITU,DX"
        Else
            Return "ITU,LP"
        End If

    End Function
    ''' <summary>
    ''' Produces a line only for the DX contest. The fields are padded to fixed widths: own call,
    ''' sent RST, the last space-separated token of the configured sent exchange, their call,
    ''' received RST, and the last token of RcvdExch.
    ''' </summary>
    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        CabrilloString = ""
        If Is9ADX() Then

            Dim i As New List(Of String)
            i.Add(api.StrPad(api.MyCall, 15))
            i.Add(api.StrPad(c.SNT, 5))
            i.Add(api.StrPad(AlleRelCommon.LastToken(api.ContestSentExch, " "), 6))

            i.Add(api.StrPad(c.Callsign, 15))
            i.Add(api.StrPad(c.RCV, 5))

            i.Add(api.StrPad(AlleRelCommon.LastToken(RcvdExch(c), " "), 6))


            CabrilloString = String.Concat(i)
            If Len(CabrilloString) > 0 Then
                ' When IsMultiOneOrTwo holds, Run1Run2 minus one is appended, so a Run1Run2 of 2
                ' adds a trailing "1".
                If api.IsMultiOneOrTwo() Then
                    CabrilloString = CabrilloString & c.Run1Run2 - 1
                End If
            End If

        End If
    End Function
    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        ' returns a generic string which a module can use in a contest where
        ' the "normal" callsign/rcvd number/etc... does not apply.  In sweeptakes
        ' contests (in the US) a callsign isn't normally used.  Instead some sort
        ' of sweeps #.  The sweeps # can be contained in a shortstring class along
        ' with a generic label "Sweeps #".  The label will go in the window column
        ' label, and the sweeps # in the value field.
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
        'Empty
    End Sub
    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
        'Empty
    End Sub
    ''' <summary>
    ''' Both checks compare api.ContestName exactly. Any other name makes both false, so Is9ACW-Else
    ''' branches treat it like the DX contest while code guarded by Is9ADX does nothing.
    ''' </summary>
    Friend Function Is9ACW() As Boolean
        Return api.ContestName = "9ACW"
    End Function
    Friend Function Is9ADX() As Boolean
        Return (api.ContestName = "9ADX")
    End Function
    ''' <summary>
    ''' Reads the lookup keys of type '9ADX', the same type QsoErrorString validates 9A exchanges
    ''' against.
    ''' </summary>
    Friend Overrides Function ExchLookupQuery() As String
        Return "Select Key from lookup where type = '9ADX'"
    End Function
    Friend Overrides Function SCPTextBoxName() As String
        Return "EXCHANGE1"
    End Function

End Class
End Namespace
