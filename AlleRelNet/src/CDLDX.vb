' Contest plug-in for a German DL-DX RTTY event, which the host drives through overrides of
' IContest. Initialize registers the contest and keeps the host API object, and ComputePoints
' later reads the operator's own prefix and continent from that object, so Initialize must run
' first. ComputePoints scores a contact and also fills its Sect field. MultSqlString2 filters on
' Sect as the second multiplier, beside the country prefix that MultSqlString filters on.
' ComputeScore and ScoreSqlString combine the two multiplier counts with the point total in the
' same way, and the other overrides give column layouts, exchange formatting, timing or fixed
' values.
Namespace AlleRel.Net
Class CDLDX
    Inherits IContest

    Public Sub New()

    End Sub
    Friend Overrides ReadOnly Property MultWindowType() As String

        Get
            ' Returns the fixed text "BARTG", the same key that ComputePoints passes to
            ' DBSupport.ValidateInLookup when it fills Sect.
            Return "BARTG"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)

        ' The stored api is what ComputePoints reads for MyCountryPrefix and MyContinent, so a
        ' contact cannot be scored before this assignment.
        api = interface_Renamed
        api.AddChgContest("DLDXRTTY", "German DL-DX RTTY contest (July)", "DL-DX-RTTY", "RTTY", 2, "CountryPrefix", "Sect", "N/A", 1, 1, "3.0")

        UsesDigitalTimeRoutine = False


    End Sub

    Friend Overrides Function IsShowMyCountryStations() As Boolean

        IsShowMyCountryStations = True

    End Function
    Friend Overrides Function IsShowWARCBands() As Boolean

        IsShowWARCBands = False

    End Function

    Friend Overrides Function ZoneType() As String

        ZoneType = "CQ"

    End Function

    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String

        SetSentExch = aStr

    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean

        IsCQZoneMultContest = False

    End Function


    Friend Overrides Function Nummults() As Short

        Return 2

    End Function

    ''' <summary>
    ''' The base points depend on where the worked station is. It is 5 in the operator's own
    ''' country, 10 on the same continent and 15 elsewhere. The function also has a side effect on
    ''' c.Sect.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer

        If api.MyCountryPrefix = c.Country.CountryPrefix Then
            ComputePoints = 5
        ElseIf api.MyContinent = c.Country.Continent Then
            ComputePoints = 10
        Else
            ComputePoints = 15
        End If

        ' Working a DL station adds a bonus: 3 points if the operator is in EU, else 5. A non-EU
        ' operator working DL gets 15 + 5 = 20. An EU operator outside DL gets 10 + 3 = 13, and a
        ' DL operator gets 5 + 3 = 8.
        If c.Country.CountryPrefix = "DL" Then

            If api.MyContinent = "EU" Then
                ComputePoints = ComputePoints + 3
            Else
                ComputePoints = ComputePoints + 5
            End If

        End If

        ' Sect is set only for callsigns longer than two characters. A listed prefix gets the
        ' BARTG lookup of the WPX prefix, any other prefix gets an empty Sect, and shorter calls
        ' leave Sect as it was.
        If Len(c.CallSign) > 2 Then
            If IsBARTG(c) Then
                c.Sect = DBSupport.ValidateInLookup("BARTG", c.WPXPrefix, "", False)
            Else
                c.Sect = ""
            End If
        End If

    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String

        ' Pads the serial to three digits, so 7 becomes "007"; 1234 stays "1234".
        RcvdExch = Format(c.NR, "000")

    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String

        SentExch = Format(c.SentNR, "000")

    End Function

    Friend Overrides Function SectionADIFName() As String

        SectionADIFName = ""

    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String

        ' Single quotes are doubled so the prefix stays one SQL string literal. A null prefix
        ' becomes an empty string through the & "" concatenation.
        MultSqlString = "CountryPrefix = '" & Replace(c.CountryPrefix & "", "'", "''") & "'"

    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String

        QsoErrorString = ""
        ' A serial of 0 is the only case reported as an error here, so a missing or unparsed
        ' number shows up as 0.
        If c.NR = 0 Then
            QsoErrorString = "Missing/Invalid Serial Number"
        End If
    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String

        CreateKeysSQLString = ""

    End Function

    'List the names of the columns in the log and their widths
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        ' Columns are added in the order they appear in the log, each with the width given.
        Dim [CObj] = CType(CObj_Renamed, LogItems)
        [CObj].Add(LogItem.LogItemNameType.Timestamp, 1600)
        [CObj].Add(LogItem.LogItemNameType.CallSign, 1200)
        [CObj].Add(LogItem.LogItemNameType.Frequency, 900)
        [CObj].Add(LogItem.LogItemNameType.Mode, 600)
        [CObj].Add(LogItem.LogItemNameType.SentReport, 500)
        [CObj].Add(LogItem.LogItemNameType.SentNR, 600)
        [CObj].Add(LogItem.LogItemNameType.ReceiveReport, 500)
        [CObj].Add(LogItem.LogItemNameType.NR, 600)
        [CObj].Add(LogItem.LogItemNameType.CountryPrefix, 600)
        [CObj].Add(LogItem.LogItemNameType.IsMultiplier1, 400)
        [CObj].Add(LogItem.LogItemNameType.Section, 500)
        [CObj].Add(LogItem.LogItemNameType.IsMultiplier2, 400)
        [CObj].Add(LogItem.LogItemNameType.Points, 520)
    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String

        FrameText = "Snt          Rcv       SentNr      Nr"

    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim [CObj] = CType(CObj_Renamed, LogItems)
        [CObj].Add(LogItem.LogItemNameType.SNTText, 600)
        [CObj].Add(LogItem.LogItemNameType.RCVText, 600)
        [CObj].Add(LogItem.LogItemNameType.SntNrText, 600)
        [CObj].Add(LogItem.LogItemNameType.RcvNrText, 600)
    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

    End Sub
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)

    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)

    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub

    'Return the version number to use in the cabrillo log
    Friend Overrides Function Version() As String

        Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision

    End Function
    Friend Overrides Function SpotInfo(ByRef c As Object) As String

        SpotInfo = ""

    End Function

    Friend Overrides Function CabrilloFormat() As Short

        Return 1

    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String

        DupeSqlString = ""

    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String

        DefaultContestExchange = "#"

    End Function
    Friend Overrides Function IsMultPer(ByRef m As Short) As IContest.MultPer

        ' Both multipliers count once per band, because the index m is ignored.
        IsMultPer = IContest.MultPer.Onceperband

    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean

        IsWorkable = True

    End Function

    Friend Overrides Function SpecialInstructions() As String

        Return "DL-DX RTTY contest: test version, bug reports to contest-support@mail.example"

    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date

        ' Weekday with Saturday as first day gives 1 for Saturday, so subtracting it and adding 1
        ' steps back to the Saturday on or before dte. The 0.4583333 day fraction adds 11:00. For
        ' a Monday, Weekday is 3, so the start is two days earlier, Saturday at 11:00.
        Return Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1 + 0.4583333333333333)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date

        ' The contest lasts exactly one OLE Automation day (24 hours), ending Sunday at 11:00.
        Return Date.FromOADate(StartOfContest(dte).ToOADate + 1)

    End Function

    Friend Overrides Function MinimumOffTime() As Short

        Return 30

    End Function

    Friend Overrides Function UsesWAECountries() As Boolean

        UsesWAECountries = False
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String

        If IsBARTG(c) Then
            ' Only stations that IsBARTG accepts get a Sect filter for the second multiplier.
            MultSqlString2 = "Sect = '" & Replace(c.Sect & "", "'", "''") & "'"
        Else
            ' Other stations get the literal "EXIT" instead of a WHERE fragment.
            MultSqlString2 = "EXIT"
        End If

    End Function

    Friend Function IsBARTG(ByRef c As Object) As Boolean
        IsBARTG = False
        ' The test reads c.CountryPrefix directly, whereas ComputePoints uses
        ' c.Country.CountryPrefix for scoring.
        Select Case c.CountryPrefix
            Case "K", "VE", "JA", "VK"
                IsBARTG = True
            Case Else
                IsBARTG = False
        End Select
    End Function
    Friend Overrides Function MultSqlString3(ByRef c As Object) As String

        Return ""

    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        SetSentTimeForContact = ""

    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal

        ' The score is points times the sum of the two multiplier counts, and Mult3Count is
        ' ignored. For example, 100 points with 20 countries and 5 sections gives 100 × 25 = 2500.
        ComputeScore = PointTotal * (Mult1Count + mult2Count)

    End Function

    Friend Overrides Function ScoreSqlString() As String

        ' This is the SQL form of ComputeScore: the flag sums stand for the two multiplier counts,
        ' and sum(Points) is the point total.
        Return "(sum(isMultiplier1) + sum(IsMultiplier2)) * sum(Points) as TotalScore"

    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String

        Return "DXC,Are"

    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String

        CabrilloString = ""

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

        MultiplierBands = kAllHFContestBands
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub

    Friend Overrides Function DigitalModeSqlString(ByRef c As Object) As String

        ' The leading " and " lets this be appended to an existing WHERE clause. It accepts the
        ' four listed digital modes.
        Return " and (Mode = 'RTTY' or Mode = 'PSK31' or Mode = 'PSK63' or Mode = 'PSK125')"
    End Function

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub

End Class
End Namespace
