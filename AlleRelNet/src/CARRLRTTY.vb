' Plug-in contest definition for the RTTY Roundup family, three registered contest variants that
' share one set of rules through the IContest overrides. Initialize stores the host API object
' that the later methods read for the operator's own status, category and state. Two exchange
' shapes run through the methods: a US/VE station sends and receives a section, and any other
' station exchanges a serial number. The received text is split into the contact's Sect or NR
' fields, and those fields then drive error checks, the two multiplier SQL clauses and the
' display. Points are a flat 1 per QSO, and the score is points times the sum of the multiplier
' counts.
Namespace AlleRel.Net
Class CArrlRtty
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return "48SDC14P"
        End Get
    End Property

    Friend Overrides ReadOnly Property CabrilloSubmissionEmailAddress() As String
        Get
            Return "Contest sponsor <RTTYRU@arrl.org>"
        End Get
    End Property

    ''' <summary>
    ''' The api assignment has to come first, because many of the other overrides read api. All
    ''' three variants register the same two multiplier names, Sect and CountryPrefix, which fits
    ''' Nummults returning 2 and the score summary labels "Sec,DXC".
    ''' </summary>
    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed
        api.AddChgContest("FTROUNDUP", "FT8/FT4 Roundup (XX1AAA/XX2BBB, December)", "FT8-RU", "DIGITAL", 2, "Sect", "CountryPrefix", "N/A", 1, 1, "3.0")
        api.AddChgContest("ARRLRTTY", "ARRL RTTY Roundup (January)", "ARRL-RTTY", "RTTY", 2, "Sect", "CountryPrefix", "N/A", 1, 1, "3.0")
        api.AddChgContest("10MRTTY", "10 Meter RTTY (XX1AAA/XX2BBB, December)", "TEN-RTTY", "RTTY", 2, "Sect", "CountryPrefix", "N/A", 1, 1, "3.0")

        AlleRelCommon.UsesDigitalTimeRoutine = False
    End Sub

    Friend Overrides Function SelfSpotAllowed() As Boolean
        Return True
    End Function

    Friend Overrides Function IsShowMyCountryStations() As Boolean
        Return True
    End Function

    Public Sub New()
    End Sub

    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
        Return aStr
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        IsCQZoneMultContest = False
    End Function

    Friend Overrides Function Nummults() As Short
        Nummults = 2
    End Function

    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        ComputePoints = 1
    End Function

    ''' <summary>
    ''' Exchange1 always keeps the raw text, but only one of Sect or NR is filled. A non-US/VE entry
    ''' of "ABC" gives NR = 0 because Val stops at the first non-digit, while "123X" gives 123.
    ''' </summary>
    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        c.Exchange1 = aStr
        If (c.IsUSVE) Then
            c.Sect = aStr
        Else
            c.NR = Val(aStr)
        End If

    End Sub

    ''' <summary>
    ''' A numeric exchange is zero-padded to four digits, so "57" displays as "0057". A section is
    ''' returned unchanged.
    ''' </summary>
    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        If IsNumeric(c.Exchange1) Then
            RcvdExch = Format(CInt(c.Exchange1), "0000")
        Else
            RcvdExch = c.Exchange1
        End If
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        If api.IsUSVE Then
            SentExch = api.ContestSentExch
        Else
            SentExch = c.SentNR
        End If
    End Function

    Friend Overrides Function SectionADIFName() As String
        SectionADIFName = "STATE"

    End Function

    ''' <summary>
    ''' Builds the first multiplier clause from the section, with single quotes doubled for SQL. A
    ''' US/VE contact with no section yet returns "", because Exit Select leaves wrk empty. Every
    ''' other country returns the literal "EXIT" rather than a clause.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        Dim wrk As String
        Dim ReturnStr = ""

        wrk = ""
        Select Case c.CountryPrefix
            Case "K", "VE"
                If Len(c.Sect) Then
                    wrk = wrk & "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
                Else
                    Exit Select
                End If
            Case Else
                wrk = "EXIT"
        End Select
        ReturnStr = wrk

        Return ReturnStr
    End Function
    ''' <summary>
    ''' An empty Exchange1 fails at once. After that, US/VE calls ending in "/MM" are not checked
    ''' further.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        Dim ReturnStr = ""

        If Len(c.Exchange1) = 0 Then
            ReturnStr = "Missing/Invalid Exch"
            Return ReturnStr
        End If

        Select Case c.CountryPrefix
            Case "K", "VE"
                If Right(c.CallSign, 3) = "/MM" Then
                Else
                    ' For US/VE this needs NR = 0, a non-empty Sect and a non-numeric Exchange1.
                    ' The empty ElseIf branch is the passing case.
                    If (c.NR <> 0) Then
                        ReturnStr = "Missing/Invalid Exch"
                    ElseIf (c.Sect = "") Then
                        ReturnStr = "Missing/Invalid Exch"
                    ElseIf Not IsNumeric(c.Exchange1) Then
                    Else
                        ReturnStr = "Missing/Invalid Exch"
                    End If
                End If
            Case Else
                ' A non-US/VE contact must carry a non-zero NR, no section and a numeric
                ' Exchange1. The first rule broken returns straight away.
                If (c.NR = 0) Then
                    ReturnStr = "Missing/Invalid Exch"
                    Return ReturnStr
                ElseIf c.Sect <> "" Then
                    ReturnStr = "Missing/Invalid Exch"
                    Return ReturnStr
                ElseIf Not IsNumeric(c.Exchange1) Then
                    ReturnStr = "Missing/Invalid Exch"
                    Return ReturnStr
                End If

                If (Not IsNumeric(c.Exchange1)) And c.Sect = "" Then
                    ReturnStr = "Missing/Invalid Section"
                End If
        End Select

        Return ReturnStr

    End Function

    ''' <summary>
    ''' The extra clause is appended to a key query and leaves out the keys 'HI' and 'AK'.
    ''' </summary>
    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        Return " and key <> 'HI' and key <> 'AK'"
    End Function

    ''' <summary>
    ''' The multi-op warning is shown only for the FT Roundup variant and only for a non-US/VE
    ''' operator.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim tLogItems As LogItems

        If (api.ContestName = "FTROUNDUP" And Not api.IsUSVE) Then
            If api.OperatorCategory = "MULTI-OP" And Not api.IsUSVE Then
                MsgBox("Serial Number Server is not working for MULTI-OP category in FT8/4 modes because Sent Serial numbers are generated by WSJT-X and not sent over the network to other station. According to contest organizers it is OK to send duplicate numbers from each computer/station in this contest.")
            End If
        End If

        tLogItems = CType(CObj_Renamed, LogItems)

        ' Both column sets use the same order. The non-US/VE layout adds a SentNR column of width
        ' 600 between SentReport and ReceiveReport, and the header in FrameText matches it.
        If api.IsUSVE Then
            tLogItems.Add(LogItem.LogItemNameType.Timestamp, 1500)
            tLogItems.Add(LogItem.LogItemNameType.CallSign, 1200)
            tLogItems.Add(LogItem.LogItemNameType.Frequency, 900)
            tLogItems.Add(LogItem.LogItemNameType.Mode, 500)
            tLogItems.Add(LogItem.LogItemNameType.SentReport, 500)
            tLogItems.Add(LogItem.LogItemNameType.ReceiveReport, 500)
            tLogItems.Add(LogItem.LogItemNameType.Exchange1, 600)
            tLogItems.Add(LogItem.LogItemNameType.IsMultiplier1, 400)
            tLogItems.Add(LogItem.LogItemNameType.IsMultiplier2, 400)
            tLogItems.Add(LogItem.LogItemNameType.Points, 500)

            Exit Sub
        End If

        tLogItems.Add(LogItem.LogItemNameType.Timestamp, 1500)
        tLogItems.Add(LogItem.LogItemNameType.CallSign, 1200)
        tLogItems.Add(LogItem.LogItemNameType.Frequency, 900)
        tLogItems.Add(LogItem.LogItemNameType.Mode, 500)
        tLogItems.Add(LogItem.LogItemNameType.SentReport, 500)
        tLogItems.Add(LogItem.LogItemNameType.SentNR, 600)
        tLogItems.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        tLogItems.Add(LogItem.LogItemNameType.Exchange1, 600)
        tLogItems.Add(LogItem.LogItemNameType.IsMultiplier1, 400)
        tLogItems.Add(LogItem.LogItemNameType.IsMultiplier2, 400)
        tLogItems.Add(LogItem.LogItemNameType.Points, 500)
    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        If api.IsUSVE Then
            FrameText = "Snt    Rcv    Exch"
        Else
            FrameText = "Snt      SentNR    Rcv      Exch"
        End If
    End Function
    ''' <summary>
    ''' Entry fields follow the same split as LogInfo: US/VE operators get no sent-number box.
    ''' </summary>
    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim tLogItems As LogItems
        tLogItems = CType(CObj_Renamed, LogItems)

        If api.IsUSVE Then
            tLogItems.Add(LogItem.LogItemNameType.SNTText, 450)
            tLogItems.Add(LogItem.LogItemNameType.RCVText, 450)
            tLogItems.Add(LogItem.LogItemNameType.Exchange1Text, 600)
            Exit Sub
        End If

        tLogItems.Add(LogItem.LogItemNameType.SNTText, 450)
        tLogItems.Add(LogItem.LogItemNameType.SntNrText, 700)
        tLogItems.Add(LogItem.LogItemNameType.RCVText, 450)
        tLogItems.Add(LogItem.LogItemNameType.Exchange1Text, 600)

    End Sub

    ''' <summary>
    ''' NR and Sect are kept mutually exclusive here, which QsoErrorString depends on. Numeric text
    ''' sets NR and clears Sect. Any other text is validated against the "48SDC14P" list, the result
    ''' is written to both Sect and Exchange1, and NR is zeroed.
    ''' </summary>
    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
        If IsNumeric(ExchTextBox.Text) Then
            c.NR = Val(ExchTextBox.Text)
            c.Sect = ""
        Else
            Dim temp As String
            temp = ValidateInLookup("48SDC14P", ExchTextBox.Text, "", False)
            c.Sect = temp
            c.Exchange1 = temp
            c.NR = 0
        End If
    End Sub

    ''' <summary>
    ''' Only US/VE contacts are prefilled. Each source is tried only while the box is still empty:
    ''' first the stored Exchange1 column for this call, then the call-history state when
    ''' call-history lookup is on, and last, for VE calls, a section derived from the prefix and
    ''' checked against the same list.
    ''' </summary>
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean,
                                      ByRef ExchTextBox As Object, ByRef SectionTextBox As Object,
                                      ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        If (c.IsUSVE) Then
            Dim temp As String
            If Len(ExchTextBox.Text) = 0 Then
                ExchTextBox.Text = GetColumn(c.CallSign, "Exchange1")
            End If
            If Len(ExchTextBox.Text) = 0 And IsCallHistoryLookup Then
                If c.CallHist.CallHistoryValid Then
                    temp = c.CallHist.State
                    If Len(temp) > 0 Then
                        ExchTextBox.Text = temp
                    End If
                End If
            End If

            If (Len(ExchTextBox.Text) = 0) And c.IsVE Then
                temp = ValidateInLookup("48SDC14P", VEBasePrefixPrim(c.WPXPrefix), "", False)
                If Len(temp) > 0 Then
                    ExchTextBox.Text = temp
                End If
            End If

            ' Any prefilled value is marked for overwrite so that typing replaces it.
            If Len(ExchTextBox.Text) > 0 Then
                SetForOverwrite(ExchTextBox, "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' A zero NR is taken to mean a section exchange, so the section is shown. Otherwise the serial
    ''' number is shown.
    ''' </summary>
    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)
        If c.NR = 0 Then
            ExchTextBox.Text = c.Sect
        Else
            ExchTextBox.Text = c.NR
        End If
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

    ''' <summary>
    ''' US/VE operators send their own state, and everyone else gets the literal "#".
    ''' </summary>
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        If api.IsUSVE Then
            DefaultContestExchange = api.MyState
        Else
            DefaultContestExchange = "#"
        End If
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

    ''' <summary>
    ''' Weekday counted from Saturday gives 1 for Saturday through 7 for Friday. Subtracting it and
    ''' adding 1 goes back to the Saturday on or before dte, and 0.75 of a day adds 18:00. For a
    ''' Sunday, Weekday is 2, so the date moves back one day to Saturday 18:00. A Friday goes back
    ''' six days to the previous Saturday.
    ''' </summary>
    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date

        ' Contest is from 1800 UTC Saturday through 2400 UTC Sunday

        StartOfContest = Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate -
                         Weekday(dte, FirstDayOfWeek.Saturday) + 1 + 0.75) '1800 UTC on Saturday
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' Saturday 18:00 plus 1.25 days (30 hours) gives Monday 00:00.
        Return Date.FromOADate(StartOfContest(dte).ToOADate + 1.25) '0000 UTC on Monday
    End Function

    ''' <summary>
    ''' Every multiplier counts once for the whole contest across the HF bands set by
    ''' MultiplierBands, not once per band.
    ''' </summary>
    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        IsMultPer = MultPer.OncePerContest
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        MinimumOffTime = 30
    End Function
    Friend Overrides Function UsesWAECountries() As Boolean
        UsesWAECountries = False
    End Function
    ''' <summary>
    ''' This is the mirror of MultSqlString: US/VE contacts return "EXIT", and other countries
    ''' return a CountryPrefix clause with quotes doubled.
    ''' </summary>
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        Dim wrk As String
        Dim ReturnStr = ""
        wrk = ""
        Select Case c.CountryPrefix
            Case "K", "VE"
                wrk = "EXIT"
            Case Else
                wrk = wrk & "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
        End Select
        ReturnStr = wrk

        Return ReturnStr

    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        Return "EXIT"

    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        SetSentTimeForContact = ""
    End Function

    ''' <summary>
    ''' Every QSO scores 1 point in ComputePoints. As an example, 300 points with 40 sections, 20
    ''' countries and no third multiplier gives 300 × 60 = 18000.
    ''' </summary>
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ComputeScore = PointTotal * (Mult1Count + mult2Count + Mult3Count)
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        ScoreSummaryMultNames = "Sec,DXC"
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
    ''' The clause limits queries to the listed digital modes, which cover both the RTTY and the FT
    ''' variants registered in Initialize.
    ''' </summary>
    Friend Overrides Function DigitalModeSqlString(ByRef c As Object) As String
        Return " and (Mode = 'RTTY' or Mode = 'PSK31' or Mode = 'PSK63' or Mode = 'PSK125' or Mode = 'FT8' or Mode = 'FT4' or Mode = 'FT2')"
    End Function

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub
    Friend Overrides Function IsMixedSerialNumberContest() As Boolean
        Return True
    End Function
End Class
End Namespace
