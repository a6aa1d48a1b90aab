Namespace AlleRel.Net
Friend Class CHamSpirit
    Inherits IContest

    Private LastSection As String

    '<summary>
    'Generic return a numberic type value
    'Need for example in multipier Window display
    'to determine what type of mult to display
    '</summary>
    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            MultWindowType = "IARU"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As AlleRel.Net.ContestPlugInAPI)
        'This occurs when the contest is loaded.
        'This call is required by the CYRETEC Logger.
        'It tells the logger about the contest.

        '<summary>
        'Contests - 10 partentheses or less
        '</summary>

        api = interface_Renamed

        'AddChgContest(“CONTEST”, “Full Name”, “Window Title”, Type, #radios, “Mults”, “UserLabel”, “UserLabelName”, NoMulti, NoExchange)
        'Type="CW" or "PH" or "BOTH"
        'UserLabel="", "Misc,Note" Or
        '          "Power,Misc,Note" Or
        '          "State,Power,Misc,Note"
        api.AddChgContest("HAMSPIRCW", "Ham Spirit CW Contest", "HAM-SPIRIT-CW", "CW", 3, "Zn", "MiscText", "N/A", 2, 1, "3.0")
        ' The three variants differ only in mode and share the same settings.
        api.AddChgContest("HAMSPIRSSB", "Ham Spirit SSB Contest", "HAM-SPIRIT-SSB", "SSB", 3, "Zn", "MiscText", "N/A", 2, 1, "3.0")
        api.AddChgContest("HAMSPIRIT", "Ham Spirit Contest", "HAM-SPIRIT", "BOTH", 3, "Zn", "MiscText", "N/A", 2, 1, "3.0")

        UsesDigitalTimeRoutine = False
    End Sub

    Friend Overrides Function SelfSpotAllowed() As Boolean
        SelfSpotAllowed = True
    End Function
    Friend Overrides Function IsShowMyCountryStations() As Boolean
        'Returns True is the logger will show stations in the MyCountry window else False
        IsShowMyCountryStations = True
    End Function
    Friend Overrides Function IsShowWARCBands() As Boolean
        IsShowWARCBands = False
    End Function
    Friend Overrides Function ZoneType() As String
        ZoneType = "IARU"
    End Function

    '<summary>
    'This function allows the datalayer GetQSOSummarybyContest function to
    'parse aStr and return the class object.
    '</summary>
    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
        SetSentExch = aStr
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        IsCQZoneMultContest = False
    End Function

    Friend Overrides Function Nummults() As Short
        Return 2
    End Function

    '<summary>
    'Return the points that this contact is worth.
    'This function should be implemented without prejudice.
    'It is passed a class object with all of the data in it
    'that was not found in the call history or ctyfile.
    'See the contest documentation for further information.
    '</summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        Dim MapLat As Double, MapLon As Double

        With c
            ' The first matching case wins, so the zone checks come before the /MM and continent
            ' rules. A zone over 90 resets the section to 0, and a contact in our own zone scores
            ' 0 even for a /MM station.
            Select Case True
                ' Only the two leading digits count as the zone, so "28KN" is read as 28.
                Case Val(Left(c.sect, 2)) > 90
                    c.sect = 0
                    ComputePoints = 0
                Case CShort(Val(Left(c.sect, 2))) = api.IARUZone()
                    ComputePoints = 0
                Case Right(c.Callsign, 3) = "/MM"
                    ComputePoints = 3
                Case api.IsSameContinent(c) And Not CShort(Val(Left(c.sect, 2))) = api.IARUZone()
                    ComputePoints = 1
                Case Not api.IsSameContinent(c) And Not CShort(Val(Left(c.sect, 2))) = api.IARUZone()
                    ComputePoints = 2
                Case Else
                    ComputePoints = 1
            End Select
            ' The added count makes repeat contacts with one callsign worth more. A contact scored
            ' at the current time gets one extra because its own count is included, e.g. base 2
            ' with 3 earlier contacts gives 2 + 4 = 6.
            If c.TimeStamp = GMTNow Then
                ComputePoints += (DBSupport.NumberOfContactsForCallsign(c.Callsign, c.TimeStamp) + 1)
            Else
                ComputePoints += DBSupport.NumberOfContactsForCallsign(c.Callsign, c.TimeStamp)
            End If
            ' Four characters is zone plus sector, e.g. "28KN" stores "KN" in MiscText.
            If Len(c.sect) = 4 Then c.MiscText = Right(c.sect, 2)
            ' Russian stations are placed by the oblast taken from the callsign rather than by the
            ' country centre.
            If Left(.CountryPrefix, 2) = "UA" Then
                Dim sOblast As String = UAOblastFromCallsign(.CallSign)
                MapLat = LatitudeForUAOblast(sOblast)
                MapLon = LongitudeForUAOblast(sOblast)
                .GridSquare = UCase(GridFromLatLong(MapLat, MapLon))
            Else
                MapLat = .Country.Latitude
                MapLon = .Country.Longitude
                .GridSquare = UCase(GridFromLatLong(MapLat, MapLon))
            End If
            ' If no grid could be derived, the sector letters give a fallback, e.g. "28KN" gives
            ' "KN01AA".
            If .GridSquare = "" And Len(.sect) = 4 Then .GridSquare = Right(.sect, 2) & "01AA"
        End With
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        ' Val reads only the leading digits, so "28KN" sets zone 28 while Sect keeps the full
        ' text.
        c.IARUZone = Val(aStr)
        c.Sect = aStr
    End Sub
    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        Return c.Sect
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        If IsNumeric(api.ContestSentExch) Then
            ' Numeric sent exchanges are zero-padded, e.g. "7" is sent as "07".
            SentExch = Format(CInt(api.ContestSentExch), "00")
        Else
            SentExch = Format(api.ContestSentExch, "00")
        End If
    End Function

    Friend Overrides Function SectionADIFName() As String
        SectionADIFName = "ITUZ"
    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        ' "EXIT" is returned whenever no query applies.
        MultSqlString = "EXIT"
        If TypeName(c) = "Contact" Then
            ' A four-character callsign made of two digits and two letters is matched as a whole
            ' zone-plus-sector value. Other contacts match on their zone digits only.
            If Len(c.CallSign) = 4 AndAlso IsNumeric(Left(c.CallSign, 2)) AndAlso AllAlpha(Right(c.CallSign, 2)) Then
                MultSqlString = "Sect = '" & c.CallSign & "'"
            ElseIf Len(c.Sect) > 2 Then
                MultSqlString = "Sect like '" & Replace(Left(c.Sect, 2), "'", "''") & "%'"
            End If
        Else
            ' A missing or zone-only section is replaced with the computed zone before matching on
            ' that zone.
            If Len(c.Sect) < 2 Then
                c.Sect = Format(ConvertZone(c), "00")
                MultSqlString = " Sect like '" & Format(ConvertZone(c), "00") & "%'"
            ElseIf Len(c.Sect) = 2 Then
                c.Sect = Format(ConvertZone(c), "00")
                MultSqlString = " Sect like '" & Format(ConvertZone(c), "00") & "%'"
            Else
                ' A one-digit zone is padded, so "8KN" becomes "08KN".
                If Len(c.Sect) = 3 Then c.Sect = "0" & c.Sect
                MultSqlString = "Sect = '" & Replace(c.Sect, "'", "''") & "'"
            End If
            If Len(c.Sect) = 4 Then
                c.MiscText = Right(c.Sect, 2)
                c.GridSquare = Right(c.sect, 2) & "01AA"
            End If
        End If

    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        'Returns the error condition of the contact.
        'An empty strings means no error
        Dim ErrMsg As String
        ErrMsg = ""
        With c
            ' Only three shapes pass: digit plus two letters, which is padded to four, or two
            ' digits plus two letters. Every other length returns at once without touching ZN or
            ' MiscText.
            Select Case Len(.Sect)
                Case 0, 1, 2
                    ErrMsg = "Invalid Exchange"
                    QsoErrorString = ErrMsg
                    Exit Function
                Case 3
                    If IsNumeric(Left(.sect, 1)) AndAlso AllAlpha(Right(.Sect, 2)) Then
                        .Sect = "0" & .Sect
                    Else
                        ErrMsg = "Invalid Exchange"
                        QsoErrorString = ErrMsg
                        Exit Function
                    End If
                Case 4
                    If IsNumeric(Left(.Sect, 2)) AndAlso AllAlpha(Right(.Sect, 2)) Then
                        If Val(Left(.sect, 2)) > 90 Then ErrMsg = "Invalid Zone" : QsoErrorString = ErrMsg : Exit Function

                    Else
                        ErrMsg = "Invalid Exchange"
                        QsoErrorString = ErrMsg
                        Exit Function
                    End If
                Case Else
                    ErrMsg = "Invalid Exchange"
                    QsoErrorString = ErrMsg
                    Exit Function
            End Select

            ' The two sector letters are a Maidenhead field, so only A to R are accepted. This
            ' runs after a three-character exchange has been padded, so the third character is
            ' always the first letter.
            If Right(.sect, 1) > "R" Then ErrMsg = "Invalid Sector"
            If Mid(.sect, 3, 1) > "R" Then ErrMsg = "Invalid Sector"
            If ErrMsg = "" Then
                If IsNumeric(Left(.sect, 2)) Then
                    ' Keeps the zone field in step with the digits typed in the exchange.
                    If CStr(.ZN) <> Left(.sect, 2) Then
                        .ZN = Left(.sect, 2)
                    End If
                End If
            End If

            If ErrMsg = "" And Len(.sect) = 4 Then
                c.MiscText = Right(.sect, 2)
            End If
        End With
        QsoErrorString = ErrMsg

    End Function

    Friend Overrides Function CheckForIsFilled(ByRef c As Object, Optional ByRef f As Object = Nothing) As String
        'Verify that all of the required fields of the class are filled in.
        'Variables that have already been set by the logger are
        'c.band
        'c.CallSign
        'c.nr
        'c.Freq
        'c.mode
        'c.NoName - Check box
        CheckForIsFilled = ""
        If Len(c.Sect) = 0 Then
            Return "Invalid Exchange"
        End If
        If Not f Is Nothing Then
            ' Once a section is present, the result is empty only while the section box has focus.
            ' Otherwise "Not" is returned.
            Return If(f.ActiveControl.Name = "SectionText", "", "Not")
        End If
        Return ""
    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        'This routine should define the information you want logged for each contact.
        'The width is in twips. There are 1440 twips to an inch.
        'The column name must be "CALL", "FREQ", "MODE", "RCV", "SNT"
        'or on of the names used for GridSquare, IsMultiplier1, or Section
        'or Points otherwise they will be zero length.
        Dim [CObj] As LogItems = CObj_Renamed
        With [CObj]
            '                            Nametype                       , width
            .Add(LogItem.LogItemNameType.Timestamp, 1500)
            .Add(LogItem.LogItemNameType.CallSign, 1200)
            .Add(LogItem.LogItemNameType.Frequency, 900)
            .Add(LogItem.LogItemNameType.Mode, 500)
            .Add(LogItem.LogItemNameType.SentReport, 500)
            .Add(LogItem.LogItemNameType.ReceiveReport, 500)
            .Add(LogItem.LogItemNameType.Section, 1000)
            .Add(LogItem.LogItemNameType.IsMultiplier2, 400)
            .Add(LogItem.LogItemNameType.Points, 500)
        End With
    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        Return "Snt    Rcv    ITU-Zone+Sector"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        'This routine should define the information you want logged for each contact.
        'The width is in twips. There are 1440 twips to an inch.
        'The column name must be "SNTText", "RCVText", "ExchangeText1,
        ' "ExchangeText2", "ExchangeText3", "SectionText", "CQZoneText", "GridSquareText"
        Dim [CObj] As LogItems = CObj_Renamed
        With [CObj]
            '                            NameType					,   "Width"
            .Add(LogItem.LogItemNameType.SNTText, 450)
            .Add(LogItem.LogItemNameType.RCVText, 450)
            .Add(LogItem.LogItemNameType.SectionText, 1500)
        End With
    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
        'Calls from CallHistoryForm.vb after an exchange field has changed in the history window.
        'and from EntryWindow.vb after an exchange field has changed in the entry window.
    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        If Len(SectionTextBox.Text) = 0 Then
            ' An empty section box is prefilled with the computed zone and left ready for
            ' overwriting.
            SectionTextBox.Text = Format$(ConvertZone(c), "00")
            Station.FocusWindow.SetForOverwrite(SectionTextBox, "")
        End If
    End Sub
    Friend Function ConvertZone(ByRef c As Object) As Short
        With c
            Dim ITUZone As Short = .Country.IARUZone
            If .CountryPrefix = "K" And Not .Country.IsSpecificIARUZone Then
                Dim wpx As String = WpxPrefixFromCall(.CallSign)
                ' If no prefix can be worked out, the country zone is used.
                If wpx = "" Then Return ITUZone

                ' A US call without a specific zone is placed by the last digit of its prefix: W1
                ' to W4, W8 and W9 give zone 8, W5 and W0 give 7, and the rest give 6.
                Select Case Mid$(wpx, Len(wpx))
                    Case "1", "2", "3", "4", "8", "9" : Return 8
                    Case "5", "0" : Return 7
                    Case Else : Return 6
                End Select
            Else
                Return ITUZone
            End If
        End With
    End Function
    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)
        ExchTextBox.Text = c.Sect
    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
        'Has been superceded by LogInfo and EntryWindowInfo
    End Sub

    Friend Overrides Function Version() As String
        Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    '<summary>
    'Defines what the 3rd column holds in the SPOT command when doing a Telnet SPOT
    'This function should be implemented without prejudice.
    '</summary>
    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        SpotInfo = ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        Return 99
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        ' Own zone as two digits followed by the grid field, e.g. zone 28 and grid JN47 give
        ' "28JN".
        DefaultContestExchange = Format(api.IARUZone(), "00") & Left(api.MyGridSquare(), 2)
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
        ' Subtracting the Saturday-based weekday and adding #12/31/1899 8:00# (OA date 1.333)
        ' gives 08:00 on the same or most recent Saturday. A Friday is 7, so it goes back six
        ' days.
        StartOfContest = DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + #12/31/1899 8:00:00 AM#.ToOADate())
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' The contest runs exactly one day, ending Sunday at 08:00.
        EndOfContest = DateTime.FromOADate(StartOfContest(dte).ToOADate + 1)
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As IContest.MultPer
        IsMultPer = MultPer.OncePerBandAndMode
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        MinimumOffTime = 30
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        UsesWAECountries = False
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String

        MultSqlString2 = ""
        Dim Tmp As String = "EXIT"

        If TypeName(c) = "Contact" Then
            ' An empty section returns an empty string, not "EXIT", because Tmp is never assigned.
            If c.Sect = "" Then Exit Function
            ' A purely numeric section is a bare zone and is never a second multiplier.
            If Not (IsNumeric(c.Sect)) Then
                Tmp = "Sect = '" & Replace(c.Sect, "'", "''") & "'"
                If Len(c.sect) = 4 Then
                    c.MiscText = Right(c.sect, 2)
                    ' A sector-only grid such as "KN01AA" is built from the sector letters so the
                    ' contact can be placed on the map.
                    c.GridSquare = Right(c.sect, 2) & "01AA"
                End If
            End If
        Else
            If c.Sect <> "" And Not IsNumeric(c.Sect) Then
                Tmp = "Sect = '" & Replace(c.Sect, "'", "''") & "'"
                If Len(c.sect) = 4 Then
                    c.MiscText = Right(c.sect, 2)
                    c.GridSquare = Right(c.sect, 2) & "01AA"
                End If
            End If
        End If
        MultSqlString2 = Tmp

    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        Return "EXIT"
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        'Returns the claimed score for the contest
        ComputeScore = CType(PointTotal * (mult2Count + Mult3Count), Decimal)
    End Function

    Friend Overrides Function ScoreSqlString() As String
        Return "( sum(IsMultiplier2)) * sum(Points) as TotalScore"
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Return "Zn,Mlt"
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        'Note namespace is Cabrillo Standard Version 2.0
        CabrilloString = ""
        CabrilloString &= api.StrPad(api.MyCall, 13)
        CabrilloString &= api.StrPad(c.SNT, 3)
        ' Only the last space-separated token of the sent exchange goes into the log line.
        CabrilloString &= api.StrPad(Trim(UCase(LastToken(api.ContestSentExch(), " "))), 5)
        CabrilloString &= " "

        CabrilloString &= api.StrPad(c.CallSign, 13)
        CabrilloString &= api.StrPad(c.RCV, 3)
        ' The section is cut or padded to eight characters before it is padded to the column width
        ' of nine.
        CabrilloString &= api.StrPad(Left(c.Sect & Space(8), 8), 9)

        If api.IsMultiTwo Then
            ' Run1Run2 is reduced by one to give the transmitter number, e.g. 1 becomes 0.
            CabrilloString &= api.StrPad(c.Run1Run2 - 1, 2)
        End If

    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        'Needed for a generic contest. Currenlt not working
        Return ""
    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        'Needed for a generic contest. Currently not working
        Return False
    End Function

    Friend Overrides Function GenericPrintStringHeader() As String
        'Needed for a generic contest. Currently not working
        Return ""
    End Function

    Friend Overrides Function MultiplierBands() As Short
        MultiplierBands = kAllHFContestBands
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)
    End Sub

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
        'not used
    End Sub
End Class
End Namespace
