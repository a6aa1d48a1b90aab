' A contest plug-in for the High Speed CW Contest that registers itself with the host in
' Initialize and keeps the API handle that SentExch later calls. Each received exchange is held in
' Exchange1 and is either a number or NM. ComputePoints, QsoErrorString and MultSqlString all
' branch on that same value: a numeric exchange earns 5 points and gets a country-prefix
' multiplier query, NM earns 1 point and gets none, and any other text scores 0 and is flagged
' invalid. The score is the point total times the multiplier count, worked out both in
' ComputeScore and as SQL in ScoreSqlString.
Option Explicit On

Namespace AlleRel.Net
Class CHSCCW
    Inherits IContest
    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Dim multWindowTypeRet As String = ""

            multWindowTypeRet = ""
            Return multWindowTypeRet
        End Get
    End Property


    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        ' SentExch calls through this handle, so Initialize has to run before any sent exchange is
        ' requested.
        api = interface_Renamed

        api.AddChgContest("HSCCW", "High Speed CW Contest", "HSC-CW", "CW", 2, "CountryPrefix", "N/A", "N/A", 1, 1, "3.0")
        AlleRelCommon.UsesDigitalTimeRoutine = False

    End Sub
    Friend Overrides Function IsShowMyCountryStations() As Boolean
        Dim isShowMyCountryStationsRet As Boolean = True
        isShowMyCountryStationsRet = True
        Return isShowMyCountryStationsRet
    End Function

    Friend Overrides Function IsShowWARCBands() As Boolean
        Dim isShowWARCBandsRet As Boolean = False
        isShowWARCBandsRet = False
        Return isShowWARCBandsRet
    End Function
    Friend Overrides Function ZoneType() As String
        Dim ZoneTypeRet As String = "CQ"

        ' CQ, ITU, usa, gridsquare etc
        ZoneTypeRet = "CQ"
        Return ZoneTypeRet
    End Function
    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Dim isCQZoneMultContestRet As Boolean = False

        isCQZoneMultContestRet = False

        Return isCQZoneMultContestRet
    End Function
    Friend Overrides Function Nummults() As Short
        Dim nummultsRet As Short = 1

        nummultsRet = 1
        Return nummultsRet
    End Function

    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        Dim computePointsRet As Integer

        computePointsRet = 0
        ' IsNumeric accepts any numeric string. So 1234 earns 5 points, NM earns 1, and text such
        ' as ABC keeps the starting value of 0.
        If IsNumeric(c.Exchange1) Then
            computePointsRet = 5
        Else
            If c.Exchange1 = "NM" Then
                computePointsRet = 1
            End If
        End If

        Return computePointsRet
    End Function

    Friend Overrides Function RcvdExch(ByRef c As Object) As String

        Dim rcvdExchRet As String = ""

        rcvdExchRet = c.Exchange1

        Return rcvdExchRet

    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        Dim SentExchRet As String = ""
        SentExchRet = api.ContestSentExch()

        Return SentExchRet
    End Function


    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

    End Sub

    Friend Overrides Function SectionADIFName() As String
        Return "COMMENT"
    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        Dim multSqlStringRet As String = "EXIT"

        ' Only a numeric exchange produces a lookup. An NM or other non-numeric exchange keeps the
        ' EXIT value in place of a query.
        If IsNumeric(c.exchange1) Then
            ' The query matches rows with the same CountryPrefix whose exchange is not NM. Single
            ' quotes in the prefix are doubled so they can't end the SQL literal early; for
            ' example, O'X becomes O''X.
            multSqlStringRet = "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "' and Exchange1<>'NM'"
        End If

        Return multSqlStringRet
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        ' The contest has one multiplier (Nummults returns 1), so the second and third multiplier
        ' queries always return EXIT.
        Return "EXIT"
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        Return "EXIT"
    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        Dim qsoErrorStringRet As String = ""

        ' An empty exchange gives Missing Exchange. A non-empty one passes only as NM or a numeric
        ' value, the same two forms that ComputePoints rewards.
        If Len(c.Exchange1) = 0 Then
            qsoErrorStringRet = "Missing Exchange"
        Else
            If c.Exchange1 <> "NM" And Not IsNumeric(c.Exchange1) Then
                qsoErrorStringRet = "Invalid Exchange"
            End If
        End If

        Return qsoErrorStringRet
    End Function


    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        Return ""

    End Function
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim w As LogItems

        w = CType(CObj_Renamed, LogItems)

        Dim lit As LogItem.LogItemNameType = Nothing
        Dim aShort As Short = Nothing
        ' Log columns are added in this order, each paired with a width value. Timestamp and
        ' CallSign get the widest values and IsMultiplier1 the narrowest.
        lit = LogItem.LogItemNameType.Timestamp
        aShort = 1500
        w.Add(lit, aShort)
        lit = LogItem.LogItemNameType.CallSign
        aShort = 1200
        w.Add(lit, aShort)
        lit = LogItem.LogItemNameType.Frequency
        aShort = 900
        w.Add(lit, aShort)
        lit = LogItem.LogItemNameType.Mode
        aShort = 500
        w.Add(lit, aShort)
        lit = LogItem.LogItemNameType.SentReport
        aShort = 500
        w.Add(lit, aShort)
        lit = LogItem.LogItemNameType.ReceiveReport
        aShort = 500
        w.Add(lit, aShort)
        lit = LogItem.LogItemNameType.CountryPrefix
        aShort = 500
        w.Add(lit, aShort)
        lit = LogItem.LogItemNameType.Exchange1
        aShort = 600
        w.Add(lit, aShort)
        lit = LogItem.LogItemNameType.IsMultiplier1
        aShort = 350
        w.Add(lit, aShort)
        lit = LogItem.LogItemNameType.Points
        aShort = 600
        w.Add(lit, aShort)

    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        ' The three headings line up with the three entry fields added in EntryWindowInfo:
        ' SNTText, RCVText and Exchange1Text.
        Return "Snt     Rcv     Exch"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim w As LogItems

        w = CType(CObj_Renamed, LogItems)

        w.Add(LogItem.LogItemNameType.SNTText, 500)
        w.Add(LogItem.LogItemNameType.RCVText, 500)
        w.Add(LogItem.LogItemNameType.Exchange1Text, 800)

    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)

        Exit Sub

    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)

    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
    End Sub

    Friend Overrides Function Version() As String
        Dim versionRet As String = ""

        versionRet = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
        Return versionRet

    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        Return 1
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        ' This hint names the same two exchange forms that QsoErrorString accepts.
        DefaultContestExchange = "NM or HSC nr"
    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        Return True
    End Function

    Friend Overrides Function SpecialInstructions() As String
        SpecialInstructions = ""
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' Weekday counts Sunday as 1, so subtracting Weekday and adding 1 steps back to that
        ' Sunday. For example, a Wednesday (4) steps back 3 days. Formatting to yyyy-MM-dd drops
        ' the time, and 9/24 of a day adds 09:00.
        ' Sunday on or before the given date, plus 9 hours
        Return Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Sunday) + 1 + (9 / 24))
    End Function
    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' One third of a day is 8 hours, so a start of Sunday 09:00 gives an end of Sunday 17:00.
        EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate + 1 / 3)
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As IContest.MultPer
        ' A country counts as a new multiplier again on each band.
        Return IContest.MultPer.Onceperband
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

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' The points are multiplied by the first multiplier count only, and the other two counts
        ' are ignored. For example, 120 points with 6 countries gives 720.
        Return CDec(PointTotal * Mult1Count)
    End Function

    Friend Overrides Function ScoreSqlString() As String
        ' The same product is worked out in SQL, with the sum of IsMultiplier1 serving as the
        ' multiplier count. It matches ComputeScore only while each multiplier row stores 1 and
        ' every other row stores 0.
        ScoreSqlString = "Sum(IsMultiplier1) * Sum(points) as TotalScore"
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Return "Cty"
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

        Return kAllHFContestBands
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub

End Class
End Namespace
