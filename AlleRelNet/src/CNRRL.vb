' Acts as the contest plug-in for two contests, NRRLVINTER and NRRLFYLKE, which Initialize
' registers through the api object it keeps. Nearly every other member reads api.ContestName
' through IsNRRLVINTER or IsNRRLFYLKE and branches on it, so api must be set before anything else
' is called. In NRRLVINTER the received exchange is a serial number plus a four-character grid,
' and the multiplier is that grid square. In NRRLFYLKE it is a four-character text made of a
' three-letter county code and a letter, and the multiplier is the county looked up from that
' letter. MultSqlString writes c.Sect on the shared contact object, the print routines later show
' it, and it reads the shared ResetDupesTime and TourDurationMin to confine each multiplier lookup
' to one time window.
Option Explicit On
Imports System.Data.SQLite
Imports AlleRel.Net.SupportClass
Imports System.Math


Namespace AlleRel.Net
    Friend Class CNRRL
        Inherits IContest

        ''' <summary>
        ''' Only the FYLKE contest gets a named multiplier window; any other contest name gets an
        ''' empty string.
        ''' </summary>
        Friend Overrides ReadOnly Property MultWindowType As String
            Get
                If IsNRRLFYLKE() Then
                    Return "FYLKE"
                Else
                    Return ""
                End If
            End Get
        End Property

        ''' <summary>
        ''' Keeps the plug-in API in the inherited api field, which every later member relies on,
        ''' and registers or updates both contests through it.
        ''' </summary>
        Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)

            api = interface_Renamed
            api.AddChgContest("NRRLVINTER", "Norwegian Radio RL - Winter", "NRRLVINTER", "BOTH", 3, "N/A", "N/A", "N/A", 1, 1, "3.0")

            api.AddChgContest("NRRLFYLKE", "Norwegian Radio RL - FYLKE", "NRRLFYLKE", "CW", 2, "Sect", "N/A", "N/A", 1, 1, "3.0")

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

        Friend Overrides Function IsCQZoneMultContest() As Boolean
            Return False
        End Function

        ''' <summary>
        ''' There is one multiplier type only, which is why ComputeScore uses Mult1Count and ignores
        ''' the other two counts, and why MultSqlString2 and MultSqlString3 return EXIT.
        ''' </summary>
        Friend Overrides Function Nummults() As Short
            Return 1
        End Function
        ''' <summary>
        ''' Every contact gets 2 points whatever it holds; in NRRLVINTER, SpacePressed separately
        ''' writes a distance-based figure into c.Points when it completes a grid.
        ''' </summary>
        Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
            Return 2
        End Function

        Friend Overrides Function RcvdExch(ByRef c As Object) As String
            ' Pads the serial to at least three digits before the grid, so NR 7 with grid JP50
            ' gives "007 JP50"; a serial of 1000 or more keeps all its digits.
            Return (Format(c.NR, "000") & " " & c.GridSquare)
        End Function

        Friend Overrides Function SentExch(ByRef c As Object) As String
            ' Appends the configured sent exchange without its first five characters; when that
            ' setting is five characters or shorter, Mid$ yields an empty string and only the
            ' padded serial is returned.
            Return (Format(c.SentNR, "000") & Mid$(api.ContestSentExch, 6))
        End Function
        ''' <summary>
        ''' The Sect field, which holds a four-character grid in NRRLVINTER and a county code in
        ''' NRRLFYLKE, is exported under the ADIF name GRID.
        ''' </summary>
        Friend Overrides Function SectionADIFName() As String
            Return "GRID"
        End Function
        ''' <summary>
        ''' Returns a SQL condition that finds earlier contacts with the same multiplier, or "EXIT"
        ''' when the contact has no multiplier to look up. As a side effect it sets c.Sect, so it
        ''' must run before anything that reads Sect. The operator's own county and own grid are
        ''' blanked, so they never count.
        ''' </summary>
        Friend Overrides Function MultSqlString(ByRef c As Object) As String
            MultSqlString = "EXIT"
            Dim dte As Date
            Dim dte2 As Date
            Dim returnstring As String

            returnstring = ""


            ' FYLKE contacts with at least three characters of text take this branch, but
            ' FylkeFromMisc needs more than three, so a three-character entry ends with an empty
            ' Sect and EXIT; NRRLVINTER contacts, and FYLKE ones with shorter text, go to the grid
            ' branch below.
            If IsNRRLFYLKE() And Len(c.MiscText) >= 3 Then
                c.Sect = FylkeFromMisc(c)
                ' The own county is matched both as the raw sent exchange and as its looked-up
                ' name, so with a sent exchange of "A" a received OSL is cleared and the function
                ' stays at EXIT.
                If c.Sect = api.ContestSentExch Or c.Sect = FylkeFromSentExch(api.ContestSentExch) Then
                    c.Sect = ""
                Else
                    If c.Sect <> "" Then
                        ' County codes come only from the fixed table in FylkeFromMisc, so no
                        ' quotes are doubled here, unlike the grid branch.
                        returnstring = returnstring & "Sect = '" & c.Sect & "'"
                        MultSqlString = returnstring
                        ' #1/1/1900# marks that no dupe reset time is set; in that case the
                        ' condition has no time limit and covers the whole log.
                        If ResetDupesTime <> #1/1/1900# And MultSqlString <> "EXIT" Then
                            ' A contact after the reset time is only compared with contacts logged
                            ' since that reset.
                            If c.Timestamp > ResetDupesTime Then
                                MultSqlString = MultSqlString & " and TS > '" & uTS(ResetDupesTime) & "'"
                            Else

                                ' For a contact before the reset time, steps back from it in
                                ' TourDurationMin-minute periods until a period start is no later
                                ' than the contact, leaving dte2 as that period's end. Example:
                                ' reset 20:00, 60-minute periods, contact at 18:30 gives dte 18:00
                                ' and dte2 19:00, so only contacts between 18:00 and 19:00 are
                                ' searched.
                                dte = ResetDupesTime
                                dte2 = dte

                                Do While c.Timestamp < dte
                                    dte2 = dte
                                    dte = DateAdd(DateInterval.Minute, -(TourDurationMin), dte)
                                Loop
                                MultSqlString = MultSqlString & " and TS > '" & uTS(dte) & "'"
                                MultSqlString = MultSqlString & " and TS < '" & uTS(dte2) & "'"
                            End If
                        End If
                    End If

                End If
            Else
                c.Sect = Left(c.GridSquare, 4) 'FYI: GridSquare is the big grid, Not smallgrid, because sender have big field.

                ' Only the first four characters of the own grid are compared, so a station in the
                ' operator's own grid square is not a multiplier and EXIT is returned.
                If c.Sect <> Left(api.MyGridSquare, 4) Then

                    If c.Sect <> "" Then
                        ' Single quotes typed into the grid are doubled so they stay inside the
                        ' SQL string literal.
                        returnstring = returnstring & "Sect = '" & Replace(c.Sect, "'", "''") & "'"
                        MultSqlString = returnstring

                        ' Same time windowing as in the county branch; the two copies have to be
                        ' changed together.
                        If ResetDupesTime <> #1/1/1900# And MultSqlString <> "EXIT" Then
                            If c.Timestamp > ResetDupesTime Then
                                MultSqlString = MultSqlString & " and TS > '" & uTS(ResetDupesTime) & "'"
                            Else

                                dte = ResetDupesTime
                                dte2 = dte

                                Do While c.Timestamp < dte
                                    dte2 = dte
                                    dte = DateAdd(DateInterval.Minute, -(TourDurationMin), dte)
                                Loop
                                MultSqlString = MultSqlString & " and TS > '" & uTS(dte) & "'"
                                MultSqlString = MultSqlString & " and TS < '" & uTS(dte2) & "'"
                            End If
                        End If
                    End If

                End If
            End If

        End Function

        ''' <summary>
        ''' With a single multiplier type, the second lookup always returns EXIT.
        ''' </summary>
        Friend Overrides Function MultSqlString2(ByRef c As Object) As String
            MultSqlString2 = "EXIT"
        End Function

        ''' <summary>
        ''' Likewise, the third lookup always returns EXIT.
        ''' </summary>
        Friend Overrides Function MultSqlString3(ByRef c As Object) As String
            MultSqlString3 = "EXIT"
        End Function

        ''' <summary>
        ''' Returns an empty string when the contact passes, otherwise the message of the first
        ''' check that fails. The order is own prefix, worked prefix, frequency, then the exchange
        ''' checks for the active contest.
        ''' </summary>
        Friend Overrides Function QsoErrorString(ByRef c As Object) As String

            QsoErrorString = ""

            'Check JX, JW, LA

            Select Case api.MyCountryPrefix
                ' An empty Case accepts these prefixes and moves on to the next check.
                Case "LA", "JX", "JW"

                Case Else
                    QsoErrorString = "This contest is for LA, JX, JW stations only."
                    Exit Function

            End Select

            ' The worked station must have the same three prefixes that IsWorkable accepts.
            Select Case c.CountryPrefix
                Case "LA", "JX", "JW"

                Case Else
                    QsoErrorString = "Only LA, JX, JW stations can be worked."
                    Exit Function

            End Select

            'Check Band
            If c.Freq > 7400.0 Then QsoErrorString = "QSO on wrong band! Use 160m, 80m or 40m bands only." : Exit Function

            'Check for Big grid
            If Not IsNRRLFYLKE() Then

                ' Only the first two characters are tested here, so "JP" alone passes this check
                ' and is caught by the length check below.
                Dim RcvBigGrid As String = Left(c.GridSquare, 2)

                Select Case RcvBigGrid
                    Case "JO", "JP", "JQ", "KQ", "IQ", "KP"
                    Case Else

                        QsoErrorString = "Wrong Grid! Valid Grids: JO, JP, JQ, KQ, IQ and KP"
                        Exit Function

                End Select

                Dim RcvGridField As String = Mid$(Trim(c.GridSquare), 1, 2)
                Dim RcvCountryPrefix As String = c.Country.CountryPrefix
                Dim CallIstext As String = Right$(Trim$(c.CallSign), 3)

                'Check Exchange 
                If Len(c.GridSquare) <> 4 Then QsoErrorString = "4 character grid required!" : Exit Function
                ' This check and the serial-number check set a message without exiting, so when
                ' both fail the later "Missing Serial Number!" message is the one returned.
                If Not IsValidGridCheck(c.GridSquare, 4) Then QsoErrorString = "Wrong format grid. Format = AA##AA"

                If c.NR = 0 Then QsoErrorString = "Missing Serial Number!"

            Else
                ' FYLKE text must be exactly four characters, e.g. "OSLA", before ValidateFylke
                ' checks the code and the letter.
                If Len(c.MiscText) = 0 Then QsoErrorString = "Missing Exchange!" : Exit Function
                If Len(c.MiscText) <> 4 Then QsoErrorString = "4 characters required!" : Exit Function
                If Not ValidateFylke(c) Then QsoErrorString = "Not a valid Fylke"

            End If


        End Function

        Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
            CreateKeysSQLString = ""
        End Function

        ''' <summary>
        ''' Defines the log columns and their widths for the active contest. Select Case True takes
        ''' the first test that is True, and when the contest name matches neither, no columns are
        ''' added.
        ''' </summary>
        Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)

            Dim Citem As LogItems
            Citem = CObj_Renamed

            Select Case True

                Case IsNRRLVINTER()

                    Citem.Add(LogItem.LogItemNameType.Timestamp, 1500)
                    Citem.Add(LogItem.LogItemNameType.CallSign, 1200)
                    Citem.Add(LogItem.LogItemNameType.Frequency, 900)
                    Citem.Add(LogItem.LogItemNameType.SentReport, 500)
                    Citem.Add(LogItem.LogItemNameType.SentNR, 500)
                    Citem.Add(LogItem.LogItemNameType.ReceiveReport, 500)
                    Citem.Add(LogItem.LogItemNameType.NR, 500)
                    Citem.Add(LogItem.LogItemNameType.GridSquare, 1000)
                    Citem.Add(LogItem.LogItemNameType.IsMultiplier1, 500)
                    Citem.Add(LogItem.LogItemNameType.Points, 600)

                ' FYLKE logs Exchange1 and MiscText in place of serial numbers and grid.
                Case IsNRRLFYLKE()
                    Citem.Add(LogItem.LogItemNameType.Timestamp, 1500)
                    Citem.Add(LogItem.LogItemNameType.CallSign, 1200)
                    Citem.Add(LogItem.LogItemNameType.Frequency, 900)
                    Citem.Add(LogItem.LogItemNameType.SentReport, 500)
                    Citem.Add(LogItem.LogItemNameType.ReceiveReport, 500)
                    Citem.Add(LogItem.LogItemNameType.Exchange1, 500)
                    Citem.Add(LogItem.LogItemNameType.MiscText, 700)
                    Citem.Add(LogItem.LogItemNameType.IsMultiplier1, 500)
                    Citem.Add(LogItem.LogItemNameType.Points, 600)

            End Select

        End Sub

        ''' <summary>
        ''' The header labels line up with the entry fields that EntryWindowInfo adds for the same
        ''' contest.
        ''' </summary>
        Friend Overrides Function FrameText(ByRef c As Object) As String

            If IsNRRLFYLKE() Then
                FrameText = "Snt   Rcv   RcvExch"
            Else
                FrameText = "Snt    SntNR    Rcv   RcvNR     Grid"
            End If

        End Function

        ''' <summary>
        ''' Adds the entry fields in the same order as the FrameText labels.
        ''' </summary>
        Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)

            Dim CItem As LogItems
            CItem = CObj_Renamed

            If Not IsNRRLFYLKE() Then
                CItem.Add(LogItem.LogItemNameType.SNTText, 500)
                CItem.Add(LogItem.LogItemNameType.SntNrText, 600)
                CItem.Add(LogItem.LogItemNameType.RCVText, 500)
                CItem.Add(LogItem.LogItemNameType.RcvNrText, 600)
                CItem.Add(LogItem.LogItemNameType.GridSquareText, 800)
            Else
                CItem.Add(LogItem.LogItemNameType.SNTText, 500)
                CItem.Add(LogItem.LogItemNameType.RCVText, 500)
                CItem.Add(LogItem.LogItemNameType.MiscText, 700)
            End If

            ' EntryWindow.ResetDupes is called with a fixed setting only while ResetDupesTime
            ' still holds the 1900 marker, so a reset time already set is left alone.
            If ResetDupesTime = #1/1/1900# Then
                EntryWindow.ResetDupes("0700/200")
            End If


        End Sub

        Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
            Exit Sub
        End Sub

        ''' <summary>
        ''' Fills in fields when space is pressed. In FYLKE it carries the sent exchange forward; in
        ''' NRRLVINTER it completes a partly typed grid using the field letters that BigGrid gives
        ''' for the caller's prefix.
        ''' </summary>
        Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
            Dim RcvBigGrid As String
            Dim rcvdouble As Double
            Dim prefix As String
            Dim CallIstext As String

            ' The first two grid characters decide below whether the operator typed the field
            ' letters or started with the square digits.
            RcvBigGrid = Mid$(Trim$(c.GridSquare), 1, 2)
            prefix = c.Country.CountryPrefix
            CallIstext = Right$(Trim$(c.CallSign), 3)

            If IsNRRLFYLKE() Then

                ' When ReEditRadioNr is 0, Exchange1 is seeded from the first three characters of
                ' the last contact's exchange.
                If ReEditRadioNr = 0 Then
                    c.Exchange1 = Left(DBSupport.LastQSOExchange(), 3)
                End If
                ' Any one-character value is replaced by the county name of the configured sent
                ' exchange, e.g. "OSL" when that exchange is "A".
                If Len(c.Exchange1) = 1 Then
                    c.Exchange1 = FylkeFromSentExch(api.ContestSentExch)
                End If

            Else

                ' Two typed letters that equal the field for the caller's prefix are replaced by
                ' the full locator from call history, when history has one.
                If Len(c.GridSquare) = 2 And Len(c.CallHist.Locator1) > 0 Then
                    If c.GridSquare = BigGrid(prefix) Then
                        GridSquareTextBox.Text = c.CallHist.Locator1
                    End If
                ElseIf Len(c.GridSquare) = 4 And IsNumeric(RcvBigGrid) Then
                    GridSquareTextBox.Text = BigGrid(prefix) & Trim$(c.GridSquare)
                    ' Points become the distance to the own grid rounded through Round(x + 0.5),
                    ' so 123.2 km gives 124. Math.Round sends halves to the even number, so an
                    ' exact 122 km gives 122 while 123 km gives 124.
                    rcvdouble = c.KMDistance(api.MyGridSquare)
                    c.Points = Round(rcvdouble + 0.5)

                ElseIf Len(c.GridSquare) = 0 And Len(BigGrid(prefix)) > 0 Then
                    ' An empty grid is prefilled with the caller's field letters; BigGrid falls
                    ' back to the own field, so this stays empty only when the station grid is
                    ' blank.
                    GridSquareTextBox.Text = BigGrid(prefix)
                End If

            End If

        End Sub

        Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)
            Exit Sub
        End Sub

        Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

            Exit Sub

        End Sub

        Friend Overrides Function Version() As String

            ' Built from the assembly's major, minor and revision numbers; the build number is
            ' left out.
            Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision

        End Function

        Friend Overrides Function SpotInfo(ByRef c As Object) As String
            SpotInfo = ""
        End Function

        Friend Overrides Function CabrilloFormat() As Short
            Return 99
        End Function
        ''' <summary>
        ''' The default is "A" for NRRLFYLKE, a code that FylkeFromSentExch maps to OSL, and "#" for
        ''' any other contest name.
        ''' </summary>
        Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String

            If ci.ContestName = "NRRLFYLKE" Then
                DefaultContestExchange = "A"
            Else
                DefaultContestExchange = "#"
            End If

        End Function

        ''' <summary>
        ''' Uses the same prefix list that QsoErrorString applies to the worked station.
        ''' </summary>
        Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
            Select Case c.CountryPrefix
                Case "LA", "JX", "JW"
                    Return True
                Case Else
                    Return False
            End Select
        End Function

        Friend Overrides Function SpecialInstructions() As String
            SpecialInstructions = ""
        End Function

        Friend Overrides Function DupeSqlString(ByRef c As Object) As String
            DupeSqlString = ""
        End Function

        Friend Overrides Function StartOfContest(ByRef dte As Date) As Date ' 13:00z
            ' The time of day is dropped, and Weekday counted from Saturday, taken Mod 7, is taken
            ' off, which gives the last Friday on or before the given date. A Sunday gives 2 and a
            ' Saturday gives 1, both landing on the Friday, while a Friday gives 0 and so stays on
            ' the same Friday. Adding 0.5416666666666666 of a day, which is 13/24, sets
            ' 13:00.
            StartOfContest = Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - (Weekday(dte, FirstDayOfWeek.Saturday) Mod 7) + 0.5416666666666666)
        End Function

        ''' <summary>
        ''' A start on Friday at 13:00 plus 41 hours gives Sunday at 06:00.
        ''' </summary>
        Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
            EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate + 1.7083333333333333) ' 41 hours after start
        End Function

        ''' <summary>
        ''' A multiplier counts once on each band and mode, so the same grid or county can count
        ''' again on another band.
        ''' </summary>
        Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer

            IsMultPer = MultPer.OncePerBandAndMode

        End Function

        Friend Overrides Function MinimumOffTime() As Short
            MinimumOffTime = 0
        End Function

        Friend Overrides Function UsesWAECountries() As Boolean

            Return False

        End Function

        Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
            SetSentTimeForContact = ""
        End Function

        ''' <summary>
        ''' The score is the point total times the first multiplier count, e.g. 240 points and 12
        ''' multipliers give 2880; the other counts are ignored.
        ''' </summary>
        Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
            ComputeScore = PointTotal * Mult1Count
        End Function

        ''' <summary>
        ''' Any contest name other than NRRLVINTER gets the county label, not just NRRLFYLKE.
        ''' </summary>
        Friend Overrides Function ScoreSummaryMultNames() As String


            If IsNRRLVINTER() Then
                ScoreSummaryMultNames = "Grd"
            Else
                ScoreSummaryMultNames = "Fyl"
            End If

        End Function

        ''' <summary>
        ''' Builds the Cabrillo QSO fields from pieces of fixed width passed to api.StrPad.
        ''' NRRLVINTER writes serials and grids, and any other contest writes the county exchange.
        ''' </summary>
        Friend Overrides Function CabrilloString(ByRef c As Object) As String
            Dim temp As String

            temp = api.StrPad(api.MyCall, 13)
            temp = temp & api.StrPad(c.SNT, 3)
            If IsNRRLVINTER() Then
                temp = temp & api.StrPad(Format(c.SentNR, "000"), 6)
                ' The own grid is cut to four characters, matching the four-character grid that
                ' QsoErrorString requires of received grids.
                temp = temp & api.StrPad(Left(api.MyGridSquare, 4), 5)
                temp = temp & api.StrPad(c.CallSign, 13)
                temp = temp & api.StrPad(c.RCV, 3)
                temp = temp & api.StrPad(Format(c.NR, "000"), 4)
                temp = temp & api.StrPad(c.GridSquare, 7)
            Else
                temp = temp & api.StrPad(c.Exchange1, 3)
                ' The sent exchange is padded to its own length, so its full text is written.
                temp = temp & api.StrPad(api.ContestSentExch, Len(api.ContestSentExch))
                temp = temp & api.StrPad(c.CallSign, 13)
                temp = temp & api.StrPad(c.RCV, 3)
                ' A four-character text is split into its code and its letter, so "OSLA" is
                ' written as "OSL A".
                If Len(c.MiscText) = 4 Then
                    temp = temp & Left(c.MiscText, 3) & " " & Right(c.MiscText, 1)
                Else
                    temp = temp & api.StrPad(c.MiscText, 3)
                    ' For shorter text, JX and JW contacts get their prefix added after the padded
                    ' text.
                    If c.CountryPrefix = "JX" Or c.Countryprefix = "JW" Then
                        temp = temp & api.StrPad(c.CountryPrefix, 3)
                    End If
                End If
            End If

            Return temp

        End Function

        ''' <summary>
        ''' Builds one fixed-column line of a printed log, padding each field with Space(width minus
        ''' length) so the columns line up under GenericPrintStringHeader.
        ''' </summary>
        Friend Overrides Function GenericPrintString(ByRef c As Object) As String


            Dim temp As String = ""

            temp = temp & Format(c.Timestamp, "yyyyMMdd")
            temp = temp & " " & Format(c.Timestamp, "HHmm")
            temp = temp & Space(12 - Len(Format(c.Freq, "0.00"))) & Format(c.Freq, "0.00")
            temp = temp & Space(5 - Len(c.Mode)) & c.Mode
            temp = temp & " " & Station.MyCall & Space(12 - Len(Station.MyCall))
            temp = temp & Space(5 - Len(Left(c.SNT, 3))) & Left(c.SNT, 3)
            If IsNRRLVINTER() Then

                ' Serials below 1000 get a leading space, so three- and four-digit numbers take
                ' the same width.
                If c.SentNR < 1000 Then
                    temp = temp & " " & Format(c.SentNR, "000")
                Else
                    temp = temp & Format(c.SentNR, "0000")
                End If
                temp = temp & Space(5 - Len(Left(Station.GridSquare, 4))) & Left(Station.GridSquare, 4)
                temp = temp & "  " & c.CallSign & Space(15 - Len(c.CallSign))
                temp = temp & Space(5 - Len(Left(c.RCV, 3))) & Left(c.RCV, 3)
                temp = temp & " " & Format(c.NR, "000")
                temp = temp & " " & c.GridSquare & Space(7 - Len(Left(c.GridSquare, 6)))

            Else
                temp = temp & " " & c.Exchange1 & Space(4 - Len(Left(c.Exchange1, 3)))
                temp = temp & "  " & c.CallSign & Space(15 - Len(c.CallSign))
                temp = temp & Space(5 - Len(Left(c.RCV, 3))) & Left(c.RCV, 3)
                temp = temp & Space(5 - Len(c.Sect)) & c.Sect
            End If

            ' The Sect value is printed again in the multiplier column only when IsMultiplier1 is
            ' set; otherwise five blanks fill the column.
            If c.IsMultiplier1 Then
                temp = temp & Space(5 - Len(c.Sect)) & c.Sect
            Else
                temp = temp & Space(5)
            End If

            temp = temp & Space(5 - Len(CStr(c.Points))) & c.Points
            ' A line with zero points is marked as a dupe.
            If c.Points = 0 Then temp = temp & " DUPE"
            temp = temp & " " & Trim(c.Comment)

            Return temp

        End Function

        Friend Overrides Function IsQsoNumbersByBand() As Boolean
            IsQsoNumbersByBand = False
        End Function

        ''' <summary>
        ''' The NRRLVINTER header spells out the exchange columns; any other contest gets the
        ''' shorter county layout.
        ''' </summary>
        Friend Overrides Function GenericPrintStringHeader() As String

            Select Case True
                Case IsNRRLVINTER
                    GenericPrintStringHeader = "Date     Time    Freq     Mode MyCall        Snt Exchange    Call             Rcvd Exchange   Mult   Pts Comment"
                Case Else
                    GenericPrintStringHeader = "Date     Time    Freq     Mode MyCall        Rst Exc    Call            RST Fylke Mult Pts Comment"
            End Select

        End Function

        ''' <summary>
        ''' NRRLVINTER counts multipliers on the kAllHFBands set, and any other contest on
        ''' kAllVHFBands.
        ''' </summary>
        Friend Overrides Function MultiplierBands() As Short
            If IsNRRLVINTER Then
                MultiplierBands = kAllHFBands
            Else
                MultiplierBands = kAllVHFBands
            End If
        End Function

        Friend Overrides Sub CallsignChanged(ByRef c As Object)
            Exit Sub
        End Sub

        ''' <summary> Returns the two-letter grid field used for a prefix. </summary>
        Friend Function BigGrid(ByRef prefix As String) As String
            Dim BigGridStr As String
            Dim mygrid As String

            ' Any prefix not listed falls back to the first two characters of the station's own
            ' grid, so an unlisted prefix worked from JP50 gives "JP".
            mygrid = Mid$(Trim$(Station.GridSquare), 1, 2)

            BigGridStr = mygrid

            Select Case prefix
                Case "TF" ' Iceland
                    BigGridStr = "HP"
                Case "EA8" ' Canary Islands
                    BigGridStr = "IL"
                Case "CN", "CU"
                    BigGridStr = "IM"
                Case "EA", "CT", "GJ", "GU"
                    BigGridStr = "IN"
                Case "EI", "G", "GD", "GI", "GM", "GW"
                    BigGridStr = "IO"
                Case "EA6" ' Balearic Islands
                    BigGridStr = "JM"
                Case "F", "HB", "HB0", "I", "IS", "LX", "OE", "OK", "S5", "TK", "T9", "YU", "9A"
                    BigGridStr = "JN"
                Case "DL", "ON", "OZ", "PA", "SP", "UA2"
                    BigGridStr = "JO"
                    ' DL is split between two fields; when the operator is in JN, DL stations are
                    ' taken to be in JN too.
                    If prefix = "DL" And mygrid = "JN" Then BigGridStr = "JN"
                Case "LA" ' Norway 
                    BigGridStr = "JP"
                Case "OD", "SV", "TA", "3V", "5A", "5B", "4X", "7X"
                    BigGridStr = "KM"
                Case "ER", "HA", "LZ", "OM", "YO", "UA", "UR", "ZA", "4N"
                    BigGridStr = "KN"

            End Select

            Return BigGridStr


        End Function

        ''' <summary>
        ''' Returns True when a grid field fits a prefix. A field in the table accepts only its
        ''' listed prefixes, so "JP" with "DL" is False, while any field not listed, such as "KO",
        ''' is True for every prefix.
        ''' </summary>
        Friend Function CheckCountryBigGrid(ByRef BigGrid As String, ByRef prefix As String) As Boolean
            CheckCountryBigGrid = False
            Select Case BigGrid
                Case "HP"
                    If prefix = "TF" Then
                        CheckCountryBigGrid = True
                    End If
                Case "IL"
                    If prefix = "EA8" Then
                        CheckCountryBigGrid = True
                    End If
                Case "IM"
                    Select Case prefix
                        Case "CN", "CT", "CU", "EA", "EA9", "ZB"
                            CheckCountryBigGrid = True

                    End Select
                Case "IN"
                    Select Case prefix
                        Case "EA", "CT", "F", "GJ", "GU"
                            CheckCountryBigGrid = True

                    End Select
                Case "IO"
                    Select Case prefix
                        Case "EI", "G", "GD", "GI", "GM", "GW"
                            CheckCountryBigGrid = True

                    End Select
                Case "IP"
                    Select Case prefix
                        Case "GM", "TF"
                            CheckCountryBigGrid = True

                    End Select
                Case "JM"
                    Select Case prefix
                        Case "EA", "EA6", "I", "IS", "IT9", "SV", "9H"
                            CheckCountryBigGrid = True

                    End Select
                Case "JN"
                    Select Case prefix
                        Case "1A", "3A", "4U1I", "9A",
                             "DL", "EA", "EA6", "F", "HA", "HB", "HB0", "HV", "I", "IS", "LX", "OE", "OK", "OM", "ON", "SP", "S5", "TK", "T7", "T9", "YU", "ZA"
                            CheckCountryBigGrid = True

                    End Select
                Case "JO"
                    Select Case prefix
                        Case "DL", "F", "G", "LA", "LX", "OK", "ON", "OZ", "PA", "SM", "SP", "S5", "UA2"
                            CheckCountryBigGrid = True

                    End Select
                Case "JP"
                    Select Case prefix
                        Case "GM", "LA", "OH0", "SM"
                            CheckCountryBigGrid = True

                    End Select
                Case "KM"
                    Select Case prefix
                        Case "OD", "SV", "SV5", "SV9", "TA", "3V", "5A", "5B", "4X", "7X"
                            CheckCountryBigGrid = True

                    End Select
                Case "KN"
                    Select Case prefix
                        Case "ER", "HA", "LZ", "OM", "SP", "SV", "YO", "YU", "UA", "UA2", "UR", "ZA", "Z3", "4N"
                            CheckCountryBigGrid = True

                    End Select
                Case Else
                    'guess others are OK
                    CheckCountryBigGrid = True
            End Select

        End Function

        ''' <summary> Return True if NRRL Vinter selected. </summary>
        Friend Function IsNRRLVINTER() As Boolean

            ' Compares against the exact registered contest name, so at most one of IsNRRLVINTER
            ' and IsNRRLFYLKE is True.
            Return api.ContestName = "NRRLVINTER"
        End Function

        ''' <summary> Return True if NRRL FYLKE Selected. </summary>
        Friend Function IsNRRLFYLKE() As Boolean
            ' Matches only the exact name that Initialize registered for the county contest.
            Return api.ContestName = "NRRLFYLKE"
        End Function

        ''' <summary> Get the Fylke from the last character of the received MiscText. </summary>
        Friend Function FylkeFromMisc(ByRef c As Object) As String
            ' Needs more than three characters and reads only the last one, so "OSLA" and "XYZA"
            ' both give OSL; the three-letter part is not checked here, and an unknown letter
            ' gives an empty string.
            FylkeFromMisc = ""
            If Len(c.MiscText) > 3 Then
                Select Case True
                    Case Right$(c.MiscText, 1) = "A"
                        FylkeFromMisc = "OSL"
                    Case Right$(c.MiscText, 1) = "B"
                        FylkeFromMisc = "BJO"
                    Case Right$(c.MiscText, 1) = "D"
                        FylkeFromMisc = "VED"
                    Case Right$(c.MiscText, 1) = "E"
                        FylkeFromMisc = "INN"
                    Case Right$(c.MiscText, 1) = "H"
                        FylkeFromMisc = "AKE"
                    Case Right$(c.MiscText, 1) = "I"
                        FylkeFromMisc = "AGD"
                    Case Right$(c.MiscText, 1) = "J"
                        FylkeFromMisc = "JAN"
                    Case Right$(c.MiscText, 1) = "K"
                        FylkeFromMisc = "BUS"
                    Case Right$(c.MiscText, 1) = "M"
                        FylkeFromMisc = "MOR"
                    Case Right$(c.MiscText, 1) = "O"
                        FylkeFromMisc = "OST"
                    Case Right$(c.MiscText, 1) = "R"
                        FylkeFromMisc = "ROG"
                    Case Right$(c.MiscText, 1) = "S"
                        FylkeFromMisc = "SVA"
                    Case Right$(c.MiscText, 1) = "T"
                        FylkeFromMisc = "TRM"
                    Case Right$(c.MiscText, 1) = "U"
                        FylkeFromMisc = "TRO"
                    Case Right$(c.MiscText, 1) = "W"
                        FylkeFromMisc = "NOR"
                    Case Right$(c.MiscText, 1) = "X"
                        FylkeFromMisc = "FIN"
                    Case Right$(c.MiscText, 1) = "Y"
                        FylkeFromMisc = "VES"
                    Case Right$(c.MiscText, 1) = "Z"
                        FylkeFromMisc = "TEL"
                    Case Else
                        FylkeFromMisc = ""
                End Select
            End If

        End Function

        ''' <summary> Get the Fylke for a one-letter Fylke code. </summary>
        Friend Function FylkeFromSentExch(ByRef FylkeSE As String) As String
            ' Uses the same letter-to-county table as FylkeFromMisc, but the whole string must be
            ' the single letter, so any longer string gives an empty result.
            FylkeFromSentExch = ""

            Select Case FylkeSE
                Case "A"
                    FylkeFromSentExch = "OSL"
                Case "B"
                    FylkeFromSentExch = "BJO"
                Case "D"
                    FylkeFromSentExch = "VED"
                Case "E"
                    FylkeFromSentExch = "INN"
                Case "H"
                    FylkeFromSentExch = "AKE"
                Case "I"
                    FylkeFromSentExch = "AGD"
                Case "J"
                    FylkeFromSentExch = "JAN"
                Case "K"
                    FylkeFromSentExch = "BUS"
                Case "M"
                    FylkeFromSentExch = "MOR"
                Case "O"
                    FylkeFromSentExch = "OST"
                Case "R"
                    FylkeFromSentExch = "ROG"
                Case "S"
                    FylkeFromSentExch = "SVA"
                Case "T"
                    FylkeFromSentExch = "TRM"
                Case "U"
                    FylkeFromSentExch = "TRO"
                Case "W"
                    FylkeFromSentExch = "NOR"
                Case "X"
                    FylkeFromSentExch = "FIN"
                Case "Y"
                    FylkeFromSentExch = "VES"
                Case "Z"
                    FylkeFromSentExch = "TEL"
                Case Else
                    FylkeFromSentExch = ""
            End Select

        End Function

        ''' <summary> Check that user filled a valid Fylke. </summary>
        Friend Function ValidateFylke(ByRef c As Object) As Boolean
            ' For four-character text, an unknown last letter returns False at once; otherwise the
            ' result depends only on whether the first three characters are a listed county code,
            ' and the letter and the code are not checked against each other.
            ValidateFylke = False


            ' Text of any other length skips the letter check, so "OSL" alone passes here;
            ' QsoErrorString demands four characters before calling this.
            If Len(c.MiscText) = 4 Then
                Select Case Right$(c.MiscText, 1)
                    Case "A", "B", "D", "E", "H", "I", "J", "K", "M", "O", "R", "S", "T", "U", "W", "X", "Y", "Z"
                        ValidateFylke = True
                    Case Else
                        Exit Function
                End Select
            End If

            Select Case Left(c.MiscText, 3)
                Case "AKE", "OSL", "VED", "ROG", "TRO", "INN", "AGD", "JAN", "OST", "MOR", "BUS", "VES", "NOR", "TEL", "TRM", "FIN", "BJO", "SVA"
                    ValidateFylke = True
                Case Else
                    ValidateFylke = False
            End Select

        End Function

        Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

        End Sub

    End Class
End Namespace
