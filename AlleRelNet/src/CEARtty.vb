' Scores and checks the log for the Spanish EA RTTY and EA PSK63 contests as a contest plug-in.
' Initialize registers both contests with the host API, which then calls the overrides for each
' contact. Two tests decide points, exchange columns and exchange checks: whether the operator is
' Spanish (IAmEA, read from the API's own country prefix) and whether the contact is Spanish
' (IsEA). Three multipliers are built as SQL filters: country prefix, a call area for four
' prefixes (kept in Sect), and an EA province (kept in MiscText by Exchange1Changed). A multiplier
' filter returns "EXIT" when the contact has no value for that multiplier.
Namespace AlleRel.Net
Friend Class CEARtty
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType As String
        Get
            Return "BARTG"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        ' IAmEA reads MyCountryPrefix from this stored API, so Initialize must run before any
        ' member that branches on whether the operator is Spanish.
        api = interface_Renamed

        ' Both contests register the same multiplier columns, CountryPrefix, Sect and MiscText,
        ' which MultSqlString, MultSqlString2 and MultSqlString3 filter on in that order.
        api.AddChgContest("EARTTY", "Spanish Radio Union, EA RTTY (April)", "EA-RTTY",
                          "RTTY", 2,
                          "CountryPrefix", "Sect", "MiscText",
                          1, 1, "3.0")
        api.AddChgContest("EAPSK", "Spanish Radio Union, EA PSK63 (March)", "EA-PSK",
                          "RTTY", 2,
                          "CountryPrefix", "Sect", "MiscText",
                          1, 1, "3.0")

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

        Return CStr(aStr)

    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function

    Friend Overrides Function Nummults() As Short
        Return 3
    End Function

    ''' <summary>
    ''' Point table: a Spanish operator gets 2 for a Spanish contact and 1 otherwise; anyone else
    ''' gets 3 for a Spanish contact and 1 otherwise. For example, a non-EA station working an EA8
    ''' call scores 3.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer

        ComputePoints = 0
        If IAmEA() Then
            If IsEA(c) Then
                ComputePoints = 2
            Else
                ComputePoints = 1
            End If
        Else
            If IsEA(c) Then
                ComputePoints = 3
            Else
                ComputePoints = 1
            End If
        End If

    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

    End Sub

    ''' <summary>
    ''' Spanish contacts send a province, which is returned as typed; others send a serial, padded
    ''' to four digits, so "7" becomes "0007" and non-numeric text becomes "0000" through Val.
    ''' </summary>
    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        If IsEA(c) Then
            Return c.Exchange1
        Else
            Return Format(Val(c.Exchange1), "0000")
        End If
    End Function


    ''' <summary>
    ''' A Spanish operator sends the fixed exchange set on the contest instance, and anyone else
    ''' sends the contact's own serial, padded to four digits.
    ''' </summary>
    Friend Overrides Function SentExch(ByRef c As Object) As String
        If IAmEA() Then
            Return Station.CurrentContestInstance.SentExchange
        Else
            Return Format(c.SentNR, "0000")
        End If
    End Function


    Friend Overrides Function SectionADIFName() As String
        Return "COMMENT"
    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        ' Single quotes are doubled so the prefix stays one SQL literal; a prefix of O'X gives
        ' CountryPrefix = 'O''X'.
        Return "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
    End Function

    ''' <summary>
    ''' The checks run in order: a missing or empty exchange fails first, then Spanish contacts must
    ''' give a known province and all others a numeric serial.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""
        With c
            If .exchange1 = Nothing Then
                QsoErrorString = "Missing/Invalid Exchange"
            ElseIf .exchange1 IsNot Nothing And Len(.Exchange1.ToString) = 0 Then
                QsoErrorString = "Missing/Invalid Exchange"
            ElseIf .exchange1 IsNot Nothing Then
                If IsEA(c) Then
                    ' The same EAPROVINC lookup that Exchange1Changed stores in MiscText; a
                    ' non-empty result means the province was found.
                    If (ValidateInLookup("EAPROVINC", .Exchange1, "", False)).Length > 0 Then
                        QsoErrorString = ""
                    ' "HQ" is accepted only from this one callsign, and the error string stays
                    ' empty.
                    ElseIf .Exchange1 = "HQ" AndAlso .callsign = "EA4URE" Then
                        ' Allow it
                    Else
                        QsoErrorString = "Invalid EA Province"
                    End If
                ElseIf Not IsNumeric(.exchange1) Then
                    ' Non-Spanish contacts send a serial number, so "12" passes and "12A" is
                    ' rejected.
                    QsoErrorString = "Invalid Serial Number"
                End If
            End If
        End With
    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        CreateKeysSQLString = ""
    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim i As LogItems

        i = CObj_Renamed

        ' Log columns are added in display order, each with its width.
        i.Add(LogItem.LogItemNameType.Timestamp, 1500S)
        i.Add(LogItem.LogItemNameType.CallSign, 1200S)
        i.Add(LogItem.LogItemNameType.Frequency, 900S)
        i.Add(LogItem.LogItemNameType.Mode, 500S)
        i.Add(LogItem.LogItemNameType.SentReport, 500S)
        i.Add(LogItem.LogItemNameType.ReceiveReport, 500S)
        ' The sent-serial column appears only for non-Spanish operators, because Spanish operators
        ' send a province instead.
        If Not IAmEA() Then
            i.Add(LogItem.LogItemNameType.SentNR, 600S)
        End If
        i.Add(LogItem.LogItemNameType.Exchange1, 600S)
        i.Add(LogItem.LogItemNameType.CountryPrefix, 600S)
        i.Add(LogItem.LogItemNameType.IsMultiplier1, 500S)
        i.Add(LogItem.LogItemNameType.Section, 500S)
        i.Add(LogItem.LogItemNameType.IsMultiplier2, 500S)
        i.Add(LogItem.LogItemNameType.IsMultiplier3, 500S)
        i.Add(LogItem.LogItemNameType.Points, 500S)
    End Sub

    ''' <summary>
    ''' Header spacing lines up with the fields that EntryWindowInfo adds for the same operator
    ''' case.
    ''' </summary>
    Friend Overrides Function FrameText(ByRef c As Object) As String
        If IAmEA() Then
            Return "Snt    Rcv    RcvExc"
        Else
            Return "Snt    Rcv    SntNR     RcvExc"
        End If
    End Function
    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)

        Dim i As LogItems

        i = CObj_Renamed
        If IAmEA() Then
            i.Add(LogItem.LogItemNameType.SNTText, 450S)
            i.Add(LogItem.LogItemNameType.RCVText, 450S)
            i.Add(LogItem.LogItemNameType.Exchange1Text, 700S)
        Else
            i.Add(LogItem.LogItemNameType.SNTText, 450S)
            i.Add(LogItem.LogItemNameType.RCVText, 450S)
            i.Add(LogItem.LogItemNameType.SntNrText, 700S)
            i.Add(LogItem.LogItemNameType.Exchange1Text, 700S)
        End If
    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
        If IsEA(c) Then
            ' MiscText holds the province lookup result, which MultSqlString3 uses as the third
            ' multiplier; non-Spanish contacts get an empty value, so they never count for it.
            c.MiscText = ValidateInLookup("EAPROVINC", c.Exchange1, "", False)
        Else
            c.MiscText = ""
        End If
    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)

    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)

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
        Return "#"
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

    Friend Overrides Function StartOfContest(ByRef dte As DateTime) As DateTime

        ' Weekday counted from Saturday gives Saturday 1 through Friday 7, so subtracting it and
        ' adding 1.5 days lands on noon of the Saturday that opens dte's Saturday-to-Friday week.
        ' For a Wednesday, weekday is 5, giving date minus 3.5 days: Saturday 12:00.
        StartOfContest = Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + Date.FromOADate(1.5).ToOADate)

    End Function

    Friend Overrides Function EndOfContest(ByRef dte As DateTime) As DateTime
        ' The contest lasts exactly one day from the start, ending on Sunday at 12:00.
        EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate + 1)
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        Return MultPer.Onceperband
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        Return 60S
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Return True
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        ' "EXIT" stays the result unless the contact has a call-area value.
        MultSqlString2 = "EXIT"

        ' Sect is filled here only when empty, from the BARTG lookup on the WPX prefix, so the
        ' multiplier also works when CallsignChanged has not run.
        If Len(c.Sect) = 0 Then
            If IsBARTG(c) Then
                c.Sect = ValidateInLookup("BARTG", c.WPXPrefix, "", False)
            Else
                c.Sect = ""
            End If
        End If

        ' Only the four prefixes accepted by IsBARTG can yield a call-area multiplier.
        If IsBARTG(c) Then
            If Len(c.sect) > 0 Then
                MultSqlString2 = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
            End If
        End If

    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        MultSqlString3 = "EXIT"
        If IsEA(c) Then
            ' Only Spanish contacts with a province found in the lookup count as a province
            ' multiplier.
            If c.MiscText.length > 0 Then
                MultSqlString3 = "MiscText = '" & Replace(CStr(c.MiscText), "'", "''") & "'"
            End If
        End If
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        SetSentTimeForContact = ""

    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal

        ' Points times the sum of all three multiplier counts; 200 points with 40 countries, 5
        ' areas and 10 provinces gives 200 × 55 = 11000.
        ComputeScore = PointTotal * (Mult1Count + mult2Count + Mult3Count)

    End Function

    Friend Overrides Function ScoreSqlString() As String
        ' The SQL version counts the province term as 1 when no provinces were worked, so 100
        ' points with 10 countries, 2 areas and 0 provinces gives (10+2+1) × 100 = 1300.
        ScoreSqlString = " ( sum(IsMultiplier1) + sum(IsMultiplier2) + case when sum(Ismultiplier3) = 0 then 1 else Sum(IsMultiplier3) end ) * sum(Points) as totalscore"
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Return "DXC,Are,EAP"
    End Function

    Friend Function IsEA(ByRef c As Object) As Boolean

        Dim WorkStr As String
        ' Only the first two characters are compared, so every prefix beginning "EA" counts as
        ' Spanish.
        WorkStr = Left(c.CountryPrefix, 2)
        Select Case WorkStr
            Case "EA"
                Return True

            Case Else
                Return False

        End Select
    End Function

    Public Function IAmEA() As Boolean

        ' The same two-character test as IsEA, applied to the operator's own prefix from the API.
        Select Case Left(api.MyCountryPrefix, 2)
            Case "EA"
                Return True

            Case Else
                Return False

        End Select
    End Function

    Friend Function IsBARTG(ByRef c As Object) As Boolean
        IsBARTG = False
        ' The whole prefix is compared, so only these four exact values count for the call-area
        ' multiplier.
        Select Case c.CountryPrefix
            Case "K", "VE", "JA", "VK"
                Return True

            Case Else
                Return False

        End Select
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Return ""

    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        Dim WorkingCategory As String

        ' Serial numbers run per band only in the MULTI-TWO and MULTI-MULTI categories; every
        ' other category numbers across bands.
        WorkingCategory = Station.CurrentContestInstance.OperatorCategory
        Select Case WorkingCategory
            Case "MULTI-TWO"
                Return True
            Case "MULTI-MULTI"
                Return True
            Case Else
                Return False
        End Select
    End Function

    Friend Overrides Function GenericPrintStringHeader() As String
        Return ""
    End Function

    Friend Overrides Function MultiplierBands() As Short
        MultiplierBands = kAllHFContestBands
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

        Dim WorkStr As String

        With c
            ' Nothing is refreshed until the call has more than two characters, and then Sect is
            ' recomputed from the current prefix.
            If Len(.Callsign) > 2 Then
                If IsBARTG(c) Then
                    WorkStr = ValidateInLookup("BARTG", .WPXPrefix, "", False)
                    .Sect = WorkStr
                Else
                    .Sect = ""
                End If
                If IsEA(c) Then
                    ' For a Spanish contact with no exchange typed yet, the Exchange1 logged
                    ' earlier for this callsign is copied into the exchange box, whether or not
                    ' the contact is a dupe.
                    If Len(.Exchange1) = 0 Then
                        WorkStr = DBSupport.GetColumn(.Callsign, "Exchange1")
                        If .IsDupe = True Then
                            ' The focused entry window receives the value: 1 is the main entry
                            ' window and 2 the SO2R window. Any other value leaves both windows
                            ' unchanged.
                            Select Case Station.FocusWindowNr
                                Case 1
                                    My.Forms.EntryWindow.Exchange1Text.Text = DBSupport.GetColumn(.Callsign, "Exchange1")
                                Case 2
                                    ForcedSO2RWindow.Exchange1Text.Text = DBSupport.GetColumn(.Callsign, "Exchange1")
                            End Select

                        Else
                            Select Case Station.FocusWindowNr
                                Case 1
                                    My.Forms.EntryWindow.Exchange1Text.Text = DBSupport.GetColumn(.Callsign, "Exchange1")
                                Case 2
                                    ForcedSO2RWindow.Exchange1Text.Text = DBSupport.GetColumn(.Callsign, "Exchange1")
                            End Select
                        End If
                    End If
                End If
            End If
        End With
    End Sub

    Friend Overrides Function DigitalModeSqlString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub

    Friend Overrides Function IsMixedSerialNumberContest() As Boolean
        Return True
    End Function
End Class
End Namespace
