' Registers the "UA2 QSO Party" with the host through the ContestPlugInAPI kept in Initialize,
' then answers the host's IContest calls for exchange parsing and display, scoring, validation,
' Cabrillo output and log layout. Exchange, scoring, layout and validation branch on two tests:
' IsMeUA2 for the operating station and IsUA2 for the contact. Both tests rest on an oblast code
' of "KA" or a "UA2" call prefix, and the code comes from MyOblast or OblastFor. A UA2 contact's
' exchange is text kept in Sect, and any other contact's exchange is a serial kept in NR.
' Initialize must run before any member that reads api, because api is assigned only there.
Namespace AlleRel.Net
Class CUA2QP
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return "RDACUA2"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        ' Keeps the host interface for every later api call in this class.
        api = interface_Renamed

        api.AddChgContest("UA2QP", "UA2 QSO Party", "UA2-QP", "Both", 3, "N/A", "N/A", "N/A", 1, 1, "3.0")
        AlleRelCommon.UsesDigitalTimeRoutine = False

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

    ''' <summary>
    ''' Cuts the sent exchange as 6 characters from 1-based column 49 of the record, without
    ''' trimming, so trailing spaces stay in the result.
    ''' </summary>
    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
        Dim result As String
        result = Mid(aStr, 49, 6)
        Return (result)
    End Function

    ''' <summary>
    ''' Fields are cut by fixed 1-based positions: the call is 13 characters from column 56 and the
    ''' exchange is 6 characters from column 74. The branch depends on the contact, as in RcvdExch.
    ''' Val turns a non-numeric exchange into 0.
    ''' </summary>
    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        c.CallSign = Trim(Mid(aStr, 56, 13))
        If IsUA2(c) = True Then
            c.Exchange1 = Trim(Mid(aStr, 74, 6))
            c.Sect = c.Exchange1
        Else
            c.Exchange1 = Trim(Mid(aStr, 74, 6))
            c.NR = Val(c.Exchange1)
        End If
    End Sub

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return (False)
    End Function

    Friend Overrides Function Nummults() As Short
        Return (0)
    End Function

    ''' <summary>
    ''' A UA2 station sends its configured contest exchange, and any other station sends its serial
    ''' padded to four digits, so a SentNR of 7 gives "0007".
    ''' </summary>
    Friend Overrides Function SentExch(ByRef c As Object) As String
        Dim result As String
        If IsMeUA2() = True Then
            result = api.ContestSentExch
        Else
            result = Format(c.SentNR, "0000")
        End If

        Return (result)
    End Function

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        Dim result As String
        ' This branch depends on the contact being UA2, as in SetRcvdExch.
        If IsUA2(c) = True Then
            result = c.Sect
        Else
            ' Non-UA2 contacts show NR padded to four digits, so an NR of 42 shows as "0042".
            result = Format(c.NR, "0000")
        End If

        Return (result)
    End Function

    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        Dim result As Integer

        ' A call shorter than 3 characters scores 0. A non-UA2 station working a UA2 contact
        ' scores 5, and every other pairing scores 1. For example, a station with call "R3AB"
        ' working "UA2ABC" gets 5.
        result = 0

        If Len(c.CallSign) < 3 Then
            Return (result)
        End If

        If IsMeUA2() = True Then
            If IsUA2(c) = True Then
                result += 1
            Else
                result += 1
            End If
        Else
            If IsUA2(c) = True Then
                result += 5
            Else
                result += 1
            End If
        End If

        Return (result)

    End Function

    Friend Overrides Function SectionADIFName() As String
        Return "RDA"
    End Function
    Friend Overrides Function MultSqlString(ByRef c As Object) As String

        ' Returns "EXIT" without inspecting the contact.
        Return ("EXIT")

    End Function
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String

        Dim dbString As String = ""

        ' Starts from "EXIT" and swaps in the empty dbString only when the contact's call has at
        ' least 3 characters.
        MultSqlString2 = "EXIT"
        If Len(c.CallSign) >= 3 Then
            MultSqlString2 = dbString
        End If

    End Function
    Friend Overrides Function MultSqlString3(ByRef c As Object) As String

        Return ("EXIT")
    End Function
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        Dim result As String = ""
        Dim r As String

        ' Contacts on the 10, 15 or 160 meter bands are refused before any exchange check runs.
        Select Case AlleRelCommon.MeterBandFor(c.Freq)
            Case 10, 15, 160
                result = "No contest on this band!"
                Return (result)
            Case Else
        End Select

        ' For a UA2 contact, the RDA check has a side effect: a non-empty result is written back
        ' into Sect. If the operator is UA2, Sect is only required to be non-empty. Otherwise
        ' Exchange1 is looked up in "RDACUA2" and the lookup result replaces Sect.
        If IsUA2(c) = True Then
            If IsMeUA2() = True Then
                r = c.Sect
            Else
                r = api.ValidateViaLookup("RDACUA2", c.Exchange1)
            End If
            If Len(r) = 0 Then
                result = "Missing/Invalid RDA!"
            Else
                c.Sect = r
            End If
            Return (result)
        End If

        ' Non-UA2 contacts must send a numeric serial. For example, "12" passes, "" and "AB" fail
        ' here, and "0" fails at the range checks below.
        If Len(c.Exchange1) = 0 Or Not IsNumeric(c.Exchange1) Then
            result = "Missing/Invalid NR"
            Return (result)
        End If

        ' Values outside the Short range are rejected before CShort is reached. A serial of 0 is
        ' treated as missing.
        If CDbl(c.Exchange1) > Short.MaxValue Or CDbl(c.Exchange1) < Short.MinValue Then
            result = "Missing/Invalid NR"
        ElseIf CShort(c.Exchange1) = 0 Then
            result = "Missing/Invalid NR"
        End If
        Return (result)

    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        Return (True)
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        Return (99)
    End Function


    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Dim result As String

        ' Builds the line as own call (13), sent report (3), sent exchange, two spaces, received
        ' call (13), received report (3) and received exchange (4), with the widths passed to
        ' api.StrPad. The sent exchange is 4 wide for a UA2 station and otherwise a 3-digit
        ' serial, for example "007".
        result = api.StrPad(api.MyCall(), 13)
        result = result & api.StrPad(c.SNT, 3)
        If IsMeUA2() = True Then
            result = result & api.StrPad(api.ContestSentExch(), 4)
        Else
            result = result & api.StrPad(Format(c.SentNR, "000"), 3)
        End If
        result = result & "  "
        result = result & api.StrPad(c.CallSign, 13)
        result = result & api.StrPad(c.RCV, 3)

        result = result & api.StrPad(c.Exchange1, 4)

        CabrilloString = result
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String

        Dim result As String

        ' UA2 operators get "KA00" and everyone else gets "#".
        If IsMeUA2() Then
            result = "KA00"
        Else
            result = "#"
        End If

        Return (result)
    End Function

    Friend Overrides Function FrameText(ByRef c As Object) As String
        If IsMeUA2() = True Then
            ' The header has no SentNr column for UA2 stations, which matches the entry fields
            ' added in EntryWindowInfo.
            Return (" Snt         Rcv      Exch ")
        Else
            Return (" Snt       SentNr     Rcv       Exch ")
        End If
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim c As LogItems = DirectCast(CObj_Renamed, LogItems)

        ' Field order and widths must agree with FrameText's header. Only non-UA2 stations get the
        ' sent-number field between the sent and received reports.
        If IsMeUA2() = True Then
            c.Add(LogItem.LogItemNameType.SNTText, 600)
            c.Add(LogItem.LogItemNameType.RCVText, 600)
            c.Add(LogItem.LogItemNameType.Exchange1Text, 900)
        Else
            c.Add(LogItem.LogItemNameType.SNTText, 600)
            c.Add(LogItem.LogItemNameType.SntNrText, 600)
            c.Add(LogItem.LogItemNameType.RCVText, 600)
            c.Add(LogItem.LogItemNameType.Exchange1Text, 900)
        End If
    End Sub

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim c As LogItems = DirectCast(CObj_Renamed, LogItems)

        c.Add(LogItem.LogItemNameType.Timestamp, 1500)
        c.Add(LogItem.LogItemNameType.CallSign, 1200)
        c.Add(LogItem.LogItemNameType.Frequency, 900)
        c.Add(LogItem.LogItemNameType.SentReport, 500)
        ' The SentNR log column is shown only for non-UA2 stations, because UA2 stations send a
        ' fixed exchange instead of a serial.
        If IsMeUA2() = False Then
            c.Add(LogItem.LogItemNameType.SentNR, 500)
        End If
        c.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        c.Add(LogItem.LogItemNameType.Exchange1, 600)
        c.Add(LogItem.LogItemNameType.Points, 600)


    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
        ' A UA2 operator stores typed text in Sect for every contact. A non-UA2 operator does the
        ' same for UA2 contacts, but stores the numeric value for other contacts in GridSquare,
        ' where Val makes "abc" 0 and "12x" 12.
        If IsMeUA2() = True Then
            c.Sect = ExchTextBox.Text
        Else
            If IsUA2(c) = True Then
                c.Sect = ExchTextBox.Text
            Else
                c.GridSquare = Val(ExchTextBox.Text)
            End If
        End If
    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        ' Only UA2 contacts are prefilled. A value already stored under Exchange1 for this call
        ' wins. If none exists, the call-history Sect is used, but only when the box is empty, the
        ' call has no /P, /M or /A suffix and call-history lookup is enabled.
        If IsUA2(c) Then
            If (GetColumn(c.CallSign, "Exchange1") <> "") = True Then
                ExchTextBox.Text = GetColumn(c.CallSign, "Exchange1")
            Else
                If Len(ExchTextBox.Text) = 0 And IsPortable1(c) = False Then
                    If AlleRelCommon.IsCallHistoryLookup Then
                        ExchTextBox.Text = AlleRelCommon.Station.ActiveContact.CallHist.Sect
                    End If
                End If
            End If
        End If
    End Sub
    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)

    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub

    Friend Overrides Function Version() As String
        Dim result As String

        result = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision

        Return (result)
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Return ("")
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' Weekday with vbSaturday as first day returns 1 for Saturday, so subtracting it and
        ' adding 1 steps back to the Saturday on or before dte, then 13/24 adds 13 hours. For
        ' example, a Monday has a Weekday of 3, so the result is the Saturday two days earlier at
        ' 13:00.
        StartOfContest = DateTime.FromOADate(CDate(AlleRelCommon.uDate(dte)).ToOADate - Weekday(dte, vbSaturday) + 1 + 13 / 24)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' The end is always 4 hours after StartOfContest, which gives 17:00 on the same Saturday.
        EndOfContest = DateTime.FromOADate(StartOfContest(dte).ToOADate + 4 / 24)
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        Return (30)
    End Function

    Friend Overrides Function SpecialInstructions() As String
        Return ("Please correct the header of the Cabrillo file to match contest rules requirements (mostly CATEGORY lines and your e-mail). ")
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        Return (MultPer.OncePerBandAndMode)
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Return (False)
    End Function

    Private Function IsMeRus() As Boolean
        Dim result As Boolean = True
        Dim c As String

        c = api.MyCountryPrefix

        If c <> "UA" And c <> "UA2" And c <> "UA9" And c <> "R1MV" And c <> "R1FJ" Then
            If Left(api.MyCall, 4) <> "R1AN" Then
                If Left(api.MyCall, 5) <> "RI1AN" Then
                    If Right(api.MyCall, 4) <> "/ANT" Or (Left(api.MyCall, 1) <> "R" And IsMeRusU() = False) Then
                        result = False
                    End If
                End If
            End If
        End If
        Return (result)
    End Function
    ''' <summary>
    ''' The result stays True for country prefixes UA, UA2, UA9, R1MV and R1FJ, and for calls
    ''' starting "R1AN" or "RI1AN". For any other contact it stays True only when the call ends
    ''' "/ANT" and either starts with "R" or passes IsRusU. IsUA2 depends on this check.
    ''' </summary>
    Private Function IsRus(ByRef c As Object) As Boolean
        Dim result As Boolean = True

        Select Case c.Country.CountryPrefix
            Case "UA"
            Case "UA2"
            Case "UA9"
            Case "R1MV"
            Case "R1FJ"
            Case Else
                If Left(c.CallSign, 4) <> "R1AN" Then
                    If Left(c.CallSign, 5) <> "RI1AN" Then
                        If Right(c.CallSign, 4) <> "/ANT" Or (Left(c.CallSign, 1) <> "R" And IsRusU(c) = False) Then
                            result = False
                        End If
                    End If
                End If
        End Select

        Return (result)
    End Function
    Private Function IsMeRusU() As Boolean
        Dim result As Boolean = True
        Dim aCall As String = ""

        aCall = Left(api.MyCall, 2)
        Select Case aCall
            Case "UA"
            Case "UB"
            Case "UC"
            Case "UD"
            Case "UE"
            Case "UF"
            Case "UG"
            Case "UH"
            Case "UI"
            Case Else
                result = False
        End Select
        Return (result)
    End Function

    ''' <summary>
    ''' True only when the call's first two characters fall in UA through UI.
    ''' </summary>
    Private Function IsRusU(ByRef c As Object) As Boolean
        Dim result As Boolean = True
        Dim aCall As String = ""

        aCall = Left(c.CallSign, 2)
        Select Case aCall
            Case "UA"
            Case "UB"
            Case "UC"
            Case "UD"
            Case "UE"
            Case "UF"
            Case "UG"
            Case "UH"
            Case "UI"
            Case Else
                result = False
        End Select
        Return (result)

    End Function

    ''' <summary>
    ''' Only the last two characters are examined, so "R3AB/P" is portable but "R3AB/QRP" is not.
    ''' </summary>
    Friend Function IsPortable1(ByRef c As Object) As Boolean
        Dim result As Boolean
        Dim r As String
        r = Right(c.CallSign, 2)

        If r = "/P" Or r = "/M" Or r = "/A" Then
            result = True
        Else
            result = False
        End If
        IsPortable1 = result
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ("")
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal

        ' The score is the point total alone, and all multiplier counts are ignored, which matches
        ' Nummults returning 0.
        ComputeScore = PointTotal

    End Function

    Friend Overrides Function ScoreSqlString() As String
        ' The total score is the database sum of the Points column, which ComputePoints fills per
        ' contact.
        Return " Sum(Points) as TotalScore"
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Return ("KDA,N/A")
    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        Return ("")
    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        Return (False)
    End Function

    Friend Overrides Function GenericPrintStringHeader() As String
        Return ("")
    End Function

    Friend Overrides Function MultiplierBands() As Short
        Return (kAllHFContestBands)
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub

    ''' <summary>
    ''' An oblast of "KA" or an own call starting "UA2" makes the station UA2. MyOblast already
    ''' returns "KA" for any call containing "UA2", so the second test covers the same calls.
    ''' </summary>
    Private Function IsMeUA2() As Boolean
        Dim result As Boolean = False
        Dim myo As String = ""

        myo = MyOblast()

        If myo = "KA" Then
            result = True
        Else
            If Left(AlleRelCommon.Station.MyCall, 3) = "UA2" Then
                result = True
            End If
        End If
        Return (result)
    End Function

    ''' <summary>
    ''' The IsRus check comes first, so a call starting "UA2" counts only if the contact also passes
    ''' IsRus.
    ''' </summary>
    Private Function IsUA2(ByRef c As Object) As Boolean
        Dim result As Boolean = False
        Dim ro As String

        If IsRus(c) = True Then
            ro = OblastFor(c)
            If ro = "KA" Then
                result = True
            Else
                If Left(c.callsign, 3) = "UA2" Then
                    result = True
                End If
            End If
        End If

        Return (result)
    End Function

    Friend Function MyOblast() As String
        Dim result As String = ""
        Dim i As Short

        ' Calls shorter than 3 characters get an empty oblast. A call containing "UA2" anywhere,
        ' and not only at the start, maps to "KA" before the country prefix is consulted.
        If Len(AlleRelCommon.Station.MyCall) < 3 Then
            Return result
        End If

        If InStr(AlleRelCommon.Station.MyCall, "UA2") > 0 Then
            result = "KA"
            Return (result)
        End If

        Select Case api.MyCountryPrefix
            Case Is = "R2F"
                result = "KA"
            Case Is = "R1MV"
                result = "MV"
            Case Is = "R1FJ"
                result = "FJ"
            Case Else
                If Left(AlleRelCommon.Station.MyCall, 4) = "R1AN" Then
                    result = "AN"
                Else
                    If Left(AlleRelCommon.Station.MyCall, 3) = "UA2" Then
                        result = "KA"
                    Else
                        If Left(AlleRelCommon.Station.MyCall, 5) = "RI1AN" Then
                            result = "AN"
                        Else
                            ' Calls with a slash get an empty oblast unless they end in /P, /M or
                            ' /A. A slash at position Len-3 also gives an empty oblast, for
                            ' example "R3AB/1/P".
                            If InStr(AlleRelCommon.Station.MyCall, "/") > 0 Then
                                If IsMePortable1() <> True Then
                                    result = ""
                                Else
                                    If Mid(AlleRelCommon.Station.MyCall, Len(AlleRelCommon.Station.MyCall) - 3, 1) = "/" Then
                                        result = ""
                                    Else
                                        ' The loop stops at the first digit. The two characters
                                        ' starting there are looked up in "OBLAST", so "R3AB/P"
                                        ' looks up "3A". If the call has no digit, i ends one past
                                        ' the end and Mid yields an empty string.
                                        For i = 1 To Len(AlleRelCommon.Station.MyCall)
                                            If IsNumeric(Mid(AlleRelCommon.Station.MyCall, i, 1)) Then
                                                Exit For
                                            End If
                                        Next i
                                        result = DBSupport.ValidateInLookup("OBLAST", Mid(AlleRelCommon.Station.MyCall, i, 2), "")

                                    End If
                                End If
                            Else
                                For i = 1 To Len(api.MyCall)
                                    If IsNumeric(Mid(AlleRelCommon.Station.MyCall, i, 1)) Then
                                        Exit For
                                    End If
                                Next i
                                result = DBSupport.ValidateInLookup("OBLAST", Mid(AlleRelCommon.Station.MyCall, i, 2), "")

                            End If
                        End If
                    End If
                End If
        End Select
        Return (result)

    End Function
    Friend Function OblastFor(ByRef c As Object) As String
        Dim result As String = ""
        Dim i As Short

        If Len(c.CallSign) < 3 Then
            Return (result)
        End If

        ' OblastFor mirrors MyOblast for a contact, but it tests "UA2" only as the call's first
        ' three characters, and it checks R2F and UA2 before R1MV and R1FJ.
        If c.Country.CountryPrefix = "R2F" Then
            result = "KA"
        Else
            If Left(c.CallSign, 3) = "UA2" Then
                result = "KA"
            Else
                If c.Country.CountryPrefix = "R1MV" Then
                    result = "MV"
                Else
                    If c.Country.CountryPrefix = "R1FJ" Then
                        result = "FJ"
                    Else
                        If Left(c.CallSign, 4) = "R1AN" Then
                            result = "AN"
                        Else
                            If Left(c.CallSign, 5) = "RI1AN" Then
                                result = "AN"
                            Else
                                ' A slash call that is not portable, or that has a slash at
                                ' position Len-3, falls through every branch and keeps the empty
                                ' result.
                                If InStr(c.CallSign, "/") > 0 Then
                                    If IsPortable1(c) = True Then
                                        If Mid(c.CallSign, Len(c.CallSign) - 3, 1) <> "/" Then
                                            For i = 1 To Len(c.CallSign)
                                                If IsNumeric(Mid(c.CallSign, i, 1)) Then
                                                    Exit For
                                                End If
                                            Next i
                                            result = DBSupport.ValidateInLookup("OBLAST", Mid(c.CallSign, i, 2), "")

                                        End If
                                    End If
                                Else
                                    For i = 1 To Len(c.CallSign)
                                        If IsNumeric(Mid(c.CallSign, i, 1)) Then
                                            Exit For
                                        End If
                                    Next i
                                    result = DBSupport.ValidateInLookup("OBLAST", Mid(c.CallSign, i, 2), "")

                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        Return (result)

    End Function
    ''' <summary>
    ''' Applies the same /P, /M and /A suffix test as IsPortable1, but to the station's own call
    ''' from api.
    ''' </summary>
    Friend Function IsMePortable1() As Boolean
        Dim result As Boolean
        Dim r As String
        r = Right(api.MyCall, 2)

        If r = "/P" Or r = "/M" Or r = "/A" Then
            result = True
        Else
            result = False
        End If
        IsMePortable1 = result
    End Function

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub

End Class
End Namespace
