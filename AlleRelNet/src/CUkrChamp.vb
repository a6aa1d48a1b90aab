' Defines the rules for a family of Ukrainian contests run inside the host contest framework:
' exchange formats, validation, multiplier queries, scoring, entry-window behavior and log export.
' Initialize must run first, because it stores the plug-in API in api, and most later methods
' branch on api.ContestName to set the RTTY open event and the LP cup apart from the
' championships. During entry, SpacePressed and Exchange1Changed fill in the district,
' QsoErrorString checks and normalizes it, MultSqlString and ComputePoints decide multiplier
' status and points, and ComputeScore adds up those points. A station counts as Ukrainian when its
' country prefix is "UR".
Imports AlleRel.BandMapInterop

Namespace AlleRel.Net
Class CUkrChamp
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return "Ukrainian"
        End Get
    End Property

    ''' <summary>
    ''' Registers five contest definitions with the host and keeps the API reference that every
    ''' api.ContestName check below relies on. UKRRTTYOPN and UKRCHRTTY share the same Cabrillo
    ''' name, so they are told apart only by the first argument.
    ''' </summary>
    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed
        api.AddChgContest("UKRCHRTTY", "Ukrainian Championship - RTTY", "UKR-CHAMP-RTTY", "RTTY", 2, "Sect", "N/A", "N/A", 1, 1, "3.0")
        api.AddChgContest("UKRCHCW", "Ukrainian Championship - CW", "UKR-CHAMP-CW", "CW", 2, "Sect", "N/A", "N/A", 1, 1, "3.0")
        api.AddChgContest("UKRCHSSB", "Ukrainian Championship - SSB", "UKR-CHAMP-SSB", "SSB", 2, "Sect", "N/A", "N/A", 1, 1, "3.0")
        api.AddChgContest("UKRRTTYOPN", "Ukrainian Championship - RTTY OPEN", "UKR-CHAMP-RTTY", "RTTY", 2, "Sect", "N/A", "N/A", 1, 1, "3.0")
        api.AddChgContest("UKRCUPLP", "Ukrainian Cup LP", "UKR-CUP-LP", "CW", 2, "Sect", "N/A", "N/A", 1, 1, "3.0")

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
        ' Returns the six characters that start at position 49 of the given string, or fewer if
        ' the string is shorter.
        Return Mid(CStr(aStr), 49, 6)
    End Function
    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

    End Sub
    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function
    ''' <summary>
    ''' The single multiplier type is the district held in Sect, which MultSqlString queries.
    ''' </summary>
    Friend Overrides Function Nummults() As Short
        Return 1
    End Function
    Friend Overrides Function SentExch(ByRef c As Object) As String
        Return Format(c.SentNR, "000")
    End Function

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        Return Format(c.NR, "000")
    End Function


    ''' <summary>
    ''' Each contact is worth 2 points, and a multiplier adds a bonus on top. In UKRRTTYOPN a
    ''' multiplier contact scores 2 + 10 = 12; in the other contests it scores 2 + 5 = 7. Because
    ''' the bonus is built into the points, ComputeScore needs no multiplier counts.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        ComputePoints = 2
        If api.ContestName = "UKRRTTYOPN" Then
            If DBSupport.IsMultiplier(c) Then ComputePoints += 10
        Else
            If DBSupport.IsMultiplier(c) Then ComputePoints += 5
        End If
    End Function

    Friend Overrides Function SectionADIFName() As String
        Return ""
    End Function


    ''' <summary>
    ''' Returns "EXIT" when the callsign is shorter than 3 characters. Otherwise it returns a WHERE
    ''' clause that finds earlier contacts with the same district since the last dupe reset. Single
    ''' quotes are doubled, so O'X becomes 'O''X'. Outside the open event, a non-Ukrainian contact
    ''' leaves strSql empty, so an empty string is returned.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        MultSqlString = "EXIT"
        Dim strSql As String = ""
        If Len(c.Callsign) >= 3 Then
            If api.ContestName <> "UKRRTTYOPN" Then
                If IsUKR(c) Then
                    strSql = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
                    strSql = strSql & " and TS > '" & uTS(AlleRelCommon.ResetDupesTime) & "'"
                End If
            Else
                ' In the open event a multiplier is a district and country pair, so equal Sect
                ' values from different countries count separately.
                strSql = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'" & " and CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
                strSql = strSql & " and TS > '" & uTS(AlleRelCommon.ResetDupesTime) & "'"

            End If
            MultSqlString = strSql
        End If
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        MultSqlString2 = "EXIT"
    End Function

    ''' <summary>
    ''' Checks run in order. An empty or numeric district returns that message and skips everything
    ''' else. A failed serial check only sets the message, so the band check further down can
    ''' replace it. A failed district lookup returns at once.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""
        If Len(c.Exchange1) = 0 Or IsNumeric(c.Exchange1) Then
            QsoErrorString = "Missing/Invalid District"
        Else
            ' The serial is rejected when it is zero, longer than three characters, or not
            ' numeric; for example, 1234 fails on length.
            If c.NR = 0 Or Len(CStr(c.NR)) > 3 Or Not IsNumeric(c.NR) Then QsoErrorString = "Missing/Invalid Serial Number(max 3 digits)"
            If IsUKR(c) Then
                Dim retstring As String = api.ValidateViaLookup("UKRAINIAN", c.Sect)
                If Len(retstring) = 0 Then
                    ' In the championships a lookup miss is accepted when the district is "MY", so
                    ' that value passes even without a lookup match.
                    If IsUKRCH() And c.Sect = "MY" Then

                    Else
                        Return "Missing/Invalid District!"
                    End If
                End If
                ' For Ukrainian stations, a non-empty value returned by the lookup is written back
                ' into Sect.
                If Len(retstring) > 0 Then c.Sect = retstring
            End If
            ' Only the LP cup limits bands: 80 m and 40 m are allowed and other bands are flagged.
            ' A frequency that MeterBandFor maps to 0 is not checked.
            If api.ContestName = "UKRCUPLP" AndAlso MeterBandFor(c.Freq) <> 0 Then
                Select Case MeterBandFor(c.Freq)
                    Case 80, 40    'UKR
                    Case Else
                        QsoErrorString = "No contest on this band!"
                End Select
            End If
        End If
    End Function
    ''' <summary>
    ''' Outside the open event, only a Ukrainian operator can work anyone, and then only Ukrainian
    ''' stations; a foreign operator gets False for every contact. In UKRRTTYOPN every station is
    ''' workable.
    ''' </summary>
    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        If api.ContestName <> "UKRRTTYOPN" Then
            If IsMeUKR() Then
                IsWorkable = IsUKR(c)
            Else
                Return False
            End If
        Else
            Return True
        End If
    End Function
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        Return "KV 001"
    End Function
    ''' <summary>
    ''' The column headings for the entry frame; the open event's label covers districts, states and
    ''' provinces, which matches its wider multiplier key in MultSqlString.
    ''' </summary>
    Friend Overrides Function FrameText(ByRef c As Object) As String
        If api.ContestName <> "UKRRTTYOPN" Then
            FrameText = "SentNr     Oblast   RcvNr"
        Else
            FrameText = "SentNr   Obl/St/Pr    RcvNr"
        End If
    End Function
    ''' <summary>
    ''' Adds the log grid columns in display order, each with a width in the units LogItems expects.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim [CObj] As LogItems = CType(CObj_Renamed, LogItems)
        [CObj].Add(LogItem.LogItemNameType.Timestamp, 1500)
        [CObj].Add(LogItem.LogItemNameType.CallSign, 1200)
        [CObj].Add(LogItem.LogItemNameType.Frequency, 900)
        [CObj].Add(LogItem.LogItemNameType.Mode, 500)
        [CObj].Add(LogItem.LogItemNameType.SentNR, 600)
        [CObj].Add(LogItem.LogItemNameType.Exchange1, 600)
        [CObj].Add(LogItem.LogItemNameType.NR, 600)
        [CObj].Add(LogItem.LogItemNameType.Points, 500)
    End Sub


    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim [CObj] As LogItems = CType(CObj_Renamed, LogItems)
        [CObj].Add(LogItem.LogItemNameType.SntNrText, 600)
        [CObj].Add(LogItem.LogItemNameType.Exchange1Text, 600)
        [CObj].Add(LogItem.LogItemNameType.RcvNrText, 600)

        ' Sets a default dupe-reset schedule only while ResetDupesTime still holds the 1/1/1900
        ' default, so a reset time set earlier is never overwritten. In the open event the value
        ' depends on whether the current GMT day is Sunday. Multipliers are then counted per
        ' session.
        If AlleRelCommon.ResetDupesTime = #1/1/1900# Then
            Dim myval As String
            Select Case api.ContestName
                Case "UKRCHRTTY"
                    myval = "0000/60"
                Case "UKRCUPLP"
                    myval = "0100/100"
                Case "UKRRTTYOPN"
                    myval = If(SharedCode.DayOfWeek(GMTNow) = "Sun", "0800/300", "1800/300")
                Case Else
                    myval = "0000/60"
            End Select
            EntryWindow.ResetDupes(myval)
            UserDefContest.CIsMultPerSession = True
        End If
    End Sub
    ''' <summary>
    ''' In the open event, typing a district directly followed by a number is split. For example,
    ''' "KV123" passes the checks (length 5, "KV" not numeric, last character numeric), leaves "KV"
    ''' in the exchange box, and sends "123" to the received-number box of whichever window has
    ''' focus. Sect is always updated from the box text afterward.
    ''' </summary>
    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

        If api.ContestName = "UKRRTTYOPN" Then
            Dim SS As String = ExchTextBox.Text
            If Len(SS) > 2 And Not IsNumeric(Left$(SS, 2)) And IsNumeric(Right$(SS, 1)) Then
                ExchTextBox.Text = Left$(SS, 2)
                SS = Right$(SS, Len(SS) - 2)
                If Station.FocusWindowNr = 1 Then
                    EntryWindow.RcvNrText.Text = SS
                Else
                    ForcedSO2RWindow.RcvNrText.Text = SS
                End If

            End If

        End If
        c.Sect = ExchTextBox.Text
    End Sub
    ''' <summary>
    ''' Fills the district when the callsign field is left. For Ukrainian stations it tries three
    ''' sources in order: a stored Exchange1 for this call, then call history (skipped for portable
    ''' calls or when the box already has text), then a guess from the callsign.
    ''' </summary>
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)

        If IsUKR(c) Then
            Dim cc As String
            Select Case DBSupport.GetColumn(c.Callsign, "Exchange1") <> ""
                Case True
                    ExchTextBox.Text = DBSupport.GetColumn(c.Callsign, "Exchange1")
                Case Else
                    'check contact for portable callsign
                    If Len(ExchTextBox.Text) = 0 And Not IsPortable1(c) Then
                        If IsCallHistoryLookup Then
                            ExchTextBox.Text = Station.ActiveContact.CallHist.Sect
                        End If
                    End If
                    If Len(ExchTextBox.Text) = 0 Then
                        ' The guess uses the fourth character of the trimmed callsign, so the
                        ' prefix must be three characters long for this to line up. Any letter
                        ' without a case below clears the box.
                        cc = Mid(Trim(c.Callsign), 4, 1)
                        Select Case True
                            Case cc = "A"
                                ExchTextBox.Text = "SU"
                            Case cc = "B"
                                ExchTextBox.Text = "TE"
                            Case cc = "C"
                                ExchTextBox.Text = "CH"
                            Case cc = "D"
                                ExchTextBox.Text = "ZA"
                            Case cc = "E"
                                ExchTextBox.Text = "DN"
                            Case cc = "F"
                                ExchTextBox.Text = "OD"
                            Case cc = "G"
                                ExchTextBox.Text = "HE"
                            Case cc = "H"
                                ExchTextBox.Text = "PO"
                            Case cc = "I"
                                ExchTextBox.Text = "DO"

                            Case cc = "K"
                                ExchTextBox.Text = "RI"
                            Case cc = "L"
                                ExchTextBox.Text = "HA"
                            Case cc = "M"
                                ExchTextBox.Text = "LU"
                            Case cc = "N"
                                ExchTextBox.Text = "VI"


                            Case cc = "P"
                                ExchTextBox.Text = "VO"
                            Case cc = "Q"
                                ExchTextBox.Text = "ZP"
                            Case cc = "R"
                                ExchTextBox.Text = "CR"

                            Case cc = "S"
                                ExchTextBox.Text = "IF"
                            Case cc = "T"
                                ExchTextBox.Text = "HM"
                            Case cc = "V"
                                ExchTextBox.Text = "KI"
                            Case cc = "W"
                                ExchTextBox.Text = "LV"
                            Case cc = "X"
                                ExchTextBox.Text = "ZH"
                            Case cc = "Y"
                                ExchTextBox.Text = "CN"
                            Case cc = "Z"
                                ExchTextBox.Text = "MY"
                            ' A fourth character of "U" gives "KO" when the second character is R
                            ' or S, and "KV" otherwise.
                            Case Mid(Trim(c.Callsign), 4, 1) = "U"
                                If Mid(Trim(c.Callsign), 2, 1) = "R" Or Mid(Trim(c.Callsign), 2, 1) = "S" Then
                                    ExchTextBox.Text = "KO"
                                ElseIf Left(c.Callsign, 3) = "U5U" Then
                                    ExchTextBox.Text = "KV"

                                Else
                                    ExchTextBox.Text = "KV"
                                End If
                            Case Else
                                ExchTextBox.Text = ""
                        End Select
                    End If
            End Select
        Else
            ' For non-Ukrainian stations only a stored Exchange1 is used; call history and the
            ' callsign guess are not tried.
            If DBSupport.GetColumn(c.Callsign, "Exchange1") <> "" Then ExchTextBox.Text = DBSupport.GetColumn(c.Callsign, "Exchange1")
        End If

        ' A complete two-character district moves focus to the next field. Any other length leaves
        ' the cursor in place for editing.
        If Len(ExchTextBox.Text) = 2 Then AlleRelCommon.Station.FocusWindow.NextTab(ExchTextBox, False)
    End Sub
    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)

    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub
    Friend Overrides Function Version() As String
        ' Builds the version from the application's major, minor and revision numbers; the build
        ' number is left out.
        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Return ""
    End Function
    ''' <summary>
    ''' Weekday counted with Saturday as day 1 gives 1 for Saturday up to 7 for Friday, so
    ''' subtracting (Weekday - 1) days from the date, with its time removed, lands on the latest
    ''' Saturday at midnight. For a Monday, Weekday is 3, so the result is two days earlier.
    ''' </summary>
    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        StartOfContest = DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' The contest window is the two days from that Saturday's midnight, ending at Monday's
        ' midnight.
        EndOfContest = DateTime.FromOADate(StartOfContest(dte).ToOADate + 2)
    End Function
    Friend Overrides Function MinimumOffTime() As Short
        Return 30
    End Function

    Friend Overrides Function SpecialInstructions() As String
        Return ""
    End Function
    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        Return ""
    End Function

    ''' <summary>
    ''' Each multiplier counts once per band, whichever multiplier number is asked about.
    ''' </summary>
    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        Return MultPer.Onceperband

    End Function
    Friend Overrides Function UsesWAECountries() As Boolean
        Return False
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        MultSqlString3 = "EXIT"
    End Function
    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""

    End Function

    ''' <summary>
    ''' The score is the plain point total. Multiplier counts are ignored because ComputePoints has
    ''' already added the multiplier bonus to each contact.
    ''' </summary>
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ComputeScore = PointTotal
    End Function
    Friend Overrides Function ScoreSqlString() As String
        ScoreSqlString = "Sum(points) as TotalScore"

    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        ScoreSummaryMultNames = "Obl"
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        CabrilloFormat = 99
    End Function
    ''' <summary>
    ''' Builds a fixed-width line by padding each field to a set width: own call 13, first word of
    ''' the sent exchange 6, sent serial as three digits in 4 (7 becomes "007"), worked call 13,
    ''' district 4, and received serial 4.
    ''' </summary>
    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        CabrilloString = api.StrPad(api.MyCall, 13) & api.StrPad(Trim(FirstToken(api.ContestSentExch, " ")), 6) & api.StrPad(Format(c.SentNR, "000"), 4) & api.StrPad(c.Callsign, 13) & api.StrPad(c.Exchange1, 4) & api.StrPad(Format(c.NR, "000"), 4)
    End Function

    ''' <summary>
    ''' Builds a plain-text log line with column widths that match GenericPrintStringHeader. The
    ''' frequency is shown with one decimal and right-aligned in 9 characters, the mode is cut or
    ''' padded to 4, and the serials are shown as three digits.
    ''' </summary>
    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        GenericPrintString = "" &
            Format(c.Timestamp, "yyyyMMdd") & " " &
            Format(c.Timestamp, "HHmm") &
            Space(9 - Len(Format(c.Freq, "0.0"))) & Format(c.Freq, "0.0") & " " &
            Left(c.Mode & Space(4), 4) & "  " &
            Station.MyCall & Space(12 - Len(Station.MyCall)) &
            Space(6 - Len(Trim(FirstToken(api.ContestSentExch, " ")))) & Trim(FirstToken(api.ContestSentExch, " ")) & "  " &
            Format(c.SentNR, "000") & "  " &
            c.Callsign & Space(15 - Len(c.Callsign)) &
            Space(4 - Len(Trim(Format(c.Power, "000")))) &
            Format(c.Exchange1, "000") &
            "  " & Format(c.NR, "000")
    End Function
    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        Return False
    End Function
    Friend Overrides Function GenericPrintStringHeader() As String
        GenericPrintStringHeader = "Date     Time   Freq   Mode  MyCall          Exch     Call               Exch"
    End Function
    Friend Overrides Function MultiplierBands() As Short
        MultiplierBands = kAllHFContestBands
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub

    ''' <summary>
    ''' The operator counts as Ukrainian when the station's own country prefix is "UR".
    ''' </summary>
    Private Function IsMeUKR() As Boolean
        IsMeUKR = False
        If Station.MyCountry.CountryPrefix = "UR" Then
            IsMeUKR = True
        End If
    End Function
    ''' <summary>
    ''' Uses the contact's resolved country rather than the callsign text, so any call that maps to
    ''' prefix "UR" counts.
    ''' </summary>
    Private Function IsUKR(ByRef c As Object) As Boolean
        IsUKR = False
        If c.Country.CountryPrefix = "UR" Then IsUKR = True
    End Function
    ''' <summary>
    ''' A call counts as portable when it ends in /P, /M or /A. SpacePressed uses this to skip
    ''' call-history lookup for such calls.
    ''' </summary>
    Friend Function IsPortable1(ByRef c As Object) As Boolean
        Select Case Right(c.Callsign, 2)
            Case "/P", "/M", "/A"
                Return True
            Case Else
                Return False
        End Select
    End Function
    Friend Function IsUKRCH() As Boolean   'all ukrainian championships
        ' Matches UKRCHRTTY, UKRCHCW and UKRCHSSB. It does not match UKRRTTYOPN or UKRCUPLP, whose
        ' names do not start with "UKRCH".
        Return Left(api.ContestName, 5) = "UKRCH"
    End Function
    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
        'Use this to display any messages you want to see when the name field is left.
    End Sub


End Class
End Namespace
