' Supplies the scoring, validation, logging and export rules for the RSGB ROLO contest and four
' Bulgarian contests behind one contest-plugin class. Initialize must run first because it stores
' the api object that every later member reads; after that, each override branches on
' api.ContestName through IsROPOCO, IsLZDOMESTIC and IsLZBALCHIK. ROPOCO contacts carry a locator,
' earn a fixed ten points and are checked against one frequency range. The other contests carry a
' three-digit numeric exchange and treat a repeat contact as a dupe only within a period from
' LZTimeValue. That period is cached in a Static variable that ComputePoints, IsWorkable and
' LogInfo all share.
Namespace AlleRel.Net
Friend Class CROPOCO

    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            ' Multipliers are shown by section, although Nummults returns 0 and every
            ' MultSqlString variant returns "EXIT".
            MultWindowType = "SECTION"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef InterfaceApi As ContestPlugInAPI)

        api = InterfaceApi

        ' The same class registers all five contests here, so every contest-specific difference
        ' later in the file has to be selected by comparing api.ContestName with these first
        ' arguments.
        api.AddChgContest("ROPOCO", "RSGB ROLO", "RSGB-ROLO", "Both", 2, "N/A", "N/A", "N/A", 1, 1, "3.0")
        api.AddChgContest("LZOPEN", "Bulgarian Federation Open and LZ Sprint", "LZ-OPEN", "CW", 4, "N/A", "N/A", "N/A", 1, 1, "3.0")
        api.AddChgContest("LZDOMESTIC", "Bulgarian Federation Open Domestic", "LZ-OPEN-DOMESTIC", "Both", 4, "N/A", "N/A", "N/A", 1, 1, "3.0")
        api.AddChgContest("LZFIELD60", "LZ FIELD60", "LZ-FIELD60", "CW", 4, "N/A", "N/A", "N/A", 1, 1, "3.0")
        api.AddChgContest("LZBALCHIK", "Balchik-Waves-Friends contest", "LZBALCHIK", "Both", 4, "N/A", "N/A", "N/A", 1, 1, "3.0")

        UsesDigitalTimeRoutine = False

    End Sub

    Friend Overrides Function SelfSpotAllowed() As Boolean
        ' Self-spotting stays off for every contest except ROPOCO.
        SelfSpotAllowed = False
        If IsROPOCO() Then
            SelfSpotAllowed = True
        End If
    End Function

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
        Nummults = 0
    End Function

    ''' <summary>
    ''' Gets the points for one contact. ROPOCO bypasses the dupe check entirely and always scores
    ''' 10, uppercasing the received locator as a side effect. Every other contest scores 0 when the
    ''' dupe check finds the call inside the LZTimeValue period. Otherwise LZBALCHIK scores 2 for a
    ''' running contact and 3 for a search-and-pounce one, and the remaining contests score 1.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c) As Integer

        Dim Mode As String = ""
        If IsROPOCO() Then
            ComputePoints = 10
            c.MiscText = SharedCode.UCase(c.MiscText)
            ShowInfoStatus("Sent exchange is:  " & LastQSOExchange())
        Else
            ' Only these two contests pass the contact's mode to the dupe check; the others pass
            ' an empty string.
            If IsLZDOMESTIC() Or IsLZBALCHIK() Then
                Mode = c.Mode
            End If

            'Dupe check
            If IsDupeQSOMinutesAgo(c.Callsign, c.Freq, c.Timestamp, LZTimeValue, False, True, False, Mode) Then
                Return 0
            End If

            If IsLZBALCHIK() Then
                ' When c.ZN is 0, the run state is read from the Run button of entry window 1
                ' instead of from the contact's own IsRunQSO flag.
                If c.ZN = 0 Then
                    If Station.EntryWindowFor(1).btnRun.Checked Then
                        ComputePoints = 2
                    Else
                        ComputePoints = 3
                    End If
                Else
                    If c.IsRunQSO Then
                        ComputePoints = 2
                    Else
                        ComputePoints = 3
                    End If
                End If
            Else
                ComputePoints = 1
            End If
        End If

    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

    End Sub


    'Returns the received exchange on this contact
    Friend Overrides Function RcvdExch(ByRef c) As String
        ' For ROPOCO this field holds the sent locator, because QsoErrorString copies
        ' LastQSOExchange into it.
        RcvdExch = c.Exchange1
    End Function

    'Returns the sent exchange
    Friend Overrides Function SentExch(ByRef c) As String
        SentExch = api.ContestSentExch()
    End Function

    'Returns the section field name if an adif exchange
    Friend Overrides Function SectionADIFName() As String
        SectionADIFName = "SECT"
    End Function

    'Returns multiplier value sql string.
    Friend Overrides Function MultSqlString(ByRef c) As String
        MultSqlString = "EXIT"
    End Function

    Friend Overrides Function MultSqlString2(ByRef c) As String
        MultSqlString2 = "EXIT"
    End Function

    Friend Overrides Function MultSqlString3(ByRef c) As String
        MultSqlString3 = "EXIT"
    End Function

    Friend Function IsMultsPerBand() As Boolean
        IsMultsPerBand = True
    End Function

    ''' <summary>
    ''' Returns an error text, or an empty string when the contact is valid. Each test overwrites
    ''' the previous message, so the last failing test wins. For a non-ROPOCO "12A", the length test
    ''' fails first, then the numeric test replaces its text with "Exchange must begin with 3
    ''' numbers". "001AB" passes every test.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c) As String
        'Is Locator code given
        QsoErrorString = ""
        If IsROPOCO() Then
            ' A locator shorter than six characters is rejected. An empty one then gets the more
            ' specific "Missing" text, and a wrong frequency overrides both.
            If Len(c.MiscText) < 6 Then
                QsoErrorString = "Locator Code Length Error"
            End If
            If Len(c.MiscText) = 0 Then
                QsoErrorString = "Missing Locator Code"
            End If

            'Freq
            If c.Freq < 3500.0 Or c.Freq > 4000.0 Then
                QsoErrorString = "QSO on wrong band"
            End If

            ' Even an invalid ROPOCO contact gets the last sent exchange stored as its sent
            ' locator before returning.
            c.Exchange1 = LastQSOExchange()
            Exit Function
        End If

        'Is Exch Given
        If Len(c.MiscText) = 0 Then
            ' An empty exchange never keeps this message, because the two tests below fail on it
            ' too, and IsNumeric of an empty string is False.
            QsoErrorString = "Missing Received exchange"
        End If
        'Length is 4 or five or 6
        If Len(c.MiscText) < 4 Or Len(c.MiscText) > 6 Then
            QsoErrorString = "4 to 6 character Exch needed"
        End If
        'First three are numeric
        If Not IsNumeric(Left(c.MiscText, 3)) Then
            QsoErrorString = "Exchange must begin with 3 numbers"
        End If
    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c) As String
        CreateKeysSQLString = " "
    End Function

    'Sets LogInfo Items and Column widths
    Friend Overrides Sub LogInfo(ByRef ContestObj As Object)
        Dim s As LogItems = CType(ContestObj, LogItems)
        ' Column widths are listed in display order; the Mode column appears only for the two
        ' contests whose dupe checks depend on mode.
        If IsROPOCO() Then
            s.Add(LogItem.LogItemNameType.Timestamp, 1500)
            s.Add(LogItem.LogItemNameType.CallSign, 1200)
            s.Add(LogItem.LogItemNameType.Frequency, 900)
            s.Add(LogItem.LogItemNameType.SentReport, 500)
            s.Add(LogItem.LogItemNameType.ReceiveReport, 500)
            s.Add(LogItem.LogItemNameType.Exchange1, 1200)
            s.Add(LogItem.LogItemNameType.MiscText, 1200)
            s.Add(LogItem.LogItemNameType.Points, 600)
        Else
            s.Add(LogItem.LogItemNameType.Timestamp, 1500)
            s.Add(LogItem.LogItemNameType.CallSign, 1200)
            s.Add(LogItem.LogItemNameType.Frequency, 900)
            If IsLZDOMESTIC() Or IsLZBALCHIK() Then s.Add(LogItem.LogItemNameType.Mode, 500)
            'Sent and Rcvd exchange
            s.Add(LogItem.LogItemNameType.SentNR, 1000)
            s.Add(LogItem.LogItemNameType.Exchange1, 500)
            s.Add(LogItem.LogItemNameType.MiscText, 1000)
            s.Add(LogItem.LogItemNameType.Points, 500)
        End If

        ' The loop keeps calling LZTimeValue, and so keeps showing its prompt, until the operator
        ' enters a usable period, so LZDOMESTIC always has a nonzero cached value once the log is
        ' set up.
        If api.ContestName = "LZDOMESTIC" Then
            Dim i As Short
            Do While i = 0
                i = LZTimeValue()
            Loop
        End If
    End Sub

    'Returns frame text
    Friend Overrides Function FrameText(ByRef c) As String
        If IsROPOCO() Then
            FrameText = "Snt       Rcv    Locator-Code"
        Else
            FrameText = "Snt       Rcv Exchange"
        End If
    End Function

    'Specifies Entry Windows Input fields
    Friend Overrides Sub EntryWindowInfo(ByRef ConObj As Object)
        Dim s As LogItems = CType(ConObj, LogItems)
        ' ROPOCO entry needs both signal reports plus the locator; the other contests need only
        ' the sent number and the received exchange.
        If IsROPOCO() Then
            s.Add(LogItem.LogItemNameType.SNTText, 600)
            s.Add(LogItem.LogItemNameType.RCVText, 600)
            s.Add(LogItem.LogItemNameType.MiscText, 1500)
        Else
            s.Add(LogItem.LogItemNameType.SntNrText, 600)
            s.Add(LogItem.LogItemNameType.MiscText, 1500)
        End If
    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c, ByRef ExchTextBox)

    End Sub


    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        ' For the numbered contests, pressing space fills the sent exchange with the first three
        ' characters of the last sent exchange, except while a contact is being re-edited.
        If IsROPOCO() Then Exit Sub
        If ReEditRadioNr Then Exit Sub
        c.Exchange1 = Left(LastQSOExchange(), 3)
    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)
        Exit Sub
    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef ConObj As Object)

    End Sub

    Friend Overrides Function Version() As String
        Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c) As String
        SpotInfo = ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        ' Both branches currently choose the same format code.
        If IsROPOCO() Then
            CabrilloFormat = 99
        Else
            CabrilloFormat = 99
        End If
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci) As String
        ' This compares the ContestName of the passed object instead of using IsROPOCO. A station
        ' grid of exactly six characters becomes the default; any other length leaves a
        ' placeholder text.
        If ci.ContestName = "ROPOCO" Then
            If Station.GridSquare.Length = 6 Then
                DefaultContestExchange = Station.GridSquare
            Else
                DefaultContestExchange = "GridSq"
            End If
        Else
            DefaultContestExchange = "#"
        End If
    End Function

    'True if its ok
    Friend Overrides Function IsWorkable(ByRef c) As Boolean

        ' NextClean is Static, so it keeps the time of the last spot sweep across calls.
        Static NextClean As Long
        Dim Mode As String = ""
        If IsROPOCO() Then
            Return True
        ElseIf c.callsign = "" Then
            Dim RemoveSpots As Boolean
            IsWorkable = True
            ' The sweep runs only when more than 29000 TimeGetTime units have passed since the
            ' previous one. It clears the dupe flag on every spot whose call is no longer a dupe
            ' within the LZTimeValue period.
            If TimeGetTime() - NextClean > 29000 Then
                RemoveSpots = False
                PacketManager.Col.ForEach(Sub(ps)
                                              If ps.IsDupe = True Then
                                                  ReleaseControl("NotCW", False)
                                                  If Not IsLZDOMESTIC() And Not IsLZBALCHIK() Then
                                                      If Not IsDupeQSOMinutesAgo(ps.CallSign, ps.Freq, GMTNow(), LZTimeValue()) Then
                                                          RemoveSpots = True
                                                          ps.IsDupe = False
                                                      End If
                                                  Else
                                                      ' For LZDOMESTIC and LZBALCHIK, the spot's own mode
                                                      ' is passed so that the recheck matches the
                                                      ' mode-aware scoring.
                                                      If Not IsDupeQSOMinutesAgo(ps.CallSign, ps.Freq, GMTNow(), LZTimeValue(), , , , ps.Mode) Then
                                                          RemoveSpots = True
                                                          ps.IsDupe = False
                                                      End If
                                                  End If

                                              End If
                                          End Sub)

                NextClean = TimeGetTime()

                ' The spot display is refreshed only when at least one flag was cleared.
                If RemoveSpots = True Then Station.RaiseSpotsRefreshed()

            End If
            If c.Callsign = "" Then Exit Function
        Else
            If IsLZDOMESTIC() Or IsLZBALCHIK() Then Mode = c.Mode
            ' The dupe check's seventh argument is True only for the contact currently in focus,
            ' and False for any other call.
            If Station.FocusContact.CallSign = c.callsign Then
                If IsDupeQSOMinutesAgo(c.Callsign, c.Freq, GMTNow, LZTimeValue(), False, True, True, Mode) Then
                    Return False
                Else
                    Return True
                End If
            Else
                If IsDupeQSOMinutesAgo(c.Callsign, c.Freq, GMTNow, LZTimeValue(), False, True, False, Mode) Then Return False
                Return True
            End If
        End If
    End Function


    Friend Overrides Function DupeSqlString(ByRef c) As String
        DupeSqlString = ""
    End Function

    'Returns the date and time this contest starts given a date within the contest
    'Used at contest change or when scoreboard info changes to a contest
    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' Weekday with Sunday as the first day returns 1 for Sunday. Subtracting it and adding 1
        ' therefore lands on the Sunday on or before dte, and 19/24 adds 19:00. Example: a
        ' Wednesday has weekday 4, so the result is 3 days earlier at 19:00.
        If IsROPOCO() Then
            StartOfContest = Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Sunday) + 1 + 19 / 24)
        Else
            ' With Saturday as the first day, Saturday is 1 and Sunday is 2, so adding 2 lands on
            ' a Sunday at 00:00. A Saturday moves forward one day, a Sunday stays put, and a
            ' Monday moves back one day.
            StartOfContest = Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 2 + 0 / 24)
        End If

    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        If IsROPOCO() Then
            ' ROPOCO lasts 1.5 hours from its start, ending at 20:30; the others last 15 hours,
            ' ending at 15:00.
            EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate + 1.5 / 24)
        Else
            EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate + 15 / 24)
        End If
    End Function


    Friend Overrides Function IsMultPer(ByRef m As Short) As IContest.MultPer
        IsMultPer = IContest.MultPer.Onceperband
    End Function

    'Defines rules for automatically assigning off times.
    Friend Overrides Function MinimumOffTime() As Short
        MinimumOffTime = 30
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        UsesWAECountries = False
    End Function

    'Returns a SentTime if called for otherwise returns ""
    Friend Overrides Function SetSentTimeForContact(ByRef c) As String
        SetSentTimeForContact = ""
    End Function

    'Returns the contest score.
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' Multiplier counts are ignored, so the score is the plain point total, which matches
        ' ScoreSqlString summing the points column.
        ComputeScore = PointTotal
    End Function

    'Returns Score SQL string
    Friend Overrides Function ScoreSqlString() As String

        ScoreSqlString = "Sum(points) as TotalScore"

    End Function

    'Returns colums head names for mulitpliers used in score summary
    Friend Overrides Function ScoreSummaryMultNames() As String
        Return ""
    End Function

    ''' <summary>
    ''' Builds a fixed-width QSO line. For ROPOCO, the sent locator is in Exchange1 and the received
    ''' locator in MiscText, each padded to 11 characters between the 13-character call fields and
    ''' 3-character reports.
    ''' </summary>
    Friend Overrides Function CabrilloString(ByRef c) As String
        Dim szOut As String
        If IsROPOCO() Then
            szOut = api.StrPad(api.MyCall, 13)
            szOut = szOut & api.StrPad(c.SNT, 3)
            szOut = szOut & api.StrPad(c.Exchange1, 11)
            szOut = szOut & api.StrPad(c.Callsign, 13)
            szOut = szOut & api.StrPad(c.RCV, 3)
            szOut = szOut & api.StrPad(c.MiscText, 11)
        Else
            szOut = api.StrPad(api.MyCall, 13)
            ' The sent serial is zero-padded to three digits, so a SentNR of 7 is written as 007.
            szOut = szOut & Format(c.SentNR, "000") & " " & api.StrPad(c.Exchange1, 9)
            szOut = szOut & api.StrPad(c.Callsign, 13)
            ' The received text is padded to 11 characters, and its first three and last nine
            ' characters are written separated by a space.
            szOut = szOut & Left(api.StrPad(c.MiscText, 11), 3) & " " & Right(api.StrPad(c.MiscText, 11), 9)
        End If
        If Len(szOut) > 0 Then
            If api.IsMultiMulti Then
                szOut = szOut & c.ContactNetworkedCompNr
            End If
            If api.IsMultiOneOrTwo Then
                ' For multi-one and multi-two entries, Run1Run2 minus one is appended, so a value
                ' of 1 writes 0.
                szOut = szOut & c.Run1Run2 - 1
            End If
        End If
        Return szOut
    End Function

    Friend Overrides Function GenericPrintString(ByRef c) As String
        Dim S As String = ""
        If IsROPOCO() Then
            S = S & Format(c.Timestamp, "yyyyMMdd")
            S = S + " " + Format(c.Timestamp, "HHmm")
            ' The frequency is formatted to one decimal place and right-aligned in nine columns to
            ' match the header, so 3550 becomes four spaces followed by 3550.0.
            S = S & Space(9 - Len(Format(c.Freq, "0.0"))) & Format(c.Freq, "0.0")
            S = S & " " & Left(c.Mode & Space(4), 4)
            S = S & " " & Station.MyCall & Space(12 - Len(Station.MyCall))
            S = S & Space(4 - Len(Left(c.SNT, 3))) & Left(c.SNT, 3)
            ' Unlike the Cabrillo line, this order prints MiscText in the sent column and
            ' Exchange1 in the received column.
            S = S & "  " & Trim(c.MiscText) & Space(12 - Len(Trim(c.MiscText)))
            S = S & "  " & c.Callsign & Space(15 - Len(c.Callsign))
            S = S & Space(4 - Len(Left(c.RCV, 3))) & Left(c.RCV, 3)
            S = S & "  " & Trim(c.Exchange1) & Space(12 - Len(Trim(c.Exchange1)))
            S = S & " " & c.Points
        Else
            S = S & Format(c.Timestamp, "yyyyMMdd")
            S = S + " " + Format(c.Timestamp, "HHmm")
            S = S & Space(9 - Len(Format(c.Freq, "0.0"))) & Format(c.Freq, "0.0")
            S = S & " " & Left(c.Mode & Space(4), 4)
            S = S & " " & Station.MyCall & Space(12 - Len(Station.MyCall))
            S = S & " " & Format(c.SentNR, "000")
            ' CInt on the first three characters relies on QsoErrorString having required them to
            ' be numeric. Formatting then restores leading zeros, so "042AB" prints as 042.
            S = S & "  " & Format(CInt(Left(c.MiscText, 3)), "000")
            S = S & "  " & c.Callsign & Space(15 - Len(c.Callsign))
            S = S & "  " & Format(CInt(Left(c.Exchange1, 3)), "000")
            S = S & " " & c.Points
        End If

        GenericPrintString = S
    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        Return False
    End Function

    Friend Overrides Function GenericPrintStringHeader() As String
        ' The column positions in this header line up with the spacing built by
        ' GenericPrintString.
        GenericPrintStringHeader = "Date     Time   Freq   Mode MyCall       RST  Snt           Call            RST  Rcvd         Pts"
    End Function

    Friend Overrides Function MultiplierBands() As Short
        Return kAllHFContestBands
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c)

    End Sub

    Friend Function IsROPOCO() As Boolean
        Return api.ContestName = "ROPOCO"
    End Function

    Friend Function IsLZDOMESTIC() As Boolean
        Return api.ContestName = "LZDOMESTIC"
    End Function

    Friend Function IsLZBALCHIK() As Boolean
        Return api.ContestName = "LZBALCHIK"
    End Function

    ''' <summary>
    ''' Returns the dupe period used by the dupe checks: 60 for LZFIELD60, 30 for every other
    ''' contest except LZDOMESTIC, and the operator's entry for LZDOMESTIC. A value from 5 to 250 is
    ''' cached in CurrentTime and returned on later calls without prompting.
    ''' </summary>
    Friend Function LZTimeValue() As Short
        Static CurrentTime As Short = 0
        LZTimeValue = 30
        If api.ContestName = "LZDOMESTIC" Then
            If CurrentTime = 0 Then
                Dim LZTime As String
                LZTime = InputBox("Input the QSO reset time period (5 to 250)", "LZ Domestic Time Period", CStr(30))
                ' A cancelled or non-numeric entry returns 0 and leaves the cache empty, so the
                ' next call prompts again.
                If LZTime <> "" AndAlso IsNumeric(LZTime) Then
                    ' Over 18 characters, above the Short range, last three digits zero, or last
                    ' three digits above 250 all become 250. For example, "1000" gives 250 and "300" gives 250.
                    If LZTime.Length > 18 OrElse CDbl(LZTime) > Short.MaxValue OrElse CLng(Right(LZTime, 3)) = 0 OrElse CInt(Right(LZTime, 3)) > 250 Then
                        CurrentTime = 250
                    Else
                        CurrentTime = CShort(LZTime)
                    End If
                    ' Entries such as "4" fall outside the 5 to 250 range, so the cache is reset
                    ' and 0 is returned. An entry of "120" is kept as 120.
                    If CurrentTime > 4 AndAlso CurrentTime < 251 Then
                        LZTimeValue = CurrentTime
                    Else
                        CurrentTime = 0
                        LZTimeValue = 0
                    End If
                Else
                    LZTimeValue = 0
                End If
            Else
                LZTimeValue = CurrentTime
            End If
        ElseIf api.ContestName = "LZFIELD60" Then
            LZTimeValue = 60
        End If
    End Function

    Friend Overrides Function SpecialInstructions() As String
        SpecialInstructions = ""
        ' Only LZBALCHIK gives a reminder; every other contest gets an empty string.
        If IsLZBALCHIK() Then Return "Do not forget to enter your LZ-district (2 letters abbreviation) in the LOCATION line in Cabrillo file!"
    End Function

    Friend Overrides Sub NameChanged(ByRef c, ByRef NameTextBox)

    End Sub

End Class
End Namespace
