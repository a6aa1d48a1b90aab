' Implements the UN DX contest rules as a plug-in derived from IContest. Almost every member
' branches on one of two checks: whether the operator's own country prefix is UN, UO, UP or UQ
' (IsMeKaz), and whether the worked station's is (IsKaz). These checks choose the exchange (a
' district-style Sect for home-country stations, a serial NR for others), the points, the entry
' and log columns, and which multiplier queries apply. Initialize must run first, because every
' other member reads the stored api.
Namespace AlleRel.Net
Friend Class CUNDXC
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType As String
        Get
            Return ("KDAC")

        End Get
    End Property

    ''' <summary>
    ''' Stores the host API and registers the contest under the code "UNDX", passing the remaining
    ''' arguments as they are. It also turns off the digital time routine.
    ''' </summary>
    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed
        api.AddChgContest("UNDX", "Kazakhstan Fed of Radiosport - UN DX", "UN DX Contest", "Both", 3, "CountryPrefix",
                          "Sect", "N/A", 1, 1, "3.0")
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

    ''' <summary>
    ''' Returns the six characters starting at column 49 of the fixed-width record passed in.
    ''' </summary>
    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String

        Return (Mid(CStr(aStr), 49, 6))

    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

        c.Callsign = Trim(Mid$(aStr, 56, 13))
        ' Fixed-width record: callsign in columns 56-68, exchange in 74-79. Which field is filled
        ' depends on the contacted station, not on the own one.
        If IsKaz(c) Then
            c.Exchange1 = Trim(Mid$(aStr, 74, 6))
            c.Sect = c.Exchange1
        Else
            c.Exchange1 = Trim(Mid$(aStr, 74, 6))
            c.NR = Val(c.Exchange1)
        End If

    End Sub

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function

    Friend Overrides Function Nummults() As Short
        Return 2
    End Function

    ''' <summary>
    ''' Home-country operators send whatever exchange is configured in the API. All others send
    ''' their serial padded to three digits, so 7 becomes "007", while 1234 stays "1234".
    ''' </summary>
    Friend Overrides Function SentExch(ByRef c As Object) As String

        If (IsMeKaz()) Then
            Return (api.ContestSentExch())
        Else
            Return (Format(c.SentNR, "000"))
        End If

    End Function

    ''' <summary>
    ''' Mirrors SentExch for the received side. The branch depends on the contacted station:
    ''' home-country stations give their stored Sect, and others give NR padded to three digits.
    ''' </summary>
    Friend Overrides Function RcvdExch(ByRef c As Object) As String

        If IsKaz(c) Then
            Return (c.Sect)
        Else
            Return (Format(c.NR, "000"))
        End If
    End Function

    ''' <summary>
    ''' Points depend on both stations. A home-country operator scores 2 for another home-country
    ''' station, 3 for one on the same continent and 5 otherwise. Anyone else scores 10 for a
    ''' home-country station. Otherwise they score 2 on their own continent with the same country
    ''' prefix, 3 on their own continent in another country, and 5 on another continent.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer

        If IsMeKaz() Then
            If IsKaz(c) Then
                Return 2
            Else
                Select Case c.Country.Continent = api.MyContinent
                    Case True
                        Return (3)
                    Case False
                        Return (5)
                End Select
            End If
        Else
            If IsKaz(c) Then
                Return 10
            Else
                Select Case c.Country.Continent = api.MyContinent
                    Case True
                        Select Case c.CountryPrefix = api.MyCountryPrefix
                            Case True
                                Return (2)
                            Case False
                                Return (3)
                        End Select
                    Case False
                        Return (5)
                End Select
            End If
        End If
    End Function

    Friend Overrides Function SectionADIFName() As String
        Return "KDA"
    End Function

    ''' <summary>
    ''' Builds the SQL filter for the first multiplier, which is the country prefix on the contact's
    ''' band. Single quotes are doubled so that a prefix containing an apostrophe cannot break the
    ''' quoted literal.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String

        Return "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'" & " and band = " & uNum(BandFor(c.Freq))
    End Function

    ''' <summary>
    ''' Only home-country contacts get a second-multiplier filter; all others return "EXIT". A
    ''' non-numeric, non-empty Exchange1 is copied into Sect first, so the query matches what was
    ''' typed. A purely numeric entry leaves Sect unchanged.
    ''' </summary>
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        Dim rval As String = "EXIT"
        If IsKaz(c) Then
            If (Not IsNumeric(c.Exchange1)) And (Len(c.Exchange1) <> 0) Then
                c.Sect = c.Exchange1
            End If

            rval = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'" & " and band = " & uNum(BandFor(c.Freq))
        End If
        Return (rval)
    End Function

    ''' <summary>
    ''' No third multiplier query is built; it returns the same "EXIT" value as MultSqlString2 does
    ''' for non-home contacts.
    ''' </summary>
    Friend Overrides Function MultSqlString3(ByRef c As Object) As String

        Return "EXIT"
    End Function

    ''' <summary>
    ''' Returns an empty string when the contact is acceptable. For home-country contacts, Sect is
    ''' checked through the "KDAC" lookup and replaced by the value that lookup returns. An empty
    ''' result means the section is rejected. Other contacts need a non-empty numeric Exchange1.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String

        Dim rstring As String = ""
        Dim val As String

        If IsKaz(c) Then
            val = api.ValidateViaLookup("KDAC", c.Sect)
            If Len(val) = 0 Then
                rstring = "Missing/Invalid Section!"
            Else
                c.Sect = val
            End If
        Else
            If Len(c.Exchange1) = 0 Or Not IsNumeric(c.Exchange1) Then
                rstring = "Missing/Invalid NR"
            End If

        End If
        Return (rstring)
    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean

        Return True

    End Function

    Friend Overrides Function CabrilloFormat() As Short

        Return 1

    End Function

    ''' <summary>
    ''' Home-country operators are prompted for "District", and all others for "#".
    ''' </summary>
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String

        Select Case IsMeKaz()
            Case True
                Return "District"
            Case False
                Return "#"
        End Select
    End Function

    ''' <summary>
    ''' The header text lines up with the columns that EntryWindowInfo adds. Only non-home operators
    ''' get the SentNr column.
    ''' </summary>
    Friend Overrides Function FrameText(ByRef c As Object) As String

        If IsMeKaz() Then
            Return (" Snt         Rcv      Exch ")
        Else
            Return (" Snt       SentNr     Rcv       Exch ")
        End If

    End Function

    ''' <summary>
    ''' The entry row holds SNT, RCV and Exchange1, each given a width. A SntNr field is inserted
    ''' only when the operator is outside the home country, because only those operators send a
    ''' serial.
    ''' </summary>
    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)

        Dim Items As LogItems

        Items = CType(CObj_Renamed, LogItems)

        If IsMeKaz() Then
            Items.Add(LogItem.LogItemNameType.SNTText, 600)
            Items.Add(LogItem.LogItemNameType.RCVText, 600)
            Items.Add(LogItem.LogItemNameType.Exchange1Text, 900)

        Else
            Items.Add(LogItem.LogItemNameType.SNTText, 600)
            Items.Add(LogItem.LogItemNameType.SntNrText, 600)
            Items.Add(LogItem.LogItemNameType.RCVText, 600)
            Items.Add(LogItem.LogItemNameType.Exchange1Text, 900)

        End If

    End Sub

    ''' <summary>
    ''' The log view column list follows the same rule as the entry window. SentNR is dropped for
    ''' home-country operators, and both multiplier flags are shown.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)

        Dim Items As LogItems

        Items = CType(CObj_Renamed, LogItems)

        Items.Add(LogItem.LogItemNameType.Timestamp, 1500)
        Items.Add(LogItem.LogItemNameType.CallSign, 1200)
        Items.Add(LogItem.LogItemNameType.Frequency, 900)
        Items.Add(LogItem.LogItemNameType.SentReport, 500)
        If IsMeKaz() = False Then Items.Add(LogItem.LogItemNameType.SentNR, 500)
        Items.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        Items.Add(LogItem.LogItemNameType.Exchange1, 600)
        Items.Add(LogItem.LogItemNameType.IsMultiplier2, 500)
        Items.Add(LogItem.LogItemNameType.IsMultiplier1, 500)
        Items.Add(LogItem.LogItemNameType.Points, 600)

    End Sub

    ''' <summary>
    ''' Keeps the contact's typed exchange in step with the field the rest of the class reads. Val
    ''' parses leading digits, so "12A" gives 12 and "A12" gives 0.
    ''' </summary>
    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

        If IsKaz(c) Then
            c.Sect = ExchTextBox.Text
        Else
            c.NR = Val(ExchTextBox.Text)
        End If

    End Sub

    ''' <summary>
    ''' Prefills the exchange only for home-country contacts, and only while the box is empty, so
    ''' typed text is never overwritten. A value already logged in the Exchange1 column takes
    ''' priority. Without one, call history supplies Sect if lookup is enabled. Calls ending in /P,
    ''' /M or /A are skipped.
    ''' </summary>
    Friend Overrides Sub SpacePressed(ByRef c As Object,
                                      ByRef IsDupe As Boolean,
                                      ByRef ExchTextBox As Object,
                                      ByRef SectionTextBox As Object,
                                      ByRef CQZoneTextBox As Object,
                                      ByRef GridSquareTextBox As Object)

        If IsKaz(c) Then
            If GetColumn(c.Callsign, "Exchange1") <> "" Then
                If Len(ExchTextBox.Text) = 0 Then
                    ExchTextBox.Text = GetColumn(c.Callsign, "Exchange1")

                End If

            Else
                If Len(ExchTextBox.Text) = 0 And Not IsPortable1(c) Then
                    If IsCallHistoryLookup Then
                        ExchTextBox.Text = Station.ActiveContact.CallHist.Sect
                    End If
                End If
            End If
        End If

    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)
    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
        'Not used in this contest
    End Sub

    ''' <summary>
    ''' Builds the version from Major, Minor and Revision; the Build number is left out.
    ''' </summary>
    Friend Overrides Function Version() As String

        Return (My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." &
                My.Application.Info.Version.Revision)

    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String

        SpotInfo = ""

    End Function

    ''' <summary>
    ''' Weekday with vbSaturday returns 1 for Saturday, so subtracting it and adding 1 steps back to
    ''' the Saturday on or before dte. For a Tuesday it returns 4, moving back three days. Adding
    ''' 0.25 of a day then lands at 06:00.
    ''' </summary>
    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date


        StartOfContest = [Date].FromOADate(CDate(uDate(dte)).ToOADate - Weekday(dte, vbSaturday) + 1 + 0.25)
        Return (StartOfContest)
    End Function

    ''' <summary>
    ''' Uses the same Saturday arithmetic as StartOfContest, but adds 0.875 of a day, which is
    ''' 21:00.
    ''' </summary>
    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date


        EndOfContest = [Date].FromOADate(CDate(uDate(dte)).ToOADate - Weekday(dte, vbSaturday) + 1 + 0.875)
        Return (EndOfContest)
    End Function

    Friend Overrides Function MinimumOffTime() As Short

        Return (30)
    End Function

    Friend Overrides Function SpecialInstructions() As String

        SpecialInstructions = ""

    End Function

    ''' <summary>
    ''' Every multiplier, whatever m is, counts once per band.
    ''' </summary>
    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer

        Return MultPer.Onceperband
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' True only when the operator's own prefix is one of the four listed.
    ''' </summary>
    Private Function IsMeKaz() As Boolean
        Dim rval As Boolean = True
        Select Case api.MyCountryPrefix()
            Case "UN", "UO", "UP", "UQ"
                'great!, we're good
            Case Else
                rval = False

        End Select

        Return rval
    End Function

    ''' <summary>
    ''' Tests the worked station's country prefix, taken from its Country object, against the same
    ''' four prefixes that IsMeKaz uses.
    ''' </summary>
    Private Function IsKaz(ByRef c As Object) As Boolean
        Dim rval As Boolean = True

        Select Case c.Country.CountryPrefix
            Case "UN", "UO", "UP", "UQ"
                'great, we have a mult
            Case Else
                rval = False
        End Select

        Return rval
    End Function

    ''' <summary>
    ''' Looks only at the last two characters of the call. "UN7AB/P" matches, but "UN7AB/QRP" ends
    ''' in "RP" and does not.
    ''' </summary>
    Friend Function IsPortable1(ByRef c As Object) As Boolean
        Dim portableid As String
        Dim rval As Boolean

        portableid = Microsoft.VisualBasic.Right(c.Callsign, 2)
        Select Case portableid
            Case "/P", "/M", "/A"
                rval = True
            Case Else
                rval = False
        End Select

        Return rval
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""
    End Function

    ''' <summary>
    ''' Multiplies total points by the sum of all multiplier counts. For example, 100 points with 20
    ''' and 5 multipliers gives 100 × 25 = 2500.
    ''' </summary>
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer,
                                           ByRef Mult1Count As Integer,
                                           ByRef mult2Count As Integer,
                                           ByRef Mult3Count As Integer) As Decimal

        Return CDec(PointTotal * (Mult1Count + mult2Count + Mult3Count))
    End Function

    ''' <summary>
    ''' Applies the same formula in SQL, using the sums of the two multiplier flags; there is no
    ''' third multiplier term here.
    ''' </summary>
    Friend Overrides Function ScoreSqlString() As String

        Return "(Sum(IsMultiplier1) + Sum(IsMultiplier2)) * Sum(Points) as TotalScore"
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Return ("DXC,Dis")
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Return ("")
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
    End Sub

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
    End Sub

    Friend Overrides Function IsMixedSerialNumberContest() As Boolean

        Return True
    End Function

End Class
End Namespace
