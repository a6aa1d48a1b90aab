' Supplies the contest-specific rules and layout that the host logger asks for through the
' IContest overrides, with most choices depending on whether a country prefix equals "XE". A
' station whose own prefix is "XE" sends its stored exchange and has no sent-number column, while
' other stations send a four-digit serial number. The two multipliers are split by the contact's
' prefix: non-"XE" contacts count by CountryPrefix and "XE" contacts count by the Sect value that
' Exchange1Changed fills in. Points, score, multiplier SQL and the Saturday-noon contest window
' are all derived here from the contact object's fields.
Option Explicit On
Imports System.Data.SQLite

Namespace AlleRel.Net
    Class CXERTTY
        Inherits IContest


        Friend Overrides ReadOnly Property MultWindowType() As String
            Get
                Return "XE"
            End Get
        End Property

        Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
            ' Keeps the host API for every later call that reads the operator's prefix, the
            ' same-country test or the sent exchange template.
            api = interface_Renamed
            api.AddChgContest("XERTTY", "Mexico RTTY Contest", "XE-RTTY", "RTTY", 2, "Countryprefix", "Sect", "N/A", 1, 1, "3.0")
            UsesDigitalTimeRoutine = False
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
        Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
            Return CStr(aStr)
        End Function
        Friend Overrides Function IsCQZoneMultContest() As Boolean
            Return False
        End Function

        Friend Overrides Function Nummults() As Short
            Return (2)
        End Function

        ''' <summary>
        ''' Points are 2 for a same-country contact and 3 otherwise. A contact whose CountryPrefix
        ''' is "XE" is then forced to 4, so an "XE" operator working another "XE" station gets 4,
        ''' not 2.
        ''' </summary>
        Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
            Computepoints = 0

            Dim CountryPrefix As String = AlleRelCommon.Station.MyCountry.CountryPrefix
            If True = api.IsSameCountry(c) Then
                ComputePoints = 2
            ElseIf True = Not api.IsSameCountry(c) Then
                ComputePoints = 3
            End If
            If c.CountryPrefix = "XE" Then
                ComputePoints = 4
            End If
        End Function

        Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        End Sub


        ''' <summary>
        ''' A numeric exchange is zero-padded to four digits, so "12" becomes "0012". Any other text
        ''' is returned unchanged.
        ''' </summary>
        Friend Overrides Function RcvdExch(ByRef c As Object) As String
            If IsNumeric(c.Exchange1) Then
                RcvdExch = Format(CInt(c.Exchange1), "0000")
            Else
                RcvdExch = CStr(c.Exchange1)
            End If
        End Function

        ''' <summary>
        ''' An "XE" operator sends the contest instance's stored exchange unchanged. Other operators
        ''' send the serial padded to four digits plus the template from its fourth character on.
        ''' For example, SentNR 7 gives "0007" followed by whatever follows the template's first
        ''' three characters.
        ''' </summary>
        Friend Overrides Function SentExch(ByRef c As Object) As String

            Dim CountryPrefix As String = api.MyCountryPrefix

            If CountryPrefix = "XE" Then
                SentExch = AlleRelCommon.Station.CurrentContestInstance.SentExchange
            Else
                SentExch = Format(c.SentNR, "0000") & Mid(api.ContestSentExch(), 4)
            End If

        End Function

        Friend Overrides Function SectionADIFName() As String
            Return ("COMMENT")
        End Function

        ''' <summary>
        ''' The first multiplier counts only non-"XE" contacts, one per CountryPrefix, and the
        ''' sentinel "EXIT" is returned in place of a clause for "XE" contacts. Doubling single
        ''' quotes keeps a prefix containing an apostrophe inside the SQL string literal.
        ''' </summary>
        Friend Overrides Function MultSqlString(ByRef c As Object) As String
            If c.CountryPrefix = "XE" Then
                MultSqlString = "EXIT"
            Else
                MultSqlString = " CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"

            End If

        End Function

        ''' <summary>
        ''' An empty exchange is rejected. A non-numeric exchange is also rejected only when it is
        ''' longer than four characters, and a numeric one passes at any length.
        ''' </summary>
        Friend Overrides Function QsoErrorString(ByRef c As Object) As String
            QsoErrorString = ""

            If Len(c.Exchange1) < 1 Then
                QsoErrorString = "Missing/Invalid Exchange"
            End If

            If Not IsNumeric(c.Exchange1) Then
                If Len(c.Exchange1) > 4 Then QsoErrorString = "Missing/Invalid Exchange"
            End If

        End Function

        Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
            CreateKeysSQLString = ""
        End Function

        ''' <summary>
        ''' The log grid drops the SentNR column for an "XE" operator, matching the two-way split in
        ''' FrameText and EntryWindowInfo. All three methods must change together or headings and
        ''' columns will misalign.
        ''' </summary>
        Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
            Dim cont As LogItems = CType(CObj_Renamed, LogItems)

            If api.MyCountryPrefix = "XE" Then
                cont.Add(LogItem.LogItemNameType.Timestamp, 1500)
                cont.Add(LogItem.LogItemNameType.CallSign, 1200)
                cont.Add(LogItem.LogItemNameType.Frequency, 900)
                cont.Add(LogItem.LogItemNameType.SentReport, 500)
                cont.Add(LogItem.LogItemNameType.ReceiveReport, 500)
                cont.Add(LogItem.LogItemNameType.Exchange1, 600)
            Else
                cont.Add(LogItem.LogItemNameType.Timestamp, 1500)
                cont.Add(LogItem.LogItemNameType.CallSign, 1200)
                cont.Add(LogItem.LogItemNameType.Frequency, 900)
                cont.Add(LogItem.LogItemNameType.SentReport, 500)
                cont.Add(LogItem.LogItemNameType.ReceiveReport, 500)
                cont.Add(LogItem.LogItemNameType.SentNR, 600)
                cont.Add(LogItem.LogItemNameType.Exchange1, 600)
            End If

            cont.Add(LogItem.LogItemNameType.IsMultiplier1, 500)
            cont.Add(LogItem.LogItemNameType.IsMultiplier2, 500)
            cont.Add(LogItem.LogItemNameType.Points, 500)

        End Sub


        Friend Overrides Function FrameText(ByRef c As Object) As String
            If api.MyCountryPrefix = "XE" Then
                FrameText = "Snt    Rcv       Exch"
            Else
                FrameText = "Snt    Rcv    SentNR     Exch"
            End If
        End Function

        Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
            Dim cont As LogItems = CType(CObj_Renamed, LogItems)
            If api.MyCountryPrefix = "XE" Then
                cont.Add(LogItem.LogItemNameType.SNTText, 450)
                cont.Add(LogItem.LogItemNameType.RCVText, 450)
                cont.Add(LogItem.LogItemNameType.Exchange1Text, 700)
            Else
                cont.Add(LogItem.LogItemNameType.SNTText, 450)
                cont.Add(LogItem.LogItemNameType.RCVText, 450)
                cont.Add(LogItem.LogItemNameType.SntNrText, 700)
                cont.Add(LogItem.LogItemNameType.Exchange1Text, 700)
            End If
        End Sub

        ''' <summary>
        ''' Sect for an "XE" contact comes from looking the exchange up in the "XE" lookup.
        ''' MultSqlString2 then uses it as the second multiplier key. Other contacts get Sect
        ''' cleared, so a value left from an earlier edit cannot count as a multiplier.
        ''' </summary>
        Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
            If c.CountryPrefix = "XE" Then
                Dim sect As String
                sect = DBSupport.ValidateInLookup("XE", CStr(c.Exchange1), "", False)
                c.Sect = sect
            Else
                c.Sect = ""
            End If
        End Sub


        Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
            ' nothing to do.
        End Sub

        Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)
        End Sub

        Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

        End Sub


        Friend Overrides Function Version() As String
            ' The Build part of the assembly version is skipped, so the text is
            ' Major.Minor.Revision.
            Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
        End Function

        Friend Overrides Function SpotInfo(ByRef c As Object) As String

            SpotInfo = ""

        End Function

        Friend Overrides Function CabrilloFormat() As Short
            Return (1)
        End Function

        ''' <summary>
        ''' Non-"XE" operators get "#" as their default exchange, while "XE" operators start with an
        ''' empty one.
        ''' </summary>
        Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
            If api.MyCountryPrefix = "XE" Then
                DefaultContestExchange = ""
            Else
                DefaultContestExchange = "#"
            End If

        End Function

        Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
            Return True
        End Function

        Friend Overrides Function SpecialInstructions() As String

            SpecialInstructions = ""

        End Function

        Friend Overrides Function DupeSqlString(ByRef c As Object) As String

            DupeSqlString = ""

        End Function

        ''' <summary>
        ''' Weekday with Saturday as first day returns 1 for Saturday up to 7 for Friday.
        ''' Subtracting it and adding 1 steps back to the Saturday on or before dte, and 0.5 moves
        ''' to noon. For example, a Monday gives 3, so the date minus 2 days is Saturday, at 12:00.
        ''' </summary>
        Friend Overrides Function StartOfContest(ByRef dte As Date) As Date


            StartOfContest = Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate() - Weekday(dte, FirstDayOfWeek.Saturday) + 1 + 0.5)

        End Function

        ''' <summary>
        ''' Adding 1.5 days to the Saturday-noon start places the end at Monday 00:00.
        ''' </summary>
        Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
            EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate() + 1.5)
        End Function

        ''' <summary>
        ''' Both multipliers count once per band. Any other index means no multiplier.
        ''' </summary>
        Friend Overrides Function IsMultPer(ByRef m As Short) As IContest.MultPer
            IsMultPer = IContest.MultPer.NoMults
            Select Case m
                Case 1
                    IsMultPer = IContest.MultPer.Onceperband
                Case 2
                    IsMultPer = IContest.MultPer.Onceperband
            End Select
        End Function

        Friend Overrides Function MinimumOffTime() As Short
            MinimumOffTime = 60
        End Function

        Friend Overrides Function UsesWAECountries() As Boolean
            Return True
        End Function

        ''' <summary>
        ''' The second multiplier mirrors the first: only "XE" contacts count, keyed by their quoted
        ''' Sect, and all others return "EXIT".
        ''' </summary>
        Friend Overrides Function MultSqlString2(ByRef c As Object) As String

            If c.CountryPrefix = "XE" Then
                MultSqlString2 = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
            Else
                MultSqlString2 = "EXIT"
            End If

        End Function

        Friend Overrides Function MultSqlString3(ByRef c As Object) As String

            MultSqlString3 = "EXIT"

        End Function

        Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
            ' expects contact as LogInfo
            SetSentTimeForContact = ""
        End Function

        ''' <summary>
        ''' The score is total points times the sum of both multiplier counts. For example, 100
        ''' points with 10 and 5 multipliers gives 1500. The third count is ignored, consistent with
        ''' MultSqlString3 always returning "EXIT".
        ''' </summary>
        Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
            ComputeScore = PointTotal * (Mult1Count + mult2Count)
        End Function

        Friend Overrides Function ScoreSqlString() As String
            ' The same formula computed in SQL. It must stay in step with ComputeScore so database
            ' totals match the in-memory score.
            ScoreSqlString = "(Sum(IsMultiplier1) + Sum(IsMultiplier2)) * Sum(Points) as TotalScore"
        End Function

        Friend Overrides Function ScoreSummaryMultNames() As String
            ' The labels follow multiplier order: the first names the CountryPrefix multiplier and
            ' the second the Sect multiplier.
            ScoreSummaryMultNames = "DXC,XEs"
        End Function

        Friend Overrides Function CabrilloString(ByRef c As Object) As String
            CabrilloString = ""
        End Function

        Friend Overrides Function GenericPrintString(ByRef c As Object) As String
            GenericPrintString = ""
        End Function

        Friend Overrides Function IsQsoNumbersByBand() As Boolean
            Return False
        End Function

        Friend Overrides Function GenericPrintStringHeader() As String
            GenericPrintStringHeader = ""
        End Function


        Friend Overrides Function MultiplierBands() As Short
            Return (kAllHFContestBands)
        End Function
        Friend Overrides Sub CallsignChanged(ByRef c As Object)
        End Sub
        Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
        End Sub
        ''' <summary>
        ''' Always return true.  If False, requires another plugin to implement autoserial handling due to
        ''' multi-op QSO's being implimented without going through the service. [2017-10-29]
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Friend Overrides Function IsMixedSerialNumberContest() As Boolean
            Return True
        End Function

    End Class
End Namespace
