' Contest plug-in for a RTTY contest that tells the host how to score, check, log and time
' contacts. Initialize must run first: it registers the contest and stores the api reference that
' ComputePoints uses for its country and continent tests. The received exchange is a number held
' in Sect. Exchange1Changed fills Sect from the "Years" lookup, QsoErrorString checks it again,
' RcvdExch pads it to four digits, and MultSqlString keys the first multiplier on it.
' MultSqlString2 counts a second multiplier for a fixed prefix list, while ComputeScore multiplies
' points by the first multiplier count alone.
Namespace AlleRel.Net
Class CSCRY
    Inherits IContest
    '*****************************************************************
    'CSCRY
    '*****************************************************************

    Public Sub New()
    End Sub

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            'This tells CYRETEC which Mult message should be broadcast
            'based on the contest. Each mode contest should use
            'the proper one.

            Return "Years"

        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        ' Stored before any other call, because ComputePoints relies on this reference for
        ' IsSameCountry and IsSameContinent.
        api = interface_Renamed

        'AddChgContest needs to be called first
        'This adds the contest to CYRETEC's contest list
        'BTW: "false" when calling AddChgContest indicates it's a new
        'contest. "true" indicates that the call to AddChgContext is
        'modifying an existing contest.
        api.AddChgContest("SCRY", _
                          "Seek You RTTYops WW DX CONTEST", _
                          "RTTY-OPS-WW-DX", _
                          "RTTY", _
                          2, _
                          "Sect", _
                          "CountryPrefix", _
                          "N/A", _
                          1, _
                          1, _
                          "3.0")

        'Useing card(s) will set UsesDigitalTimeRoutine to true
        'False means UTC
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
    ''' Hands back the given value unchanged, so the sent exchange is never reformatted here.
    ''' </summary>
    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
        Return aStr

    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Two multipliers: MultSqlString gives the Sect filter and MultSqlString2 the prefix filter,
    ''' while MultSqlString3 always returns "EXIT".
    ''' </summary>
    Friend Overrides Function Nummults() As Short
        Return 2
    End Function

    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        ' The band is formatted to one decimal, so 1.8, 3.5 and 7 match the low-band cases as
        ' "1.8", "3.5" and "7.0", and 14 becomes "14.0" and falls to Case Else.
        Dim band As String = Format$(c.Band, "0.0")
        Dim myCountry As String = Station.MyCountry.CountryPrefix

        ' Base points: same country gives 5/6/1, another country on the same continent 5/6/2, and
        ' another continent 15/10/3, for 1.8 or 3.5, 7.0, and any other band.
        If api.IsSameCountry(c) = True Then
            Select Case band
                Case "1.8", "3.5"
                    ComputePoints = 5
                Case "7.0"
                    ComputePoints = 6
                Case Else
                    ComputePoints = 1
            End Select
        ElseIf api.IsSameContinent(c) And Not api.IsSameCountry(c) Then
            Select Case band
                Case "1.8", "3.5"
                    ComputePoints = 5
                Case "7.0"
                    ComputePoints = 6
                Case Else
                    ComputePoints = 2
            End Select
        ElseIf Not api.IsSameContinent(c) Then
            Select Case band
                Case "1.8", "3.5"
                    ComputePoints = 15
                Case "7.0"
                    ComputePoints = 10
                Case Else
                    ComputePoints = 3
            End Select
        Else
            ComputePoints = 0
        End If

        ' Prefixes accepted by IsScandinavia get a bonus of 8 on 1.8, 3.5 and 7.0, and 5
        ' elsewhere; for example an LA contact from another continent on 3.5 gives 15+8=23, and on
        ' 14.0 from the same continent gives 2+5=7.
        If IsScandinavia(c.CountryPrefix) = True Then
            Select Case band
                Case "1.8", "3.5", "7.0"
                    ComputePoints = ComputePoints + 8
                Case Else
                    ComputePoints = ComputePoints + 5
            End Select
        End If
        Return ComputePoints
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        ' Val reads the leading numeric part and CInt rounds it, then the value is padded to four
        ' digits: "89" becomes "0089", and a non-numeric Sect becomes "0000".
        Return Format$(CInt(Val(c.Sect)), "0000")
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        Return Station.CurrentContestInstance.SentExchange
    End Function

    Friend Overrides Function SectionADIFName() As String
        Return "COMMENT"
    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""

        ' Runs the typed exchange through the "Years" lookup into Sect first, so the numeric check
        ' sees the latest entry and not a stale value. No Years list is bundled: until one is
        ' imported, the typed exchange stands.
        If c.exchange1 <> c.sect Then c.sect = ValidateInLookup("Years", c.exchange1, "", False)
        If c.sect = "" AndAlso LookupItem("YEARS", "") = "" Then c.sect = c.exchange1
        ' Any Sect that is not numeric, empty included, gives the error; an empty return means the
        ' contact is accepted.
        If Not IsNumeric(c.Sect) Then
            QsoErrorString = "Missing/Invalid Exchange"
        End If

    End Function
    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String

        CreateKeysSQLString = ""

    End Function

#Region "UI Definitions"
    ''' <summary>
    ''' Adds the log columns in this order with these widths; the two multiplier flag columns match
    ''' the two multipliers from Nummults.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim logitems As LogItems = CType(CObj_Renamed, LogItems)

        logitems.Add(LogItem.LogItemNameType.Timestamp, 1500)
        logitems.Add(LogItem.LogItemNameType.CallSign, 1200)
        logitems.Add(LogItem.LogItemNameType.Frequency, 900)
        logitems.Add(LogItem.LogItemNameType.SentReport, 500)
        logitems.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        logitems.Add(LogItem.LogItemNameType.Exchange1, 800)
        logitems.Add(LogItem.LogItemNameType.IsMultiplier1, 500)
        logitems.Add(LogItem.LogItemNameType.IsMultiplier2, 500)
        logitems.Add(LogItem.LogItemNameType.CountryPrefix, 500)
        logitems.Add(LogItem.LogItemNameType.Points, 500)

    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String

        ' Header text over the three entry fields that EntryWindowInfo adds, in the same order.
        Return "Snt    Rcv       Year"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim entryitems As LogItems = CType(CObj_Renamed, LogItems)
        Dim resetPeriod As String

        Dim ResetTime As DateTime = ResetDupesTime
        ' Sentinel date: a ResetDupesTime equal to it is treated as not yet set.
        Dim M As DateTime = #1/1/1900#

        entryitems.Add(LogItem.LogItemNameType.SNTText, 450)
        entryitems.Add(LogItem.LogItemNameType.RCVText, 450)
        entryitems.Add(LogItem.LogItemNameType.Exchange1Text, 700)

        ' Only when no reset time is set yet is a reset period picked by the current UTC weekday,
        ' "1200/1200" on Sunday and "2200/1400" on any other day, and multipliers are then counted
        ' per session.
        If ResetTime = M Then
            If DayOfWeek(GMTNow) = "Sun" Then
                resetPeriod = "1200/1200"
            Else
                resetPeriod = "2200/1400"
            End If
            EntryWindow.ResetDupes(resetPeriod)
            UserDefContest.CIsMultPerSession = True
        End If

    End Sub
#End Region

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

        ' Sect takes the result of the "Years" lookup, and QsoErrorString later repeats the lookup
        ' on Exchange1 when the two differ.
        c.Sect = ValidateInLookup("Years", c.Exchange1, "", False)

    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)

    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)

    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub

    Friend Overrides Function Version() As String
        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        SpotInfo = ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        Return 1
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        DefaultContestExchange = ""

    End Function


    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean

        ' Only RTTY counts. The band must lie from 1.7 to 28, both included, and must not be 5,
        ' 10, 18 or 24, so 14 is workable while 10 and 50 are not; every other mode is rejected.
        Select Case UCase(c.mode)
            Case "RTTY"
                If c.band > 28 Then Return False
                If c.band < 1.7 Then Return False
                If c.band = 5 Then Return False
                If c.band = 10 Then Return False
                If c.band = 18 Then Return False
                If c.band = 24 Then Return False
                Return True
            Case Else
                Return False
        End Select

    End Function

    Friend Overrides Function SpecialInstructions() As String
        SpecialInstructions = ""
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        DupeSqlString = ""
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date

        ' The date part is taken and Weekday, counted from Saturday (Saturday=1, Friday=7), is
        ' subtracted, then 1 is added, which lands on the Saturday on or before dte; 0.5 adds
        ' twelve hours. For a Monday, Weekday is 3, so 3-1=2 days back gives Saturday at 12:00.
        StartOfContest = Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1 + 0.5)
        Return StartOfContest

    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date

        ' The end is exactly one day after the start, the Sunday at 12:00 that follows.
        EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate + 1)
        Return EndOfContest
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        ' Every multiplier counts once per band, whatever m is.
        Return MultPer.Onceperband
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        Return 0
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Return True
    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        ' Single quotes in Sect are doubled so the SQL literal stays intact; a Sect of "1995"
        ' gives "Sect = '1995'".
        Return "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"

    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String

        Dim countryPrefix As Object = c.countryPrefix

        ' A CountryPrefix filter is built only for these 14 prefixes, and "EXIT" is returned for
        ' any other prefix. This list lacks "SP", which IsScandinavia accepts, so SP contacts earn
        ' the point bonus but are not counted for this multiplier.
        If countryPrefix = "ES" OrElse
           countryPrefix = "JW" OrElse
           countryPrefix = "JX" OrElse
           countryPrefix = "LA" OrElse
           countryPrefix = "LY" OrElse
           countryPrefix = "OH" OrElse
           countryPrefix = "OH0" OrElse
           countryPrefix = "OJ0" OrElse
           countryPrefix = "OX" OrElse
           countryPrefix = "OY" OrElse
           countryPrefix = "OZ" OrElse
           countryPrefix = "SM" OrElse
           countryPrefix = "TF" OrElse
           countryPrefix = "YL" _
        Then
            Return "CountryPrefix='" & c.countryPrefix & "'"
        Else
            Return "EXIT"
        End If

    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        Return "EXIT"
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' The score is PointTotal times Mult1Count, and mult2Count and Mult3Count do not enter it;
        ' 120 points with 30 multipliers gives 3600.
        Return PointTotal * Mult1Count

    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Return "Year"
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String

        Return ""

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
        ' Multipliers are counted on the bands covered by kAllHFContestBands.
        Return kAllHFContestBands
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub

    ''' <summary>
    ''' Matches the prefix exactly and case-sensitively against 15 prefixes, and ComputePoints uses
    ''' the result to add its bonus.
    ''' </summary>
    Private Function IsScandinavia(CountryCode As String) As Boolean

        Select Case CountryCode
            Case "ES", "JW", "JX", "LA", "LY", "OH", "OH0", "OJ0", "OX", "OY", "OZ", "SM", "SP", "TF", "YL"
                Return True
            Case Else
                Return False
        End Select


    End Function


End Class
End Namespace
