' Defines contest rules for the HBC contest, where the received exchange held in Sect is either a
' plain serial number or a reference made of an HB or HQ prefix and a number. ComputePoints
' rewrites Sect into a fixed-width form before scoring it, and that stored form is what RcvdExch,
' MultSqlString and the entry box later read. IsMeHBHQ looks at the operator's own sent exchange
' and decides whether a sent-number column and entry field appear. Initialize must run before any
' member that reads api, such as SentExch, IsMeHBHQ and CabrilloString.
Namespace AlleRel.Net
Friend Class CHBC
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            MultWindowType = "HBC"
        End Get
    End Property
    ''' <summary>
    ''' Keeps the host interface in api for every later call and registers the contest with the
    ''' host.
    ''' </summary>
    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed
        api.AddChgContest("HBC", "HBC", "HBC", "Both", 3, "Sect", "N/A", "N/A", 2, 1, "3.0")
        UsesDigitalTimeRoutine = False
    End Sub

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

    ''' <summary>
    ''' Normalizes Sect in place through the ByRef contact, then scores it. A numeric Sect such as
    ''' "7" becomes "007" and earns 1 point. A non-numeric Sect keeps its two-letter prefix and has
    ''' the rest formatted to four digits. An HB prefix earns 3 points, an HQ prefix earns 15, and
    ''' any other prefix earns 0.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        ComputePoints = 0
        With c
            If Not IsNumeric(.Sect) Then
                .Sect = Left(.Sect, 2) & Format(Mid(.Sect, 3), "0000")
            Else
                .Sect = Format(CInt(.Sect), "000")
            End If
            If Not IsNumeric(.Sect) Then
                If Left(.Sect, 2) = "HB" Then ComputePoints = 3
                If Left(.Sect, 2) = "HQ" Then ComputePoints = 15
            Else
                ComputePoints = 1
            End If
        End With
    End Function

    ''' <summary>
    ''' Val reads only the leading digits, so a serial "12" sets IARUZone to 12 while "HB12" sets it
    ''' to 0. Sect keeps the raw text until ComputePoints normalizes it.
    ''' </summary>
    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        c.IARUZone = Val(aStr)
        c.Sect = aStr
    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        RcvdExch = c.Sect
    End Function

    ''' <summary>
    ''' A numeric sent exchange is padded to two digits, so "5" is sent as "05". Any other text is
    ''' returned as entered.
    ''' </summary>
    Friend Overrides Function SentExch(ByRef c As Object) As String
        If IsNumeric(api.ContestSentExch) Then
            SentExch = Format(CInt(api.ContestSentExch), "00")
        Else
            SentExch = api.ContestSentExch
        End If
    End Function

    Friend Overrides Function SectionADIFName() As String
        SectionADIFName = "ITUZ"
    End Function

    ''' <summary>
    ''' Empty or numeric sections return the EXIT marker, so serial-number contacts never form a
    ''' multiplier and only HB or HQ references do. Single quotes are doubled so the value stays
    ''' inside the SQL string literal.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        MultSqlString = "EXIT"
        If Len(c.Sect) = 0 Or IsNumeric(c.Sect) Then Exit Function
        If TypeName(c) = "Contact" Then
            MultSqlString = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
        Else
            MultSqlString = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
        End If
    End Function

    ''' <summary>
    ''' The checks run in order, and the first two exit at once. When both later checks would apply,
    ''' the last message set is the one returned.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""
        With c
            ' Contacts on the 80 m and 160 m bands are refused before the exchange is examined.
            If MeterBandFor(.Freq) = 80 Or MeterBandFor(.Freq) = 160 Then
                QsoErrorString = "No contest on this band!"
                Exit Function
            End If
            If Len(.Sect) = 0 Then
                QsoErrorString = "Missing Serial or HB/HQ #"
                Exit Function
            End If
            ' A numeric entry of "0" or "000" is rejected, while "15" passes.
            If IsNumeric(.Sect) And Val(.Sect) = 0 Then QsoErrorString = "Invalid Serial #"
            ' And binds tighter than Or, so a non-numeric entry fails when its prefix is neither
            ' HB nor HQ, or when the part after the prefix is not numeric. For example, "HX5"
            ' fails, and a bare "HB" also fails because its remainder is empty.
            If Not IsNumeric(.Sect) And Len(.Sect) > 0 AndAlso (Left(.Sect, 2) <> "HB" And Left(.Sect, 2) <> "HQ" _
                Or Not IsNumeric(Mid(.Sect, 3))) Then
                QsoErrorString = "Invalid HB/HQ #"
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
            ' The sent-number column is shown only when the operator's own exchange is not an HB
            ' or HQ reference. This keeps the column set in step with EntryWindowInfo and
            ' FrameText.
            If Not IsMeHBHQ() Then .Add(LogItem.LogItemNameType.SentNR, 500)
            .Add(LogItem.LogItemNameType.Section, 1200)
            .Add(LogItem.LogItemNameType.IsMultiplier1, 400)
            .Add(LogItem.LogItemNameType.Points, 400)
        End With

    End Sub

    ''' <summary>
    ''' The caption spacing follows the fields added by EntryWindowInfo, with or without the
    ''' sent-number box.
    ''' </summary>
    Friend Overrides Function FrameText(ByRef c As Object) As String
        If Not IsMeHBHQ() Then
            FrameText = "Snt  SntNR  Rcv  Serial/HB/HQ#"
        Else
            FrameText = "Snt    Rcv    Serial/HB/HQ#"
        End If
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim EntryWindowControls As LogItems
        EntryWindowControls = CType(CObj_Renamed, LogItems)

        With EntryWindowControls
            .Add(LogItem.LogItemNameType.SNTText, 450)
            If Not IsMeHBHQ() Then .Add(LogItem.LogItemNameType.SntNrText, 600)
            .Add(LogItem.LogItemNameType.RCVText, 450)
            .Add(LogItem.LogItemNameType.SectionText, 1000)
        End With

    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, _
                                      ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, _
                                      ByRef GridSquareTextBox As Object)
    End Sub

    ''' <summary>
    ''' Shows the stored Sect, which is already normalized if ComputePoints has run on this contact.
    ''' </summary>
    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)
        ExchTextBox.Text = c.Sect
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
        ' The last token of this default starts with HB, which is the form IsMeHBHQ tests for.
        DefaultContestExchange = "001 HB0000"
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
    ''' The time is dropped, and Weekday counts Saturday as 1, so subtracting it and adding 2 lands
    ''' on a Sunday. A Sunday stays on the same day, a Saturday moves to the next day, and a Monday
    ''' moves back one day. Adding 0.25 of a day sets the start to 06:00.
    ''' </summary>
    Friend Overrides Function StartOfContest(ByRef dte As DateTime) As DateTime
        StartOfContest = DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate() - Weekday(dte, FirstDayOfWeek.Saturday) + 2 + 0.25)
    End Function

    ''' <summary>
    ''' Uses the same Sunday as StartOfContest, with 0.41666 of a day giving 10:00.
    ''' </summary>
    Friend Overrides Function EndOfContest(ByRef dte As DateTime) As DateTime
        EndOfContest = DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate() - Weekday(dte, FirstDayOfWeek.Saturday) + 2 + 0.4166666666666667)
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        IsMultPer = MultPer.Onceperband
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        MinimumOffTime = 30
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        UsesWAECountries = False
    End Function

    ''' <summary>
    ''' Returns the same EXIT marker that MultSqlString uses for contacts with no multiplier.
    ''' Nummults reports a single multiplier.
    ''' </summary>
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        MultSqlString2 = "EXIT"
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        MultSqlString3 = "EXIT"
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        SetSentTimeForContact = ""
    End Function

    ''' <summary>
    ''' The points total is multiplied by the sum of all three multiplier counts. For example, 40
    ''' points with counts 5, 0 and 0 gives 200.
    ''' </summary>
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, _
                                           ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ComputeScore = PointTotal * (Mult1Count + mult2Count + Mult3Count)
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        ScoreSummaryMultNames = "HB#"
    End Function

    ''' <summary>
    ''' Builds one fixed-width QSO line from columns padded by StrPad.
    ''' </summary>
    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        CabrilloString = ""
        With c
            CabrilloString = api.StrPad(api.MyCall, 13) & api.StrPad(.SNT, 3)
            ' When the own exchange ends in a non-numeric token such as an HB reference, that
            ' token is sent. Otherwise the contact's SentNR is used, so 12 is written as "0012".
            If Not IsNumeric(AlleRelCommon.LastToken(api.ContestSentExch, " ")) Then
                CabrilloString = CabrilloString & api.StrPad(AlleRelCommon.LastToken(api.ContestSentExch, " "), 7)
            Else
                CabrilloString = CabrilloString & api.StrPad(Format(.SentNR, "0000"), 7)
            End If
            ' Sect is padded with spaces or cut to exactly eight characters before StrPad widens
            ' it to nine.
            CabrilloString = CabrilloString & " " & api.StrPad(.CallSign, 13) & _
                api.StrPad(.RCV, 3) & api.StrPad(Left(.Sect & Space(8), 8), 9)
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

    ''' <summary>
    ''' Only the last space-separated token of the sent exchange is checked, for an HB or HQ prefix.
    ''' LogInfo, EntryWindowInfo and FrameText use the result to hide or show the sent number.
    ''' </summary>
    Friend Function IsMeHBHQ() As Boolean
        IsMeHBHQ = False
        If Left(AlleRelCommon.LastToken(api.ContestSentExch, " "), 2) = "HB" Or Left(AlleRelCommon.LastToken(api.ContestSentExch, " "), 2) = "HQ" Then IsMeHBHQ = True
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)
    End Sub

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
    End Sub

End Class
End Namespace
