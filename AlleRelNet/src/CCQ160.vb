' Scoring and logging rules for a 160 m contest with a CW variant ("CQ160CW") and a phone variant
' ("CQ160SSB"), which share one class and are told apart by Station.CurrentContest.Name. Most
' points, multiplier and dupe methods first check that the contact's mode matches the active
' variant, and give 0 points or "EXIT" when it does not. US and Canadian ("K", "VE") contacts
' carry a state or province in Sect and count as the first multiplier. All other contacts carry a
' zone in Exchange1, and their country prefix is the second multiplier. The entry-window handlers
' fill and split the exchange, using the "48SDC14P" lookup to tell a state or province from a
' zone.
Namespace AlleRel.Net
Friend Class CCQ160
Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType As String
        Get
            Return "48SDC14P"
        End Get
    End Property

    ''' <summary>
    ''' Registers both variants with the host API; apart from their names, titles and modes ("CW"
    ''' and "SSB"), the two registrations pass the same arguments.
    ''' </summary>
    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed
        api.AddChgContest("CQ160CW", "CQ World-Wide 160 Meter DX Contest - CW", "CQ-160-CW", "CW", CShort(1), "StateProvince", "CountryPrefix", "N/A", CShort(2), CShort(1), "3.0")
        api.AddChgContest("CQ160SSB", "CQ World-Wide 160 Meter DX Contest - Phone", "CQ-160-SSB", "SSB", CShort(1), "StateProvince", "CountryPrefix", "N/A", CShort(2), CShort(1), "3.0")
        UsesDigitalTimeRoutine = False
    End Sub

    Friend Overrides Function IsShowMyCountryStations() As Boolean
        Return True
    End Function

    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
        SetSentExch = CStr(aStr)
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return True
    End Function

    Friend Overrides Function Nummults() As Short
        Nummults = 2
    End Function

    ''' <summary>
    ''' Unclaimed contacts and contacts whose mode doesn't match the active variant score 0. A "/MM"
    ''' call scores 5 regardless of location. Otherwise points follow continent and country: same
    ''' country 2, same continent but another country 5, another continent 10.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer

        If c.IsClaimedQSO = 0 Then
            ComputePoints = 0
            Exit Function
        End If

        Select Case Station.CurrentContest.Name
            Case "CQ160SSB"
                If Not IsPhoneMode(c.Mode) Then
                    ComputePoints = 0
                    Exit Function
                End If
            Case "CQ160CW"
                If Not IsCWMode(c.Mode) Then
                    ComputePoints = 0
                    Exit Function
                End If
        End Select

        If Right(c.CallSign, 3) = "/MM" Then
            ComputePoints = 5

        Else

            ' Forces the continent of every "K" contact to "NA" before the continent test, writing
            ' into the contact's shared Country object.
            If c.CountryPrefix = "K" Then c.Country.Continent = "NA"

            If api.IsSameContinent(c) Then
                If api.IsSameCountry(c) Then
                    ComputePoints = 2
                Else
                    ComputePoints = 5
                End If
            Else
                ComputePoints = 10
            End If
        End If
    End Function

    ''' <summary>
    ''' SetRcvdExch and RcvdExch must use the same prefix split, so a US or VE exchange is read back
    ''' from the Sect field it was stored in.
    ''' </summary>
    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        Select Case c.CountryPrefix
            Case "K", "VE"
                c.Sect = aStr
            Case Else
                c.Exchange1 = aStr
        End Select
    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        Select Case c.CountryPrefix
            Case "K", "VE"
                RcvdExch = CStr(c.Sect)
            Case Else
                RcvdExch = CStr(c.Exchange1)
        End Select
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        SentExch = api.ContestSentExch
    End Function

    Friend Overrides Function SectionADIFName() As String
        SectionADIFName = "STATE"
    End Function

    ''' <summary>
    ''' Returns "EXIT" (no multiplier) for "/MM" calls, for mode mismatches, for any prefix other
    ''' than K or VE, and for K or VE contacts that have neither Sect nor Exchange1 set. Otherwise
    ''' it returns a WHERE fragment, e.g. Sect "NY" on CW gives "Sect = 'NY' and Mode = 'CW'", so
    ''' the same state counts once per mode variant.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        Dim s As String = ""
        MultSqlString = "EXIT"
        If Right(c.CallSign, 3) <> "/MM" Then

            Select Case Station.CurrentContest.Name
                Case "CQ160SSB"
                    If Not IsPhoneMode(c.Mode) Then Exit Function
                Case "CQ160CW"
                    If Not IsCWMode(c.Mode) Then Exit Function
            End Select

            Select Case c.CountryPrefix
                Case "K", "VE"
                    If c.Sect.length > 0 Then
                        ' Doubling single quotes keeps a value such as "O'X" from ending the SQL
                        ' string literal early.
                        s = "Sect = '" & Replace(c.Sect, "'", "''") & "' and "
                    Else
                        If c.Exchange1.length > 0 Then
                            s = "Exchange1 = '" & Replace(c.Exchange1, "'", "''") & "' and "
                        Else
                            Exit Function
                        End If
                    End If
                    Select Case Station.CurrentContest.Name
                        Case "CQ160SSB"
                            s = s & "Mode in ('USB','LSB','SSB')"
                        Case "CQ160CW"
                            s = s & "Mode = 'CW'"
                    End Select

                    MultSqlString = s
                Case Else

            End Select
        End If
    End Function

    ''' <summary>
    ''' Returns "" when the exchange passes. For K and VE, the lookup checks Sect, and the "Missing"
    ''' message appears only if both Sect and Exchange1 are empty.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""
        Dim strFld As String
        Select Case c.CountryPrefix
            Case "K"
                If Len(c.Exchange1) = 0 And Len(c.Sect) = 0 Then
                    QsoErrorString = "Missing State"
                Else
                    strFld = api.ValidateViaLookup("48SDC14P", c.Sect)
                    If Len(strFld) = 0 Then QsoErrorString = "Invalid State!"
                End If
            Case "VE"
                If Len(c.Exchange1) = 0 And Len(c.Sect) = 0 Then
                    QsoErrorString = "Missing Province"
                Else
                    strFld = api.ValidateViaLookup("48SDC14P", c.Sect)
                    If Len(strFld) = 0 Then QsoErrorString = "Invalid Province!"
                End If
            ' These US-territory prefixes may send either a zone or a state.
            Case "KH6", "KL", "KH0", "KH2", "KP2", "KP4", "KH8"
                If Len(c.Exchange1) = 0 Then
                    QsoErrorString = "Missing Zone"
                Else
                    ' A state that matches the lookup moves the contact to prefix "K" and
                    ' recomputes its points, so later scoring treats it as a US contact with "NA"
                    ' as its continent.
                    strFld = api.ValidateViaLookup("48SDC14P", c.Exchange1)
                    If Len(strFld) <> 0 Then
                        c.CountryPrefix = "K"
                        c.ComputePoints()
                    Else
                        If IsNumeric(c.Exchange1) = True Then
                            ' Zones are accepted in the range 0 to 40 inclusive; for example, "41"
                            ' is flagged and "5" passes.
                            If CShort(c.Exchange1) < 0 Or CShort(c.Exchange1) > 40 Then QsoErrorString = "Missing/Invalid Zone"
                        End If
                    End If
                End If
            Case Else
                If Len(c.Exchange1) = 0 Then
                    QsoErrorString = "Missing Zone"
                Else
                    If Not IsNumeric(c.Exchange1) Then
                        QsoErrorString = "Missing/Invalid Zone"
                    Else
                        If CShort(c.Exchange1) < 0 Or CShort(c.Exchange1) > 40 Then QsoErrorString = "Missing/Invalid Zone"
                    End If
                End If
        End Select
    End Function

    ''' <summary>
    ''' Adds the log grid columns in display order, with the first and second multiplier flags
    ''' placed beside the exchange and the country prefix.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim [CObj] As LogItems
        [CObj] = CType(CObj_Renamed, LogItems)

        [CObj].Add(LogItem.LogItemNameType.Timestamp, 1500)
        [CObj].Add(LogItem.LogItemNameType.CallSign, 1200)
        [CObj].Add(LogItem.LogItemNameType.Frequency, 900)
        [CObj].Add(LogItem.LogItemNameType.SentReport, 500)
        [CObj].Add(LogItem.LogItemNameType.ReceiveReport, 500)
        [CObj].Add(LogItem.LogItemNameType.Exchange1, 600)
        [CObj].Add(LogItem.LogItemNameType.IsMultiplier1, 400)
        [CObj].Add(LogItem.LogItemNameType.CountryPrefix, 500)
        [CObj].Add(LogItem.LogItemNameType.IsMultiplier2, 400)
        [CObj].Add(LogItem.LogItemNameType.Points, 500)
    End Sub
    Friend Overrides Function FrameText(ByRef c As Object) As String
        FrameText = "Snt    Rcv    Exch"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim [CObj] As LogItems
        [CObj] = CType(CObj_Renamed, LogItems)

        [CObj].Add(LogItem.LogItemNameType.SNTText, 600)
        [CObj].Add(LogItem.LogItemNameType.RCVText, 600)
        [CObj].Add(LogItem.LogItemNameType.Exchange1Text, 700)
    End Sub
    ''' <summary>
    ''' A numeric entry is taken as a zone and clears Sect, so that RcvdExch and MultSqlString don't
    ''' use a stale state. Any other text is resolved through the lookup into Sect and leaves
    ''' Exchange1 unchanged.
    ''' </summary>
    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
        If IsNumeric(ExchTextBox.Text) = True Then
            c.Exchange1 = ExchTextBox.Text
            c.Sect = ""
        Else
            c.Sect = DBSupport.ValidateInLookup("48SDC14P", CStr(ExchTextBox.Text), "", False)
        End If
    End Sub
    ''' <summary>
    ''' Acts only when the exchange box is empty. Non-US/VE calls get their country's CQ zone. US/VE
    ''' calls take the state from call history when that is enabled, then fall back for VE calls to
    ''' a province looked up from the base prefix. A prefilled value is then marked for overwrite so
    ''' that typing replaces it.
    ''' </summary>
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        If Len(ExchTextBox.Text) = 0 Then
            If Not c.IsUSVE Then
                ExchTextBox.Text = c.Country.CQZone
            Else
                If IsCallHistoryLookup = True Then
                    ExchTextBox.Text = Station.ActiveContact.CallHist.State
                End If
                If Len(ExchTextBox.Text) = 0 And c.IsVE Then
                    ExchTextBox.Text = DBSupport.ValidateInLookup("48SDC14P", VEBasePrefixPrim(CStr(c.WPXPrefix)), "", False)
                End If
                If IsCallHistoryLookup = True Then
                    If Len(ExchTextBox.Text) <> 0 Then
                        SetForOverwrite(ExchTextBox, "")
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Shows Sect for US/VE contacts and Exchange1 for others, matching how Exchange1Changed splits
    ''' the entry.
    ''' </summary>
    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)
        If c.IsUSVE Then
            ExchTextBox.Text = CStr(c.Sect)
        Else
            ExchTextBox.Text = CStr(c.Exchange1)
        End If
    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub
    ''' <summary>
    ''' Builds the version from Major.Minor.Revision, leaving out the Build part.
    ''' </summary>
    Friend Overrides Function Version() As String
        Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function
    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        SpotInfo = ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        CabrilloFormat = 1
    End Function

    ''' <summary>
    ''' Defaults the sent exchange to the station's own zone, or to its state when the station is
    ''' US/VE.
    ''' </summary>
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        If api.IsUSVE() = False Then
            DefaultContestExchange = api.MyZone()
        Else
            DefaultContestExchange = (api.MyState)
        End If
    End Function

    ''' <summary>
    ''' Only bands whose value is below 3.5 are workable; for example, a contact on band 1.8 passes
    ''' and one on 3.5 does not.
    ''' </summary>
    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        IsWorkable = (c.Band < 3.5)
    End Function

    Friend Overrides Function SpecialInstructions() As String
        SpecialInstructions = ""
    End Function

    ''' <summary>
    ''' Limits the dupe query to the active variant's mode, so a station worked on CW is not a dupe
    ''' on phone. An unknown contest name adds no filter.
    ''' </summary>
    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        Select Case Station.CurrentContest.Name
            Case "CQ160SSB"
                DupeSqlString = " and (Mode = 'LSB' or Mode = 'USB' or Mode = 'SSB')"
            Case "CQ160CW"
                DupeSqlString = " and Mode = 'CW'"
            Case Else
                DupeSqlString = ""
        End Select
    End Function
    ''' <summary>
    ''' Strips the time of day, steps back to the Friday on or before dte (Weekday counted from
    ''' Friday gives 1 for Friday), and adds 22 hours. For example, a Sunday date gives Weekday 3,
    ''' so the result is the date minus 2 days, which is Friday at 22:00.
    ''' </summary>
    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        StartOfContest = Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Friday) + 1 + (22 / 24))
    End Function
    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' The contest ends two days after its start, on Sunday at 22:00.
        EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate + 2)
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        IsMultPer = MultPer.OncePerContest
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        MinimumOffTime = 30
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Builds the second multiplier (DX country) for contacts outside K and VE. For a "/MM" call it
    ''' first clears CountryPrefix on the contact itself, which makes the method return "EXIT" and
    ''' leaves that change on the contact.
    ''' </summary>
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        Dim s As String
        s = "EXIT"
        MultSqlString2 = s
        If Right(c.CallSign, 3) = "/MM" Then c.CountryPrefix = ""
        If c.CountryPrefix <> "" Then
            Select Case Station.CurrentContest.Name
                Case "CQ160SSB"
                    If Not IsPhoneMode(c.Mode) Then Exit Function
                Case "CQ160CW"
                    If Not IsCWMode(c.Mode) Then Exit Function
            End Select
            Select Case c.CountryPrefix
                Case "K", "VE"
                ' For example, prefix "G" on CW gives " CountryPrefix = 'G' and Mode = 'CW'", so
                ' each country counts once per mode variant.
                Case Else
                    Select Case Station.CurrentContest.Name
                        Case "CQ160SSB"
                            s = " CountryPrefix = '" & Replace(c.CountryPrefix, "'", "''") & "' and (Mode = 'USB' or Mode = 'LSB' or Mode = 'SSB')"
                        Case "CQ160CW"
                            s = " CountryPrefix = '" & Replace(c.CountryPrefix, "'", "''") & "' and Mode = 'CW'"
                    End Select

                    MultSqlString2 = s
            End Select
        End If
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        MultSqlString3 = "EXIT"
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        SetSentTimeForContact = ""
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' Total points are multiplied by the sum of the three multiplier counts. For example, 100
        ' points with 20 state/province and 15 country multipliers and no third multiplier gives
        ' 100 × 35 = 3500.
        ComputeScore = CDec(PointTotal * (Mult1Count + mult2Count + Mult3Count))
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        ' Labels for the two multiplier columns in the score summary, in multiplier order.
        ScoreSummaryMultNames = "StP,DXC"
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
        ' Returns the band index that BandIndexFor gives for 1850.
        Return CShort(BandIndexFor(1850))
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub

End Class
End Namespace
