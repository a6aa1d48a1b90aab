' A contest plug-in that serves three CW contests from one class: the CWops Mini-CWT, the CWops CW
' Open and the FOC QSO Party. Initialize must run first because it stores api, and nearly every
' member reads api.ContestName through IsFOCBWQP, IsCWOPSOPEN and IsRST to choose its behaviour.
' The layout members (LogInfo, EntryWindowInfo, FrameText, RcvdExch, CabrilloString,
' GenericPrintString) all use one field order: an RST pair for FOCBWQP, serial numbers for CW
' Open, then name, then Exchange1 except for CW Open. Each contact scores one point, and
' StartOfContest and EndOfContest work out the operating window that contains a given time.
Namespace AlleRel.Net
Class CCWOPS
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType As String
        Get
            Return "Section"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        ' Store the plug-in API before anything else, since the contest-name helpers and most
        ' overrides dereference api.
        api = interface_Renamed
        ' The first argument of each registration is the contest key that IsFOCBWQP, IsCWOPSOPEN,
        ' QsoErrorString and ExchangeErrorString compare against, so a key changed here must be
        ' changed in those places too.
        api.AddChgContest("CWOPS", "CWops Mini-CWT Contest", "CW-OPS", "CW", 2, "Callsign", "N/A", "N/A", 1, 1, "3.0")
        api.AddChgContest("CWOPSOPEN", "CWops CW Open Contest", "CW-OPEN", "CW", 2, "Callsign", "N/A", "N/A", 1, 1, "3.0")
        api.AddChgContest("FOCBWQP", "First Class Operators Club QSO Party", "FOC-BWQP", "CW", 2, "Sect", "N/A", "N/A", 1, 1, "3.0")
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
    ''' Only one multiplier type exists, so MultSqlString2 and MultSqlString3 both return "EXIT".
    ''' </summary>
    Friend Overrides Function Nummults() As Short
        Return 1
    End Function
    ''' <summary>
    ''' Every contact is worth one point; the difference between contests comes only from
    ''' ComputeScore and IsMultPer.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        Return 1
    End Function
    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        Dim Temp As String = ""
        ' Padding with four spaces and then cutting to four characters always gives a 4-character
        ' report field, e.g. "5NN" becomes "5NN ".
        If IsRST() Then Temp = Left(c.RCV & "    ", 4)
        ' CW Open puts the received serial before the name, and the other contests put the name
        ' before Exchange1, matching the column order in FrameText.
        If IsCWOPSOPEN() Then
            Return Temp & api.StrPad(c.NR, 5) & api.StrPad(c.name, 10)
        Else
            Return Temp & api.StrPad(c.name, 10) & api.StrPad(c.Exchange1, 5)
        End If
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        Return api.ContestSentExch
    End Function

    ''' <summary>
    ''' Builds the SQL condition that identifies this contact's multiplier, doubling single quotes
    ''' so a quote in the data cannot end the literal. "EXIT" is kept when there is no multiplier.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        Dim Temp As String = "EXIT"
        If Not IsFOCBWQP() Then
            Temp = "Call = '" & Replace(CStr(c.Callsign), "'", "''") & "'"
        Else
            ' Only a positive numeric Exchange1 counts for FOCBWQP: "1234" gives "Exchange1 =
            ' '1234'", while a blank or "ABC" (Val is 0) leaves "EXIT".
            If Val(c.exchange1) > 0 Then
                Temp = "Exchange1 = '" & Replace(CStr(c.exchange1), "'", "''") & "'"
            End If
        End If
        Return Temp
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        Return "EXIT"
    End Function
    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        Return "EXIT"
    End Function
    ''' <summary>
    ''' Checks run in order and the first failure wins; an empty string means the contact is
    ''' acceptable. The name rules apply to every contest: an empty name is missing and an
    ''' all-numeric name is invalid.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        If Len(c.name) = 0 Then
            Return "Missing Exchange"
        End If

        If IsNumeric(c.name) Then
            Return "Invalid Exchange"
        End If

        Select Case api.ContestName
            Case "FOCBWQP"
                ' For FOCBWQP, Exchange1 may be left blank, but any text given must be numeric.
                If Len(c.Exchange1) > 0 And Not IsNumeric(c.Exchange1) Then
                    Return "Invalid Exchange"
                End If
            Case "CWOPS"
                If Len(c.Exchange1) = 0 Then Return "Missing Exchange"
            Case "CWOPSOPEN"
                ' For CW Open, a serial of zero or below is rejected, which includes a serial that
                ' was never entered if NR defaults to 0.
                If c.NR < 1 Then
                    Return "Missing/Invalid Serial #"
                End If
                If Len(c.name) = 0 Then
                    Return "Missing Name"
                End If
        End Select
        Return ""
    End Function
    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        Return ""
    End Function
    ''' <summary>
    ''' Adds the log columns with their widths. The conditional columns follow the same rules as
    ''' EntryWindowInfo: report columns only when IsRST, serial columns only for CW Open, and
    ''' Exchange1 for every contest except CW Open.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim [CObj] As LogItems = CObj_Renamed

        [CObj].Add(LogItem.LogItemNameType.Timestamp, 1500)
        [CObj].Add(LogItem.LogItemNameType.CallSign, 1200)
        [CObj].Add(LogItem.LogItemNameType.Frequency, 900)
        [CObj].Add(LogItem.LogItemNameType.Mode, 500)
        If IsRST() Then
            [CObj].Add(LogItem.LogItemNameType.SentReport, 500)
            [CObj].Add(LogItem.LogItemNameType.ReceiveReport, 500)
        End If
        If IsCWOPSOPEN() Then
            [CObj].Add(LogItem.LogItemNameType.SentNR, 500)
            [CObj].Add(LogItem.LogItemNameType.NR, 500)
        End If

        [CObj].Add(LogItem.LogItemNameType.opname, 1200)
        If Not IsCWOPSOPEN() Then
            [CObj].Add(LogItem.LogItemNameType.Exchange1, 700)
        End If
        [CObj].Add(LogItem.LogItemNameType.IsMultiplier1, 400)
        [CObj].Add(LogItem.LogItemNameType.Points, 600)


    End Sub
    Friend Overrides Function FrameText(ByRef c As Object) As String

        Dim Temp As String = ""
        ' The label order here (reports, then serials or Name/Exch) follows the order in which
        ' EntryWindowInfo adds the entry fields.
        If IsRST() Then Temp = "Snt    Rcv"
        If IsCWOPSOPEN() Then
            Temp = Temp & "  SentNR       RcvNr      Name"
        Else
            Temp = Temp & " Name      Exch"
        End If

        Return Temp

    End Function
    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)

        Dim [CObj] As LogItems = CObj_Renamed

        If IsRST() Then
            [CObj].Add(LogItem.LogItemNameType.SNTText, 500)
            [CObj].Add(LogItem.LogItemNameType.RCVText, 500)
        End If
        If IsCWOPSOPEN() Then
            [CObj].Add(LogItem.LogItemNameType.SntNrText, 500)
            [CObj].Add(LogItem.LogItemNameType.RcvNrText, 500)
        End If
        [CObj].Add(LogItem.LogItemNameType.NameText, 1000)
        If Not IsCWOPSOPEN() Then
            [CObj].Add(LogItem.LogItemNameType.Exchange1Text, 700)
        End If
    End Sub
    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

    End Sub

    ''' <summary>
    ''' Pre-fills an empty exchange box, and only for CWOPS, because the guard skips FOCBWQP, CW
    ''' Open and a box that already holds text. Sources are tried in order (call history state,
    ''' Canadian province lookup, country prefix, then HI or AK), and each step returns as soon as
    ''' it produces text.
    ''' </summary>
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        If Not (Len(ExchTextBox.Text) > 0 Or IsFOCBWQP() Or IsCWOPSOPEN()) Then
            If IsCallHistoryLookup Then
                If c.CallHist.CallHistoryValid Then
                    ExchTextBox.Text = Trim(c.CallHist.State)
                    If Len(ExchTextBox.Text) > 0 Then Exit Sub
                End If
            End If
            If c.IsVE Then
                ' Looks up the WPX prefix in the list named by StateProvinceListName. A blank
                ' result falls through to the prefix rules below.
                ExchTextBox.Text = DBSupport.ValidateInLookup(StateProvinceListName(), c.WPXPrefix, "", False)
                If Len(ExchTextBox.Text) > 0 Then Exit Sub
            End If

            ' KH6 and KL are excluded here so they reach the branches below and get "HI" or "AK"
            ' rather than their country prefix.
            If Not c.IsUSVE And c.CountryPrefix <> "KH6" And c.CountryPrefix <> "KL" Then
                ExchTextBox.Text = c.CountryPrefix
                If Len(ExchTextBox.Text) > 0 Then Exit Sub
            End If

            If c.CountryPrefix = "KH6" Then
                ExchTextBox.Text = "HI"
                If Len(ExchTextBox.Text) > 0 Then Exit Sub
            End If

            If c.CountryPrefix = "KL" Then
                ExchTextBox.Text = "AK"
            End If
        End If

    End Sub
    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)

    End Sub
    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub
    Friend Overrides Function Version() As String

        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function
    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        Return 99
    End Function
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        ' CW Open's template is serial marker plus name, the same two-token shape that
        ' ExchangeErrorString requires.
        If ci.ContestName = "CWOPSOPEN" Then
            Return "# Name"
        Else
            Return "Name Exch"
        End If
    End Function
    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        Return True
    End Function
    Friend Overrides Function SpecialInstructions() As String
        Return ""
    End Function
    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        Return ""
    End Function
    ''' <summary>
    ''' Weekday(dte, vbSaturday) is 1 on Saturday and 7 on Friday, so adding -Weekday+1 to the
    ''' date-only value of dte lands on the latest Saturday at 00:00. For example, a Monday gives
    ''' Weekday 3, so the date moves back 2 days. Formatting and re-parsing the date drops the time
    ''' of day.
    ''' </summary>
    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        If IsFOCBWQP() Then
            Return DateAdd(DateInterval.Day, -Weekday(dte, vbSaturday) + 1, CDate(Format(dte, "yyyy-MM-dd")))
        End If
        If IsCWOPSOPEN() Then
            Select Case dte.Hour
                Case 0 To 2
                    If dte.DayOfWeek = System.DayOfWeek.Saturday Then
                        Return DateAdd(DateInterval.Day, -Weekday(dte, vbSaturday) + 1 - 7, CDate(Format(dte, "yyyy-MM-dd")))
                    Else
                        Return DateAdd(DateInterval.Day, -Weekday(dte, vbSaturday) + 1, CDate(Format(dte, "yyyy-MM-dd")))
                    End If


                Case 21 To 23
                    Return DateAdd(DateInterval.Day, -Weekday(dte, vbSaturday) + 1, CDate(Format(dte, "yyyy-MM-dd")))
                ' For a Saturday in CW Open, hours 9–12 map to the 12:00 session and hours 17–20
                ' to the 20:00 session. With the 4-hour length set in EndOfContest, this gives
                ' windows of 12–16 and 20–24.
                Case 9 To 12
                    If dte.DayOfWeek = System.DayOfWeek.Saturday Then
                        Return DateAdd(DateInterval.Day, -Weekday(dte, vbSaturday) + 1, CDate(Format(dte, "yyyy-MM-dd"))).AddHours(12)
                    Else
                        Return DateAdd(DateInterval.Day, -Weekday(dte, vbSaturday) + 1, CDate(Format(dte, "yyyy-MM-dd")))
                    End If
                Case 17 To 20
                    If dte.DayOfWeek = System.DayOfWeek.Saturday Then
                        Return DateAdd(DateInterval.Day, -Weekday(dte, vbSaturday) + 1, CDate(Format(dte, "yyyy-MM-dd"))).AddHours(20)
                    Else
                        Return DateAdd(DateInterval.Day, -Weekday(dte, vbSaturday) + 1, CDate(Format(dte, "yyyy-MM-dd")))
                    End If
            End Select
            Return DateAdd(DateInterval.Day, -Weekday(dte, vbSaturday) + 1, CDate(Format(dte, "yyyy-MM-dd")))
        End If
        ' The Mini-CWT branch picks the nearest session start from Wednesday 13:00, Wednesday
        ' 19:00, Thursday 03:00 and Thursday 07:00. A late Wednesday uses +2 instead of +1 to roll
        ' over to Thursday 03:00.
        Select Case dte.DayOfWeek
            Case System.DayOfWeek.Wednesday
                Select Case dte.Hour
                    Case Is < 14
                        Return DateAdd(DateInterval.Day, -Weekday(dte, vbWednesday) + 1, CDate(Format(dte, "yyyy-MM-dd"))).AddHours(13)
                    Case 14 To 19
                        Return DateAdd(DateInterval.Day, -Weekday(dte, vbWednesday) + 1, CDate(Format(dte, "yyyy-MM-dd"))).AddHours(19)
                    Case Else
                        Return DateAdd(DateInterval.Day, -Weekday(dte, vbWednesday) + 2, CDate(Format(dte, "yyyy-MM-dd"))).AddHours(3)
                End Select
            Case System.DayOfWeek.Thursday
                Select Case dte.Hour
                    Case 0 To 3
                        Return DateAdd(DateInterval.Day, -Weekday(dte, vbThursday) + 1, CDate(Format(dte, "yyyy-MM-dd"))).AddHours(3)
                    Case 4 To 7
                        Return DateAdd(DateInterval.Day, -Weekday(dte, vbThursday) + 1, CDate(Format(dte, "yyyy-MM-dd"))).AddHours(7)
                    Case Else
                        ' On Thursday, Weekday(dte, vbWednesday) is 2, so -2+1 moves back one day:
                        ' a Thursday 10:00 time maps to Wednesday 13:00.
                        Return DateAdd(DateInterval.Day, -Weekday(dte, vbWednesday) + 1, CDate(Format(dte, "yyyy-MM-dd"))).AddHours(13)
                End Select
            Case Else
                ' Any other day goes back to the latest Wednesday: Friday gives Weekday 3, so the
                ' date moves back 2 days to Wednesday 13:00.
                Return DateAdd(DateInterval.Day, -Weekday(dte, vbWednesday) + 1, CDate(Format(dte, "yyyy-MM-dd"))).AddHours(13)
        End Select

    End Function
    ''' <summary>
    ''' Each end time is derived from StartOfContest, so the two always pick the same session: one
    ''' day for FOCBWQP, four hours for CW Open and one hour for the Mini-CWT.
    ''' </summary>
    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        If IsFOCBWQP() Then
            Return StartOfContest(dte).AddDays(1)
        End If
        If IsCWOPSOPEN() Then
            Return StartOfContest(dte).AddHours(4)
        End If
        Return StartOfContest(dte).AddHours(1)
    End Function
    ''' <summary>
    ''' FOCBWQP multipliers can be counted again on each band; in the other contests each multiplier
    ''' counts once for the whole contest.
    ''' </summary>
    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        If IsFOCBWQP() Then Return MultPer.Onceperband
        Return MultPer.OncePerContest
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
    ''' FOCBWQP ignores the multiplier counts and scores points alone. The others multiply: 50
    ''' points with 40 multipliers gives 2000.
    ''' </summary>
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        If IsFOCBWQP() Then Return PointTotal
        Return PointTotal * (Mult1Count + mult2Count + Mult3Count)
    End Function


    Friend Overrides Function ScoreSqlString() As String
        Return ("Sum(points) as TotalScore")
    End Function
    Friend Overrides Function ScoreSummaryMultNames() As String
        If IsFOCBWQP() Then
            Return "FOC"
        End If
        Return "Mlt"
    End Function
    ''' <summary>
    ''' Builds a fixed-width Cabrillo line from my call (15), an optional sent RST (3), the sent
    ''' exchange, the other station's call (15) and RcvdExch (20).
    ''' </summary>
    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Dim records, Temp1, tempSent, Dothils, Temp As String
        Dothils = ""
        If IsRST() Then Dothils = api.StrPad(c.SNT, 3)
        If Not IsCWOPSOPEN() Then
            ' When the first and last tokens match, as with a one-word sent exchange, the second
            ' sent field is left blank. "ED 1234" splits into "ED" and "1234".
            If FirstToken(api.ContestSentExch, " ") = LastToken(api.ContestSentExch, " ") Then
                tempSent = ""
            Else
                tempSent = LastToken(api.ContestSentExch, " ")
            End If
            Temp1 = api.StrPad(api.MyCall, 15) & Dothils & api.StrPad(FirstToken(api.ContestSentExch, " "), 12) & api.StrPad(tempSent, 5) & api.StrPad(c.Callsign, 15) & api.StrPad(RcvdExch(c), 20)
        Else
            Temp = api.StrPad(api.MyCall, 15) & Dothils
            ' For CW Open, the sent serial comes from the contact and the name is the last token
            ' of the sent exchange, so "# ED" sends "ED".
            Temp1 = Temp & api.StrPad(c.SentNR, 5) & api.StrPad(LastToken(api.ContestSentExch, " "), 10) & api.StrPad(c.Callsign, 15) & api.StrPad(RcvdExch(c), 20)
        End If

        ' Multi-operator categories add the networked computer number or the run flag at the end
        ' of the line.
        If Station.CurrentContestInstance.IsMultiMulti Then
            Temp1 &= c.ContactNetworkedCompNr
        End If
        If Station.CurrentContestInstance.IsMultiTwo Then
            Temp1 &= c.Run1Run2
        End If

        records = Temp1
        Return records
    End Function

    ''' <summary>
    ''' Produces one printable row laid out under GenericPrintStringHeader. Sent and received
    ''' sections follow the same optional-RST, serial and name/Exch order as the other layout
    ''' methods.
    ''' </summary>
    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        Dim tempMyCall, Temp1, tempSent, Dothils, TempCall As String
        If FirstToken(api.ContestSentExch, " ") = LastToken(api.ContestSentExch, " ") Then
            tempSent = ""
        Else
            tempSent = LastToken(api.ContestSentExch, " ")
        End If

        ' The date, the time and the frequency (one decimal place, right-justified to 8) come
        ' first, then the mode right-justified to 4.
        Temp1 = "" & api.StrPad(Format(c.Timestamp, "yyyyMMdd"), 8) & api.StrPad(Format(c.Timestamp, "HHmm"), 4) & api.StrPadRightJustify(Format(c.Freq, "0.0"), 8) & api.StrPadRightJustify(c.Mode, 4)
        TempCall = Space(3) & api.StrPad(Station.MyCall, 15)
        Temp1 = Temp1 & TempCall
        If IsRST() Then
            Dothils = api.StrPad(c.SNT, 4)
            Temp1 = Temp1 & Dothils
        Else
            ' Five spaces take the place of the missing RST so the columns after it still line up.
            Temp1 &= "     "
        End If

        If IsCWOPSOPEN() Then
            Temp1 &= api.StrPad(c.SentNR, 5)
            Temp1 &= api.StrPad(tempSent, 12)
        Else
            Temp1 &= api.StrPad(FirstToken(api.ContestSentExch, " "), 12)
            Temp1 &= api.StrPad(tempSent, 5)
        End If

        tempMyCall = api.StrPad(c.Callsign, 15)
        Temp1 = Temp1 & tempMyCall

        If IsRST() Then
            Temp1 = Temp1 & api.StrPad(c.RCV, 4)
        Else
            Temp1 &= "     "
        End If
        If IsCWOPSOPEN() Then
            Temp1 &= api.StrPad(c.NR, 6)
        End If

        Temp1 = Temp1 & api.StrPad(c.name, 12)
        If Not IsCWOPSOPEN() Then
            Temp1 = Temp1 & api.StrPad(c.Exchange1, 5)
        End If

        Return Temp1
    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        Return False
    End Function


    Friend Overrides Function GenericPrintStringHeader() As String
        Return "Date     Time   Freq   Mode  MyCall           ----- Sent Exch -----  Call             ----- Rcvd Exch -----"
    End Function

    Friend Overrides Function MultiplierBands() As Short
        Return kAllHFContestBands
    End Function
    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub
    ''' <summary>
    ''' The name of the lookup list that SpacePressed passes to DBSupport.ValidateInLookup.
    ''' </summary>
    Private Function StateProvinceListName() As String
        Return "50S13P"
    End Function
    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub
    Friend Function IsFOCBWQP() As Boolean
        Return api.ContestName = "FOCBWQP"
    End Function
    Friend Function IsCWOPSOPEN() As Boolean
        Return api.ContestName = "CWOPSOPEN"
    End Function
    ''' <summary>
    ''' Only FOCBWQP uses RST reports. Keeping this as a separate helper lets the layout methods
    ''' test for reports without testing the contest name directly.
    ''' </summary>
    Friend Function IsRST() As Boolean
        Return IsFOCBWQP()
    End Function

    ''' <summary>
    ''' Only CW Open is checked; every other contest returns "". The sent exchange must have exactly
    ''' two tokens, the first being "001" or "#", and it must not contain " NAME" in any case. So
    ''' the default "# Name" fails the third check until it is edited, while "001 ED" passes.
    ''' </summary>
    Friend Overrides Function ExchangeErrorString(aContestName As String, aSentExch As String) As String
        Select Case aContestName
            Case "CWOPSOPEN"
                ' RemoveEmptyEntries keeps repeated spaces from creating empty tokens, so "#  ED"
                ' still counts as two elements.
                Dim exchangeElements = aSentExch.Split(" ".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
                If exchangeElements.Count <> 2 Then Return aSentExch & " --> Sent Exchange needs to be set to 001 or # and your name to be sent for this contest."
                If exchangeElements(0) <> "001" And exchangeElements(0) <> "#" Then Return aSentExch & " --> Sent Exchange needs to be set to 001 or # and your name to be sent for this contest."
                If aSentExch.ToUpper.Contains(" NAME") Then Return aSentExch & " --> ""Name"" is not a valid name in Sent Exchange for this contest."
        End Select
        Return ""
    End Function
End Class
End Namespace
