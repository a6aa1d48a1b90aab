' Implements the RAC Canada contest rules as a logger plug-in. Initialize stores the host API in
' the shared api field and registers either the winter or the summer variant, so it must run
' before any method that reads api. Contacts with country prefix "VE" exchange a section, which
' becomes the multiplier once per band and mode. Other contacts exchange a serial number.
' Exchange1Changed, SpacePressed and UpdateContactInfoFromContact cooperate through c.NR, where
' zero marks a section contact.
Namespace AlleRel.Net
Friend Class CRAC
    Inherits IContest

#Region "Public Methods"


    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            ' The same "13P" name is passed to DBSupport.ValidateInLookup, so the multiplier
            ' window and section validation use one lookup.
            Return "13P"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)

        ' SentExch, LogInfo, FrameText, EntryWindowInfo and DefaultContestExchange read api, so it
        ' is set before registering the contest.
        api = interface_Renamed

        ' Only December and January select the winter variant. For example, running in January
        ' registers CANADA-WINTER, while February through November registers CANADA-DAY.
        If (Now.Month > 11 OrElse Now.Month < 2) Then
            interface_Renamed.AddChgContest("RAC", "RAC Canada Day and RAC Canada Winter contest", "CANADA-WINTER", "Both", 3, "Sect", "N/A", "N/A", 2, 1, "3.0")
        Else
            interface_Renamed.AddChgContest("RAC", "RAC Canada Day and RAC Canada Winter contest", "CANADA-DAY", "Both", 3, "Sect", "N/A", "N/A", 2, 1, "3.0")
        End If
        AlleRelCommon.UsesDigitalTimeRoutine = False
    End Sub

    Friend Overrides Function IsShowMyCountryStations() As Boolean
        IsShowMyCountryStations = True
    End Function

    Friend Overrides Function IsShowWARCBands() As Boolean
        IsShowWARCBands = False
    End Function

    Friend Overrides Function SelfSpotAllowed() As Boolean
        ' A null anywhere in either chain yields a Nothing string, which VB compares as empty.
        ' That makes the assisted test unequal to "ASSISTED", so self-spotting is then allowed.
        If AlleRelCommon.Station?.CurrentContestInstance?.OperatorCategory?.ToUpper = "MULTI-OP" OrElse AlleRelCommon.Station?.CurrentContestInstance?.AssistedCategory?.ToUpper <> "ASSISTED" Then
            SelfSpotAllowed = True
        Else
            SelfSpotAllowed = False
        End If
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
        Nummults = 1
    End Function
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        ' A "VE" prefix gives 10 points and any other gives 2. Any listed call then overrides to
        ' 20, whatever its prefix, so VE3RHQ scores 20 rather than 10.
        Dim PointValue As Short
        If c.CountryPrefix = "VE" Then
            PointValue = 10
        Else
            PointValue = 2
        End If
        Select Case c.CallSign
            ' Special stations worth 20 points:
            ' VA2RAC, VA3RAC, VE1RAC, VE3RHQ, VE4RAC,
            ' VE5RAC, VE6RAC, VE7RAC, VE8RAC, VE9RAC, VO1RAC, VO2RAC,
            ' VY0RAC, VY1RAC and VY2RAC
            Case "VA2RAC", "VA3RAC", "VE1RAC", "VE3RHQ", "VE4RAC", "VE5RAC", "VE6RAC", "VE7RAC", "VE8RAC", "VE9RAC", "VO1RAC", "VO2RAC", "VY0RAC", "VY1RAC", "VY2RAC"
                PointValue = 20
        End Select
        ComputePoints = PointValue
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        ' Exchange1 always keeps the raw text. The contact's own IsVE flag decides whether it
        ' becomes the section or a serial. Val returns 0 for non-numeric text, so "ON" from a
        ' non-VE contact gives NR 0.
        c.Exchange1 = aStr
        If c.IsVE Then
            c.Sect = aStr
        Else
            c.NR = Val(aStr)
        End If
    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        RcvdExch = c.Exchange1
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        ' This branch tests the operator's own station through api, not the contact, because a VE
        ' operator sends the configured exchange and others send a serial.
        If api.IsVE Then
            SentExch = api.ContestSentExch
        Else
            SentExch = c.SentNR
        End If

    End Function

    Friend Overrides Function SectionADIFName() As String
        SectionADIFName = "STATE"
    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        ' "EXIT" is returned for non-VE contacts or an empty section, meaning no multiplier query
        ' is built.
        MultSqlString = "EXIT"
        If c.CountryPrefix = "VE" AndAlso Len(c.Sect) Then
            ' Single quotes are doubled so a section value cannot break the SQL string literal.
            MultSqlString = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
            ' USB and LSB are grouped as one mode. For Sect "ON" and Mode "LSB", the result is
            ' Sect = 'ON' and (Mode = 'USB' or Mode = 'LSB').
            If (Right(c.Mode, 2) = "SB") Then
                MultSqlString = MultSqlString & " and (Mode = 'USB' or Mode = 'LSB')"
            Else
                MultSqlString = MultSqlString & " and Mode = '" & Replace(CStr(c.Mode), "'", "''") & "'"
            End If
        End If
    End Function
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""
        ' A VE contact needs a section, while any other contact only needs a non-empty exchange.
        If c.CountryPrefix = "VE" Then
            If c.Sect = "" Then
                QsoErrorString = "Missing/Invalid Section"
            End If
        Else
            If Len(c.Exchange1) = 0 Then
                QsoErrorString = "Missing/Invalid Exch"
            End If
        End If
    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        CreateKeysSQLString = ""
    End Function


    ''' <summary>
    ''' Columns and widths for the log view. Both branches share the leading columns, but only a
    ''' non-VE operator gets a SentNR column. The last three columns are added for everyone.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim LogInfoRows = CType(CObj_Renamed, LogItems)
        If api.IsVE Then
            LogInfoRows.Add(LogItem.LogItemNameType.Timestamp, 1500)
            LogInfoRows.Add(LogItem.LogItemNameType.CallSign, 1200)
            LogInfoRows.Add(LogItem.LogItemNameType.Frequency, 900)
            If api.ModeCategory = "MIXED" Then
                LogInfoRows.Add(LogItem.LogItemNameType.Mode, 500)
            End If
            LogInfoRows.Add(LogItem.LogItemNameType.SentReport, 500)
            LogInfoRows.Add(LogItem.LogItemNameType.ReceiveReport, 500)

        Else
            LogInfoRows.Add(LogItem.LogItemNameType.Timestamp, 1500)
            LogInfoRows.Add(LogItem.LogItemNameType.CallSign, 1200)
            LogInfoRows.Add(LogItem.LogItemNameType.Frequency, 900)
            If api.ModeCategory = "MIXED" Then
                LogInfoRows.Add(LogItem.LogItemNameType.Mode, 500)
            End If
            LogInfoRows.Add(LogItem.LogItemNameType.SentReport, 500)
            LogInfoRows.Add(LogItem.LogItemNameType.ReceiveReport, 500)
            LogInfoRows.Add(LogItem.LogItemNameType.SentNR, 600)
        End If
        LogInfoRows.Add(LogItem.LogItemNameType.Exchange1, 600)
        LogInfoRows.Add(LogItem.LogItemNameType.IsMultiplier1, 400)
        LogInfoRows.Add(LogItem.LogItemNameType.Points, 400)
    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        ' The header labels line up with the text boxes that EntryWindowInfo adds for the same
        ' api.IsVE case.
        If api.IsVE Then
            FrameText = "Snt        Rcv       Exch"
        Else
            FrameText = "Snt        Rcv       SentNR   Exch"
        End If
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim LogInfoRows = CType(CObj_Renamed, LogItems)
        LogInfoRows.Add(LogItem.LogItemNameType.SNTText, 550)
        LogInfoRows.Add(LogItem.LogItemNameType.RCVText, 550)
        If Not api.IsVE Then
            LogInfoRows.Add(LogItem.LogItemNameType.SntNrText, 600)
        End If
        LogInfoRows.Add(LogItem.LogItemNameType.Exchange1Text, 600)
    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
        ' Numeric text is taken as a serial and the section is cleared. Other text is validated
        ' against the "13P" lookup and NR is zeroed. For example, "45" gives NR 45 and Sect "".
        ' UpdateContactInfoFromContact relies on this NR convention.
        If IsNumeric(ExchTextBox.Text) Then
            c.NR = Val(ExchTextBox.Text)
            c.Sect = ""
        Else
            Dim cSect As String
            cSect = DBSupport.ValidateInLookup("13P", ExchTextBox.Text, "", False)
            c.Sect = cSect
            c.Exchange1 = cSect
            c.NR = 0
        End If
    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        ' The exchange is prefilled only when it is empty and the contact is VE. Call history is
        ' tried first, then a prefix-based section, and whatever was found is normalised through
        ' the lookup.
        If Len(ExchTextBox.Text) = 0 And c.IsVE Then
            If IsCallHistoryLookup Then
                ExchTextBox.Text = Station.FocusContact.CallHist.State
            End If
            If Len(ExchTextBox.Text) = 0 Then ExchTextBox.Text = VEBasePrefixPrim(c.WPXPrefix)
            If Len(ExchTextBox.Text) > 0 Then ExchTextBox.Text = DBSupport.ValidateInLookup("13P", ExchTextBox.Text, "", False)
        End If
    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)
        ' NR 0 means a section contact, so a contact with serial 0 also displays its section.
        If c.NR = 0 Then
            ExchTextBox.Text = c.Sect
        Else
            ExchTextBox.Text = c.NR
        End If
    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
    End Sub

    Friend Overrides Function Version() As String
        ' Formatted as Major.Minor.Revision, with the Build part left out.
        Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        SpotInfo = ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        CabrilloFormat = 1
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        ' A VE operator's default exchange is their configured state. Everyone else gets the
        ' literal "#".
        If api.IsVE Then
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

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' May through August maps to July 1 of the same year. Any other month maps to the Saturday
        ' on or before dte, with the time stripped by formatting and reparsing the date. Weekday
        ' with vbSaturday returns 1 for Saturday, so a Sunday gives 2 and steps back one day.
        Select Case dte.Month
            Case 5 To 8
                StartOfContest = CDate(Year(dte) & "-07-01")
            Case Else
                StartOfContest = Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 1)
        End Select
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' The contest window runs one day from the computed start.
        EndOfContest = StartOfContest(dte).AddDays(1)
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As IContest.MultPer
        ' Counting once per band and mode matches the mode clause added in MultSqlString.
        IsMultPer = IContest.MultPer.OncePerBandAndMode
    End Function


    Friend Overrides Function MinimumOffTime() As Short
        MinimumOffTime = 30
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

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' Points are multiplied by the sum of all multiplier counts. For example, 100 points with
        ' 12 sections gives 1200.
        ComputeScore = PointTotal * (Mult1Count + mult2Count + Mult3Count)
    End Function
    Friend Overrides Function ScoreSummaryMultNames() As String
        ScoreSummaryMultNames = "Sec"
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
        MultiplierBands = kAllHFContestAnd6And2
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)
    End Sub

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
    End Sub
    Friend Overrides Function IsMixedSerialNumberContest() As Boolean
        Return True
    End Function

#End Region

End Class
End Namespace
