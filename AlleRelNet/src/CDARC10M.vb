' Contest plug-in for two related 10 meter contests registered under the names DARC10M and
' DARC10MDIG. Initialize registers both with the host and stores the host interface in api. Nearly
' every later method branches on api.ContestName, so Initialize must run first. DARC10M scores a
' country multiplier per mode plus a second multiplier from the received section (Sect, shown as
' DOK). DARC10MDIG has one multiplier, for which stations in K, VE and JA count by call area
' instead of country. The multiplier SQL builders, the log and entry column layouts, the Cabrillo
' and print line builders and the score formulas all follow that split, so a change to one
' variant's multipliers has to be mirrored in each of them.
Imports AlleRelPlugInLib

Namespace AlleRel.Net
    Friend Class CDARC10M
        Inherits IContest

        Friend Overrides ReadOnly Property MultWindowType As String
            Get
                Return ""
            End Get
        End Property
        ''' <summary>
        ''' Registers both contest definitions. The field arguments list CountryPrefix and Sect for
        ''' DARC10M but only CountryPrefix for the digital variant, which matches Nummults returning
        ''' 2 and 1.
        ''' </summary>
        Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
            api = interface_Renamed
            api.AddChgContest("DARC10M", "German Amateur Radio Club, DARC 10 meter contest", "DARC-10M", "Both", 2, "CountryPrefix", "Sect", "N/A", 2, 1, "3.0")
            api.AddChgContest("DARC10MDIG", "DARC 10M DIGI", "DARC-10M-DIGI", "RTTY", 2, "CountryPrefix", "N/A", "N/A", 2, 1, "3.0")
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
            Return aStr
        End Function
        Friend Overrides Function IsCQZoneMultContest() As Boolean
            Return False
        End Function
        ''' <summary>
        ''' Must agree with MultSqlString2, which gives a real filter only for DARC10M, and with the
        ''' IsMultiplier2 column that LogInfo adds only for DARC10M.
        ''' </summary>
        Friend Overrides Function Nummults() As Short
            If api.ContestName = "DARC10M" Then Return 2
            Return 1
        End Function
        Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
            Return 1
        End Function
        ''' <summary>
        ''' The whole received text is stored as the section. The serial number NR is not set here.
        ''' </summary>
        Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
            c.Sect = aStr
        End Sub

        ''' <summary>
        ''' Section followed by the zero-padded serial number, e.g. Sect "B01" and NR 7 give
        ''' "B01007". An empty Sect gives just "007".
        ''' </summary>
        Friend Overrides Function RcvdExch(ByRef c As Object) As String
            Return c.Sect & Format(c.NR, "000")
        End Function
        ''' <summary>
        ''' Takes only the first three characters of the trimmed configured exchange, e.g. "599 X01"
        ''' with SentNR 12 gives "599012".
        ''' </summary>
        Friend Overrides Function SentExch(ByRef c As Object) As String
            Return Left(Trim(Station.CurrentContestInstance.SentExchange), 3) & Format(c.SentNR, "000")
        End Function
        Friend Overrides Function SectionADIFName() As String
            If api.ContestName = "DARC10M" Then
                Return "DOK"
            End If
            Return ""
        End Function
        ''' <summary>
        ''' Builds the WHERE fragment for the first multiplier, doubling single quotes so the value
        ''' stays one SQL literal. It also overwrites c.Sect with the call area for K, VE and JA in
        ''' the digital contest, so those stations are matched by Sect rather than by country.
        ''' </summary>
        Friend Overrides Function MultSqlString(ByRef c As Object) As String
            If api.ContestName = "DARC10MDIG" Then
                Select Case c.CountryPrefix
                    Case "K", "VE", "JA"
                        c.Sect = c.Callarea
                        Return "Sect = '" & Replace(c.Sect, "'", "''") & "'"
                End Select
                Return "CountryPrefix = '" & Replace(c.CountryPrefix, "'", "''") & "'"
            End If
            ' In DARC10M a country counts again on each mode, so the same prefix on CW and SSB is
            ' two multipliers.
            Return "CountryPrefix = '" & Replace(c.CountryPrefix, "'", "''") & "' and mode='" & Replace(c.mode, "'", "''") & "'"
        End Function

        ''' <summary>
        ''' Gives three distinct results. For DARC10M, a non-empty section other than "NM" yields a
        ''' Sect filter, "NM" yields "EXIT", and an empty section falls through to "". Every other
        ''' contest yields "EXIT".
        ''' </summary>
        Friend Overrides Function MultSqlString2(ByRef c As Object) As String
            If api.ContestName = "DARC10M" Then
                If c.Sect <> "" Then
                    If c.sect <> "NM" Then
                        Return "Sect = '" & Replace(c.Sect, "'", "''") & "'"
                    Else
                        Return "EXIT"
                    End If
                End If
            Else
                Return "EXIT"
            End If
            Return ""
        End Function

        ''' <summary>
        ''' No third multiplier exists in either contest.
        ''' </summary>
        Friend Overrides Function MultSqlString3(ByRef c As Object) As String
            Return "EXIT"
        End Function
        ''' <summary>
        ''' Only a zero serial number and a DOK from a non-DL station produce error text. A numeric
        ''' DOK and an out-of-band frequency only raise a status message and still return "".
        ''' </summary>
        Friend Overrides Function QsoErrorString(ByRef c As Object) As String
            If c.NR = 0 Then Return "Missing Serial Number"
            If api.ContestName = "DARC10M" Then
                If c.CountryPrefix = "DL" Then
                    ' A DL station with an empty or one-character DOK returns here, before the
                    ' band check below runs.
                    If Len(c.Sect) = 0 OrElse Len(c.Sect) = 1 Then Return ""
                    If IsNumeric(c.Sect) Then
                        ShowStatus("DOK with only numbers", False, False, 1, False)
                        Return ""
                    End If
                Else
                    If Len(c.Sect) > 0 Then Return "DOK not possible!"
                End If
            End If
            ' The lower bound is exclusive and the upper inclusive, so 28000.0 is flagged, while
            ' 28000.1 and 29700.0 pass.
            If c.Freq <= 28000.0 Or c.Freq > 29700.0 Then
                ShowStatus("QSO on wrong band", False, False, 1, False)
            End If
            Return ""
        End Function
        Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
            Return ""
        End Function
        ''' <summary>
        ''' Log grid columns with their widths. The section and second-multiplier columns appear
        ''' only for DARC10M, matching Nummults.
        ''' </summary>
        Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
            CType(CObj_Renamed, LogItems).Add(LogItem.LogItemNameType.Timestamp, 1500)
            CType(CObj_Renamed, LogItems).Add(LogItem.LogItemNameType.CallSign, 1200)
            CType(CObj_Renamed, LogItems).Add(LogItem.LogItemNameType.Frequency, 900)
            CType(CObj_Renamed, LogItems).Add(LogItem.LogItemNameType.Mode, 500)
            CType(CObj_Renamed, LogItems).Add(LogItem.LogItemNameType.SentReport, 500)
            CType(CObj_Renamed, LogItems).Add(LogItem.LogItemNameType.SentNR, 600)
            CType(CObj_Renamed, LogItems).Add(LogItem.LogItemNameType.ReceiveReport, 500)
            CType(CObj_Renamed, LogItems).Add(LogItem.LogItemNameType.NR, 600)
            CType(CObj_Renamed, LogItems).Add(LogItem.LogItemNameType.IsMultiplier1, 500)
            If api.ContestName = "DARC10M" Then
                CType(CObj_Renamed, LogItems).Add(LogItem.LogItemNameType.Section, 600)
                CType(CObj_Renamed, LogItems).Add(LogItem.LogItemNameType.IsMultiplier2, 500)
            End If
            CType(CObj_Renamed, LogItems).Add(LogItem.LogItemNameType.Points, 500)
        End Sub

        ''' <summary>
        ''' Labels over the entry fields. The DOK label appears only in DARC10M, matching the
        ''' SectionText field that EntryWindowInfo adds for that contest alone.
        ''' </summary>
        Friend Overrides Function FrameText(ByRef c As Object) As String
            If api.ContestName = "DARC10M" Then
                Return " Snt    SntNR   Rcv   RcvdNR   DOK"
            Else
                Return " Snt    SntNR   Rcv   RcvdNR"
            End If
        End Function
        Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
            CType(CObj_Renamed, LogItems).Add(LogItem.LogItemNameType.SNTText, 500)
            CType(CObj_Renamed, LogItems).Add(LogItem.LogItemNameType.SntNrText, 550)
            CType(CObj_Renamed, LogItems).Add(LogItem.LogItemNameType.RCVText, 500)
            CType(CObj_Renamed, LogItems).Add(LogItem.LogItemNameType.RcvNrText, 550)
            If api.ContestName = "DARC10M" Then CType(CObj_Renamed, LogItems).Add(LogItem.LogItemNameType.SectionText, 850)
        End Sub
        Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
        End Sub
        ''' <summary>
        ''' Applies the same K, VE and JA call-area substitution into Sect as MultSqlString, so the
        ''' entry already holds the call area that the multiplier lookup matches on.
        ''' </summary>
        Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
            If api.ContestName = "DARC10MDIG" Then
                Select Case c.CountryPrefix
                    Case "K", "VE", "JA"
                        c.Sect = c.Callarea
                End Select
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
        ''' <summary>
        ''' Reads the contest name from the passed instance rather than from api. DL stations get an
        ''' exchange template that includes the DOK, everyone else only the serial placeholder.
        ''' </summary>
        Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
            If ci.ContestName = "DARC10M" Then
                If Station.MyCountry.CountryPrefix = "DL" Then
                    Return "# DOK"
                Else
                    Return "#"
                End If
            End If
            Return ""
        End Function
        Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
            Return True
        End Function

        Friend Overrides Function SpecialInstructions() As String
            Return ""
        End Function
        ''' <summary>
        ''' Appended to the host's duplicate query, so the same call counts as a dupe only on the
        ''' same mode.
        ''' </summary>
        Friend Overrides Function DupeSqlString(ByRef c As Object) As String
            Return " and mode='" & Replace(c.mode, "'", "''") & "'"
        End Function
        ''' <summary>
        ''' Format and CDate strip the time of day. Weekday with Saturday as the first day gives 1
        ''' for Saturday up to 7 for Friday. The default branch steps back to the latest Saturday at
        ''' 00:00, e.g. a Monday (3) goes back 2 days. In the digital branch, Mod 7 turns Friday
        ''' into 0, so it lands on the latest Friday, e.g. a Sunday (2) goes back 2 days, and the
        ''' added 0.4583 days puts the start at 11:00.
        ''' </summary>
        Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
            If api.ContestName = "DARC10MDIG" Then
                Return Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - (Weekday(dte, FirstDayOfWeek.Saturday) Mod 7) + 0.4583333333333333)
            End If
            Return Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1)
        End Function
        ''' <summary>
        ''' The digital branch uses the same Friday plus 0.7083 days, which is 17:00. Otherwise the
        ''' end is the start plus two days, i.e. 00:00 on the Monday.
        ''' </summary>
        Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
            If api.ContestName = "DARC10MDIG" Then
                Return Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - (Weekday(dte, FirstDayOfWeek.Saturday) Mod 7) + 0.7083333333333334)
            End If
            Return Date.FromOADate(StartOfContest(dte).ToOADate() + 2)
        End Function
        ''' <summary>
        ''' Every multiplier counts once per band and mode, consistent with the mode term in the
        ''' DARC10M country filter.
        ''' </summary>
        Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
            Return MultPer.OncePerBandAndMode
        End Function

        Friend Overrides Function MinimumOffTime() As Short
            Return 30
        End Function
        Friend Overrides Function UsesWAECountries() As Boolean
            Return True
        End Function

        Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
            Return ""
        End Function
        ''' <summary>
        ''' Points times the sum of all multiplier counts, e.g. 100 points with 20 countries and 15
        ''' DOKs gives 100 × 35 = 3500.
        ''' </summary>
        Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
            Return PointTotal * (Mult1Count + mult2Count + Mult3Count)
        End Function

        ''' <summary>
        ''' The SQL form of ComputeScore. The digital variant leaves out IsMultiplier2 because it
        ''' has no second multiplier.
        ''' </summary>
        Friend Overrides Function ScoreSqlString() As String

            If (api.ContestName = "DARC10M") Then
                Return "(Sum(IsMultiplier1) + Sum(IsMultiplier2)) * Sum(Points) as TotalScore"

            End If
            Return "Sum(IsMultiplier1) * Sum(Points) as TotalScore"
        End Function

        Friend Overrides Function ScoreSummaryMultNames() As String
            If api.ContestName = "DARC10M" Then
                Return "DXC,DOK"
            End If
            Return "DXC"
        End Function

        ''' <summary>
        ''' Builds one Cabrillo QSO line from fields padded by api.StrPad, in this order: own call,
        ''' sent report, sent serial, then for DARC10M the sent DOK, then the worked call, received
        ''' report, received serial and, for DARC10M, the received DOK.
        ''' </summary>
        Friend Overrides Function CabrilloString(ByRef c As Object) As String
            Dim tempStr As String
            CabrilloString = api.StrPad(api.MyCall(), 13)
            CabrilloString = CabrilloString & api.StrPad(c.SNT, 3)
            If api.ContestName = "DARC10M" Then
                CabrilloString = CabrilloString & api.StrPad(Format(c.SentNR, "000"), 4)
                If Station.MyCountry.CountryPrefix = "DL" Then
                    ' Takes the sent DOK as the last space-separated token of the configured
                    ' exchange. Non-DL stations send "-" in its place.
                    CabrilloString = CabrilloString & api.StrPad(LastToken(api.ContestSentExch, " "), 6)
                Else
                    CabrilloString = CabrilloString & api.StrPad("-", 6)
                End If
                CabrilloString = CabrilloString & api.strPad(c.Callsign, 13)
                CabrilloString = CabrilloString & api.strPad(c.RCV, 3)
                CabrilloString = CabrilloString & api.StrPad(Format(c.NR, "000"), 4)
                If Trim(c.Sect) = "" Then
                    CabrilloString = CabrilloString & api.StrPad("-", 8)
                Else
                    CabrilloString = CabrilloString & api.strPad(c.sect, 8)
                End If
            Else
                CabrilloString = CabrilloString & api.StrPad(Format(c.SentNR, "000"), 4)
                CabrilloString = CabrilloString & api.strPad(c.Callsign, 13)
                CabrilloString = CabrilloString & api.strPad(c.RCV, 3)
                CabrilloString = CabrilloString & api.StrPad(Format(c.nr, "000"), 4)
            End If
            tempStr = api.OperatorCategory()
            If tempStr = "MULTI-OP" Then
                If api.IsMultiTwo Then
                    ' The subtraction binds tighter than the concatenation, so Run1Run2 of 1
                    ' appends "0".
                    CabrilloString = CabrilloString & c.Run1Run2 - 1
                End If
                If api.IsMultiMulti() Then
                    CabrilloString = CabrilloString & c.ContactNetworkedCompNr
                End If
            End If

        End Function

        ''' <summary>
        ''' Builds a fixed-column print line aligned under GenericPrintStringHeader. The frequency
        ''' is right-aligned in nine characters with one decimal, e.g. 28450 becomes "  28450.0".
        ''' </summary>
        Friend Overrides Function GenericPrintString(ByRef c As Object) As String
            Dim tempStr As String = ""
            tempStr = tempStr & Format(c.Timestamp, "yyyyMMdd") & " " & Format(c.Timestamp, "HHmm")
            tempStr = tempStr & Space(9 - Len(Format(c.Freq, "0.0"))) & Format(c.Freq, "0.0")
            tempStr = tempStr & " " & Left(c.Mode & Space(4), 4)
            tempStr = tempStr & "  " & Station.MyCall & Space(12 - Len(Station.MyCall))
            tempStr = tempStr & Space(4 - Len(Left(c.SNT, 3))) & Left(c.SNT, 3)
            ' Keeps the serial column five characters wide for values up to 9999, e.g. "  042" and
            ' " 1042".
            If c.SentNR < 1000 Then
                tempStr = tempStr & "  " & Format(c.SentNR, "000")
            Else
                tempStr = tempStr & " " & Format(c.SentNR, "0000")
            End If
            If api.ContestName = "DARC10M" Then
                tempStr = tempStr & " " & Left(Station.CurrentContestInstance.SentExchange & Space(6), 6)
            Else
                tempStr = tempStr & " " & Space(6)
            End If
            tempStr = tempStr & "  " & c.Callsign & Space(15 - Len(c.Callsign))
            tempStr = tempStr & Space(4 - Len(Left(c.RCV, 3))) & Left(c.RCV, 3)
            tempStr = tempStr & "  " & Format(c.nr, "000")
            If api.ContestName = "DARC10M" Then
                ' The received section is cut to six characters and right-aligned in a
                ' six-character column.
                tempStr = tempStr & Right(Space(6) & Left(c.Sect, 6), 6)
            Else
                tempStr = tempStr & Space(6)
            End If
            If c.IsMultiplier1 Then
                ' Shows the call area instead of the prefix for the same stations that
                ' MultSqlString counts by call area.
                If api.ContestName = "DARC10MDIG" AndAlso (c.CountryPrefix = "K" OrElse c.CountryPrefix = "VE" OrElse c.CountryPrefix = "JA") Then
                    tempStr = tempStr & "   " & c.Callarea & Space(6 - Len(Left(c.Callarea, 6)))
                Else
                    tempStr = tempStr & "   " & c.CountryPrefix & Space(6 - Len(Left(c.CountryPrefix, 6)))
                End If
            Else
                tempStr = tempStr & "   " & Space(6)
            End If
            If c.IsMultiplier2 Then
                tempStr = tempStr & " " & c.Sect & Space(6 - Len(Left(c.Sect, 6)))
            Else
                tempStr = tempStr & " " & Space(6)
            End If
            tempStr = tempStr & " " & c.Points
            GenericPrintString = tempStr
        End Function
        Friend Overrides Function IsQsoNumbersByBand() As Boolean
            Return False
        End Function

        Friend Overrides Function GenericPrintStringHeader() As String
            Return "Date     Time  Freq    Md    MyCall      Exch  Sent DOK    Call           Exch Received     Mult1  Mult2 Pts"
        End Function
        Friend Overrides Function MultiplierBands() As Short
            Return BandIndexFor(28500.0)
        End Function
        Friend Overrides Sub CallsignChanged(ByRef c As Object)
        End Sub
        Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
        End Sub
    End Class
End Namespace
