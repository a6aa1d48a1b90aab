' Implements a contest plug-in that the host drives through IContest overrides. It registers the
' contest, lays out the entry and log columns, parses and validates exchanges, fills the exchange
' box from earlier logs, scores contacts and builds the SQL filters used for multipliers. Most
' rules fork on IsMeSPLO, which derives the operator's oblast from the own call, and on IsSPLO,
' which does the same for a worked station through IsRus and OblastFor. SP or LO operators score
' points times per-band country and oblast multipliers. Other operators score grid-distance points
' plus fixed bonuses for SP or LO stations. Initialize must run first, because it sets the api
' field that the other members call through.
Namespace AlleRel.Net
Class CDZCUP
    Inherits IContest
#Region "IContest"
    ''' <summary>
    ''' Set on the first EntryWindowInfo call so the country-file notice appears at most once per
    ''' instance; it is set before the early return, so a skipped notice is never retried.
    ''' </summary>
    Private DoItOnce As Boolean = False

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            ' SP or LO operators get the oblast multiplier window; everyone else gets the RDACSPLO
            ' window, the same table QsoErrorString validates against.
            If IsMeSPLO() Then
                Return "Oblast"
            Else
                Return "RDACSPLO"
            End If
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        ' Every later member reaches the host through this api field, so nothing else may run
        ' before Initialize.
        api = interface_Renamed
        api.AddChgContest("DZCUP", "UA1DZ Cup", "Russian Memorial Cup ALRS-UA1DZ", "Both", 3, "CountryPrefix", "Sect",
                          "N/A", 1, 1, "3.0")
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


    Friend Overrides Function SetSentExch(ByRef Astr As Object) As String
        ' Takes the six characters starting at column 49 of the fixed-column line; SetRcvdExch
        ' reads the same layout.
        Return Mid(Astr, 49, 6)
    End Function


    Friend Overrides Sub SetRcvdExch(ByRef Astr As String, ByRef c As Object)
        ' The worked call is the trimmed 13 characters from column 56, and the exchange is the
        ' trimmed 6 characters from column 74.
        c.Callsign = Trim(Mid(Astr, 56, 13))
        If IsMeSPLO() Then
            c.Exchange1 = Trim(Mid(Astr, 74, 6))
            c.Sect = c.Exchange1
        Else
            ' Val keeps any leading number in NR and yields 0 when the text starts with a letter,
            ' as a grid does.
            c.Exchange1 = Trim(Mid(Astr, 74, 6))
            c.NR = Val(c.Exchange1)
        End If

    End Sub

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Matches the multiplier columns LogInfo shows: two for SP or LO operators, three otherwise.
    ''' </summary>
    Friend Overrides Function Nummults() As Short
        If IsMeSPLO() Then
            Return 2
        Else
            Return 3
        End If
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        Return api.ContestSentExch
    End Function
    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        If IsSPLO(c) Then
            Return c.Sect
        Else
            Return c.Exchange1
        End If
    End Function
    ''' <summary>
    ''' Points depend on who the operator is. An SP or LO operator gets 0 for SP or LO stations
    ''' signing /P, /A or /M and 5 for other SP or LO stations. Other contacts score 5 in the own
    ''' square, distance points with any other four-character exchange, and 0 otherwise. Other
    ''' operators get bonuses plus square or distance points.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        Dim d As Double
        Dim Points As Integer = 0
        ' Blank or partial calls score nothing and leave c untouched.
        If Len(c.Callsign) < 3 Then Return 0

        If IsMeSPLO() Then
            If IsSPLO(c) And Right(c.Callsign, 2) = "/P" Then
                Points = 0
            ElseIf IsSPLO(c) And Right(c.Callsign, 2) = "/A" Then
                Points = 0
            ElseIf IsSPLO(c) And Right(c.Callsign, 2) = "/M" Then
                Points = 0
            ElseIf IsSPLO(c) Then
                Points += 5
            ElseIf Len(c.Exchange1) = 4 Then
                ' A contact in the operator's own four-character square scores a flat 5 and never
                ' reaches the logarithm.
                If Left(api.MyGridSquare(), 4) = c.Exchange1 Then
                    Points += 5
                Else
                    c.GridSquare = c.Exchange1
                    d = c.KMDistance(api.MyGridSquare)
                    ' Example: d = 1000 km gives log10 = 3 and Math.Round(30) = 30; adding 0.5
                    ' gives 30.5, which CInt rounds to the even 30. For d = 1259 km the value is
                    ' about 31.0, so 31.5 becomes 32.
                    Points += CInt(Math.Round(10.0 * (Math.Log(d) / Math.Log(10))) + 0.5)
                End If
            End If
        Else
            ' The two hard-coded calls add 100 on top of whatever else they earn.
            If c.Callsign = "UA1DZ" Or c.Callsign = "R1DZ" Then
                Points += 100
            End If
            If IsSPLO(c) Then
                ' A special station is placed in a fixed square so the own-square test below can
                ' apply to it. It earns 50 plus 300 times c.IsMultiplier3.
                c.GridSquare = "KO59"
                Points = Points + 50 + c.IsMultiplier3 * 300
            End If

            c.Sect = c.Exchange1

            ' c.GridSquare holds either the fixed square set above or the value Exchange1Changed
            ' stored. A match adds 5 and skips the distance term. Example: a special station
            ' worked from that same square scores 50 + 5, plus any multiplier bonus.
            If Left(api.MyGridSquare(), 4) = c.GridSquare Then
                Points += 5
                Return Points
            End If
            ' Only a four-character exchange is treated as a grid, so a two-letter section from a
            ' special station adds no distance points.
            If Len(c.Exchange1) = 4 Then
                c.GridSquare = c.Exchange1
                d = c.KMDistance(api.MyGridSquare)
                Points += CInt(Math.Round(10.0 * (Math.Log(d) / Math.Log(10))) + 0.5)
            End If
        End If

        Return Points
    End Function

    Friend Overrides Function SectionADIFName() As String
        Return "RDA"
    End Function

    ''' <summary>
    ''' A short call yields an empty string, and operators outside SP and LO get the literal EXIT.
    ''' An SP or LO operator gets a filter on country prefix and band. Single quotes are doubled so
    ''' the value stays one SQL literal.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        Dim returnstring As String = "EXIT"
        Dim SearchString As String = ""

        If Len(c.Callsign) < 3 Then Return SearchString ' stop processing if there's no reasonable callsign to work with

        If IsMeSPLO() Then
            returnstring = "CountryPrefix = '" & Replace(c.CountryPrefix, "'", "''") & "'"
            returnstring = returnstring & " and band = " & uNum(BandFor(c.Freq))
        End If

        Return returnstring
    End Function

    ''' <summary>
    ''' For an SP or LO operator, a Russian contact gives a filter on section and band. For other
    ''' operators, a special station gives a filter on call, band and mode. All remaining cases
    ''' return EXIT, and short calls return an empty string.
    ''' </summary>
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        Dim returnstring As String = "EXIT"
        Dim SearchString As String = ""

        If Len(c.Callsign) < 3 Then Return SearchString ' stop processing if there's no reasonable callsign to work with

        If IsMeSPLO() Then
            If IsRus(c) Then
                returnstring = "Sect = '" & Replace(c.Sect, "'", "''") & "'"
                returnstring = returnstring & " and band = " & uNum(BandFor(c.Freq))
            End If
        Else
            If IsSPLO(c) Then
                returnstring = "Call = '" & Replace(c.CallSign, "'", "''") & "'"
                returnstring = returnstring & " and band = " & uNum(BandFor(c.Freq)) & " and Mode = '" & Replace(c.Mode, "'", "''") & "'"
            End If
        End If

        Return returnstring
    End Function

    ''' <summary>
    ''' Only operators outside SP and LO get this filter. It is for a special station's section and
    ''' has no band term, matching the once-per-contest rule IsMultPer reports for them.
    ''' </summary>
    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        Dim returnstring As String = "EXIT"
        Dim SearchString As String = ""

        If Len(c.Callsign) < 3 Then Return SearchString

        If Not IsMeSPLO() Then
            If IsSPLO(c) Then
                returnstring = "Sect = '" & Replace(c.Sect, "'", "''") & "'"
            End If
        End If

        Return returnstring
    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        Dim SpecificBand As Integer
        Dim ErrorString As String
        Dim ErrorString1 As String = ""

        ' MeterBandFor is first used as a truth test, so a zero result skips the band check; 160
        ' metres is rejected outright.
        If MeterBandFor(c.Freq) Then
            SpecificBand = MeterBandFor(c.Freq)
            Select Case SpecificBand
                Case 160
                    ErrorString1 = "No contest on this band!"
                    Return ErrorString1
            End Select
        End If

        ' The section comes from c.Sect when the operator is also SP or LO, and from the RDACSPLO
        ' lookup of the typed exchange otherwise. An empty result is an error except for the two
        ' hard-coded calls. A found value is written back to c.Sect.
        If IsSPLO(c) Then
            If IsMeSPLO() Then
                ErrorString = c.Sect
            Else
                ErrorString = api.ValidateViaLookup("RDACSPLO", c.Exchange1)
            End If
            If Len(ErrorString) = 0 Then
                If Not (c.Callsign = "UA1DZ" Or c.Callsign = "R1DZ") Then
                    ErrorString1 = "Missing/Invalid Section!"
                End If
            Else
                c.Sect = ErrorString
            End If
        Else

            ' Non-special stations must send exactly four characters that api.IsValidGrid accepts.
            If Len(c.Exchange1) <> 4 Then
                ErrorString1 = "4 character grid required!"
            Else
                If api.IsValidGrid(c.Exchange1, 4) = False Then
                    ErrorString1 = "Grid range is: AA00 - RR99"
                End If
            End If
        End If

        Return ErrorString1

    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        Return True
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        Return 99
    End Function


    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Dim CabrilloStr As String = ""
        ' api.StrPad sets fixed widths: own call 13, sent report 3 and sent exchange 4. Then come
        ' two spaces, worked call 13, received report 3 and received exchange 4.
        CabrilloStr = api.StrPad(api.MyCall, 13) & api.StrPad(c.SNT, 3) & api.StrPad(api.ContestSentExch, 4)
        CabrilloStr = CabrilloStr & "  " & api.StrPad(c.Callsign, 13) & api.StrPad(c.RCV, 3)
        CabrilloStr = CabrilloStr & api.StrPad(c.Exchange1, 4)
        Return CabrilloStr
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        ' SP or LO operators see the literal placeholder District. Others default to the first
        ' four characters of their own grid, the form ComputePoints compares against.
        If IsMeSPLO() = True Then
            Return "District"
        Else
            Return Left(api.MyGridSquare(), 4)
        End If
    End Function

    Friend Overrides Function FrameText(ByRef c As Object) As String
        Return " Snt         Rcv      Exch "
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim EntryWindowItems As LogItems = CType(CObj_Renamed, LogItems)
        EntryWindowItems.Add(LogItem.LogItemNameType.SNTText, 600)
        EntryWindowItems.Add(LogItem.LogItemNameType.RCVText, 600)
        EntryWindowItems.Add(LogItem.LogItemNameType.Exchange1Text, 900)
        Dim cc = New CountryClass

        Dim TmpStr As String
        ' If looking up the fixed call gives prefix RA, no notice is shown. Otherwise the
        ' country-file notice is shown in Russian for the listed home prefixes and in English
        ' elsewhere.
        If DoItOnce = False Then
            DoItOnce = True
            cc.FindCountry("UA1DZ")
            If cc.CountryPrefix = "RA" Then Return
            Select Case api.MyCountryPrefix()
                Case "UA", "UA2", "UA9", "EU", "UN", "ER"
                    TmpStr = "Для данного контеста необходимо загрузить файл cty-CQM.dat в меню Tools/Import List from downloaded file. " +
                             "После окончания контеста и отправки отчета не забудьте переключиться обратно на wl_cty.dat файл!"
                Case Else
                    TmpStr = "For this contest you need country file cty-CQM.dat loaded. Go to Tools/Import List from downloaded file. " +
                             "Do not forget to switch back to wl_cty.dat after the contest!"
            End Select
            MsgBox(TmpStr)
        End If
    End Sub

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim LogWindowItems As LogItems = CType(CObj_Renamed, LogItems)
        LogWindowItems.Add(LogItem.LogItemNameType.Timestamp, 1500)
        LogWindowItems.Add(LogItem.LogItemNameType.CallSign, 1200)
        LogWindowItems.Add(LogItem.LogItemNameType.Frequency, 900)
        LogWindowItems.Add(LogItem.LogItemNameType.SentReport, 500)
        LogWindowItems.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        LogWindowItems.Add(LogItem.LogItemNameType.Exchange1, 600)
        ' The multiplier columns shown match Nummults and the columns ScoreSqlString sums for each
        ' kind of operator.
        If IsMeSPLO() Then
            LogWindowItems.Add(LogItem.LogItemNameType.IsMultiplier1, 500)
            LogWindowItems.Add(LogItem.LogItemNameType.IsMultiplier2, 500)
        Else
            LogWindowItems.Add(LogItem.LogItemNameType.IsMultiplier2, 500)
            LogWindowItems.Add(LogItem.LogItemNameType.IsMultiplier3, 500)
        End If
        LogWindowItems.Add(LogItem.LogItemNameType.Points, 600)

    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

        If Len(c.Callsign) < 3 Then Exit Sub

        If IsMeSPLO() Then
            ' For a Russian contact, an oblast derived from its call takes precedence when one is
            ' found, and the typed text goes to GridSquare. A non-Russian contact's text goes to
            ' Sect.
            If IsRus(c) Then
                If OblastFor(c) <> "" Then c.Sect = OblastFor(c)
                c.GridSquare = ExchTextBox.Text
            Else
                c.Sect = ExchTextBox.Text
            End If
        Else
            ' Other operators store the text as Sect for special stations and as GridSquare for
            ' the rest, which ComputePoints compares with the own square.
            If IsSPLO(c) Then
                c.Sect = ExchTextBox.Text
            Else
                c.GridSquare = ExchTextBox.Text
            End If

        End If
    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean,
                                      ByRef ExchTextBox As Object, ByRef SectionTextBox As Object,
                                      ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)

        Dim i As Short

        'Likely just space filled by previous contacts...
        If Len(c.Callsign) < 3 Then Return

        ' A special station's exchange is reused from the Exchange1 column of an earlier entry for
        ' the same call. GetColumn is called again to fill the box.
        If IsSPLO(c) Then
            Dim tmp As String = DBSupport.GetColumn(c.Callsign, "Exchange1")
            If tmp <> "" Then
                ExchTextBox.Text = DBSupport.GetColumn(c.Callsign, "Exchange1")
            Else
                ' Call history is consulted only when the box is still empty and the call is not
                ' portable.
                If Len(ExchTextBox.Text) = 0 And Not IsPortable1(c) Then
                    If IsCallHistoryLookup Then
                        ExchTextBox.Text = Station.ActiveContact.CallHist.Sect
                    End If
                End If

                ' With no four-character text present, the oblast is derived from the call. The
                ' first true case wins, so fixed country prefixes, RI1AN and /ANT forms are tested
                ' before the general slash and digit rules.
                If Len(ExchTextBox.Text) <> 4 Then
                    Select Case True
                        Case c.Country.CountryPrefix = "R2F"
                            ExchTextBox.Text = "KA"
                        Case c.Country.CountryPrefix = "R1MV"
                            ExchTextBox.Text = "MV"
                        Case c.Country.CountryPrefix = "R1FJ"
                            ExchTextBox.Text = "FJ"
                        Case Left(c.Callsign, 5) = "RI1AN"
                            ExchTextBox.Text = "AN"
                        Case Right(c.Callsign, 4) = "/ANT" And (Left(c.Callsign, 1) = "R" Or IsRusU(c))
                            ExchTextBox.Text = "AN"
                        Case InStr(c.Callsign, "/") > 0
                            If Not IsPortable1(c) Then
                                ExchTextBox.Text = ""
                            Else
                                ' A portable call whose fourth character from the end is a slash
                                ' gets no oblast; that is a single character between two slashes
                                ' before the suffix. Other portable calls use the two characters
                                ' starting at the first digit.
                                If Mid(c.Callsign, Len(c.Callsign) - 3, 1) = "/" Then
                                    'ignore the /P
                                    ExchTextBox.Text = ""
                                Else
                                    For i = 1 To Len(c.Callsign)
                                        If IsNumeric(Mid(c.Callsign, i, 1)) Then Exit For
                                    Next i
                                    ExchTextBox.Text = DBSupport.ValidateInLookup("OBLAST", Mid(c.Callsign, i, 2), "", False)
                                End If
                            End If
                        Case Else
                            ' Looks up the two characters starting at the first digit in the
                            ' OBLAST table. For a call with no digit the loop leaves i one past
                            ' the end, so Mid yields an empty key.
                            For i = 1 To Len(c.Callsign)
                                If IsNumeric(Mid(c.Callsign, i, 1)) Then Exit For
                            Next i
                            ExchTextBox.Text = DBSupport.ValidateInLookup("OBLAST", Mid(c.Callsign, i, 2), "", False)
                    End Select
                End If
            End If
        Else
            'Non Special Callsign Stuff goes here.
            Dim tmp As String = DBSupport.GetColumn(c.Callsign, "Gridsquare")
            ' Non-special stations reuse the Gridsquare column from an earlier entry, or else call
            ' history for non-portable calls. No call-based derivation applies to them.
            If tmp <> "" Then
                ExchTextBox.Text = DBSupport.GetColumn(c.Callsign, "Gridsquare")
            Else
                If Len(ExchTextBox.Text) = 0 And Not IsPortable1(c) Then
                    If IsCallHistoryLookup Then
                        ExchTextBox.Text = Station.ActiveContact.CallHist.Sect
                    End If
                End If
            End If
        End If

        ' Puts the caret at the end of a filled two-character oblast or four-character grid.
        If Len(ExchTextBox.Text) = 2 Then
            ExchTextBox.SelectionStart = 2
        End If
        If Len(ExchTextBox.Text) = 4 Then
            ExchTextBox.SelectionStart = 4
        End If

    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)

    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub

    Friend Overrides Function Version() As String
        ' The build number is skipped, so the result reads Major.Minor.Revision.
        Return My.Application.Info.Version.Major & "." &
               My.Application.Info.Version.Minor & "." &
               My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        Dim retDate As Date
        Dim weekday As Integer
        ' With Saturday as day 1, Sunday is 2 and Friday is 7.
        weekday = DateAndTime.Weekday(dte, FirstDayOfWeek.Saturday)
        ' Subtracts the weekday and adds 2 days and 13 hours to the value uDate yields. Example:
        ' for a Sunday the day offset is 0, giving that Sunday at 13:00 when uDate's value is
        ' midnight. A Monday maps back to the previous Sunday. A Saturday gives +1, the following
        ' Sunday.
        retDate = Date.FromOADate(CDate(uDate(dte)).ToOADate() - weekday + 2 + (13 / 24))
        Return (retDate)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' The contest lasts a quarter day, six hours after the computed start.
        EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate + 0.25)
    End Function


    Friend Overrides Function MinimumOffTime() As Short
        Return 30
    End Function

    Friend Overrides Function SpecialInstructions() As String
        Dim cc = New CountryClass
        Dim TmpStr As String
        Select Case api.MyCountryPrefix
            Case "UA", "UA2", "UA9", "EU", "UN", "ER"
                TmpStr = "Пожалуйста отредактируйте заголовок Cabrillo файла в соответствии с требованиями правил контеста (строки CATEGORY и ваш e-mail)."
            Case Else
                TmpStr = "Please correct the header of the Cabrillo file to match contest rules requirements (mostly CATEGORY lines and your e-mail)."
        End Select
        Return TmpStr
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        'Returns how often a mult can be worked on each band
        If IsMeSPLO() Then
            ' SP or LO operators may count a multiplier again on each band. Others count it only
            ' once per contest, matching the band-free third filter.
            Return MultPer.Onceperband
        Else
            Return MultPer.OncePerContest
        End If

    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Applies to the own call and prefix the same tests IsRus applies to a worked station.
    ''' </summary>
    Private Function IsMeRus() As Boolean
        'This will check if MyCountry is within one of R0,R1,R2,R3,R4,R5,R6,R7,R8,R9,RA,RC,RN,RU,RV,RW,RX,RZ


        Select Case api.MyCountryPrefix()
            Case "RA", "R1N", "R4P", "R4S", "R4U", "R4W", "R4Y", "R6E", "R6I", "R6J", "R6P", "R6Q", "R6W", "R6X",
                 "R6Y", "R2F", "RA9", "R9W", "R9X", "R9Z", "R0F", "R0O", "R0Q", "R0W", "R0Y", "R1MV", "R1FJ"
                'Continue

            Case Else
                ' Outside the listed prefixes only RI1AN calls and /ANT calls
                ' starting with R or UA–UI count as Russian.
                If Not (Left(api.MyCall, 5) = "RI1AN") Then
                    If Not (Right(api.MyCall, 4) = "/ANT" And (Left(api.MyCall, 1) = "R" Or IsMeRusU())) Then
                        Return False
                    End If

                End If
        End Select

        Return True
    End Function
    ''' <summary>
    ''' Gates IsSPLO, MultSqlString2 and Exchange1Changed. A contact is Russian by its resolved
    ''' country prefix or by the RI1AN and /ANT call forms.
    ''' </summary>
    Private Function IsRus(ByRef c As Object) As Boolean
        'This will check if the country of c is within one of R0,R1,R2,R3,R4,R5,R6,R7,R8,R9,RA,RC,RN,RU,RV,RW,RX,RZ

        Select Case c.Country.CountryPrefix
            Case "RA", "R1N", "R4P", "R4S", "R4U", "R4W", "R4Y", "R6E", "R6I", "R6J", "R6P", "R6Q", "R6W", "R6X",
                 "R6Y", "R2F", "RA9", "R9W", "R9X", "R9Z", "R0F", "R0O", "R0Q", "R0W", "R0Y", "R1MV", "R1FJ"
                'Continue

            Case Else
                If Not (Left(c.Callsign, 5) = "RI1AN") Then
                    If Not (Right(c.Callsign, 4) = "/ANT" And (Left(c.Callsign, 1) = "R" Or IsRusU(c))) Then
                        Return False
                    End If

                End If
        End Select
        Return True
    End Function
    Private Function IsMeRusU() As Boolean
        Dim blnReturn As Boolean = True

        'We only need to check first 2 chars if UA-UI
        Select Case Left(api.MyCall, 2)
            Case "UA", "UB", "UC", "UD", "UE", "UF", "UG", "UH", "UI"
            Case Else
                Return False
        End Select
        Return blnReturn
    End Function

    Private Function IsRusU(ByRef c As Object) As Boolean
        Dim blnReturn As Boolean = True

        'We only need to check first 2 chars if UA-UI
        Select Case Left(c.Callsign, 2)
            Case "UA", "UB", "UC", "UD", "UE", "UF", "UG", "UH", "UI"
            Case Else
                Return False
        End Select
        Return blnReturn
    End Function

    Friend Function IsPortable1(ByRef c As Object) As Boolean
        'This will check if c has been worked as a Portable station

        Select Case Right(c.Callsign, 2)
            Case "/P", "/M", "/A"
                Return True
            Case Else
                Return False
        End Select
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""
    End Function

    ''' <summary>
    ''' Example: 200 points with 10, 5 and 0 multipliers gives 200 × 15 = 3000 for an SP or LO
    ''' operator. Other operators score the point total alone, because their bonuses are already
    ''' inside each contact's points.
    ''' </summary>
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        If IsMeSPLO() Then
            Return PointTotal * (Mult1Count + mult2Count + Mult3Count)
        Else
            Return PointTotal
        End If
    End Function

    Friend Overrides Function ScoreSqlString() As String
        If IsMeSPLO() Then
            ' The SQL form sums only the first two multiplier columns, the two that an SP or LO
            ' operator logs.
            Return "(Sum(IsMultiplier1) + Sum(IsMultiplier2)) * Sum(Points) as TotalScore"
        Else
            Return "Sum(Points) as TotalScore"
        End If
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        If IsMeSPLO() Then
            Return "DXC,Obl"
        Else
            Return "-,50p,300"
        End If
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
        'does nothing
    End Sub
#End Region
#Region "Contest specific routines"

    ''' <summary>
    ''' Re-derived from MyOblast on each call, which may query the OBLAST table. Nothing is cached,
    ''' so a changed own call takes effect at once.
    ''' </summary>
    Private Function IsMeSPLO() As Boolean
        'This will check if MyOblast is one of SP or LO
        IsMeSPLO = False
        Dim TmpStr As String = MyOblast()
        If TmpStr = "SP" OrElse TmpStr = "LO" Then
            Return True
        End If
        Return IsMeSPLO
    End Function

    Private Function IsSPLO(ByRef c As Object) As Boolean
        'This will check if c is a Russian station and the worked contact is within one of SP or LO
        IsSPLO = False

        ' IsRus is required first, so a non-Russian station never counts as SP or LO, even if its
        ' characters map to one in the OBLAST table.
        If IsRus(c) Then
            Dim TmpStr As String = OblastFor(c)
            If TmpStr = "SP" OrElse TmpStr = "LO" Then
                Return True
            End If
        End If
        Return IsSPLO
    End Function
    ''' <summary>
    ''' Fixed country prefixes map straight to codes, and R1AN and RI1AN calls map to AN. Slashed
    ''' calls are looked up only when portable and not of the single-character-between-slashes form.
    ''' All others use the two characters at the first digit. A call under three characters gives an
    ''' empty string.
    ''' </summary>
    Friend Function MyOblast() As String
        'This will determine what my oblast is based on my callsign
        Dim TmpStr As String = ""
        If Len(Station.MyCall) < 3 Then Return TmpStr

        Dim i As Short
        Select Case True
            Case api.MyCountryPrefix = "R2F"
                TmpStr = "KA"
            Case api.MyCountryPrefix = "R1MV"
                TmpStr = "MV"
            Case api.MyCountryPrefix = "R1FJ"
                TmpStr = "FJ"
            Case Left(Station.MyCall, 4) = "R1AN"
                TmpStr = "AN"
            Case Left(Station.MyCall, 5) = "RI1AN"
                TmpStr = "AN"
            Case InStr(Station.MyCall, "/") > 0
                ' Assume that any "/" indicates a special callsign
                If Not IsMePortable1() Then  'this is missing in USSR WW CW definitions
                    TmpStr = ""
                Else
                    If Mid(Station.MyCall, Len(Station.MyCall) - 3, 1) = "/" Then
                        'ignore the /P
                        TmpStr = ""
                    Else
                        For i = 1 To Len(Station.MyCall)
                            If IsNumeric(Mid(Station.MyCall, i, 1)) Then Exit For
                        Next i
                        TmpStr = DBSupport.ValidateInLookup("OBLAST", Mid(Station.MyCall, i, 2), "", False)
                    End If
                End If
            Case Else
                ' Special Callsign Processing
                For i = 1 To Len(api.MyCall())
                    If IsNumeric(Mid(Station.MyCall, i, 1)) Then Exit For
                Next i
                TmpStr = DBSupport.ValidateInLookup("OBLAST", Mid(Station.MyCall, i, 2), "", False)
        End Select

        Return TmpStr
    End Function
    ''' <summary>
    ''' Same derivation as MyOblast, applied to the worked call. An /ANT call falls into the slash
    ''' case here and, not being portable, yields an empty string.
    ''' </summary>
    Friend Function OblastFor(ByRef c As Object) As String
        'This will determine what the oblast is for worked callsign. Similar to MyOblast
        Dim TmpStr As String = ""
        If Len(c.Callsign) < 3 Then Return TmpStr

        Dim i As Short
        Select Case True
            Case c.Country.CountryPrefix = "R2F"
                TmpStr = "KA"
            Case c.Country.CountryPrefix = "R1MV"
                TmpStr = "MV"
            Case c.Country.CountryPrefix = "R1FJ"
                TmpStr = "FJ"
            Case Left(c.Callsign, 4) = "R1AN"
                TmpStr = "AN"
            Case Left(c.Callsign, 5) = "RI1AN"
                TmpStr = "AN"
            Case InStr(c.Callsign, "/") > 0
                ' Assume that any "/" indicates a special callsign
                If IsPortable1(c) Then   'this is missing in USSR WW CW definitions
                    ' A portable call with a slash fourth from the end leaves the result empty.
                    If Mid(c.Callsign, Len(c.Callsign) - 3, 1) = "/" Then
                    Else
                        For i = 1 To Len(c.Callsign)
                            If IsNumeric(Mid(c.Callsign, i, 1)) Then Exit For
                        Next i
                        TmpStr = DBSupport.ValidateInLookup("OBLAST", Mid(c.Callsign, i, 2), "", False)
                    End If
                End If
            Case Else
                ' Special Callsign Processing
                For i = 1 To Len(c.Callsign)
                    If IsNumeric(Mid(c.Callsign, i, 1)) Then Exit For
                Next i
                TmpStr = DBSupport.ValidateInLookup("OBLAST", Mid(c.Callsign, i, 2), "", False)
        End Select

        Return TmpStr
    End Function
    Friend Function IsMePortable1() As Boolean
        'This will check if MyCall has /P, /M or /A trailers
        Select Case Right(api.MyCall, 2)
            ' Mirrors IsPortable1 for the own call; MyOblast uses it to decide whether a slashed
            ' own call is looked up.
            Case "/P", "/M", "/A"
                Return True
            Case Else
                Return False
        End Select
    End Function

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
        'nothing to do for DZCup
    End Sub

#End Region
End Class
End Namespace
