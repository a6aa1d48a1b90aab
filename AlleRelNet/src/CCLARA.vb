' Supplies the CLARA contest rules to the host logger by overriding IContest. Initialize must run
' first, because it stores the ContestPlugInAPI in api, which the lookups, sent exchange and
' own-call calls below all use. Points come from the received power code. The first multiplier is
' a validated section for VE stations; the second is a country for non-VE stations sending power 4
' or 10. The score multiplies the point total by the summed multiplier counts, and the entry, log,
' print and Cabrillo layouts share the name width of 10 and the QTH width of 7.
Namespace AlleRel.Net
Friend Class CCLARA
    Inherits IContest


    Friend Overrides ReadOnly Property MultWindowType As String
        Get
            MultWindowType = "13P"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)

        api = interface_Renamed
        ' Registers the contest with the host through api, so the field must be set before this
        ' call.
        api.AddChgContest("CLARA", "CLARA", "CLARA", "BOTH", 3, "Sect", "CountryPrefix", "N/A", 1, 0, "3.0")

        UsesDigitalTimeRoutine = False


    End Sub

    Friend Overrides Function IsShowMyCountryStations() As Boolean
        IsShowMyCountryStations = False
    End Function

    Friend Overrides Function IsShowWARCBands() As Boolean
        IsShowWARCBands = False
    End Function

    Friend Overrides Function ZoneType() As String
        ZoneType = "CQ"
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        'Return True if the contest awards multipliers for each CQ Zone worked on each band.
        'Default is False
        IsCQZoneMultContest = False
    End Function

    Friend Overrides Function Nummults() As Short
        Nummults = 2
    End Function

    ''' <summary>
    ''' Points equal the received power code: a Contact with power "10" scores 10, and a blank power
    ''' scores 0. Any object whose type name is not Contact also scores 0.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        ComputePoints = 0
        If TypeName(c) = "Contact" Then
            ComputePoints = 0
            If Len(c.Power) Then ComputePoints = c.Power
        End If
    End Function

    ''' <summary>
    ''' The received exchange shown to the host is the section/QTH field.
    ''' </summary>
    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        RcvdExch = c.Sect
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        SentExch = api.ContestSentExch()
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
    End Sub
    Friend Overrides Function SectionADIFName() As String
        'Return the ADIF text for the section
        SectionADIFName = "COMMENT"
    End Function

    ''' <summary>
    ''' Returns "EXIT" unless all four tests pass: the section is non-empty, the station is VE, the
    ''' call does not end in /MM, and the "13P" lookup returns text. When they pass, c.Sect is
    ''' overwritten with the looked-up value and returned as a SQL predicate. Single quotes are
    ''' doubled, so O'X becomes 'O''X'.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        MultSqlString = "EXIT"
        If Len(c.Sect) Then
            If c.Country.CountryPrefix = "VE" Then
                If Right(c.CallSign, 3) <> "/MM" Then

                    If Len(api.ValidateViaLookup("13P", c.Sect)) Then
                        c.Sect = api.ValidateViaLookup("13P", c.Sect)
                        MultSqlString = "Sect = '" & Replace(c.Sect, "'", "''") & "'"
                    End If
                End If
            End If
        End If
    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        'Do any checks specific to a contest, and if there is an
        'error report it here by setting it to some non empty string.
        'The main logging routine will abort with the error message
        QsoErrorString = ""

        ' Only the five listed power codes are accepted; any other value, blank included, gets the
        ' Case Else message.
        Select Case c.Power

            Case "1", "3", "4", "5", "10"

                ' The checks form one ElseIf chain, so only the first failure is handled on a
                ' pass. If both the name and the QTH are too long, only the name is trimmed this
                ' time.
                If IsNumeric(c.Sect) Or c.Sect = "" Then
                    QsoErrorString = "Incorrect Exchange, must be Canadian Province or other QTH"
                ElseIf Len(c.name) > 10 Then
                    ' The name is truncated in place to the 10 characters used by the print and
                    ' Cabrillo layouts.
                    c.name = Left(c.name, 10)
                    QsoErrorString = "The Length of Name exceeded 10 characters, was fixed!"
                ElseIf Len(c.Sect) > 7 Then
                    ' The QTH is truncated in place to the 7 characters used by the print and
                    ' Cabrillo layouts.
                    c.Sect = Left(c.Sect, 7)
                    QsoErrorString = "The Length of QTH exceeded 7 characters, was fixed!"
                End If

            Case Else
                QsoErrorString = "Incorrect Exchange, must be 10 for CLARA YL Member, 4 for CLARA Family Member, 5 for YL Non Member, 3 for unlicenced YL, 1 for OM."

        End Select



    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        CreateKeysSQLString = ""
    End Function

    ''' <summary>
    ''' Defines the log-view columns in display order, each with the number passed to LogItems.Add.
    ''' Both multiplier flags appear because Nummults reports two.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        'Add the list of LogItems qso
        Dim c As LogItems
        c = CObj_Renamed
        c.Add(LogItem.LogItemNameType.Timestamp, 1500)
        c.Add(LogItem.LogItemNameType.CallSign, 1200)
        c.Add(LogItem.LogItemNameType.Frequency, 900)
        c.Add(LogItem.LogItemNameType.Mode, 500)
        c.Add(LogItem.LogItemNameType.SentReport, 500)
        c.Add(LogItem.LogItemNameType.MiscText, 700)
        c.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        c.Add(LogItem.LogItemNameType.opname, 700)
        c.Add(LogItem.LogItemNameType.Section, 700)
        c.Add(LogItem.LogItemNameType.IsMultiplier1, 500)
        c.Add(LogItem.LogItemNameType.IsMultiplier2, 500)
        c.Add(LogItem.LogItemNameType.Points, 300)

    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        ' Labels match the five EntryWindowInfo fields in the same order: sent, received, name,
        ' section and power.
        FrameText = "Snt    Rcv  Name   Prov/QTH  Points"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim c As LogItems
        c = CObj_Renamed
        c.Add(LogItem.LogItemNameType.SNTText, 450)
        c.Add(LogItem.LogItemNameType.RCVText, 450)
        c.Add(LogItem.LogItemNameType.NameText, 700)
        c.Add(LogItem.LogItemNameType.SectionText, 700)
        c.Add(LogItem.LogItemNameType.PowerText, 500)
    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)

        ' Prefills the section and the name from stored data for the callsign.
        SectionTextBox.Text = GetColumn(c.CallSign, "Sect")
        c.name = GetColumn(c.CallSign, "Name")
        ' If no stored section exists, VE stations get the lookup of their WPX prefix. Other
        ' stations get their country prefix as the QTH.
        If SectionTextBox.Text = "" Then
            If c.Country.CountryPrefix = "VE" Then
                SectionTextBox.Text = api.ValidateViaLookup("13P", c.WPXPrefix)
            Else
                SectionTextBox.Text = c.Country.CountryPrefix
            End If
        End If

        ' Copies the sent exchange into MiscText, which the Cabrillo and print lines output as the
        ' sent exchange.
        c.MiscText = api.ContestSentExch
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
        CabrilloFormat = 99
    End Function

    ''' <summary>
    ''' Builds "NAME QTH 1" from the first word of the station name in upper case, then the QTH,
    ''' then power code 1. For example, station name "jo smith" on a non-VE station with prefix K
    ''' gives "JO K 1".
    ''' </summary>
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        Dim q As String
        Dim tmpStr As String

        tmpStr = FirstToken(Station.Name, " ")

        q = Trim(UCase(tmpStr)) & " "

        If api.IsVE() Then
            ' VE operators send the "13P" lookup of their call area; everyone else sends their
            ' country prefix.
            q &= api.ValidateViaLookup("13P", api.MyCallArea()) & " "
        Else
            q &= api.MyCountryPrefix() & " "
        End If
        q &= "1"

        DefaultContestExchange = q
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
        ' Format strips the time of day. Weekday with vbTuesday counts Tuesday as 1 through Monday
        ' as 7, so subtracting it minus 1 steps back to the latest Tuesday. A Thursday gives 3 and
        ' moves back 2 days.
        StartOfContest = Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbTuesday) + 1)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' The end is five days after that Tuesday midnight, which is Sunday midnight.
        EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate + 5)
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As IContest.MultPer
        ' Each multiplier counts once per band and mode.
        IsMultPer = MultPer.OncePerBandAndMode
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        MinimumOffTime = 30
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        UsesWAECountries = False
    End Function

    ''' <summary>
    ''' Country multiplier rule: non-VE stations sending power 4 or 10 count, and the predicate
    ''' matches the same country with either of those power values.
    ''' </summary>
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        'A string suitable for use in the where clause of a SQL 

        MultSqlString2 = "EXIT"

        If Len(c.CallSign) >= 2 Then

            ' Any runtime error in the late-bound comparisons jumps to L0, and the result stays
            ' "EXIT".
            On Error GoTo L0

            If (c.Power = 4 Or c.Power = 10) And c.Country.CountryPrefix <> "VE" Then
                MultSqlString2 = "CountryPrefix = '" & c.CountryPrefix & "' and (Power = '4' or Power = '10') "
            End If
        End If
L0:
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        MultSqlString3 = "EXIT"
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' Points times the summed multiplier counts. For example, 50 points with 3 sections and 2
        ' countries gives 50 × 5 = 250.
        ComputeScore = PointTotal * (Mult1Count + mult2Count + Mult3Count)
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        ' The two names follow the order of the multipliers: section first, country second.
        ScoreSummaryMultNames = "Sec,DXC"
    End Function


    Friend Overrides Function CabrilloString(ByRef c As Object) As String

        ' Builds a fixed-width line. Own call is padded to 13, sent report is cut to 3 and
        ' right-aligned in 5, and MiscText is left-aligned in 16. The call takes 15, received
        ' report 5, name 10 and QTH 7, with points right-aligned in 2.
        CabrilloString = api.StrPad(api.MyCall(), 13) & Space(5 - Len(Left(c.SNT, 3))) & Left(c.SNT, 3) & " " & Left(c.MiscText, 15) & Space(16 - Len(Left(c.MiscText, 15))) & " " & c.CallSign & Space(15 - Len(c.CallSign)) & Space(5 - Len(Left(c.RCV, 3))) & Left(c.RCV, 3) & " " & Left(c.name, 10) & Space(10 - Len(Left(c.name, 10))) & " " & Left(c.Sect, 7) & Space(7 - Len(Left(c.Sect, 7))) & Space(2 - Len(CStr(c.Points))) & c.Points
    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        Dim OutString As String

        OutString = ""
        ' Column widths here line up with the labels in GenericPrintStringHeader.
        OutString &= Format(c.Timestamp, "yyyyMMdd")           'Date
        OutString &= " " & Format(c.Timestamp, "HHmm")         'Time
        OutString &= Space(12 - Len(Format(c.Freq, "0.00"))) & Format(c.Freq, "0.00")  'Freq
        OutString &= Space(5 - Len(c.Mode)) & c.Mode           'Mode
        OutString &= " " & Station.MyCall & Space(12 - Len(Station.MyCall))            'MyCall
        OutString &= Space(5 - Len(Left(c.SNT, 3))) & Left(c.SNT, 3)   'Sent RST
        OutString &= "  " & Left(c.MiscText, 15) & Space(16 - Len(Left(c.MiscText, 15))) 'Exchange
        OutString &= "  " & c.CallSign & Space(15 - Len(c.CallSign))  'Callsign
        OutString &= Space(5 - Len(Left(c.RCV, 3))) & Left(c.RCV, 3)   'Rcvd RST
        OutString &= " " & Left(c.name, 10) & Space(11 - Len(Left(c.name, 10))) 'Name 
        OutString &= " " & Left(c.Sect, 7) & Space(8 - Len(Left(c.Sect, 7))) 'Section
        OutString &= Space(4 - Len(CStr(c.Points))) & c.Points 'Points
        ' A zero-point contact gets the DUPE tag appended after its points.
        If c.Points = 0 Then OutString = OutString & " DUPE"
        ' Multiplier columns show the section or country when flagged. Otherwise four blanks keep
        ' later columns aligned.
        If c.IsMultiplier1 Then
            OutString &= Space(4 - Len(c.Sect)) & c.Sect
        Else
            OutString &= Space(4)
        End If
        If c.IsMultiplier2 Then
            OutString &= Space(4 - Len(c.CountryPrefix)) & c.CountryPrefix
        Else
            OutString &= Space(4)
        End If
        OutString &= " " & Trim(c.Comment)          'Comment
        GenericPrintString = OutString
    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        IsQsoNumbersByBand = False
    End Function

    Friend Overrides Function GenericPrintStringHeader() As String
        GenericPrintStringHeader = "Date     Time    Freq     Mode MyCall        Rst  Sent Exchange     Call             RST Name        QTH    Points M1  M2"
    End Function

    Friend Overrides Function MultiplierBands() As Short
        ' Multipliers are tracked on the band set named by kAllHFContestBands.
        MultiplierBands = kAllHFContestBands
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub

End Class
End Namespace
