' Scores and logs a family of VHF, UHF and microwave grid-square contests behind the IContest
' contract. Initialize stores the host API and registers each contest key. Every later method
' switches on api.ContestName against those same keys, so a new key needs matching cases elsewhere
' or it falls into the Case Else defaults. ComputePoints gives each contact its points,
' MultSqlString and DupeSqlString build SQL fragments that decide multipliers and duplicates, and
' ComputeScore combines the totals the host passes in. Frequencies are compared in kHz, so 50000
' is 50 MHz and 10000000 is 10 GHz.
Namespace AlleRel.Net
Friend Class CARRLVHF
    Inherits IContest
    Private LastGrid As String
    Private LastCall As String
    Sub New()
    End Sub

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            MultWindowType = ""
        End Get
    End Property
    ''' <summary>
    ''' Must run before any other member, because every method reads api. The first argument of each
    ''' AddChgContest call is the key that api.ContestName is later compared with. The two distance
    ''' contests pass N/A where the grid contests pass GridSquare.
    ''' </summary>
    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed

        api.AddChgContest("ARRLVHFJAN", "ARRL VHF Sweepstakes (January)", "ARRL-VHF-JAN", "BOTH", 2, "GridSquare", "N/A", "N/A", 1, 1, "3.0")
        api.AddChgContest("ARRLVHFJUN", "ARRL VHF QSO Party (June)", "ARRL-VHF-JUN", "BOTH", 2, "GridSquare", "N/A", "N/A", 1, 1, "3.0")
        api.AddChgContest("ARRLVHFSEP", "ARRL VHF QSO Party (September), ", "ARRL-VHF-SEP", "BOTH", 2, "GridSquare", "N/A", "N/A", 1, 1, "3.0")

        api.AddChgContest("CQWWVHF", "CQ WorldWide VHF (July)", "CQ-VHF", "BOTH", 2, "GridSquare", "N/A", "N/A", 1, 1, "3.0")
        api.AddChgContest("ARRLUHFAUG", "ARRL UHF (August)", "ARRL-UHF-AUG", "BOTH", 2, "GridSquare", "N/A", "N/A", 1, 1, "3.0")
        api.AddChgContest("ARRL10GHZ", "ARRL 10 GHZ & Up (August/September)", "ARRL-10-GHZ", "BOTH", 2, "N/A", "N/A", "N/A", 1, 1, "3.0")
        api.AddChgContest("ARRL-222", "ARRL 222 MHZ & Up Distance Contest", "ARRL-222", "BOTH", 2, "N/A", "N/A", "N/A", 1, 1, "3.0")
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
        Return ""
    End Function

    Friend Overrides Function SelfSpotAllowed() As Boolean
        SelfSpotAllowed = True
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Only the ARRL-222 key has no multiplier. This matches LogInfo dropping the IsMultiplier1
    ''' column, MultSqlString returning EXIT and ComputeScore ignoring the counts for that key.
    ''' </summary>
    Friend Overrides Function Nummults() As Short
        Select Case api.ContestName
            Case "ARRL-222"
                Nummults = 0
            Case Else
                Nummults = 1
        End Select
    End Function

    ''' <summary>
    ''' Returns 0 for a key with no case and for a frequency outside every listed range. retvalue
    ''' starts at 0, and the fixed-point cases return directly instead of setting it.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        Dim BandFactor As Integer
        Dim retvalue As Integer = 0
        Dim Km As Double
        Select Case api.ContestName
            Case "CQWWVHF"
                ' Fixed points per band: 1 for 50 to 54 MHz and 2 for 144 to 148 MHz. Any other
                ' band scores nothing.
                Select Case c.Freq
                    Case 50000 To 53999.99
                        Return 1
                    Case 144000 To 147999.99
                        Return 2
                    Case Else
                        Return 0
                End Select
            ' Fixed points by band: 1 below 222 MHz, 2 up to 902 MHz, 3 up to 2.3 GHz and 4 above.
            ' A 432100 kHz contact scores 2.
            Case "ARRLVHFSEP"
                Select Case c.Freq
                    Case 0 To 221999.99
                        Return 1
                    Case 222000 To 901999.99
                        Return 2
                    Case 902000 To 2299999.99
                        Return 3
                    Case Is > 2299999.99
                        Return 4
                End Select
            ' Uses the same band splits as the September and June cases, but the points double at
            ' each step. A 903 MHz contact scores 4 here against 3 there.
            Case "ARRLVHFJAN"
                Select Case c.Freq
                    Case 0 To 221999.99
                        Return 1
                    Case 222000 To 901999.99
                        Return 2
                    Case 902000 To 2299999.99
                        Return 4
                    Case Is > 2299999.99
                        Return 8
                End Select
            Case "ARRLVHFJUN"
                Select Case c.Freq
                    Case 0 To 221999.99
                        Return 1
                    Case 222000 To 901999.99
                        Return 2
                    Case 902000 To 2299999.99
                        Return 3
                    Case Is > 2299999.99
                        Return 4
                End Select

            ' Bands below 222 MHz score 0, and so do the gaps between the listed ranges, such as
            ' 450 to 902 MHz.
            Case "ARRLUHFAUG"
                Select Case c.Freq
                    Case 222000 To 449999.99
                        Return 3
                    Case 902000 To 1299999.99
                        Return 6
                    Case 2299999.99 To 100000000.0
                        Return 12
                    Case Else
                        Return 0
                End Select
            ' A contact in the same grid earns 1; otherwise the points are the distance in km,
            ' rounded. For example, 57.3 km gives CInt(57.8) = 58. Frequencies below 10 GHz skip
            ' this block and keep retvalue 0.
            Case "ARRL10GHZ"
                Select Case c.Freq
                    Case 10000000.0 To 400000000000.0
                        ' In rover mode, both the same-grid test and the distance use the
                        ' contact's logged RoverLocation instead of the station's configured grid.
                        If Not api.IsRoverMode Then
                            If c.GridSquare = api.MyGridSquare Then
                                retvalue = 1
                            Else
                                Km = c.KMDistance(api.MyGridSquare)
                                retvalue = CInt(Km + 0.5)
                            End If
                        Else
                            If c.GridSquare = c.RoverLocation Then
                                retvalue = 1
                            Else
                                Km = c.KMDistance(c.RoverLocation)
                                retvalue = CInt(Km + 0.5)
                            End If
                        End If
                End Select
                ' Multiplies the distance points by band: 10 GHz and below stays x1, 24 GHz is x2,
                ' 47 GHz x3, 76 GHz x4 and anything above 122.25 GHz x5. The 58 km example at 24
                ' GHz becomes 116. Frequencies in the gaps between these ranges keep the
                ' unmultiplied value.
                Select Case c.Freq
                    Case Is < 10000000.0
                    Case 10000000.0 To 10499999.99
                    Case 24000000.0 To 24500000.0
                        retvalue = retvalue * 2
                    Case 47000000.0 To 47200000.0
                        retvalue = retvalue * 3
                    Case 75500000.0 To 81000000.0
                        retvalue = retvalue * 4
                    Case Is > 122250000.0
                        retvalue = retvalue * 5
                End Select
            ' BandFactor stays 0 when the frequency matches none of the ranges, so the contact
            ' then scores 0 whichever grid branch runs below.
            Case "ARRL-222"
                Select Case c.Freq
                    Case 222000 To 224999.99
                        BandFactor = 2 ' 222MHZ points
                    Case 420000 To 449999.99 'Note: The value of these QSO’s is lower: e.g., ten 70cm QSO’s equal one QSO in a higher band.
                        BandFactor = 1 '420 MHZ and above
                    Case 902000 To 927999.99
                        BandFactor = 4 '903 MHZ and above
                    Case 1240000 To 1299999.99 '1296
                        BandFactor = 2 ' 1.2GHZ points
                    Case 2300000 To 2449999.99
                        BandFactor = 6
                    Case 3300000 To 3499999.99
                        BandFactor = 10
                    Case 5650000 To 5924999.99
                        BandFactor = 10
                    Case 10000000 To 10499999.99
                        BandFactor = 6
                    Case 24000000 To 24500000.0
                        BandFactor = 20
                    Case 47000000 To 47200000.0
                        BandFactor = 20
                    Case 75500000 To 81000000.0
                        BandFactor = 20
                    Case 122250000 To 123000000.0
                        BandFactor = 20
                    Case 134000000 To 141000000.0
                        BandFactor = 20
                    Case 241000000 To 250000000.0
                        BandFactor = 20
                    Case 399999999999L To 410000000000.0
                        BandFactor = 0
                End Select
                ' Points are BandFactor times the rounded distance, or BandFactor alone for a
                ' same-grid contact. For example, 123.4 km on 222 MHz gives 2 x Math.Round(123.9)
                ' = 248. Rover mode measures from the contact's RoverLocation, as in the ARRL10GHZ
                ' case.
                If Not api.IsRoverMode Then
                    If c.GridSquare = api.MyGridSquare Then
                        retvalue = 1 * BandFactor
                    Else
                        Km = c.KMDistance(api.MyGridSquare)
                        retvalue = CInt(BandFactor * Math.Round(Km + 0.5))
                    End If
                Else
                    If c.GridSquare = c.RoverLocation Then
                        retvalue = 1 * BandFactor
                    Else
                        Km = c.KMDistance(c.RoverLocation)
                        retvalue = CInt(BandFactor * Math.Round(Km + 0.5))
                    End If
                End If
        End Select
        Return retvalue
    End Function

    Friend Overrides Function RcvdExch(ByRef c As Object) As String

        ' The received exchange is the logged grid as stored, with no trimming or truncation.
        Return c.GridSquare
    End Function
    Friend Overrides Function SentExch(ByRef c As Object) As String

        ' Sends only the first four characters of the configured exchange for every key. This
        ' includes the six-character-grid contests, whose Cabrillo line takes six.
        Return Mid$(api.ContestSentExch, 1, 4)
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

    End Sub

    Friend Overrides Function SectionADIFName() As String
        SectionADIFName = "GRID"
    End Function

    ''' <summary>
    ''' Builds the condition that matches earlier contacts counting as the same multiplier. For
    ''' ARRL10GHZ, the first N characters of Call must equal BaseCall(callsign), where N is that
    ''' value's length. The grid contests match on the first four grid characters. Single quotes are
    ''' doubled so that a quote in the value cannot end the SQL literal.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        Select Case api.ContestName
            Case "ARRL10GHZ"
                Return "substr(Call,1," & BaseCall(c.callsign).Length & ") = '" & Replace(BaseCall(c.Callsign), "'", "''") & "'"
            Case "ARRL-222"
                ' There is no multiplier query for this key; it returns the same EXIT string that
                ' MultSqlString2 and MultSqlString3 give for every key.
                Return "EXIT"
            Case Else
                Return "GridSquare like '" & Replace(Left$(c.GridSquare, 4), "'", "''") & "%'"
        End Select
    End Function

    ''' <summary>
    ''' Checks run in a fixed order: the band check, then the six-character rule, then the grid
    ''' format. The first two groups exit at their first failure. A frequency of 0 skips the band
    ''' check.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""

        Select Case api.ContestName
            Case "ARRL-222"
                If c.Freq <> 0 And c.Freq < 222000.0 Then
                    QsoErrorString = "No contest on this band!"
                    Exit Function
                End If
            Case "ARRL10GHZ"
                If c.Freq <> 0 And c.Freq < 10000000.0 Then
                    QsoErrorString = "No contest on this band!"
                    Exit Function
                End If
        End Select
        Select Case api.ContestName
            Case "ARRL-222", "ARRL10GHZ"
                If Len(c.GridSquare) < 6 Then
                    QsoErrorString = "6 digit grid required!"
                    Exit Function
                End If
        End Select
        ' No check in this block exits, so each later failing test overwrites the earlier message
        ' and the caller sees the last failure. For example, '12AB' fails the first-letter test,
        ' then the third-character test, and returns the numeric message. Any length other than 4
        ' or 6, including an empty grid, gets the length message, so a 7-character grid fails even
        ' in the six-character contests.
        Select Case Len(c.GridSquare)
            Case 4, 6
                If Not isalpha(Mid(c.GridSquare, 1, 1)) Then
                    QsoErrorString = "1st 2 chars of grid must be alpha"
                End If
                If Not isalpha(Mid(c.GridSquare, 2, 1)) Then
                    QsoErrorString = "1st 2 chars of grid must be alpha"
                End If
                If Not IsNumeric(Mid(c.GridSquare, 3, 1)) Then
                    QsoErrorString = "2nd 2 chars of grid must be numeric"
                End If
                If Not IsNumeric(Mid(c.GridSquare, 4, 1)) Then
                    QsoErrorString = "2nd 2 chars of grid must be numeric"
                End If
                ' Only a 6-character grid reaches this test, because the outer case admits only
                ' lengths 4 and 6.
                If Len(c.GridSquare) <> 4 Then
                    If Not isalpha(Mid(c.GridSquare, 5, 1)) Then
                        QsoErrorString = "last 2 chars of grid must be alpha"
                    End If
                    If Not isalpha(Mid(c.GridSquare, 6, 1)) Then
                        QsoErrorString = "last 2 chars of grid must be alpha"
                    End If
                End If
            Case Else
                QsoErrorString = "4 or 6 digit grid required!"
        End Select

    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        Return ""
    End Function
    ''' <summary>
    ''' Fills the LogItems object passed in with the log columns for the current key. Mode is added
    ''' only for the two distance contests and RoverLocation only in rover mode. The sent and
    ''' received report pair is added for every key except CQWWVHF, and the multiplier flag for
    ''' every key except ARRL-222, matching its Nummults of 0.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim c As LogItems
        c = CObj_Renamed
        c.Add(LogItem.LogItemNameType.Timestamp, 1500)
        c.Add(LogItem.LogItemNameType.CallSign, 1200)
        c.Add(LogItem.LogItemNameType.Frequency, 900)
        Select Case api.ContestName
            Case "ARRL-222", "ARRL10GHZ"
                c.Add(LogItem.LogItemNameType.Mode, 500)
        End Select
        If api.IsRoverMode = True Then c.Add(LogItem.LogItemNameType.RoverLocation, 800)
        If api.ContestName <> "CQWWVHF" Then
            c.Add(LogItem.LogItemNameType.SentReport, 500)
            c.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        End If
        c.Add(LogItem.LogItemNameType.GridSquare, 1000)
        c.Add(LogItem.LogItemNameType.Points, 600)
        If api.ContestName <> "ARRL-222" Then c.Add(LogItem.LogItemNameType.IsMultiplier1, 400)
    End Sub

    ''' <summary>
    ''' The heading mirrors EntryWindowInfo: CQWWVHF shows only the grid box, and the other keys
    ''' also show the SNT and RCV boxes. A change to one method needs the same change in the other.
    ''' </summary>
    Friend Overrides Function FrameText(ByRef c As Object) As String
        If api.ContestName = "CQWWVHF" Then
            Return "Grid"
        Else
            Return "Snt    Rcv   Grid"
        End If
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim c As LogItems
        c = CObj_Renamed
        If api.ContestName <> "CQWWVHF" Then
            c.Add(LogItem.LogItemNameType.SNTText, 470)
            c.Add(LogItem.LogItemNameType.RCVText, 470)
        End If

        c.Add(LogItem.LogItemNameType.GridSquareText, 1100)

    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean,
                                   ByRef ExchTextBox As Object,
                                   ByRef SectionTextBox As Object,
                                   ByRef CQZoneTextBox As Object,
                                   ByRef GridSquareTextBox As Object _
                                   )

    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)

    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub

    Friend Overrides Function Version() As String
        ' Builds the string from the running application's version as Major.Minor.Revision,
        ' leaving out the Build field.
        Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        Return 99
    End Function

    ''' <summary>
    ''' Switches on the ContestName of the passed object rather than api. It returns the first six
    ''' characters of the station's grid for the two distance contests and the first four otherwise.
    ''' </summary>
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        Select Case ci.ContestName
            Case "ARRL10GHZ", "ARRL-222"
                Return Left$(api.MyGridSquare, 6)
            Case Else
                Return Left$(api.MyGridSquare, 4)
        End Select
    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        Return True
    End Function

    Friend Overrides Function SpecialInstructions() As String
        Select Case api.ContestName
            Case "ARRL-222"
                Return "Note: Rule 3.2 (about more than one contact with Rover station) is not implemented in this version. Do not remove contacts from your log, the ARRL rescores the log."
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Returns a fragment beginning with ' and ' that narrows a duplicate match by grid. The outer
    ''' test is true when the call contains '/' or the key is ARRL10GHZ. For every other key, a call
    ''' without '/' gets no grid clause. ARRL10GHZ and ARRL-222 compare six grid characters; the
    ''' rest compare four and add nothing for a blank grid.
    ''' </summary>
    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        DupeSqlString = ""
        If Not (InStr(c.Callsign, "/") = 0 And api.ContestName <> "ARRL10GHZ") Then
            Select Case api.ContestName
                Case "ARRL10GHZ"
                    DupeSqlString = " and substr(GridSquare,1,6) = '" & Replace(Left(c.GridSquare, 6), "'", "''") & "' "
                Case "ARRL-222"
                    DupeSqlString = " and substr(GridSquare,1,6) = '" & Replace(Left(c.GridSquare, 6), "'", "''") & "' "
                Case Else
                    If Trim(c.GridSquare).Length > 0 Then DupeSqlString = " and substr(GridSquare,1,4) = '" & Replace(Left(c.GridSquare, 4), "'", "''") & "' "
            End Select
        End If
    End Function

    ''' <summary>
    ''' Moves dte back to the Saturday on or before it and adds the start hour. Format and CDate
    ''' drop the time of day. Weekday with Saturday as the first day gives 1 for Saturday up to 7
    ''' for Friday, so subtracting it and adding 1 lands on Saturday; a Monday has weekday 3 and
    ''' goes back 2 days. The fraction then adds the hour: 12/24 is noon, 19/24 is 19:00 and 18/24
    ''' is 18:00.
    ''' </summary>
    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        Select Case api.ContestName
            Case "CQWWVHF"
                StartOfContest = Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate() - Weekday(dte, FirstDayOfWeek.Saturday) + 1 + 12 / 24)
            Case "ARRLVHFJAN"
                StartOfContest = Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate() - Weekday(dte, FirstDayOfWeek.Saturday) + 1 + 19 / 24)
            Case "ARRL-222"
                StartOfContest = Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate() - Weekday(dte, FirstDayOfWeek.Saturday) + 1 + 18 / 24)
            Case Else
                StartOfContest = Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate() - Weekday(dte, FirstDayOfWeek.Saturday) + 1 + 18 / 24)
        End Select
    End Function

    ''' <summary>
    ''' Adds the contest length to the result of StartOfContest. CQWWVHF, ARRLUHFAUG and ARRL-222
    ''' run one day. ARRLVHFJAN runs 1 day 8 h 59 min, from Saturday 19:00 to Monday 03:59. All
    ''' other keys run 33 hours, from Saturday 18:00 to Monday 03:00.
    ''' </summary>
    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        Select Case api.ContestName
            Case "CQWWVHF"
                EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate() + 1)
            Case "ARRLVHFJAN"
                EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate() + 1 + 8 / 24 + 59 / 1440)
            Case "ARRLUHFAUG"
                EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate() + 1)
            Case "ARRL-222"
                EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate() + 1)
            Case Else
                EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate() + 1 + 9 / 24)
        End Select
    End Function

    ''' <summary>
    ''' Every multiplier counts once per band, over the bands that MultiplierBands returns.
    ''' </summary>
    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        Return MultPer.Onceperband
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        Return 30
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Return False
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        Return "EXIT"
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        Return "EXIT"
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""
    End Function
    ''' <summary>
    ''' ARRL10GHZ adds 100 per unique-call multiplier, so 500 points with 3 multipliers gives 800.
    ''' ARRL-222 scores the point total alone. The grid contests multiply points by the sum of all
    ''' three counts, so 120 points with 15 grids gives 1800.
    ''' </summary>
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal

        Select Case api.ContestName
            Case "ARRL10GHZ"
                Return PointTotal + (100 * Mult1Count)
            Case "ARRL-222"
                Return PointTotal
            Case Else
                Return PointTotal * (Mult1Count + mult2Count + Mult3Count)
        End Select
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Select Case api.ContestName
            Case "ARRL10GHZ"
                Return "Unq"
            Case "ARRL-222"
                Return "---"
            Case Else
                Return "Grd"
        End Select
    End Function

    ''' <summary>
    ''' Builds fixed-width padded Cabrillo fields: own call in 17, sent grid, other call in 17, then
    ''' received grid. The distance contests use 8- and 6-wide grid fields and take six sent
    ''' characters; the others use 6 and 4 with four characters. In rover mode, the contact's
    ''' RoverLocation replaces the sent exchange.
    ''' </summary>
    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Select Case api.ContestName
            Case "ARRL10GHZ", "ARRL-222"
                If Not api.IsRoverMode Then
                    Return (api.StrPad(api.MyCall, 17) & api.StrPad(LastToken(Left$(api.ContestSentExch, 6), " "), 8) & api.StrPad(c.CallSign, 17) & api.StrPad(c.GridSquare, 6))
                Else
                    Return (api.StrPad(api.MyCall, 17) & api.StrPad(c.RoverLocation, 8) & api.StrPad(c.CallSign, 17) & api.StrPad(c.GridSquare, 6))
                End If
            Case Else
                If Not api.IsRoverMode Then
                    Return (api.StrPad(api.MyCall, 17) & api.StrPad(LastToken(Left$(api.ContestSentExch, 4), " "), 6) & api.StrPad(c.CallSign, 17) & api.StrPad(c.GridSquare, 4))
                Else
                    Return (api.StrPad(api.MyCall, 17) & api.StrPad(c.RoverLocation, 6) & api.StrPad(c.CallSign, 17) & api.StrPad(c.GridSquare, 4))

                End If
        End Select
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
        Return kAllVHFBands
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub

    ''' <summary>
    ''' Returns the same digital-mode filter fragment for every key; the result does not depend on
    ''' c.
    ''' </summary>
    Friend Overrides Function DigitalModeSqlString(ByRef c As Object) As String
        Return " and (Mode = 'RTTY' or Mode = 'PSK31' or Mode = 'PSK63' or Mode = 'PSK125' or Mode = 'JT9' or Mode = 'JT65' or Mode = 'FT8' or Mode = 'WSPR-2' or Mode = 'T10' or Mode = 'QRA64' or Mode = 'ISCAT' or Mode = 'MSK144'  or Mode = 'FT2' or Mode = 'Q65')"
    End Function

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub
End Class
End Namespace
