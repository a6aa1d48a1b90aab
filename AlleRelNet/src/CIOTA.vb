Imports System.Text.RegularExpressions

Namespace AlleRel.Net
''' <summary>
''' The IOTA contest: RS(T), serial number and, from island stations, the IOTA reference (e.g.
''' EU-005, kept as EU005 in Sect). A QSO with an island station scores 15 points, any other 3;
''' each IOTA reference counts as a multiplier once per band and mode (CW and SSB).
''' </summary>
Friend Class CIOTA
    Inherits IContest

    Private Shared ReadOnly IotaReference As New Regex("^(AF|AN|AS|EU|NA|OC|SA)-?(\d{1,3})$", RegexOptions.IgnoreCase)

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            MultWindowType = "IOTA"
        End Get
    End Property
    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed
        api.AddChgContest("IOTA", "IOTA", "RSGB-IOTA", "Both", 3, "Sect", "N/A", "N/A", 2, 1, "3.0")
        UsesDigitalTimeRoutine = False
    End Sub

    ''' <summary>"EU005" for EU-005, EU5 or eu005; "" for anything that is no IOTA reference.</summary>
    Friend Shared Function NormalizedReference(ByVal aStr As String) As String
        Dim m As Match = IotaReference.Match(Trim(aStr & ""))
        If Not m.Success Then Return ""
        Return UCase(m.Groups(1).Value) & CInt(m.Groups(2).Value).ToString("000")
    End Function

    Friend Overrides Function IsShowMyCountryStations() As Boolean
        IsShowMyCountryStations = True
    End Function

    Friend Overrides Function IsShowWARCBands() As Boolean
        IsShowWARCBands = False
    End Function

    Friend Overrides Function ZoneType() As String
        ZoneType = "IARU"
    End Function

    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
        SetSentExch = CStr(aStr)
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        IsCQZoneMultContest = False
    End Function

    Friend Overrides Function Nummults() As Short
        Nummults = 1
    End Function

    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        ComputePoints = If(Len(NormalizedReference(c.Sect)) > 0, 15, 3)
    End Function

    ''' <summary>"001 EU005": the serial number goes to NR and the reference to Sect.</summary>
    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        c.Sect = ""
        For Each token As String In Trim(aStr & "").Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
            If IsNumeric(token) Then
                c.NR = CInt(token)
            ElseIf Len(NormalizedReference(token)) > 0 Then
                c.Sect = NormalizedReference(token)
            End If
        Next
    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        RcvdExch = Trim(c.NR & " " & c.Sect)
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        SentExch = api.ContestSentExch
    End Function

    Friend Overrides Function SectionADIFName() As String
        SectionADIFName = "IOTA"
    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        MultSqlString = "EXIT"
        ' Only a well-formed reference (two letters, three digits) reaches the SQL text.
        Dim reference As String = NormalizedReference(c.Sect)
        If Len(reference) = 0 Then Exit Function
        MultSqlString = "Sect = '" & reference & "'"
    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""
        With c
            If MeterBandFor(.Freq) = 160 Then
                QsoErrorString = "No contest on this band!"
            ElseIf .NR = 0 Then
                QsoErrorString = "Missing serial #"
            ElseIf Len(.Sect) > 0 AndAlso Len(NormalizedReference(.Sect)) = 0 Then
                QsoErrorString = "Invalid IOTA reference"
            End If
        End With
    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        CreateKeysSQLString = ""
    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim LogColumns As LogItems
        LogColumns = CType(CObj_Renamed, LogItems)

        With LogColumns
            .Add(LogItem.LogItemNameType.Timestamp, 1500)
            .Add(LogItem.LogItemNameType.CallSign, 1200)
            .Add(LogItem.LogItemNameType.Frequency, 900)
            .Add(LogItem.LogItemNameType.Mode, 500)
            .Add(LogItem.LogItemNameType.SentReport, 500)
            .Add(LogItem.LogItemNameType.ReceiveReport, 500)
            .Add(LogItem.LogItemNameType.SentNR, 500)
            .Add(LogItem.LogItemNameType.NR, 500)
            .Add(LogItem.LogItemNameType.Section, 900)
            .Add(LogItem.LogItemNameType.IsMultiplier1, 400)
            .Add(LogItem.LogItemNameType.Points, 400)
        End With
    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        FrameText = "Snt  SntNR  Rcv  RcvNR  IOTA"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim EntryWindowControls As LogItems
        EntryWindowControls = CType(CObj_Renamed, LogItems)

        With EntryWindowControls
            .Add(LogItem.LogItemNameType.SNTText, 450)
            .Add(LogItem.LogItemNameType.SntNrText, 600)
            .Add(LogItem.LogItemNameType.RCVText, 450)
            .Add(LogItem.LogItemNameType.RcvNrText, 600)
            .Add(LogItem.LogItemNameType.SectionText, 900)
        End With
    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, _
                                      ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, _
                                      ByRef GridSquareTextBox As Object)
    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)
        ExchTextBox.Text = Trim(c.NR & " " & c.Sect)
    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
    End Sub

    Friend Overrides Function Version() As String
        Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & _
            My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        SpotInfo = ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        CabrilloFormat = 99
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        DefaultContestExchange = "59 001"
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

    ''' <summary>12:00 UTC on the Saturday of the last full weekend of July, for 24 hours.</summary>
    Friend Overrides Function StartOfContest(ByRef dte As DateTime) As DateTime
        Dim lastSunday As New DateTime(dte.Year, 7, 31)
        While lastSunday.DayOfWeek <> System.DayOfWeek.Sunday
            lastSunday = lastSunday.AddDays(-1)
        End While
        StartOfContest = lastSunday.AddDays(-1).AddHours(12)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As DateTime) As DateTime
        EndOfContest = StartOfContest(dte).AddHours(24)
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        IsMultPer = MultPer.OncePerBandAndMode
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        MinimumOffTime = 60
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        UsesWAECountries = False
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        MultSqlString2 = "EXIT"
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        MultSqlString3 = "EXIT"
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        SetSentTimeForContact = ""
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer,
                                           ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ComputeScore = PointTotal * Mult1Count
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        ScoreSummaryMultNames = "IOTA"
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        With c
            Dim reference As String = NormalizedReference(.Sect)
            If Len(reference) > 0 Then reference = Left(reference, 2) & "-" & Mid(reference, 3)
            CabrilloString = api.StrPad(api.MyCall, 13) & api.StrPad(.SNT, 3) & api.StrPad(Format(.SentNR, "0000"), 7) &
                " " & api.StrPad(.CallSign, 13) & api.StrPad(.RCV, 3) & api.StrPad(Format(.NR, "0000"), 5) & api.StrPad(reference, 7)
        End With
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
