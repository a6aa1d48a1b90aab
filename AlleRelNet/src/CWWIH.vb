' Contest plug-in that registers the WWIH contest with the host through Initialize and answers the
' host's questions about scoring, exchange, validation and log layout. Initialize must run first,
' because the api reference it stores is used by point scoring, the sent exchange, the default
' exchange and the print line. Each QSO scores 1, 2 or 3 points by distance. The two multipliers
' are country prefix and CQ zone, each counted once per mode, and the score is total points times
' the sum of the multiplier counts. The entry window shows sent, received and CQ zone fields, and
' SpacePressed fills the zone field from the station's country.
Namespace AlleRel.Net
Friend Class CWWIH
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            MultWindowType = "Section"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)

        ' Keeps the host interface for later calls; every method that uses api fails until this
        ' runs.
        api = interface_Renamed
        api.AddChgContest("WWIH", "WorldWide Iron Ham", "WW-IH", "BOTH", 3, "CountryPrefix", "ZN", "N/A", 1, 3, "3.0")
        ' This is a shared flag on AlleRelCommon, so it changes state outside this instance.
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

        SetSentExch = CStr(aStr)

    End Function
    Friend Overrides Function IsCQZoneMultContest() As Boolean

        IsCQZoneMultContest = True

    End Function
    Friend Overrides Function Nummults() As Short

        Nummults = 2

    End Function
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer

        ' Maritime mobile callsigns such as "K1ABC/MM" get 3 points before any country or
        ' continent lookup.
        If Right(c.CallSign, 3) = "/MM" Then
            ComputePoints = 3
            Exit Function
        End If

        ' Select Case True takes the first true case, so a same-country station scores 1 even
        ' though it is also on the same continent; a different country on the same continent
        ' scores 2 and anything else scores 3.
        Select Case True
            Case api.IsSameCountry(c)
                ComputePoints = 1
            Case api.IsSameContinent(c)
                ComputePoints = 2
            Case Else
                ComputePoints = 3
        End Select

    End Function
    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

        ' Stores the trimmed received text in Sect, not in ZN.
        c.Sect = Trim(aStr)

    End Sub
    Friend Overrides Function RcvdExch(ByRef c As Object) As String

        ' Pads the zone to two digits: ZN 5 gives "005", cut to "05"; ZN 14 gives "14".
        RcvdExch = Right("00" & c.ZN, 2)

    End Function
    Friend Overrides Function SentExch(ByRef c As Object) As String

        SentExch = api.ContestSentExch()

    End Function
    Friend Overrides Function SectionADIFName() As String

        SectionADIFName = ""

    End Function
    Friend Overrides Function MultSqlString(ByRef c As Object) As String

        ' "EXIT" is kept for /MM stations, so they never count as a country multiplier; any other
        ' call yields a condition on its country prefix.
        MultSqlString = "EXIT"

        If Right(c.CallSign, 3) <> "/MM" Then

            MultSqlString = "CountryPrefix = '" & c.CountryPrefix & "'"

        End If

    End Function
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String

        QsoErrorString = ""

        ' A band of 0 is falsy, so only a known band reaches the check; 160 m is rejected before
        ' the zone is checked.
        If AlleRelCommon.MeterBandFor(c.Freq) Then

            Select Case AlleRelCommon.MeterBandFor(c.Freq)

                Case 160
                    QsoErrorString = "No contest on this band!"
                    Exit Function

            End Select

        End If

        ' Valid CQ zones are 1 to 40; a zone of 0 means no zone was entered.
        If c.ZN = 0 Or c.ZN > 40 Then

            QsoErrorString = "Missing/Invalid Zone"

        End If

    End Function
    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String

        CreateKeysSQLString = ""

    End Function
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)

        Dim [CObj] As LogItems = CType(CObj_Renamed, LogItems)

        ' The column order and widths for the log grid; the zone multiplier column comes before
        ' the country multiplier column.
        [CObj].Add(LogItem.LogItemNameType.Timestamp, 1500)
        [CObj].Add(LogItem.LogItemNameType.CallSign, 1200)
        [CObj].Add(LogItem.LogItemNameType.Frequency, 900)
        [CObj].Add(LogItem.LogItemNameType.Mode, 350)
        [CObj].Add(LogItem.LogItemNameType.SentReport, 500)
        [CObj].Add(LogItem.LogItemNameType.ReceiveReport, 500)
        [CObj].Add(LogItem.LogItemNameType.IsMultiplier2, 350)    ' ZN
        [CObj].Add(LogItem.LogItemNameType.Zone, 500)
        [CObj].Add(LogItem.LogItemNameType.IsMultiplier1, 350)    ' DXCC
        [CObj].Add(LogItem.LogItemNameType.CountryPrefix, 500)
        [CObj].Add(LogItem.LogItemNameType.Points, 500)

    End Sub
    Friend Overrides Function FrameText(ByRef c As Object) As String

        FrameText = "Snt        Rcv       CQ-Zone"

    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)

        Dim [CObj] As LogItems = CType(CObj_Renamed, LogItems)
        [CObj].Add(LogItem.LogItemNameType.SNTText, 600)
        [CObj].Add(LogItem.LogItemNameType.RCVText, 600)
        [CObj].Add(LogItem.LogItemNameType.CQZoneText, 600)

    End Sub
    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

    End Sub
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)

        ' Fills the zone only when the box is empty and a callsign exists (a nonzero Len counts as
        ' true), so a zone the user typed is never overwritten; a country zone of 0 leaves the box
        ' blank.
        If Len(CQZoneTextBox.Text) = 0 Then
            If Len(c.CallSign) Then
                Dim CQZ As Short = c.Country.CQZone
                If CQZ <> 0 Then
                    CQZoneTextBox.Text = CQZ
                End If
            End If
        End If

    End Sub
    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)

    End Sub
    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub
    Friend Overrides Function Version() As String

        ' Builds Major.Minor.Revision from the assembly version, leaving out Build.
        Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision

    End Function
    Friend Overrides Function SpotInfo(ByRef c As Object) As String

        SpotInfo = ""

    End Function
    Friend Overrides Function CabrilloFormat() As Short

        CabrilloFormat = 1

    End Function
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String

        ' The default sent exchange is the operator's own zone.
        DefaultContestExchange = api.MyZone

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

        ' Strips the time to get midnight, steps back Weekday(dte, vbSaturday) days and adds 1.5
        ' days, which gives 12:00 on the Saturday on or before dte; Saturday gives -1+1.5, Sunday
        ' -2+1.5, and Friday -7+1.5 lands on the previous Saturday.
        StartOfContest = System.DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + System.DateTime.FromOADate(1.5).ToOADate)

    End Function
    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date

        ' The end is 24 hours after the start, at 12:00 on Sunday.
        EndOfContest = System.DateTime.FromOADate(StartOfContest(dte).ToOADate + 1)

    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As IContest.MultPer

        ' The multiplier number m is ignored, so both country and zone multipliers count once per
        ' mode.
        IsMultPer = IContest.MultPer.Oncepermode

    End Function
    Friend Overrides Function MinimumOffTime() As Short

        MinimumOffTime = 30

    End Function
    Friend Overrides Function UsesWAECountries() As Boolean

        UsesWAECountries = True

    End Function
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String

        MultSqlString2 = "EXIT"

        ' A Contact with no zone gets its country's CQ zone here, which changes the object the
        ' caller passed in; other object types keep ZN as given.
        If TypeName(c) = "Contact" Then
            If c.ZN = 0 Then
                c.ZN = c.Country.CQZone
            End If
        End If

        ' A zone still 0 returns "EXIT", so it never counts as a multiplier; /MM stations are not
        ' excluded here.
        If c.ZN <> 0 Then

            MultSqlString2 = "ZN = " & c.ZN
        End If

    End Function
    Friend Overrides Function MultSqlString3(ByRef c As Object) As String

        MultSqlString3 = "EXIT"

    End Function
    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String

        SetSentTimeForContact = ""

    End Function
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal

        ' The multiplier counts are added, not multiplied: 100 points with 20 countries and 10
        ' zones gives 100 × 30 = 3000.
        ComputeScore = PointTotal * (Mult1Count + mult2Count + Mult3Count)

    End Function
    Friend Overrides Function ScoreSqlString() As String

        ' Mirrors ComputeScore in SQL with the two multiplier columns; there is no third
        ' multiplier.
        ScoreSqlString = "(sum(isMultiplier1) + sum(IsMultiplier2)) * sum(Points) as TotalScore"

    End Function
    Friend Overrides Function ScoreSummaryMultNames() As String

        ScoreSummaryMultNames = "DXC,Zn"

    End Function
    Friend Overrides Function CabrilloString(ByRef c As Object) As String

        CabrilloString = ""

    End Function
    Friend Overrides Function GenericPrintString(ByRef c As Object) As String

        Dim Temp As String = ""

        '01234567890123456789012345678901234567890123456789012345678901234567890123456789
        'Date     Time    Freq     Mode MyCall        Rst  Nr Zn  Call             RST Zn       M1 M2 Pts R Comment

        Temp = ""

        Temp = Temp & Format(c.Timestamp, "yyyyMMdd")
        Temp = Temp & " " & Format(c.Timestamp, "HHmm")

        ' Each Space(n - Len(x)) right-aligns x in an n-character column, so the row lines up
        ' under GenericPrintStringHeader.
        Temp = Temp & Space(12 - Len(Format(c.Freq, "0.00"))) & Format(c.Freq, "0.00")
        Temp = Temp & Space(5 - Len(c.Mode)) & c.Mode
        Temp = Temp & " " & AlleRelCommon.Station.MyCall & Space(12 - Len(AlleRelCommon.Station.MyCall))

        Temp = Temp & Space(5 - Len(Left(c.SNT, 3))) & Left(c.SNT, 3)

        ' Serials under 1000 get a leading space and three digits so the column stays four wide: 7
        ' becomes " 007", and 1234 stays "1234".
        If c.SentNR < 1000 Then Temp = Temp & " " & Format(c.SentNR, "000") Else Temp = Temp & Format(c.SentNR, "0000")

        Temp = Temp & Space(3 - Len(api.MyZone)) & api.MyZone

        Temp = Temp & "  " & c.CallSign & Space(15 - Len(c.CallSign))
        Temp = Temp & Space(5 - Len(Left(c.RCV, 3))) & Left(c.RCV, 3)
        Temp = Temp & " " & c.ZN & Space(7 - Len(Left(c.ZN, 6)))

        ' The prefix is printed only on the QSO that was a new country multiplier; other rows get
        ' four blanks.
        If c.IsMultiplier1 Then
            Temp = Temp & Space(4 - Len(c.CountryPrefix)) & c.CountryPrefix
        Else
            Temp = Temp & Space(4)
        End If

        ' The zone is repeated in the M2 column only when this QSO was a new zone multiplier.
        If c.IsMultiplier2 Then Temp = Temp & Space(3 - Len(CStr(c.ZN))) & c.ZN Else Temp = Temp & Space(3)

        Temp = Temp & Space(4 - Len((CStr(c.Points)))) & c.Points
        ' A QSO with zero points is marked as a dupe.
        If c.Points = 0 Then
            Temp = Temp & " DUPE"
        End If

        ' Multi-multi logs add the networked computer number; multi-one or multi-two logs add
        ' Run1Run2 minus 1, so run 1 prints 0 and run 2 prints 1.
        Select Case True
            Case api.IsMultiMulti
                Temp = Temp & " " & c.ContactNetworkedCompNr
            Case api.IsMultiOneOrTwo
                Temp = Temp & " " & (c.Run1Run2 - 1)
        End Select
        Temp = Temp & " " & Trim(c.Comment)

        GenericPrintString = Temp

    End Function
    Friend Overrides Function IsQsoNumbersByBand() As Boolean

        IsQsoNumbersByBand = False

    End Function
    Friend Overrides Function GenericPrintStringHeader() As String

        GenericPrintStringHeader = "Date     Time    Freq     Mode MyCall        Rst  Nr Zn  Call             RST Zn       M1 M2 Pts R Comment"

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
