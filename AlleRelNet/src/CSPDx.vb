Option Explicit On

Namespace AlleRel.Net
Friend Class CSPDx : Inherits IContest


    Public Sub New()
    End Sub

    ''' <summary>
    ''' Names the province lookup table for the current contest, the same key Exchange1Changed and
    ''' QsoErrorString validate against.
    ''' </summary>
    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return LookupKeyName()
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed
        api.AddChgContest("SPDX", "SP, Polish Amateur Radio - DX contest", "SP-DX", "Both", 3, "CountryPrefix", "N/A", "N/A", 1, 3, "3.0")
        api.AddChgContest("SPDXRTTY", "SP, Polish Amateur Radio - DX RTTY", "SP-DX-RTTY", "RTTY", 3, "CountryPrefix", "Sect", "Continent", 1, 3, "3.0")
        ' Sets a shared flag on AlleRelCommon, so it holds for whatever reads it after this
        ' contest is initialized.
        AlleRelCommon.UsesDigitalTimeRoutine = False
    End Sub

    Friend Overrides Function SelfSpotAllowed() As Boolean
        If api.ContestName = "SPDX" Then
            SelfSpotAllowed = True
        Else
            SelfSpotAllowed = False
        End If
    End Function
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
        IsCQZoneMultContest = False
    End Function

    Friend Overrides Function Nummults() As Short
        Nummults = 1
        If IsSPDXRTTY() Then Nummults = 3
    End Function

    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer

        If IsSPDXRTTY() Then
            If True = api.IsSameCountry(c) Then
                ComputePoints = 2
            ElseIf True = api.IsSameContinent(c) Then
                ComputePoints = 5
            Else
                ComputePoints = 10
            End If
        ElseIf api.MyCountryPrefix = "SP" Then
            If True = api.IsSameCountry(c) Then
                ComputePoints = 0
            ElseIf True = api.IsSameContinent(c) Then
                ComputePoints = 1
            Else
                ComputePoints = 3
            End If
        Else
            If c.CountryPrefix = "SP" Then
                ComputePoints = 3
            Else
                ComputePoints = 0
            End If
        End If
        ' Continent is filled after scoring so that MultSqlString3 and the Continent log column
        ' have a value.
        c.Continent = c.Country.Continent
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
    End Sub
    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        If api.MyCountryPrefix = "SP" Or IsSPDXRTTY() Then
            If IsNumeric(c.Exchange1) Then
                If c.Exchange1 < 1000 Then
                    RcvdExch = Format(CInt(c.Exchange1), " 000")
                Else
                    RcvdExch = Format(CInt(c.Exchange1), "0000")
                End If
            Else
                RcvdExch = "   " & c.Exchange1
            End If
        Else
            RcvdExch = "   " & c.Sect
        End If
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String

        ' An SP operator sends the fixed contest exchange; others send their serial number in four
        ' digits, e.g. 7 becomes "0007".
        If api.MyCountryPrefix = "SP" Then
            SentExch = "   " & api.ContestSentExch()
        Else
            SentExch = Format(c.SentNR, "0000")
        End If
    End Function
    Friend Overrides Function SectionADIFName() As String
        SectionADIFName = "SECT"
    End Function
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        MultSqlString = "EXIT"
        Select Case True
            Case api.MyCountryPrefix = "SP"
                MultSqlString = "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
            Case IsSPDXRTTY()
                MultSqlString = "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
            Case c.Sect <> ""
                MultSqlString = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
        End Select
    End Function
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        MultSqlString2 = "EXIT"
        If api.ContestName = "SPDX" And api.MyCountryPrefix <> "SP" Then Exit Function
        If c.Sect = "" Then Exit Function
        If c.CountryPrefix = "SP" Then
            MultSqlString2 = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
        End If
    End Function
    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        MultSqlString3 = "EXIT"
        ' Continent may still be empty if ComputePoints has not run for this contact yet, so it is
        ' copied from the country first.
        If IsSPDXRTTY() Then
            If Len(c.Continent) = 0 Then c.Continent = c.Country.Continent
            MultSqlString3 = "Continent = '" & Replace(CStr(c.Continent), "'", "''") & "'"
        End If


    End Function

    ''' <summary>
    ''' An empty result means the contact passes. Because the SP-operator test comes first, an SP
    ''' operator in RTTY takes that branch, where LookupKeyName gives "SPProv" just as the RTTY
    ''' branch does.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""
        If api.MyCountryPrefix = "SP" Then
            If c.Country.CountryPrefix = "SP" Then
                Dim sect As String = DBSupport.ValidateInLookup(LookupKeyName(), c.Exchange1, "", False)
                If Len(sect) = 0 Then
                    QsoErrorString = "Missing/Invalid Province"
                Else
                    ' The lookup result replaces the typed text, so Sect holds the table's value
                    ' rather than what was entered.
                    c.Sect = sect
                End If
            Else
                If Not IsNumeric(c.Exchange1) Then
                    QsoErrorString = "Missing/Invalid number!!"
                End If
            End If
        ElseIf IsSPDXRTTY() Then
            If c.Country.CountryPrefix = "SP" Then
                Dim sect As String = DBSupport.ValidateInLookup("SPProv", c.Exchange1, "", False)
                If Len(sect) = 0 Then
                    QsoErrorString = "Missing/Invalid Province"
                Else
                    c.Sect = sect
                End If
            Else
                If Not IsNumeric(c.Exchange1) Then
                    QsoErrorString = "Missing/Invalid number!!"
                End If
            End If
        Else
            If Not c.Country.CountryPrefix = "SP" Then
                QsoErrorString = "Only SP stations allowed!"
                Exit Function
            End If
            ' In this branch the province is read from Sect, not Exchange1, since Exchange1Changed
            ' has already resolved it there.
            Dim sect As String = DBSupport.ValidateInLookup("SPDxProv", c.Sect, "", False)
            If Len(sect) = 0 Then
                QsoErrorString = "Missing/Invalid Province!"
                Exit Function
            End If
            c.Sect = sect
        End If


    End Function
    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        CreateKeysSQLString = " "
    End Function
    ''' <summary>
    ''' Column layouts with widths per branch; only RTTY lists all three multiplier flags, and there
    ''' SentNR appears only for non-SP operators because SP operators send a fixed exchange.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim ci As LogItems = CType(CObj_Renamed, LogItems)

        If IsSPDXRTTY() Then
            ci.Add(LogItem.LogItemNameType.Timestamp, 1500)
            ci.Add(LogItem.LogItemNameType.CallSign, 1200)
            ci.Add(LogItem.LogItemNameType.Frequency, 900)
            ci.Add(LogItem.LogItemNameType.SentReport, 500)
            If api.MyCountryPrefix <> "SP" Then ci.Add(LogItem.LogItemNameType.SentNR, 400)
            ci.Add(LogItem.LogItemNameType.ReceiveReport, 500)
            ci.Add(LogItem.LogItemNameType.NR, 500)
            ci.Add(LogItem.LogItemNameType.CountryPrefix, 500)
            ci.Add(LogItem.LogItemNameType.IsMultiplier1, 400)
            ci.Add(LogItem.LogItemNameType.Section, 500)
            ci.Add(LogItem.LogItemNameType.IsMultiplier2, 400)
            ci.Add(LogItem.LogItemNameType.Continent, 500)
            ci.Add(LogItem.LogItemNameType.IsMultiplier3, 400)
            ci.Add(LogItem.LogItemNameType.Points, 500)
            Exit Sub
        End If


        If api.MyCountryPrefix = "SP" Then
            ci.Add(LogItem.LogItemNameType.Timestamp, 1500)
            ci.Add(LogItem.LogItemNameType.CallSign, 1200)
            ci.Add(LogItem.LogItemNameType.Frequency, 900)
            ci.Add(LogItem.LogItemNameType.Mode, 500)
            ci.Add(LogItem.LogItemNameType.SentReport, 500)
            ci.Add(LogItem.LogItemNameType.ReceiveReport, 500)
            ci.Add(LogItem.LogItemNameType.Exchange1, 500)
            ci.Add(LogItem.LogItemNameType.CountryPrefix, 500)
            ci.Add(LogItem.LogItemNameType.IsMultiplier1, 400)
            ci.Add(LogItem.LogItemNameType.Points, 500)
            Exit Sub
        End If

        ci.Add(LogItem.LogItemNameType.Timestamp, 1500)
        ci.Add(LogItem.LogItemNameType.CallSign, 1200)
        ci.Add(LogItem.LogItemNameType.Frequency, 900)
        ci.Add(LogItem.LogItemNameType.Mode, 400)
        ci.Add(LogItem.LogItemNameType.SentReport, 500)
        ci.Add(LogItem.LogItemNameType.SentNR, 400)
        ci.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        ci.Add(LogItem.LogItemNameType.Section, 500)
        ci.Add(LogItem.LogItemNameType.IsMultiplier1, 400)
        ci.Add(LogItem.LogItemNameType.Points, 500)
    End Sub

    ''' <summary>
    ''' Labels above the entry fields; they must line up with the fields that EntryWindowInfo adds
    ''' for the same branch.
    ''' </summary>
    Friend Overrides Function FrameText(ByRef c As Object) As String

        If api.MyCountryPrefix = "SP" Then
            FrameText = "Snt     Rcv     Exch"
        Else
            If IsSPDXRTTY() Then
                FrameText = "Snt    Rcv    SntNR  Exch"
            Else
                FrameText = "Snt    Rcv    SntNR  Province"
            End If
        End If
    End Function
    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)

        Dim ci As LogItems = CType(CObj_Renamed, LogItems)
        If api.MyCountryPrefix = "SP" Then
            ci.Add(LogItem.LogItemNameType.SNTText, 450)
            ci.Add(LogItem.LogItemNameType.RCVText, 450)
            ci.Add(LogItem.LogItemNameType.Exchange1Text, 600)

        Else
            If IsSPDXRTTY() Then
                ci.Add(LogItem.LogItemNameType.SNTText, 450)
                ci.Add(LogItem.LogItemNameType.RCVText, 450)
                ci.Add(LogItem.LogItemNameType.SntNrText, 600)
                ci.Add(LogItem.LogItemNameType.Exchange1Text, 615)
            Else
                ci.Add(LogItem.LogItemNameType.SNTText, 450)
                ci.Add(LogItem.LogItemNameType.RCVText, 450)
                ci.Add(LogItem.LogItemNameType.SntNrText, 600)
                ci.Add(LogItem.LogItemNameType.SectionText, 615)
            End If

        End If
    End Sub
    Friend Overrides Sub DerivedColumnFixup(ByVal c As Contact)
        If api.MyCountryPrefix = "SP" Then
            If Not IsSPDXRTTY() Then
                Exit Sub
            End If
        End If
        Dim t As New TextBox
        ' A province, when there is one, is copied back into Exchange1 and rerun through the
        ' current contest, which sets NR and Sect again. An SP operator in mixed mode skips this.
        If c.Sect <> "" Then c.Exchange1 = c.Sect
        t.Text = c.Exchange1
        ' The call goes through the station's current contest rather than this instance, so the
        ' fixup follows whichever contest is active.
        AlleRelCommon.Station.CurrentContest.Exchange1Changed(c, t)
    End Sub
    ''' <summary>
    ''' A numeric exchange becomes NR with Sect cleared; anything else is looked up as a province,
    ''' leaving Sect empty if not found, and NR is set to 0 to mark it.
    ''' </summary>
    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

        With c
            If IsNumeric(.Exchange1) Then
                .NR = .Exchange1
                .Sect = ""
            Else
                Dim sc As String = DBSupport.ValidateInLookup(LookupKeyName(), c.Exchange1, "", False)
                .Sect = sc
                .NR = 0
            End If

        End With
    End Sub
    ''' <summary>
    ''' Only acts when the exchange box is empty: it fetches the Exchange1 stored for this call. For
    ''' a dupe any value is copied; otherwise only a non-numeric value such as a province is carried
    ''' over, and a number is left out.
    ''' </summary>
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        If Len(ExchTextBox.Text) = 0 Then
            Dim exh As String
            exh = DBSupport.GetColumn(c.CallSign, "Exchange1")
            If True = IsDupe Then
                ExchTextBox.Text = exh
            Else
                If IsNumeric(exh) = False Then ExchTextBox.Text = exh
            End If
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Reverses Exchange1Changed by using NR = 0 as the province marker; a received number of 0 is
    ''' therefore shown as Sect, which is empty.
    ''' </summary>
    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)

        With c
            If .NR = 0 Then
                ExchTextBox.Text = .Sect
            Else
                ExchTextBox.Text = CStr(.NR)
            End If
        End With
    End Sub
    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
    End Sub
    Friend Overrides Function Version() As String
        ' Built from the application's major, minor and revision numbers; the build number is left
        ' out.
        Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function
    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        SpotInfo = ""
    End Function
    Friend Overrides Function CabrilloFormat() As Short
        CabrilloFormat = 1
    End Function
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        If api.MyCountryPrefix = "SP" Then
            DefaultContestExchange = ""
        Else
            DefaultContestExchange = "#"
        End If
    End Function
    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        If IsSPDXRTTY() Then
            Return True
        End If

        If api.MyCountryPrefix = "SP" Then
            IsWorkable = (c.CountryPrefix <> "SP")
            Exit Function
        End If
        IsWorkable = (c.CountryPrefix = "SP")
    End Function
    Friend Overrides Function SpecialInstructions() As String
        SpecialInstructions = ""
    End Function
    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        DupeSqlString = ""
    End Function
    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        If IsSPDXRTTY() Then
            Return Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1 + 0.5)
        Else
            Return Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1 + 0.625)
        End If
    End Function
    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' The contest lasts exactly one day from the start that StartOfContest computes.
        Return Date.FromOADate(StartOfContest(dte).ToOADate + 1)
    End Function
    ''' <summary>
    ''' Multipliers 0 to 2 count once per band, multiplier 3 (continent in RTTY) once per contest,
    ''' and any other index counts as none.
    ''' </summary>
    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        Select Case m
            Case 0, 1, 2
                Return MultPer.Onceperband
            Case 3
                Return MultPer.OncePerContest
            Case Else
                Return MultPer.NoMults
        End Select
    End Function
    Friend Overrides Function MinimumOffTime() As Short
        MinimumOffTime = 30
    End Function
    Friend Overrides Function UsesWAECountries() As Boolean
        UsesWAECountries = False
    End Function
    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        SetSentTimeForContact = ""
    End Function
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        If IsSPDXRTTY() Then
            Return PointTotal * (Mult1Count + mult2Count) * Mult3Count
        Else
            Return PointTotal * Mult1Count
        End If
    End Function
    ''' <summary>
    ''' SQL form of ComputeScore; both must change together so the stored and computed totals agree.
    ''' </summary>
    Friend Overrides Function ScoreSqlString() As String
        If IsSPDXRTTY() Then
            Return "Sum(Points) * (Sum(IsMultiplier1) + Sum(IsMultiplier2)) * Sum(IsMultiplier3) as TotalScore"
        Else
            Return "Sum(IsMultiplier1) * Sum(Points) as TotalScore"
        End If

    End Function
    ''' <summary>
    ''' One label per multiplier count, in the same order as IsMultiplier1 to IsMultiplier3.
    ''' </summary>
    Friend Overrides Function ScoreSummaryMultNames() As String
        If IsSPDXRTTY() Then
            Return "DXC,Prv,Con"
        Else
            Return "Mul"
        End If
    End Function
    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        CabrilloString = ""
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
    ''' <summary>
    ''' The test most branches use; it compares the registered contest name exactly.
    ''' </summary>
    Friend Function IsSPDXRTTY() As Boolean
        IsSPDXRTTY = (api.ContestName = "SPDXRTTY")
    End Function
    Friend Function LookupKeyName() As String
        If IsSPDXRTTY() Then
            Return "SPProv"
        Else
            Return "SPDxProv"
        End If
    End Function
    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
    End Sub
    ''' <summary>
    ''' True only for RTTY, the same contest in which non-SP operators log SentNR.
    ''' </summary>
    Friend Overrides Function IsMixedSerialNumberContest() As Boolean
        If IsSPDXRTTY() Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
End Namespace
