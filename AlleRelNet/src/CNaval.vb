' Implements one contest's rules as an IContest plug-in: registration with the host, sent and
' received exchanges, validation, points, multipliers, score and the log and entry-window columns.
' Nearly every branch depends on whether an exchange starts with one of eleven two-letter club
' prefixes. IsClubMember checks this for the other station, and IsMeClubMember checks it for the
' operator's own sent exchange. Club members send their designator and others send a four-digit
' serial number. Club contacts earn 10 points and are the only multipliers, each counted once per
' contest.
Namespace AlleRel.Net
Friend Class CNaval
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            MultWindowType = "ClubMember"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef Interface_Renamed As ContestPlugInAPI)
        ' The api reference stored here is used later by SentExch, so Initialize must run before
        ' any exchange is formatted.
        api = Interface_Renamed
        api.AddChgContest("NAVAL", "International Naval contest", "NAVAL", "Both", 3, "Sect", "N/A", "N/A", 1, 1, "3.0")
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
        ' Takes the six characters starting at position 49 of the fixed-column line as the sent
        ' exchange.
        SetSentExch = Mid(CStr(aStr), 49, 6)
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        ' Callsign occupies 13 characters from position 56 and the exchange 6 characters from
        ' position 74 of the fixed-column line.
        c.Callsign = Trim(Mid(aStr, 56, 13))

        ' The branch follows the received text, as in Exchange1Changed. Val turns a non-numeric
        ' exchange into 0.
        If IsNumeric(Left(Trim(Mid(aStr, 74, 6)), 2)) = False Then
            ' A non-numeric start, such as "RN123", stores the text as the club section. A numeric
            ' start, such as "0042", stores NR = 42.
            c.Exchange1 = Trim(Mid(aStr, 74, 6))
            c.Sect = c.Exchange1
        Else
            c.Exchange1 = Trim(Mid(aStr, 74, 6))
            c.NR = Val(c.Exchange1)
        End If
    End Sub

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        IsCQZoneMultContest = False
    End Function

    Friend Overrides Function Nummults() As Short
        Nummults = 1
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        ' The operator's own club status chooses the format. A member sends the contest's stored
        ' exchange; anyone else sends the serial number padded to four digits, so 7 becomes
        ' "0007".
        If IsMeClubMember() = True Then
            SentExch = api.ContestSentExch()
        Else
            SentExch = Format(c.SentNR, "0000")
        End If
    End Function

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        ' Shows the section only when it carries a club prefix; otherwise the received serial is
        ' padded to four digits.
        If IsClubMember(c.Sect) = True Then
            RcvdExch = CStr(c.Sect)
        Else
            RcvdExch = Format(c.NR, "0000")
        End If
    End Function

    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        ' Club contacts earn 10 points and all others earn 1, whatever the band or mode.
        If IsClubMember(c.Sect) = True Then
            ComputePoints = 10
        Else
            ComputePoints = 1
        End If
    End Function

    Friend Overrides Function SectionADIFName() As String
        SectionADIFName = "NavClubMbr"
    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        ' "EXIT" is the result when the contact is not a club member, so non-club contacts never
        ' count as multipliers.
        Dim LocalSqlString As String = "EXIT"
        Dim Sect As String = ""

        If IsClubMember(c.Sect) = True Then
            If AlleRelCommon.IsCallHistoryLookup Then
                ' When call-history lookup is on and returns a section, it takes precedence over
                ' the section typed into the contact.
                Sect = SectFromCallHist(c)
            End If
            If Sect <> "" Then
                ' Single quotes are doubled so that a section such as O'X becomes 'O''X' inside
                ' the SQL literal.
                LocalSqlString = "Sect = '" & Replace(Sect, "'", "''") & "'"
            Else
                LocalSqlString = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
            End If
        End If

        MultSqlString = LocalSqlString
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        MultSqlString2 = "EXIT"
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        MultSqlString3 = "EXIT"
    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""

        ' A filled section must start with a club prefix followed by a numeric membership number,
        ' so "RN1234" passes and "RNx" fails. With no section, Exchange1 must be a non-empty
        ' number.
        If c.Sect <> "" Then
            If IsClubMember(Left(c.Sect, 2)) = False Then
                QsoErrorString = "Missing/Invalid Naval Club Designator!"
            ElseIf IsNumeric(Right(c.Sect, Len(c.Sect) - 2)) = False Then
                QsoErrorString = "Missing/Invalid Membership Number!"
            End If
        ElseIf ((Len(c.Exchange1) = 0) Or Not IsNumeric(c.Exchange1)) Then
            QsoErrorString = "Missing/Invalid NR"
        End If
    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        IsWorkable = True
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        CabrilloFormat = 1
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        DefaultContestExchange = "#"
    End Function

    Friend Overrides Function FrameText(ByRef c As Object) As String
        ' The header columns match EntryWindowInfo: non-members get an extra SentNr column.
        If IsMeClubMember() = True Then
            FrameText = " Snt         Rcv      Exch "
        Else
            FrameText = " Snt       SentNr     Rcv       Exch "
        End If
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim cei As LogItems = CType(CObj_Renamed, LogItems)

        ' Widths are paired with each field. Non-members get SntNrText, because their exchange is
        ' a serial number.
        If IsMeClubMember() = True Then
            cei.Add(LogItem.LogItemNameType.SNTText, 600)
            cei.Add(LogItem.LogItemNameType.RCVText, 600)
            cei.Add(LogItem.LogItemNameType.Exchange1Text, 900)
        Else
            cei.Add(LogItem.LogItemNameType.SNTText, 600)
            cei.Add(LogItem.LogItemNameType.SntNrText, 600)
            cei.Add(LogItem.LogItemNameType.RCVText, 600)
            cei.Add(LogItem.LogItemNameType.Exchange1Text, 900)

        End If
    End Sub

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim cei As LogItems = CType(CObj_Renamed, LogItems)


        cei.Add(LogItem.LogItemNameType.Timestamp, 1500)
        cei.Add(LogItem.LogItemNameType.CallSign, 1200)
        cei.Add(LogItem.LogItemNameType.Frequency, 900)
        cei.Add(LogItem.LogItemNameType.SentReport, 500)
        ' SentNR is logged only when the operator is not a club member, which matches the
        ' serial-number exchange.
        If Not IsMeClubMember() Then cei.Add(LogItem.LogItemNameType.SentNR, 500)
        cei.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        cei.Add(LogItem.LogItemNameType.Exchange1, 600)
        cei.Add(LogItem.LogItemNameType.IsMultiplier1, 500)
        cei.Add(LogItem.LogItemNameType.Points, 600)

    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
        ' Mirrors SetRcvdExch: two leading digits mean a serial number parsed with Val, and
        ' anything else is taken as a club section.
        If (IsNumeric(Left(ExchTextBox.Text, 2)) = False) Then
            c.Sect = ExchTextBox.Text
        Else
            c.NR = Val(ExchTextBox.Text)
        End If
    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        Dim HisExch As String

        ' The previously logged Exchange1 for this callsign is read from the database.
        HisExch = DBSupport.GetColumn(c.Callsign, "Exchange1")

        If HisExch <> "" Then
            ' Only a non-numeric stored value, a club section, is copied into the box, so an
            ' earlier serial number is never reused.
            If IsNumeric(HisExch) = False Then
                ExchTextBox.Text = HisExch
            End If
        ElseIf Len(ExchTextBox.Text) = 0 AndAlso AlleRelCommon.IsCallHistoryLookup = True Then
            ExchTextBox.Text = AlleRelCommon.Station.ActiveContact.CallHist.Sect
        End If

    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)
    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
    End Sub

    Friend Overrides Function Version() As String
        ' Builds the version from Major, Minor and Revision, leaving out the Build part.
        Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        SpotInfo = ""
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' Weekday with Saturday as the first day returns 1 on Saturday, so subtracting it and
        ' adding 1 steps back to the Saturday on or before dte. Adding 8/12 of a day then sets the
        ' time to 16:00. A Monday input gives 3, which lands two days earlier on Saturday at
        ' 16:00.
        StartOfContest = Date.FromOADate(CDate(AlleRelCommon.uDate(dte)).ToOADate - Weekday(dte, vbSaturday) + 1 + (8.0 / 12.0))
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' The contest lasts exactly one day after the start, ending on Sunday at 16:00.
        EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate + 1)
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        MinimumOffTime = 30
    End Function

    Friend Overrides Function SpecialInstructions() As String
        SpecialInstructions = ""
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        ' Each club section counts as a multiplier only once across the whole contest, not once
        ' per band.
        IsMultPer = MultPer.OncePerContest
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        UsesWAECountries = False
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        SetSentTimeForContact = ""
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' Points are multiplied by the sum of all multiplier counts; 25 points with 4 multipliers
        ' scores 100.
        ComputeScore = PointTotal * (Mult1Count + mult2Count + Mult3Count)
    End Function

    Friend Overrides Function ScoreSqlString() As String
        ' The database form of the same score uses Sum(IsMultiplier1) as the multiplier count.
        ScoreSqlString = "Sum(IsMultiplier1) * Sum(Points) as TotalScore"
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        ScoreSummaryMultNames = "Mbr"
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

    Private Function IsMeClubMember() As Boolean

        IsMeClubMember = True

        ' The prefix list here must stay identical to the one in IsClubMember. Otherwise the
        ' operator's own format choice and the contact scoring would disagree about who is a
        ' member.
        Select Case Left(AlleRelCommon.Station.CurrentContestInstance.SentExchange, 2)

            Case "BM",
                 "CA",
                 "FN",
                 "IN",
                 "MA",
                 "MF",
                 "MI",
                 "RN",
                 "YO",
                 "PN",
                 "GR"
            Case Else
                IsMeClubMember = False

        End Select

    End Function

    Private Function IsClubMember(ByRef tmpString As String) As Boolean

        IsClubMember = True

        ' Only the first two characters are compared, so any text after the prefix does not affect
        ' membership.
        Select Case Left(tmpString, 2)

            Case "BM",
                 "CA",
                 "FN",
                 "IN",
                 "MA",
                 "MF",
                 "MI",
                 "RN",
                 "YO",
                 "PN",
                 "GR"
            Case Else
                IsClubMember = False

        End Select

    End Function

    Private Function SectFromCallHist(ByRef c As Object) As String

        SectFromCallHist = ""

        ' Any object whose type name is not "Contact" is cast to PacketSpot, so c must be one of
        ' those two types. Each object refreshes itself from call history before its section is
        ' read.
        If TypeName(c) <> "Contact" Then
            Dim s As PacketSpot
            s = CType(c, PacketSpot)
            s.UpdateFromCallHistory()
            SectFromCallHist = s.Sect
        Else
            Dim Con As Contact
            Con = CType(c, Contact)
            Con.UpdateFromCallHistory()
            SectFromCallHist = Con.Sect
        End If

    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)
    End Sub

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
    End Sub
    Friend Overrides Function IsMixedSerialNumberContest() As Boolean
        ' Reports the contest as a mixed serial-number contest, because only non-members send
        ' numbers while members send a section.
        Return True
    End Function
End Class
End Namespace
