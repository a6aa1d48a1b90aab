' Plugs a contest definition into a host logger by overriding IContest: Initialize stores the host
' API and registers four contest variants, and the other overrides answer the host's questions
' about exchange layout, validation, multipliers, scoring and printed or Cabrillo output. Home
' stations are those whose country prefix is EU, EW or EV; the operator's own prefix and each
' contact's prefix are tested this way. Only home contacts are workable, and their district (Sect)
' is the multiplier. QsoErrorString may overwrite c.Sect with a lookup result, and MultSqlString
' then matches on that value. Initialize must run first, because most other methods call api.
Namespace AlleRel.Net
Class CBFRRChamp
    Inherits IContest
    Friend Overrides ReadOnly Property MultWindowType As String
        Get
            Return ("BFRRChamp")
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed
        ' The four registrations differ in key, display name, mode ("CW", "SSB" or "BOTH") and the
        ' fifth argument, which is 3 for the two "BOTH" entries and 2 otherwise. QsoErrorString
        ' compares api.ContestName with the "BFRRCUPVHF" key.
        api.AddChgContest("BFRRCHCW", "Belarus (only) CW Championship", "BFRR-CHAMP-CW", "CW", 2, "Sect", "N/A", "N/A", 1, 1, "3.0")
        api.AddChgContest("BFRRCHSSB", "Belarus (only) SSB Championship", "BFRR-CHAMP-SSB", "SSB", 2, "Sect", "N/A", "N/A", 1, 1, "3.0")
        api.AddChgContest("BFRRCHMIX", "Belarus Championship MIX", "BFRR-CHAMP-MIX", "BOTH", 3, "Sect", "N/A", "N/A", 1, 1, "3.0")
        api.AddChgContest("BFRRCUPVHF", "Belarus (only) Cup VHF", "BFRR-CUP-VHF", "BOTH", 3, "Sect", "N/A", "N/A", 1, 1, "3.0")
        UsesDigitalTimeRoutine = False
    End Sub

    Friend Overrides Function IsShowMyCountryStations() As Boolean
        Return True
    End Function

    Friend Overrides Function IsShowWARCBands() As Boolean
        Return False
    End Function

    Friend Overrides Function ZoneType() As String
        Return ("CQ")
    End Function

    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
        ' Returns six characters starting at position 49; a shorter string gives a shorter or
        ' empty result, as Mid does.
        Return Mid(aStr, 49, 6)
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
    End Sub

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function

    Friend Overrides Function Nummults() As Short
        Return (1)
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        ' Serials are zero-padded to three digits, e.g. 7 becomes "007"; values above 999 keep all
        ' their digits.
        Return Format(c.SentNR, "000")
    End Function

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        Return Format(c.NR, "000")
    End Function

    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        ' Each contact is worth 1 point, or 3 when IsMultiplier is True. ComputeScore returns the
        ' summed points unchanged.
        ComputePoints = 1
        If IsMultiplier(c) = True Then
            ComputePoints += 2
        End If
    End Function

    Friend Overrides Function SectionADIFName() As String
        SectionADIFName = ""
    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        Dim aStr As String = ""
        ' Returns "EXIT" for a callsign shorter than three characters and an empty string for a
        ' non-home contact. A home contact gets a filter on its district, with single quotes
        ' doubled so the value stays one SQL literal. The filter is limited to timestamps after
        ' ResetDupesTime.
        MultSqlString = "EXIT"
        If Len(c.Callsign) >= 3 Then
            If IsBR(c) Then
                aStr = ("Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'")
                aStr += " and TS > '" & uTS(ResetDupesTime) & "'"
            End If
            MultSqlString = aStr
        End If
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        Return "EXIT"
    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""
        ' Later failures overwrite earlier messages, so only the last error found is returned;
        ' e.g. a non-144 VHF contact with a zero serial reports the serial error.
        If api.ContestName = "BFRRCUPVHF" Then
            If c.Band <> 144 Then
                QsoErrorString = "Wrong Band. Only 2 meters band is allowed!"
            End If
        End If
        If IsMeBR() Then
            ' A numeric district such as "12" is rejected here, before the serial and lookup
            ' checks run.
            If Len(c.Exchange1) = 0 Or IsNumeric(c.Exchange1) Then
                QsoErrorString = "Missing/Invalid District"
            Else
                ' A serial is rejected when zero or when its text exceeds four characters, so 9999
                ' passes and 10000 fails.
                If c.NR = 0 Or Len(CStr(c.NR)) > 4 Or IsNumeric(c.NR) = False Then
                    QsoErrorString = "Missing/Invalid Serial Number"
                End If
                ' A non-empty lookup result replaces c.Sect, which is the value MultSqlString
                ' later matches; an empty result reports the district as invalid.
                Dim t As String = api.ValidateViaLookup("BFRRCHAMP", c.Sect)
                If Len(t) = 0 Then
                    QsoErrorString = "Missing/Invalid District!"
                Else
                    c.Sect = t
                End If
            End If
        End If
    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        ' A foreign operator gets False for every contact; a home operator may work only home
        ' contacts.
        If IsMeBR() = True Then
            Return (IsBR(c))
        End If
        Return (False)
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        DefaultContestExchange = ("001 CT")
    End Function

    Friend Overrides Function FrameText(ByRef c As Object) As String
        FrameText = ("SentNr     RcvNr   District")
    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim c As LogItems
        c = CType(CObj_Renamed, LogItems)
        c.Add(LogItem.LogItemNameType.Timestamp, 1500)
        c.Add(LogItem.LogItemNameType.CallSign, 1200)
        c.Add(LogItem.LogItemNameType.Frequency, 900)
        c.Add(LogItem.LogItemNameType.Mode, 500)
        c.Add(LogItem.LogItemNameType.SentNR, 600)
        c.Add(LogItem.LogItemNameType.NR, 600)
        c.Add(LogItem.LogItemNameType.Exchange1, 600)
        c.Add(LogItem.LogItemNameType.Points, 500)
    End Sub

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim c As LogItems
        c = CType(CObj_Renamed, LogItems)
        c.Add(LogItem.LogItemNameType.SntNrText, 600)
        c.Add(LogItem.LogItemNameType.RcvNrText, 600)
        c.Add(LogItem.LogItemNameType.Exchange1Text, 600)
        ' While ResetDupesTime still equals 1/1/1900, the entry window is asked to reset dupes
        ' with "0400/30". MultSqlString filters multipliers by timestamps after ResetDupesTime.
        If ResetDupesTime = #1/1/1900# Then
            EntryWindow.ResetDupes("0400/30")
        End If
    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
        ' Only home contacts copy the typed exchange into Sect, so foreign contacts never receive
        ' a district value.
        If IsBR(c) Then
            c.Sect = ExchTextBox.Text
        End If
    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        If IsBR(c) Then
            ' A district already stored for this callsign in the Exchange1 column takes
            ' precedence. Otherwise, call history fills an empty box for non-portable calls.
            Select Case (GetColumn(c.Callsign, "Exchange1") <> "")
                Case True
                    ExchTextBox.Text = GetColumn(c.Callsign, "Exchange1")
                Case False
                    If (Len(ExchTextBox.Text) = 0) And (IsPortable1(c) = False) Then
                        If IsCallHistoryLookup Then
                            ExchTextBox.Text = Station.ActiveContact.CallHist.Sect
                        End If
                    End If
                    ' If the box does not hold exactly two characters and the call contains a
                    ' slash, the box is cleared for a non-portable call. It is also cleared for a
                    ' portable call whose fourth-from-last character is a slash, e.g. "EW1AA/3/P".
                    If Len(ExchTextBox.Text) <> 2 Then
                        Select Case (InStr(c.Callsign, "/") > 0)
                            Case True
                                If (IsPortable1(c) = False) Then
                                    ExchTextBox.Text = ""
                                    Exit Sub
                                End If
                                If (Mid$(c.Callsign, (Len(c.Callsign)) - 3, 1) = "/") Then
                                    ExchTextBox.Text = ""
                                    Exit Sub
                                End If
                        End Select
                    End If
            End Select
        End If
    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)
    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
    End Sub

    Friend Overrides Function Version() As String
        ' Joins the major, minor and revision numbers and leaves out the build number.
        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        SpotInfo = ""
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' Weekday with Saturday as the first day returns 1 for Saturday, so subtracting it and
        ' adding 1 lands on the latest Saturday; e.g. a Monday (3) moves back two days. Formatting
        ' as yyyy-MM-dd drops the time of day.
        StartOfContest = Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' Two days after that Saturday at midnight, which is Monday 00:00.
        EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate + 2)
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        MinimumOffTime = 30
    End Function

    Friend Overrides Function SpecialInstructions() As String
        SpecialInstructions = ""
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        DupeSqlString = ""
    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        CreateKeysSQLString = ""
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        ' Each multiplier counts once per band.
        IsMultPer = MultPer.Onceperband
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Return False
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        Return "EXIT"
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' The score is the point total alone; the multiplier counts are not used.
        Return PointTotal
    End Function

    Friend Overrides Function ScoreSqlString() As String
        Return "Sum(points) as TotalScore"
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Return "Dis"
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        Return 99
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Dim cstring As String
        ' Fields go through api.StrPad with widths 13, 4, 6, 13, 4 and 4: own call, sent serial,
        ' last space-separated token of the sent exchange, other call, received serial and
        ' Exchange1.
        cstring = api.StrPad(api.MyCall, 13) + api.StrPad(Format(c.SentNR, "000"), 4)
        cstring = cstring & api.StrPad(Trim$(LastToken(api.ContestSentExch, " ")), 6)
        cstring = cstring & api.StrPad(c.Callsign, 13)
        cstring = cstring & api.StrPad(Format(c.NR, "000"), 4) & api.StrPad(c.Exchange1, 4)
        CabrilloString = cstring
    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        Dim temp As String
        Dim t As String
        Dim TimeString As String

        temp = ""
        temp = temp & Format(DateAdd(DateInterval.Hour, 3, CDate(c.Timestamp)), "yyyyMMdd")
        TimeString = Format(c.Timestamp, "HHmm")
        ' Shifts the UTC hour forward by 3 and wraps past midnight. For example, 2230 prints as
        ' 0130, and the date part moves to the next day with it.
        Dim hours As Integer = CInt(Left(TimeString, 2)) + 3
        If hours >= 24 Then hours -= 24
        TimeString = Format(hours, "00") + Right(TimeString, 2)
        ' The frequency is right-aligned in nine characters and the mode is cut or padded to four,
        ' so the columns follow GenericPrintStringHeader.
        t = temp & " " & TimeString + Space(9 - Len(Format(c.Freq, "0.0"))) & Format(c.Freq, "0.0") & _
            " " & Left$(c.Mode & Space(4), 4) & "  " & _
            Station.MyCall & Space(12 - Len(Station.MyCall)) & _
            "  " & Format(c.SentNR, "000") & Space(6 - Len(Trim$(LastToken(api.ContestSentExch, " ")))) & _
            Trim$(LastToken(api.ContestSentExch, " ")) & "  "
        ' The other call is padded to 15 characters. The gap before Exchange1 is sized from the
        ' formatted power, not from the district.
        temp = t & c.Callsign & Space(15 - Len(c.Callsign)) & "  " & _
            Format(c.NR, "000") & Space(4 - Len(Trim$(Format$(c.Power, "000")))) & Format(c.Exchange1, "000")
        GenericPrintString = temp
    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        Return False
    End Function

    Friend Overrides Function GenericPrintStringHeader() As String
        Return "Date     Time   Freq   Mode  MyCall        Exch       Call             Exch"
    End Function

    Friend Overrides Function MultiplierBands() As Short
        Return kAllHFContestBands
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)
    End Sub

    Private Function IsMeBR() As Boolean
        Dim aStr As String
        ' Starts as True and returns False only when the own prefix is none of EU, EW or EV.
        IsMeBR = True
        aStr = api.MyCountryPrefix()
        If aStr <> "EU" And aStr <> "EW" And aStr <> "EV" Then
            Return False
        End If

    End Function

    Private Function IsBR(ByRef c As Object) As Boolean
        ' Applies the same three-prefix test as IsMeBR to the contact's country.
        IsBR = True
        Select Case (c.Country.CountryPrefix())
            Case "EU", "EW", "EV"
            Case Else : Return False
        End Select
    End Function

    Friend Function IsPortable1(ByRef c As Object) As Boolean
        Dim aStr As String
        aStr = Right$(c.Callsign, 2)
        ' Only calls ending in /P, /M or /A count as portable; other suffixes such as /3 do not.
        Select Case (aStr = "/P" Or aStr = "/M" Or aStr = "/A")
            Case True : Return True
            Case Else : Return False
        End Select

    End Function

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
    End Sub
End Class
End Namespace
