' Supplies the rules for a school roundup contest to a host that drives contests through IContest:
' registration, exchange entry, validation, points, multiplier queries, scoring and Cabrillo
' lines. Initialize stores the host API that SentExch, DefaultContestExchange and CabrilloString
' later call through, so it must run first. The received exchange is a class letter in MiscText
' (I, C or S) plus a QTH in Exchange1. SpacePressed and Exchange1Changed fill the QTH from a
' state/province lookup. QsoErrorString is the shared check: ComputePoints and the three
' MultSqlString functions look for "Exchange" in its result to zero points or skip multiplier
' queries.
Namespace AlleRel.Net


    Friend Class cArrlSru : Inherits IContest

        '////////////////////////////////////////////////////////////////////////////////////
        '//                  ARRL School Roundup (ARRL-SRU)
        '////////////////////////////////////////////////////////////////////////////////////

        Friend Overrides ReadOnly Property MultWindowType() As String
            Get
                ' The multiplier window shows the same lookup list that Exchange1Changed and
                ' SpacePressed check QTH entries against.
                Return StateProvinceListName()
            End Get
        End Property

        Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)

            ' We will use estimated bands for now. Not sure if actual bands are on the sent exchange.

            api = interface_Renamed

            ' Registration goes through the API reference assigned just above, so that assignment
            ' has to come first.
            API.AddChgContest("ARRL-SCR", "ARRL School RoundUp", "ARRL-SCR", "Both", 3, "Sect", "Mul", "N/A", 2, 1, "3.0")

            AlleRelCommon.UsesDigitalTimeRoutine = False
        End Sub

        Friend Overrides Function SelfSpotAllowed() As Boolean
            Return True
        End Function

        ' this is used in ContestingTelnet for worked country. 1.13.4
        Friend Overrides Function IsShowMyCountryStations() As Boolean
            Return True
        End Function

        ' used to show only allowed bands/modes in bandmap
        Friend Overrides Function IsShowWARCBands() As Boolean
            Return False
        End Function

        ' used in ringo in packetserver
        Friend Overrides Function ZoneType() As String
            Return "CQ"
        End Function

        ' moved from Contesting.vb
        ' overridden in everything but contests that have custom sent exchange windows.
        Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
            Return aStr
        End Function

        Friend Overrides Function IsCQZoneMultContest() As Boolean

            Return False

        End Function

        Friend Overrides Function Nummults() As Short
            ' The three multipliers line up with MultSqlString, MultSqlString2 and MultSqlString3,
            ' with the three IsMultiplier log columns, and with the three counts weighted in
            ' ComputeScore.
            Return 3    ' CallSign, Exch1, Exch1Post
        End Function

        Friend Overrides Function ComputePoints(ByRef c As Object) As Integer

            ' only 1 point per QSO for phone
            Dim isPhone As Boolean = (Right(c.Mode, 2) = "SB") Or c.Mode = "FM" Or c.Mode = "AM"

            ' The error case is tested first, so a phone QSO with a bad exchange scores 0 rather
            ' than 1. Every message from QsoErrorString contains "Exchange", so any failed check
            ' zeroes the points. Mode "USB" ends in "SB" and scores 1; mode "CW" scores 2.
            Select Case True
                Case InStr(QsoErrorString(c), "Exchange") > 0
                    ComputePoints = 0
                Case isPhone
                    ComputePoints = 1
                Case Else
                    ComputePoints = 2
            End Select

        End Function

        ''' <summary>
        ''' Does nothing; Exchange1 and Sect are set by Exchange1Changed instead.
        ''' </summary>
        Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

        End Sub

        Friend Overrides Function RcvdExch(ByRef c As Object) As String
            ' Builds fixed-width columns: RST 4, class 2, QTH 4. For example, RCV "59", MiscText
            ' "I" and Exchange1 "OH" give "59  I OH  ". Longer values are cut off. Only two spaces
            ' are padded, so a value more than two characters shorter than its width comes out
            ' short.
            Dim results As String = ""
            If (IsRST()) Then
                results = Left$(c.RCV & "  ", 4)
            End If
            results = results & Left$(c.MiscText & "  ", 2)
            results = results & Left$(c.Exchange1 & "  ", 4)
            Return results
        End Function

        Friend Overrides Function SentExch(ByRef c As Object) As String
            ' Both the literal "001" and "#" in the configured sent exchange become the serial
            ' number as at least three digits. For example, "I 001" with SentNR 42 gives "I 042".
            ' Binary comparison makes the match case-sensitive.
            Return Replace(Replace(API.ContestSentExch(), "001", Format$(c.SentNR, "000"), , , CompareMethod.Binary), "#", Format$(c.SentNR, "000"), , , CompareMethod.Binary)
        End Function

        Friend Overrides Function SectionADIFName() As String
            Return "SECTION"
        End Function

        Friend Overrides Function MultSqlString(ByRef c As Object) As String
            ' Sections can be worked on both Phone and CW.
            MultSqlString = "EXIT"
            ' Returns the "EXIT" marker unless the contact is a packet spot or has no exchange
            ' error, and is not a dupe. In that case it returns a WHERE fragment on section and
            ' country with single quotes doubled. For example, Exchange1 "OH" and prefix "K" give
            ' "Exchange1 = 'OH' and CountryPrefix = 'K'".
            If (TypeName(c) = "PacketSpot") OrElse (InStr(QsoErrorString(c), "Exchange") <= 0) Then
                If Not CBool(c.IsDupe) Then
                    MultSqlString = "Exchange1 = '" & Replace(CStr(c.Exchange1), "'", "''") & "' and CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
                End If
            End If
        End Function

        Friend Overrides Function MultSqlString2(ByRef c As Object) As String
            ' Call by class change.
            MultSqlString2 = "EXIT"
            If (TypeName(c) = "PacketSpot") OrElse (InStr(QsoErrorString(c), "Exchange") <= 0) Then
                If Not CBool(c.IsDupe) Then
                    If c.MiscText = "C" Then
                        MultSqlString2 = "Call = '" & Replace(CStr(c.CallSign), "'", "''") & "' and MiscText = 'C'"
                    End If
                End If
            End If
        End Function

        Friend Overrides Function MultSqlString3(ByRef c As Object) As String
            ' Call by class change.
            MultSqlString3 = "EXIT"
            If (TypeName(c) = "PacketSpot") OrElse (InStr(QsoErrorString(c), "Exchange") <= 0) Then
                If Not CBool(c.IsDupe) Then
                    ' This third multiplier counts each distinct call sending class S, weighted 5
                    ' in ComputeScore.
                    If c.MiscText = "S" Then
                        MultSqlString3 = "Call = '" & Replace(CStr(c.CallSign), "'", "''") & "' and MiscText = 'S'"
                    End If
                End If
            End If
        End Function

        Friend Overrides Function QsoErrorString(ByRef c As Object) As String
            ' Checks run in order and the first failure is returned. An empty string means the
            ' exchange passed. Callers search the result for "Exchange", which every message here
            ' contains.
            QsoErrorString = ""
            If Len(c.Exchange1) = 0 Then
                Return "Missing/Invalid QTH Exchange"
            End If

            If c.MiscText = "" Then
                Return "Missing Class Exchange"
            End If

            If c.MiscText <> "I" And c.MiscText <> "C" And c.MiscText <> "S" Then
                Return "Invalid Class Exchange"
            End If
        End Function

        Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
            ' The three IsMultiplier columns match the three multipliers reported by Nummults.
            With CType(CObj_Renamed, LogItems)
                .Add(LogItem.LogItemNameType.Timestamp, 1500)
                .Add(LogItem.LogItemNameType.CallSign, 1200)
                .Add(LogItem.LogItemNameType.Frequency, 900)
                .Add(LogItem.LogItemNameType.SentReport, 500)
                .Add(LogItem.LogItemNameType.ReceiveReport, 500)
                .Add(LogItem.LogItemNameType.Mode, 600)
                .Add(LogItem.LogItemNameType.MiscText, 500)
                .Add(LogItem.LogItemNameType.Exchange1, 600)
                .Add(LogItem.LogItemNameType.IsMultiplier1, 500)
                .Add(LogItem.LogItemNameType.IsMultiplier2, 500)
                .Add(LogItem.LogItemNameType.IsMultiplier3, 500)
                .Add(LogItem.LogItemNameType.Points, 600)
            End With
        End Sub

        Friend Overrides Function FrameText(ByRef c As Object) As String

            FrameText = ""
            ' The header labels follow the entry fields in EntryWindowInfo. The RST part always
            ' appears because IsRST returns True.
            If IsRST() Then
                FrameText = "Snt    Rcv"
            End If
            FrameText = FrameText & "  I,C,S   "
            FrameText = FrameText & "     QTH-Exch"
        End Function

        Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)

            With CType(CObj_Renamed, LogItems)
                .Add(LogItem.LogItemNameType.SNTText, 450)
                .Add(LogItem.LogItemNameType.RCVText, 450)
                .Add(LogItem.LogItemNameType.MiscText, 600)
                .Add(LogItem.LogItemNameType.Exchange1Text, 900)
            End With
        End Sub

        Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

            Dim testStr As String = ""
            ' Sect is cleared on every change, so it stays empty for DX calls and for unmatched
            ' text. Only US/VE/KL/KH6 calls or calls containing "/" are checked against the list.
            ' Exchange1 is overwritten only by a non-empty match, so invalid text leaves the
            ' previous Exchange1 in place.
            c.Sect = ""
            If IsCallUsVeKlKh6(c) Or InStr(c.CallSign, "/") <> 0 Then
                testStr = ValidateInLookup(StateProvinceListName(), ExchTextBox.Text, "", False)
                c.Sect = testStr
            End If

            If Len(testStr) > 0 Then
                c.Exchange1 = testStr
            End If

        End Sub

        Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)

            Dim tmpState As String
            ' The QTH box is filled by a cascade only when it is empty. Each stage exits as soon
            ' as the box has text, so earlier sources win: VE prefix, DX country prefix, KL, KH6,
            ' then call history.
            If Len(ExchTextBox.Text) <> 0 Then Exit Sub

            If c.IsVE Then
                tmpState = c.WPXPrefix
                tmpState = ValidateInLookup(StateProvinceListName(), tmpState, "", False)
                If Len(tmpState) > 0 Then ExchTextBox.Text = tmpState
            End If

            If Len(ExchTextBox.Text) <> 0 Then Exit Sub

            ' A call that is not US/VE/KL/KH6 and has no "/" gets its country prefix as the QTH.
            If InStr(c.CallSign, "/") = 0 And Not IsCallUsVeKlKh6(c) Then

                ExchTextBox.Text = c.CountryPrefix

            End If

            If Len(ExchTextBox.Text) <> 0 Then Exit Sub

            ' KL and KH6 calls reach these stages because IsCallUsVeKlKh6 excludes them from the
            ' country-prefix stage above.
            If c.CountryPrefix = "KL" Then
                ExchTextBox.Text = "AK"
            End If

            If Len(ExchTextBox.Text) <> 0 Then Exit Sub

            If c.CountryPrefix = "KH6" Then
                ExchTextBox.Text = "HI"
            End If

            If Len(ExchTextBox.Text) <> 0 Then Exit Sub

            If (IsCallHistoryLookup) Then
                ' Call history is used only for US/VE calls and only when the stored state is
                ' found in the lookup list.
                If c.CallHist.CallHistoryValid And c.IsUSVE Then
                    tmpState = c.CallHist.State
                    If Len(tmpState) > 0 Then
                        If Len(ValidateInLookup(StateProvinceListName(), tmpState, "", False)) Then
                            ExchTextBox.Text = tmpState
                        End If
                    End If
                End If
            End If

            If Len(ExchTextBox.Text) <> 0 Then Exit Sub

            ' The class is set only when no earlier stage filled the QTH box.
            If c.CallSign = "KA0ZZZ" Then
                c.MiscText = "S"
            End If

        End Sub

        Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)

        End Sub

        Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

        End Sub

        Friend Overrides Function Version() As String
            Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
        End Function

        Friend Overrides Function CabrilloFormat() As Short
            Return 99              ' must output per cabrillo 3.0 spec
        End Function

        Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
            ' With MyState "OH" this gives "I OH". CabrilloString later takes the first and last
            ' space-separated tokens of the sent exchange as class and QTH.
            Return "I " & API.MyState
        End Function

        Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
            Return True ' But can only be worked once on a band.
        End Function

        Private Function IsNoMults() As Boolean
            Return False
        End Function

        Friend Function IsRST() As Boolean
            Return True
        End Function

        Friend Function IsNR() As Boolean
            Return False
        End Function

        Friend Function IsName() As Boolean
            Return False
        End Function

        Friend Function IsSection() As Boolean
            Return False
        End Function

        Friend Overrides Function SpecialInstructions() As String
            Return "Note: This contest does not follow the Cabrillo 3.0 Specification. " & vbCrLf & "Manual editing of the Cabrillo header will be required."
        End Function

        Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
            ' Every multiplier counts once per contest, matching the multiplier queries, which
            ' have no band term.
            Return IContest.MultPer.OncePerContest
        End Function

        Friend Overrides Function DupeSqlString(ByRef c As Object) As String
            Return ""
        End Function

        Friend Overrides Function StartOfContest(ByRef dte As Date) As System.DateTime
            ' The date is cut to midnight and moved back to the Monday of its week, since Weekday
            ' with Monday first is 1 to 7. Then 12:59 is added. For example, a Wednesday gives
            ' Weekday 3, so date − 3 + 1 is that Monday at 12:59. A Sunday gives 7, so it maps to
            ' the Monday six days before.
            Return System.DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Monday) + 1 + 0.5 + 59 / 1440)
        End Function

        Friend Overrides Function EndOfContest(ByRef dte As Date) As System.DateTime
            ' Adding 4 days and 10 hours to Monday 12:59 gives Friday 22:59 of the same week.
            Return System.DateTime.FromOADate(StartOfContest(dte).ToOADate + 4 + 10 / 24)
        End Function

        Friend Overrides Function MinimumOffTime() As Short
            Return 10
        End Function

        Friend Overrides Function UsesWAECountries() As Boolean
            Return False
        End Function

        Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
            Return ""
        End Function

        Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
            Dim mults As Integer
            ' Clubs and schools are weighted 2 and 5, in the order named by ScoreSummaryMultNames.
            ' For example, 100 points with 10 sections, 3 clubs and 2 schools gives 10 + 6 + 10 =
            ' 26 multipliers and a score of 2600.
            mults = Mult1Count + 2 * mult2Count + 5 * Mult3Count
            ComputeScore = CType(PointTotal * mults, Decimal)
        End Function

        Friend Overrides Function ScoreSummaryMultNames() As String
            Return "Sec, Clb, Sch"
        End Function

        Friend Overrides Function CabrilloString(ByRef c As Object) As String

            ' A VB bound of 5 gives six slots, joined in order by String.Concat below.
            Dim tStr(5) As String

            ' clear CabrilloString
            CabrilloString = ""

            tStr(0) = API.StrPad(API.MyCall(), 13)
            tStr(1) = API.StrPad(c.SNT, 3)
            ' The class and QTH come from the sent exchange's first and last space-separated
            ' tokens. For example, "I OH" gives "I" and "OH".
            tStr(2) = API.StrPad(FirstToken(API.ContestSentExch, " "), 1)

            tStr(3) = API.StrPad(LastToken(API.ContestSentExch, " "), 4)

            tStr(4) = API.StrPad(c.CallSign, 13)
            tStr(5) = API.StrPad(RcvdExch(c), 9)

            CabrilloString = String.Concat(tStr)

            ' The networked computer number and the Run1/Run2 flag are added only in the matching
            ' multi-operator modes.
            If Len(CabrilloString) > 0 Then
                If (API.IsMultiMulti()) Then
                    CabrilloString &= c.ContactNetworkedCompNr
                End If
                If (API.IsMultiOneOrTwo()) Then
                    CabrilloString &= c.Run1Run2
                End If
            End If

        End Function

        Friend Overrides Function GenericPrintString(ByRef c As Object) As String

            GenericPrintString = ""

        End Function

        Friend Overrides Function IsQsoNumbersByBand() As Boolean
            Return False
        End Function

        ' Standard simple format: Freq  Md Date       Time MyCall        Exch       Call          Exch             Pt Comment
        Friend Overrides Function GenericPrintStringHeader() As String
            Return "Freq  Md Date       Time MyCall        Exch       Call          Exch             Pt Comment"
        End Function

        Friend Overrides Function MultiplierBands() As Short
            Return kAllHFContestBands
        End Function

        Friend Overrides Sub CallsignChanged(ByRef c As Object)

        End Sub

        Private Function StateProvinceListName() As String
            StateProvinceListName = "50S13P"
        End Function

        Friend Overrides Function DigitalModeSqlString(ByRef c As Object) As String
            ' Only these four digital modes are matched by this extra condition.
            Return " and (Mode = 'RTTY' or Mode = 'PSK31' or Mode = 'PSK63' or Mode = 'PSK125')"
        End Function

        Private Function IsCallUsVeKlKh6(ByRef c As Object) As Boolean
            IsCallUsVeKlKh6 = False
            ' KH6 and KL are grouped with US/VE calls for QTH validation in Exchange1Changed and
            ' SpacePressed.
            If c.IsUSVE Or c.CountryPrefix = "KH6" Or c.CountryPrefix = "KL" Then
                Return True
            End If
        End Function

        Private Function IsCallUsKlKh6(ByRef c As Object) As Boolean
            IsCallUsKlKh6 = False
            If c.IsUS Or c.CountryPrefix = "KH6" Or c.CountryPrefix = "KL" Then
                Return True
            End If
        End Function

        Private Function PwrMultiplier() As Short
            PwrMultiplier = 1
        End Function

        Private Function ShowTelnetMults() As Boolean
            Return True
        End Function

        Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

        End Sub

    End Class
End Namespace
