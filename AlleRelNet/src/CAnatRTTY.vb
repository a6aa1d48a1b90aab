' Defines the scoring, exchange and logging rules for the Anatolian RTTY contest as an IContest
' plug-in. Initialize stores the plug-in API and registers the contest. ComputePoints scores each
' contact through that API and also fills in the contact's Sect from a lookup. MultSqlString and
' MultSqlString2 then build the multiplier filters from CountryPrefix and Sect. ComputeScore and
' ScoreSqlString combine points and multipliers with the same formula, and StartOfContest and
' EndOfContest fix a Saturday-to-Monday window.
Option Explicit On
Option Infer Off
Namespace AlleRel.Net
    Friend Class CAnatRTTY
        Inherits IContest
        Public Sub New()
        End Sub

        Friend Overrides ReadOnly Property MultWindowType() As String
            Get
                MultWindowType = "Anatol"
            End Get
        End Property

        Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
            ' ComputePoints calls IsSameCountry and IsSameContinent on this stored api, so
            ' Initialize has to run before any contact is scored.
            api = interface_Renamed
            api.AddChgContest("ANATOLRTTY", "Anatolian RTTY Contest", "ANATOL-RTTY", "RTTY", 2, "CountryPrefix", "Sect", "N/A", 2, 1, "3.0")
            AlleRelCommon.UsesDigitalTimeRoutine = False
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
            ' The given value is returned as text, with no padding or other formatting.
            SetSentExch = CStr(aStr)
        End Function

        Friend Overrides Function IsCQZoneMultContest() As Boolean
            IsCQZoneMultContest = False
        End Function

        Friend Overrides Function Nummults() As Short
            Nummults = 2
        End Function

        ''' <summary>
        ''' Every contact gets exactly one of 5, 10 or 15 points, because the three branches cover
        ''' all cases. As a side effect the method sets c.Sect, which MultSqlString2 later reads to
        ''' decide whether the contact can count as a second multiplier.
        ''' </summary>
        Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
            Dim aLookup As String
            ' Same country scores 5, same continent 10, and anything else 15.
            If api.IsSameCountry(c) Then
                ComputePoints = 5
            ElseIf api.IsSameContinent(c) Then
                ComputePoints = 10
            Else
                ComputePoints = 15
            End If
            ' For a callsign of two characters or fewer, c.Sect is left untouched and keeps
            ' whatever value it already had.
            If Len(c.CallSign) > 2 Then
                If IsAnatol(c) Then
                    ' The contact's WPX prefix is looked up in the "Anatol" lookup, and the result
                    ' is stored as the Sect multiplier value.
                    aLookup = DBSupport.ValidateInLookup("Anatol", CStr(c.WPXPrefix), "", False)
                    c.Sect = aLookup
                Else
                    ' Contacts from any prefix that IsAnatol does not list get an empty Sect, so
                    ' MultSqlString2 returns EXIT for them.
                    c.Sect = ""
                End If
            End If
        End Function

        Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        End Sub

        Friend Overrides Function RcvdExch(ByRef c As Object) As String
            ' The serial number is padded to four digits. For example, NR 7 becomes "0007", while
            ' 12345 stays "12345" because the format sets only a minimum width.
            RcvdExch = Format(c.NR, "0000")
        End Function

        Friend Overrides Function SentExch(ByRef c As Object) As String
            SentExch = Format(c.SentNR, "0000")
        End Function

        Friend Overrides Function SectionADIFName() As String
            SectionADIFName = "COMMENT"
        End Function

        Friend Overrides Function MultSqlString(ByRef c As Object) As String
            ' Each single quote is doubled so that a prefix containing an apostrophe cannot end
            ' the SQL string literal early.
            MultSqlString = "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
        End Function

        Friend Overrides Function QsoErrorString(ByRef c As Object) As String
            QsoErrorString = ""
            ' An NR of zero is reported as a missing serial number, and any nonzero NR passes
            ' without an error.
            If c.NR = 0 Then
                QsoErrorString = "Missing/Invalid Serial Number"
            End If
        End Function

        Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
            CreateKeysSQLString = ""
        End Function

        Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
            Dim aCol As LogItems = CType(CObj_Renamed, LogItems)

            aCol.Add(LogItem.LogItemNameType.Timestamp, 1500)
            aCol.Add(LogItem.LogItemNameType.CallSign, 1200)
            aCol.Add(LogItem.LogItemNameType.Frequency, 900)
            aCol.Add(LogItem.LogItemNameType.SentReport, 500)
            aCol.Add(LogItem.LogItemNameType.ReceiveReport, 500)
            aCol.Add(LogItem.LogItemNameType.SentNR, 600)
            aCol.Add(LogItem.LogItemNameType.NR, 600)
            aCol.Add(LogItem.LogItemNameType.CountryPrefix, 600)
            aCol.Add(LogItem.LogItemNameType.IsMultiplier1, 500)
            aCol.Add(LogItem.LogItemNameType.Section, 500)
            aCol.Add(LogItem.LogItemNameType.IsMultiplier2, 400)
            aCol.Add(LogItem.LogItemNameType.Points, 500)
        End Sub

        Friend Overrides Function FrameText(ByRef c As Object) As String
            ' These four labels follow the same order as the four entry fields added in
            ' EntryWindowInfo.
            FrameText = "Snt        SntNr       Rcv        RcvNR"
        End Function

        Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
            Dim aCol As LogItems = CType(CObj_Renamed, LogItems)

            aCol.Add(LogItem.LogItemNameType.SNTText, 600)
            aCol.Add(LogItem.LogItemNameType.SntNrText, 700)
            aCol.Add(LogItem.LogItemNameType.RCVText, 600)
            aCol.Add(LogItem.LogItemNameType.RcvNrText, 700)

        End Sub

        Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
        End Sub

        Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        End Sub

        Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)
        End Sub

        Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
        End Sub

        Friend Overrides Function Version() As String
            Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
        End Function

        Friend Overrides Function SpotInfo(ByRef c As Object) As String
            SpotInfo = ""
        End Function

        Friend Overrides Function CabrilloFormat() As Short
            CabrilloFormat = 1
        End Function

        Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
            DefaultContestExchange = "#"
        End Function

        Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
            IsWorkable = True
        End Function

        Friend Overrides Function SpecialInstructions() As String
            SpecialInstructions = ""
        End Function

        Friend Overrides Function DupeSqlString(ByRef c As Object) As String
            DupeSqlString = ""
        End Function

        Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
            ' The time of day is removed by formatting the date, and the date then moves back to
            ' the Saturday on or before it. Weekday counts from Saturday as 1, so for a Monday the
            ' result is 3, giving -3 + 1 = -2 days, which is the preceding Saturday. A Saturday
            ' itself gives 1, so the offset is 0.
            StartOfContest = DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1)
        End Function

        Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
            ' The window ends two days after the Saturday start, at Monday 00:00, which makes a
            ' 48-hour window.
            EndOfContest = DateTime.FromOADate(StartOfContest(dte).ToOADate + 2)
        End Function

        Friend Overrides Function IsMultPer(ByRef m As Short) As IContest.MultPer
            ' The multiplier number m is ignored, so both multipliers count once per band.
            IsMultPer = IContest.MultPer.Onceperband
        End Function

        Friend Overrides Function MinimumOffTime() As Short
            MinimumOffTime = 30
        End Function

        Friend Overrides Function UsesWAECountries() As Boolean
            UsesWAECountries = False
        End Function

        Friend Overrides Function MultSqlString2(ByRef c As Object) As String
            ' An empty Sect returns the same EXIT value that MultSqlString3 always returns,
            ' instead of a filter.
            If Len(c.Sect) > 0 Then
                MultSqlString2 = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
            Else
                MultSqlString2 = "EXIT"
            End If
        End Function

        Friend Overrides Function MultSqlString3(ByRef c As Object) As String
            MultSqlString3 = "EXIT"
        End Function

        Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
            SetSentTimeForContact = ""
        End Function

        Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
            ' The score is total points times the sum of all multiplier counts. For example, 200
            ' points with 12 + 3 + 0 multipliers gives 200 × 15 = 3000.
            ComputeScore = (PointTotal * (Mult1Count + mult2Count + Mult3Count))
        End Function

        Friend Overrides Function ScoreSqlString() As String
            ' This applies the same formula as ComputeScore, in SQL. Summing the two multiplier
            ' flag columns counts the multipliers, and that count is multiplied by the summed
            ' points.
            ScoreSqlString = "(sum(isMultiplier1) + sum(IsMultiplier2)) * sum(Points) as TotalScore"
        End Function

        Friend Overrides Function ScoreSummaryMultNames() As String
            ' The two names correspond to the two multipliers reported by Nummults.
            ScoreSummaryMultNames = "Are,DXC"
        End Function

        Friend Overrides Function CabrilloString(ByRef c As Object) As String
            CabrilloString = ""
        End Function

        ''' <summary>
        ''' The result is True only for the five listed country prefixes, which must match exactly.
        ''' Only for these does ComputePoints look up a Sect.
        ''' </summary>
        Friend Function IsAnatol(ByRef c As Object) As Boolean
            IsAnatol = False
            Select Case c.CountryPrefix
                Case "K", "VE", "JA", "VK", "TA"
                    IsAnatol = True
                Case Else
                    IsAnatol = False
            End Select
        End Function

        Friend Overrides Function GenericPrintString(ByRef c As Object) As String
            GenericPrintString = ""
        End Function

        Friend Overrides Function IsQsoNumbersByBand() As Boolean
            IsQsoNumbersByBand = False
        End Function

        Friend Overrides Function GenericPrintStringHeader() As String
            GenericPrintStringHeader = ""
        End Function

        Friend Overrides Function MultiplierBands() As Short
            MultiplierBands = kAllHFContestBands
        End Function

        Friend Overrides Sub CallsignChanged(ByRef c As Object)

        End Sub

        Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

        End Sub

    End Class

End Namespace
