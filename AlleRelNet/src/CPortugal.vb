' Implements a contest plug-in for the Portugal Day contest, where almost every rule depends on
' two checks: whether the operator's own country prefix is CT, CU or CT3 (IsMeCT), and whether the
' worked station's is (IsCT). Portuguese operators send their district and other operators send a
' serial number. Portuguese stations are logged by district and others by number. Points, log
' columns, entry fields and printed lines all branch on the same checks. Initialize must run
' before the other members, because it stores the api reference that most of them call.
Imports AlleRel.ContestPlugInAPI
Imports Anetics
Imports Anetics.Common
Imports AlleRelSupport

Namespace AlleRel.Net
Partial Friend Class CPortugal
    Inherits IContest

    Public Sub New()
    End Sub   'new


    Friend Overrides ReadOnly Property MultWindowType As String
        Get
            Return "CT"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        ' Every later call through api relies on this assignment, so Initialize has to run before
        ' any scoring, formatting or validation.
        api = interface_Renamed

        ' The "CountryPrefix" and "Sect" names passed here are the same columns that MultSqlString
        ' and MultSqlString2 query for the two multipliers.
        api.AddChgContest("Portugal",
            "Portugal Day contest",
            "Portugal",
            "BOTH",
            3,
            "CountryPrefix", "Sect", "N/A",
            1, 1, "3.0")

        AlleRelCommon.UsesDigitalTimeRoutine = False

    End Sub   'Initialize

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

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

    End Sub

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function

    Friend Overrides Function Nummults() As Short
        Return 2
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        Dim strTemp As String

        ' Portuguese operators send the contest exchange text, their district. Everyone else sends
        ' the serial padded to three digits, so SentNR 7 becomes "007".
        If IsMeCT() Then
            strTemp = api.ContestSentExch()
        Else
            strTemp = Format(c.SentNR, "000")
        End If

        Return strTemp

    End Function

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        ' If it's from CT return the district otherwise return the serial #
        ' Users prefer the serial #
        Dim strTemp As String
        ' The worked station's country picks the field: Portuguese stations show their district in
        ' Sect, and others show NR padded, so 42 becomes "042".
        If IsCT(c) Then
            strTemp = c.Sect
        Else
            strTemp = Format$(c.NR, "000")
        End If
        Return strTemp
    End Function

    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        Dim total As Integer

        ' With a Portuguese operator, a Portuguese station is worth 5, one on the same continent 1
        ' and any other 2. With any other operator, a Portuguese station is worth 10 and the rest
        ' score as below. IsCT is tested first, so a Portuguese station on the operator's
        ' continent still gets 5 or 10.
        If IsMeCT() Then
            If IsCT(c) Then '5 points if the to county is CT
                total = 5
            Else
                If api.IsSameContinent(c) Then
                    total = 1
                Else
                    total = 2
                End If
            End If
        Else
            If IsCT(c) Then
                total = 10
            Else
                ' Or does not short-circuit, so both api checks run every time. Example: a station
                ' in the operator's own country outside Portugal scores 1, and one on another
                ' continent scores 2.
                If api.IsSameCountry(c) Or api.IsSameContinent(c) Then
                    total = 1
                Else
                    total = 2
                End If
            End If
        End If
        Return total
    End Function

    Friend Overrides Function SectionADIFName() As String
        Return "District"
    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        ' Single quotes in the prefix are doubled so the value stays one SQL string literal.
        Return "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        Dim strTemp As String
        ' Stays "EXIT" for objects that are not a Contact and for stations outside Portugal, so
        ' only Portuguese districts get a second-multiplier query.
        strTemp = "EXIT"
        If TypeName(c) = "Contact" Then
            If IsCT(c) Then
                strTemp = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
            End If
        End If
        Return strTemp
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        ' Nummults reports two multipliers, and the third query always returns the same "EXIT"
        ' value used above.
        Return "EXIT"
    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        Dim strTemp As String = ""

        ' A district counts as valid only when the "CT" lookup returns non-empty text. For other
        ' stations, Exchange1 must be non-empty and numeric, so "12A" fails. An empty return means
        ' no error was found.
        If IsCT(c) Then
            ' Not a lot you can check
            'check contact to see if district is valid
            If Len(api.ValidateViaLookup("CT", c.Sect)) = 0 Then strTemp = "Missing/Invalid District!"
        Else
            'see if it's numeric and non-null
            If Len(c.Exchange1) = 0 Or Not IsNumeric(c.Exchange1) Then strTemp = "Missing/Invalid NR"
        End If
        Return strTemp

    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        Return True
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        Return 99
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String

        ' "District" only when the operator's prefix is CT,
        ' CU or CT3.
        If IsMeCT() Then
            Return "District"
        Else
            Return "#"
        End If
    End Function

    Friend Overrides Function FrameText(ByRef c As Object) As String
        ' Non-Portuguese operators get an extra SentNr heading, matching the extra field that
        ' EntryWindowInfo adds for them.
        If IsMeCT() Then
            Return " Snt         Rcv      Exch "
        Else
            Return " Snt       SentNr     Rcv       Exch "

        End If

    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim Items As LogItems = CObj_Renamed
        Items.Add(LogItem.LogItemNameType.Timestamp, 1500)
        Items.Add(LogItem.LogItemNameType.CallSign, 1200)
        Items.Add(LogItem.LogItemNameType.Frequency, 900)
        Items.Add(LogItem.LogItemNameType.SentReport, 500)
        ' The SentNR column is added only when the operator sends serial numbers, matching the
        ' branch in SentExch.
        If Not IsMeCT() Then
            Items.Add(LogItem.LogItemNameType.SentNR, 500)
        End If
        Items.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        Items.Add(LogItem.LogItemNameType.Exchange1, 600)
        Items.Add(LogItem.LogItemNameType.CountryPrefix, 500)
        Items.Add(LogItem.LogItemNameType.IsMultiplier1, 500)
        Items.Add(LogItem.LogItemNameType.IsMultiplier2, 500)
        Items.Add(LogItem.LogItemNameType.Points, 600)

    End Sub   'LogInfo


    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim Items As LogItems = CObj_Renamed
        If IsMeCT() Then
            Items.Add(LogItem.LogItemNameType.SNTText, 600)
            Items.Add(LogItem.LogItemNameType.RCVText, 600)
            Items.Add(LogItem.LogItemNameType.Exchange1Text, 900)
        Else
            Items.Add(LogItem.LogItemNameType.SNTText, 600)
            Items.Add(LogItem.LogItemNameType.SntNrText, 600)
            Items.Add(LogItem.LogItemNameType.RCVText, 600)
            Items.Add(LogItem.LogItemNameType.Exchange1Text, 900)
        End If


    End Sub   'EntryWindowInfo


    Friend Overrides Sub Exchange1Changed(ByRef c As Object,
        ByRef ExchTextBox As Object)
        ' Typed text goes to Sect for Portuguese stations. Otherwise Val reads the leading digits
        ' into NR, so "12A" gives 12 and an empty box gives 0.
        If IsCT(c) Then
            c.Sect = ExchTextBox.Text
        Else
            c.NR = Val(ExchTextBox.Text)
        End If
    End Sub   'Exchange1Changed

    Friend Overrides Sub SpacePressed(ByRef c As Object,
           ByRef IsDupe As Boolean,
           ByRef ExchTextBox As Object,
           ByRef SectionTextBox As Object,
           ByRef CQZoneTextBox As Object,
           ByRef GridSquareTextBox As Object)
        ' Only an empty box for a Portuguese station is filled, so a district already typed is
        ' never overwritten. The stored Exchange1 value for the callsign is tried first, then call
        ' history if lookup is enabled. c.Sect is copied after each step so the contact matches
        ' the box.
        If IsCT(c) Then
            If Len(ExchTextBox.Text) = 0 Then
                ExchTextBox.Text = DBSupport.GetColumn(c.Callsign, "Exchange1")

                c.Sect = ExchTextBox.Text

                If Len(ExchTextBox.Text) = 0 And AlleRelCommon.IsCallHistoryLookup Then
                    ExchTextBox.Text = AlleRelCommon.Station.ActiveContact().CallHist.Sect
                    c.Sect = ExchTextBox.Text
                End If
            End If
        End If

    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)


    End Sub   'UpdateContactInfoFromContact

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub

    Friend Overrides Function Version() As String
        ' The build number is left out, so the string reads Major.Minor.Revision.
        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date

        ' With Saturday as the first day, Weekday returns 1 for Saturday through 7 for Friday.
        ' Subtracting that value minus one gives the Saturday on or before dte. Example: a Monday
        ' gives 3, and two days back is Saturday. The weekday is taken from dte itself, not from
        ' the uDate result.
        Return DateTime.FromOADate(CDate(AlleRelCommon.uDate(dte)).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1)

    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date

        ' OA dates count whole days as 1, so the contest window is the 24 hours after the start.
        Return DateTime.FromOADate(StartOfContest(dte).ToOADate + 1)

    End Function

    Friend Overrides Function MinimumOffTime() As Short
        Return 30
    End Function

    Friend Overrides Function SpecialInstructions() As String

        Return ""
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        ' Every multiplier type counts once per band, whatever m is.
        Return MultPer.Onceperband
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Return False
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer,
            ByRef Mult3Count As Integer
            ) As Decimal
        ' The score is points × (countries + 5 × districts + third multiplier). Example: 100
        ' points, 20 countries and 3 districts give 100 × (20 + 15) = 3500.
        Return PointTotal * (Mult1Count + (mult2Count * 5) + Mult3Count)
    End Function

    Friend Overrides Function ScoreSqlString() As String
        ' Uses the same 5× district weighting as ComputeScore, computed over the logged rows. The
        ' third multiplier is left out because MultSqlString3 never yields one.
        Return "(Sum(IsMultiplier1) + (Sum(IsMultiplier2) * 5)) * Sum(Points) as TotalScore"
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Return "DXC,Dst"
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Dim strpad As String
        Dim strTemp As String

        ' The fixed widths are: own call 13, sent report 3, sent exchange 5, worked call 13 and
        ' received report 3.
        strpad = api.StrPad(api.MyCall, 13)
        strpad &= api.StrPad(c.SNT, 3)
        If IsMeCT() Then
            ' The sent district is trimmed and upper-cased so it fits the five-character field.
            strpad &= api.StrPad(Trim(SharedCode.UCase(api.ContestSentExch)), 5)
        Else
            strpad &= api.StrPad(Format(c.SentNR, "000"), 5)
        End If

        strpad &= api.StrPad(c.Callsign, 13)
        strpad &= api.StrPad(c.RCV, 3)

        ' Numeric exchanges are padded to three digits in a width of 5, so "7" becomes "007". A
        ' district is appended raw and unpadded, ending the line.
        If IsNumeric(c.Exchange1) Then
            strpad &= api.StrPad(Format(CInt(c.Exchange1), "000"), 5)
        Else
            strpad &= c.Exchange1
        End If

        strTemp = strpad
        Return strTemp
    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        Dim strTempVariable As String
        strTempVariable = ""

        ' The columns follow GenericPrintStringHeader: date, time, frequency right-aligned in 9
        ' characters with one decimal, then the mode cut or padded to 4.
        strTempVariable = strTempVariable & Format(c.Timestamp, "yyyyMMdd")
        strTempVariable = strTempVariable & " " & Format(c.Timestamp, "HHmm")
        strTempVariable = strTempVariable & Space(9 - Len(Format(c.Freq, "0.0"))) & Format(c.Freq, "0.0")
        strTempVariable = strTempVariable & " " & Left(CStr(c.Mode & Space(4)), 4)
        strTempVariable = strTempVariable & " " & AlleRelCommon.Station.MyCall & Space(12 - Len(AlleRelCommon.Station.MyCall))
        strTempVariable = strTempVariable & Space(4 - Len(Left(CStr(c.SNT), 3))) & Left(CStr(c.SNT), 3)
        If IsMeCT() Then
            ' The sent exchange mirrors SentExch: the district for Portuguese operators, otherwise
            ' the zero-padded serial.
            strTempVariable = strTempVariable & "  " & Trim(api.ContestSentExch) & Space(4 - Len(Trim(api.ContestSentExch)))
        Else
            strTempVariable = strTempVariable & "  " & Format(c.SentNR, "000") & Space(4 - Len(Trim(Format(c.SentNR, "000"))))
        End If

        strTempVariable = strTempVariable & "  " & c.Callsign & Space(15 - Len(c.Callsign))
        strTempVariable = strTempVariable & Space(4 - Len(Left(CStr(c.RCV), 3))) & Left(CStr(c.RCV), 3)

        Dim strNR As String = Format(c.Exchange1, "000")
        strTempVariable = strTempVariable & "   " & strNR & Space(6 - Len(Left$(strNR, 6)))
        ' Multiplier columns are filled only when this contact was a new multiplier. Otherwise
        ' blanks keep the Points column aligned.
        If c.IsMultiplier1 Then
            strTempVariable = strTempVariable & "   " & c.CountryPrefix & Space(6 - Len(Left$(c.CountryPrefix, 6)))
        Else
            strTempVariable = strTempVariable & "   " & Space(6)
        End If

        If c.IsMultiplier2 Then
            strTempVariable = strTempVariable & "   " & c.Sect & Space(6 - Len(Left$(c.Sect, 6)))
        Else
            strTempVariable = strTempVariable & "   " & Space(6)
        End If

        strTempVariable = strTempVariable & " " & c.Points


        Return strTempVariable
    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        Return False
    End Function

    Friend Overrides Function GenericPrintStringHeader() As String
        Return "Date     Time    Freq Mode  MyCall        Exchange  Call             Exchange      Mult   Mult    Pts"
    End Function

    Friend Overrides Function MultiplierBands() As Short
        Return kAllHFContestBands
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub
    Private Function IsMeCT() As Boolean
        ' This is an exact match on the operator's own prefix, so any prefix outside CT, CU and
        ' CT3 returns False.
        IsMeCT = False
        Select Case api.MyCountryPrefix
            Case "CT", "CU", "CT3"
                IsMeCT = True
        End Select

    End Function

    Private Function IsCT(ByRef c As Object) As Boolean
        ' Applies the same three-prefix list as IsMeCT, but to the worked station's country.
        IsCT = False
        Select Case c.Country.CountryPrefix
            Case "CT", "CU", "CT3"
                IsCT = True
        End Select

    End Function

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub
End Class
End Namespace
