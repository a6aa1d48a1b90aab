Namespace AlleRel.Net

    Class CWAE
        Inherits IContest

        Friend Overrides ReadOnly Property MultWindowType() As String
            'what type of multiplier window do we use? (wae, other)
            Get
                ' RTTY always uses the WAE window, whatever our own continent.
                If IsRTTY() Then
                    Return "WAE"
                End If

                If api.MyContinent = "EU" Then 'Call Europe
                    Return "WAE"
                Else
                    Return "Other"
                End If
            End Get
        End Property

        Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
            Me.api = interface_Renamed

            ' The three modes are registered with identical settings except for the contest code,
            ' name and mode.
            api.AddChgContest("WAECW", "Worked All Europe - WAE CW", "DARC-WAEDC-CW", "CW",
                              3,
                              "CountryPrefix",
                              "N/A",
                              "N/A",
                              1, 1, "3.0")

            api.AddChgContest("WAESSB", "Worked All Europe - WAE SSB", "DARC-WAEDC-SSB", "SSB",
                              3,
                              "CountryPrefix",
                              "N/A",
                              "N/A",
                              1, 1, "3.0")

            api.AddChgContest("WAERTTY", "Worked All Europe - WAE RTTY", "DARC-WAEDC-RTTY", "RTTY",
                              3,
                              "CountryPrefix",
                              "N/A",
                              "N/A",
                              1, 1, "3.0")

            UsesDigitalTimeRoutine = False

        End Sub

        Friend Overrides Function IsShowMyCountryStations() As Boolean
            'do we show the DX only or other stations in our country also?
            'when true we show all stations
            Dim att As Boolean = False
            ' This follows the same continent and RTTY rule as IsWorkable, so our own country is
            ' shown exactly when stations in it can be worked.
            If api.MyContinent = "EU" Then 'Call Europe
                att = False
            End If
            If IsRTTY() Then
                att = True
            End If

            Return att
        End Function

        Friend Overrides Function IsShowWARCBands() As Boolean
            'enable the warc bands (30, 17, 12 meters)? true if yes
            Return False
        End Function

        Friend Overrides Function ZoneType() As String
            'which types of zones do we use?
            'ex: "CQ" or "ITU" for CQWW
            'ex: "CQ" or "SAC" for CQWPX (experimental)
            Return "CQ"
        End Function

        Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
            'setting of the sent exchange can be done here
            Return aStr
        End Function

        Friend Overrides Function IsCQZoneMultContest() As Boolean
            'is this multi by CQ zone (and CQ Zone column with mults enabled?) true if yes
            'if we do use mults by zone, we'll have an CQ zone column in the entry windows
            Return False
        End Function

        Friend Overrides Function Nummults() As Short
            'how many mults are we using? (between 1 and 3)
            Return 1
        End Function

        Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
            'compute the points - return as an integer
            'take as input a contact object

            If IsWorkable(c) = False Then Return 0

            ' Any entry that is not a QSO (RQTC or SQTC) scores 1 point whatever the band.
            ' Workability is still checked first.
            If c.Exchange1 <> "QSO" Then
                Return 1
            End If

            Dim b As Object = c.Band
            ' QSOs score only on 80, 40, 20, 15 and 10 metres. Any other band gives 0 points.
            If b = 3.5 Or b = 7 Or b = 14 Or b = 21 Or b = 28 Then
                Return 1
            Else
                Return 0
            End If
        End Function

        Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        End Sub

        Friend Overrides Function RcvdExch(ByRef c As Object) As String
            'reveived exchange
            Return c.NR
        End Function

        Friend Overrides Function SentExch(ByRef c As Object) As String
            'sent exchange
            Return api.ContestSentExch
        End Function

        Friend Overrides Function SectionADIFName() As String
            Return "ARRL_SECT"
        End Function

        Friend Overrides Function MultSqlString(ByRef c As Object) As String
            'returns mult string (if multipliers by section)
            'return exit if the station is not workable
            If api.MyContinent = "EU" Or IsRTTY() Then
                'multipliers
                Dim d As Object = c.CountryPrefix
                ' For these large-country prefixes the call area is the multiplier, not the
                ' country. Each call area is therefore counted separately.
                If d = "K" Or d = "VE" Or d = "VK" Or d = "ZL" Or d = "ZS" Or d = "JA" Or d = "PY" Or d = "BY" Then

                    ' c.Sect is written here as a side effect before the workable test. The
                    ' contact is updated even when this method then returns "EXIT".
                    c.Sect = c.Callarea
                ElseIf d = "UA8" Or d = "UA9" Or d = "UA0" Then
                    ' Asiatic UA prefixes take their district from the last character of the WPX
                    ' prefix. For example, a WPX prefix of "UA9" gives "UA9".
                    c.Sect = "UA" & Right(c.WPXPrefix, 1)
                Else
                    c.Sect = c.CountryPrefix
                End If
            ElseIf c.Country.Continent = "EU" Then
                c.Sect = c.CountryPrefix
            Else
                c.Sect = ""
            End If

            If IsWorkable(c) Then
                ' Only rows with Exchange1 = 'QSO' match. QTC rows never count toward a
                ' multiplier.
                Return "Sect = '" & c.Sect & "' and Exchange1 = 'QSO'"
            Else
                Return "EXIT"
            End If

        End Function

        Friend Overrides Function QsoErrorString(ByRef c As Object) As String

            Dim om As String = ""
            'tests for missing information in the contact (based on contest rules)
            'return empty string if no error
            If Len(c.Exchange1) = 0 Then c.Exchange1 = "QSO"

            Dim eq As Object = c.Exchange1
            If eq = "QSO" Then
                ' Each failing check overwrites om, so the last failing test wins. The workable
                ' check therefore takes priority over the serial number check.
                If c.NR < 0 Then om = "No/Invalid serial number."
                If IsWorkable(c) = False Then om = "Not a workable station."

            ElseIf eq = "RQTC" Then
                If api.MyContinent = c.Country.Continent Then om = "Cant Send QTC to Same Continent"
                ' A value of two characters or fewer, or one starting with "59", is taken as a
                ' signal report, not a callsign.
                If Len(c.RCV) <= 2 Then om = "Missing/invalid QTC callsign"
                If Left(c.RCV, 2) = "59" Then om = "Missing/invalid QTC callsign"
                If Len(c.SNT) <> 4 Then om = "Missing/invalid QTC QSO time."
                ' Val("0000") is 0, so midnight must be allowed explicitly. Any other time that
                ' parses to 0 is rejected.
                If Val(c.SNT) = 0 And c.SNT <> "0000" Then om = "Missing/invalid QTC QSO time."
                If Len(c.MiscText) < 3 Then om = "Invalid series"
                ' The series must contain "/" and be at least 3 characters long, so "1/5" is the
                ' shortest accepted form.
                If InStr(c.MiscText, "/") = 0 Then om = "Invalid series."
                ' Placed last so that a non-workable station outranks every other QTC error.
                If IsWorkable(c) = False Then om = "Not a workable station."
            ElseIf eq = "SQTC" Then
                'its an sqtc - not much to test here since it is generated by program
                If IsNumeric(c.RCV) Then om = "Invalid sent QTC callsign."
            End If

            Return om
        End Function

        Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
            Return ""
        End Function

        Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)

            Dim Contact As LogItems = CObj_Renamed

            Contact.Add(LogItem.LogItemNameType.Timestamp, 1500)
            Contact.Add(LogItem.LogItemNameType.CallSign, 1200)
            Contact.Add(LogItem.LogItemNameType.Frequency, 900)
            Contact.Add(LogItem.LogItemNameType.Exchange1, 500)
            Contact.Add(LogItem.LogItemNameType.MiscText, 500)
            Contact.Add(LogItem.LogItemNameType.SentReport, 500)
            Contact.Add(LogItem.LogItemNameType.ReceiveReport, 1200)
            Contact.Add(LogItem.LogItemNameType.SentNR, 500)
            Contact.Add(LogItem.LogItemNameType.NR, 500)
            Contact.Add(LogItem.LogItemNameType.IsMultiplier1, 400)
            Contact.Add(LogItem.LogItemNameType.Points, 500)

        End Sub
        Friend Overrides Function FrameText(ByRef c As Object) As String

            'return a string for the frame above the grid on the main log screen
            Dim e1 As Object = c.Exchange1
            ' The QTC heading is shown only while the focused radio is being re-edited. Otherwise
            ' the normal QSO heading is used.
            If e1 = "RQTC" Or e1 = "SQTC" Then
                If AlleRelCommon.ReEditRadioNr = c.RadioNr Then
                    Return "N/N     Time         Call                        Nr"
                Else
                    Return "Snt    SentNR       Rcv        Nr"
                End If
            Else
                Return "Snt    SentNR       Rcv        Nr"
            End If
        End Function
        Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
            Dim Contact As LogItems = CObj_Renamed

            ' Right(...,3) = "QTC" matches both RQTC and SQTC. The column layout switches only
            ' when the focused contact's radio is the one being re-edited.
            If Right(api.FocusContact.Exchange1, 3) = "QTC" And AlleRelCommon.ReEditRadioNr = api.FocusContact.RadioNr Then
                Contact.Add(LogItem.LogItemNameType.MiscText, 600)
                Contact.Add(LogItem.LogItemNameType.SNTText, 700)
                Contact.Add(LogItem.LogItemNameType.RCVText, 1200)
                Contact.Add(LogItem.LogItemNameType.SntNrText, 700)
            Else
                Contact.Add(LogItem.LogItemNameType.SNTText, 500)
                Contact.Add(LogItem.LogItemNameType.SntNrText, 800)
                Contact.Add(LogItem.LogItemNameType.RCVText, 500)
                Contact.Add(LogItem.LogItemNameType.RcvNrText, 800)
            End If

        End Sub

        Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
            Return
        End Sub
        Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)

        End Sub

        Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)
            'what to do when we finish editing the callsign (updates contact object c from callsign and band information)
            Return
        End Sub
        Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
        End Sub

        Friend Overrides Function Version() As String
            ' Only Major.Minor.Revision is reported. The build number is skipped.
            Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
            'return a version of this DLL file as a string
        End Function

        Friend Overrides Function SpotInfo(ByRef c As Object) As String
            'return a string to be submitted for a spot


            Return ""
        End Function

        Friend Overrides Function CabrilloFormat() As Short
            'choose a cabrillo format for output.  most contest rule CAbrillo formats are 1, 2, or 3
            'cabrillo 1 = Alpha(13), Suffix(13);   Alpha = Most text from view 1, Suffix is mostly numeric - ex: VY1JA         JA VY1JA-T         JA
            'cabrillo 2 = PadL(EXCH,6);  pad the string in column 1 on the left with spaces - assume the sent exhange is numeric for most contests
            'cabrillo 3 = -5 (number of character to left of / for CQP Only)

            Return 99


        End Function

        Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String

            Return "#"


            'return a standard default contest exchange in this function
            '   for DX type contests, this should be a single character
            '   for contests with onegoing (long) exchanges, this is a good place to
            '   store that default from.

            '   this will be placed in the contact entry box whenever the entry
            '   window cursor singletons to it.
            '    (ie, when you go from the call entry window to the exchange window
            '   by pressing the tab or <right arrow> key).
        End Function
        Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
            Dim att As Boolean
            ' Europe works outside Europe and outside Europe works Europe. RTTY overrides both, so
            ' every station is workable in RTTY.
            If api.MyContinent = "EU" Then 'Call Europe
                att = c.Country.Continent <> "EU"

            Else
                att = c.Country.Continent = "EU"
            End If
            If IsRTTY() Then
                att = True
            End If

            Return att
        End Function
        Friend Overrides Function SpecialInstructions() As String

            Return ""

            ' If a contest has any special instructions that you want displayed in the
            ' entry windows, type the SPECIALINSTRUCTIONS here. They will appear in the
            ' Grid Square and or Section window of the entry windows. Or anytime a mult
            ' window is called when running that contest.
        End Function

        Friend Overrides Function DupeSqlString(ByRef c As Object) As String

            Return ""

            ' only used here if there is an IsDupeContest = true in IContestMaster, this
            ' is rare to be used. This is a change made for the SWEEPSTAKES contest because
            ' it duplicate checks across all bands and modes.

        End Function

        Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
            ' Weekday with Saturday as the first day gives Saturday = 1, so this steps back to the
            ' Saturday on or before dte. Formatting to yyyy-MM-dd drops the time of day. For
            ' example, a Monday gives 3, so 3 - 1 = 2 days back, which is the Saturday at 00:00.
            Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1)
            'return the beginning date of the contest

        End Function

        Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
            ' Two days after the Saturday start is Monday at 00:00, so the period runs from
            ' Saturday through the end of Sunday.
            Return DateTime.FromOADate(StartOfContest(dte).ToOADate + 2)
            'return the ending date of the contest
        End Function

        Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer

            Return IContest.MultPer.Onceperband
            ' Once overall = IContest.MultPer.Once
            ' Once per band = IContest.MultPer.Onceperband
            ' Once per band/mode = IContest.MultPer.OncePerBandMode
            ' once per band/mode/ platform = IContest.MultPer.Onceperbandmodeplatform

        End Function

        Friend Overrides Function MinimumOffTime() As Short
            'return how long each band must be unused in order to register or be displayed in WARC bands (30, 17, 12 meters) - in minutes
            Return 60
        End Function

        Friend Overrides Function UsesWAECountries() As Boolean
            'uses wae countries?
            Return True
        End Function

        Friend Overrides Function MultSqlString2(ByRef c As Object) As String

            Return "EXIT"

            ' only used here if you have a multiplier of exchange2 or misctext

        End Function

        Friend Overrides Function MultSqlString3(ByRef c As Object) As String

            Return "EXIT"

            ' only used here if you have a multiplier of exchange3

        End Function

        Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
            Return ""
        End Function

        Friend Overrides Function ComputeScore(ByRef PointTotal As Integer,
   ByRef Mult1Count As Integer,
   ByRef mult2Count As Integer,
   ByRef Mult3Count As Integer) _
   As Decimal

            ' The final score is the total points times the first multiplier count. The other two
            ' counts are ignored.
            Return PointTotal * Mult1Count

        End Function

        Friend Overrides Function ScoreSummaryMultNames() As String
            Return "Mlt"
            ' return the labels to be displayed for scoring on the bar along the bottom of the
            ' operating windows.... take a look at the Dupe Info on the Score Summary window
            ' you can also change this result to be displayed on the Score Summary window also.
            ' (replacing the "Score Summary" text with these rows and names if you want to.
        End Function

        Friend Overrides Function CabrilloString(ByRef c As Object) As String

            Dim s As String = ""
            Dim Callarea As String
            ' Any Exchange1 other than QSO, RQTC or SQTC produces an empty line.
            Select Case c.Exchange1
                Case "QSO"
                    ' The QSO line takes the last space-separated token of the sent exchange. The
                    ' area is appended only when that token is exactly 5 characters, split 2 + "-"
                    ' + 3. For example, "DL123" gives "DL-123".
                    s = api.StrPad(api.MyCall, 13) & api.StrPad(c.SNT, 3) & Format(c.SentNR, "0000") & "   "
                    Callarea = LastToken(api.ContestSentExch, " ")
                    If Len(Callarea) = 5 Then
                        s = s & Left(Callarea, 2) & "-" & api.StrPad(Right(Callarea, 3), 3)
                    End If
                    s = s & api.StrPad(c.Callsign, 13) & api.StrPad(c.RCV, 3) & Format(c.NR, "0000") & " "
                    ' Exchange1 is always "QSO" in this branch, which is only 3 characters, so
                    ' this block never appends anything.
                    If Len(c.Exchange1) = 5 Then
                        s = s & Left(c.Exchange1, 2) & "-" & api.StrPad(Right(c.Exchange1, 3), 3)
                    End If

                    Select Case api.OperatorCategory
                        Case "MULTI-OP"
                            If api.IsMultiTwo Then
                                ' The subtraction binds tighter than &, so the run number minus 1
                                ' is appended. Run 1 becomes transmitter 0.
                                s = s & c.Run1Run2 - 1
                            End If
                            If api.IsMultiMulti Then
                                s = s & c.ContactNetworkedCompNr
                            End If
                    End Select
                Case "RQTC"
                    ' RQTC puts our call before the worked call, while SQTC reverses the two. The
                    ' remaining fields are identical in both.
                    s = api.StrPad(api.MyCall, 13)
                    s = s & api.StrPad(c.MiscText, 10)
                    s = s & api.StrPad(c.Callsign, 13)
                    s = s & api.StrPad(c.SNT, 4)
                    s = s & api.StrPad(c.RCV, 13)
                    s = s & Format(c.SentNR, "0000")
                Case "SQTC"
                    s = api.StrPad(c.Callsign, 13)
                    s = s & api.StrPad(c.MiscText, 10)
                    s = s & api.StrPad(api.MyCall, 13)
                    s = s & api.StrPad(c.SNT, 4)
                    s = s & api.StrPad(c.RCV, 13)
                    s = s & Format(c.SentNR, "0000")
            End Select

            Return s

        End Function

        Friend Overrides Function GenericPrintString(ByRef c As Object) As String
            'how to print generic (if called)

            Return ""

        End Function

        Friend Overrides Function IsQsoNumbersByBand() As Boolean
            'does the qso serial number increment by band?

            Return False
            ' return True = Numbers increase by band
            ' return False = Numbers increase across all bands
        End Function

        Friend Overrides Function GenericPrintStringHeader() As String
            'how to print header (if generic (if called))

            Return ""

        End Function

        Friend Overrides Function MultiplierBands() As Short
            'add the bands you work here to determine the number of multipliers.
            Return kAllHFContestBands

        End Function

        Friend Overrides Sub CallsignChanged(ByRef c As Object)

            Return

        End Sub
        Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

        End Sub
    End Class
End Namespace
