' Holds the contest rules for two variants in one class: RRTC and RRTCT. In RRTC the Sect exchange
' is a zone number or a three-letter ID, and that exchange is the only multiplier. RRTCT adds a
' second multiplier keyed on CountryPrefix. Nearly every method branches on
' AlleRelCommon.Station.CurrentContest.Name, so Initialize registers both names and the active
' name selects the behaviour at each call. Received text goes through SetRcvdExch and
' QsoErrorString into Sect, which MultSqlString, ComputePoints and CabrilloString then read.
' ConvertZone derives a zone from the country data when Sect is blank.
Namespace AlleRel.Net
Friend Class CRRTC
    Inherits IContest

    ''' <summary>
    ''' EntryWindowInfo sets this on its first RRTCT call, so the country-file warning appears at
    ''' most once for each instance of this class.
    ''' </summary>
    Private DoItOnce As Boolean = False

    Friend Overrides ReadOnly Property MultWindowType As String
        Get
            If AlleRelCommon.Station.CurrentContest.Name = "RRTC" Then
                Return "RRTC"
            Else
                Return "Section"
            End If
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)


        api = interface_Renamed

        ' Both variants belong to the RRTC family. The RRTC entry names Sect as its exchange
        ' field, while the RRTCT entry names CountryPrefix.
        api.AddChgContest("RRTC", "Russian Radiosport Team Championship", "RRTC", "Both", 3, "Sect", "N/A", "N/A", 2, 1, "3.0")
        api.AddChgContest("RRTCT", "Russian Radiosport Team Championship (July)", "RRTC", "Both", 3, "CountryPrefix", "N/A", "N/A", 2, 1, "3.0")


        AlleRelCommon.UsesDigitalTimeRoutine = False

    End Sub
    Friend Overrides Function IsShowMyCountryStations() As Boolean
        IsShowMyCountryStations = True

        Return IsShowMyCountryStations
    End Function
    Friend Overrides Function IsShowWARCBands() As Boolean
        Return False
    End Function

    Friend Overrides Function ZoneType() As String
        Return "IARU"
    End Function

    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
        Return aStr
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Two multipliers only for RRTCT. This matches MultSqlString2, which builds a real filter only
    ''' under that name.
    ''' </summary>
    Friend Overrides Function Nummults() As Short
        If AlleRelCommon.Station.CurrentContest.Name = "RRTC" Then
            Return 1
        Else
            Return 2
        End If

    End Function

    ''' <summary>
    ''' In RRTC a non-numeric Sect (a letter ID) scores 1. A numeric zone different from our own
    ''' IARU zone scores 3, on the same continent or not. Our own zone scores 2. With own zone 29,
    ''' "30" gives 3 and "29" gives 2. Select Case True tests the cases in order, so CShort runs
    ''' only on numeric text. RRTCT gives 1 per contact.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        If AlleRelCommon.Station.CurrentContest.Name = "RRTC" Then
            With c
                Select Case True
                    Case Not IsNumeric(.Sect)
                        ComputePoints = 1
                    Case Not api.IsSameContinent(c) And api.IARUZone <> CShort(.Sect)
                        ComputePoints = 3
                    Case api.IsSameContinent(c) And api.IARUZone <> CShort(.Sect)
                        ComputePoints = 3
                    Case Else
                        ComputePoints = 2
                End Select
            End With
        Else
            ComputePoints = 1
        End If

    End Function

    ''' <summary>
    ''' Val returns 0 for letters, so a letter ID leaves IARUZone at 0 while Sect keeps the raw
    ''' text. "15" stores 15 and "15".
    ''' </summary>
    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

        c.IARUZone = Val(aStr)
        c.Sect = aStr

    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        RcvdExch = c.Sect

    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        ' A numeric sent exchange is sent as two digits, so "7" becomes "07". Anything else is
        ' returned as typed.
        If IsNumeric(api.ContestSentExch) Then
            Return Format(CInt(api.ContestSentExch), "00")
        Else
            Return api.ContestSentExch
        End If


    End Function

    Friend Overrides Function SectionADIFName() As String
        SectionADIFName = "ITUZ"

    End Function

    ''' <summary>
    ''' Builds the WHERE fragment that identifies this contact's multiplier; an empty result means
    ''' no fragment.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        MultSqlString = ""

        Select Case TypeName(c)
            Case "Contact"
                ' For Contact objects a numeric Sect is normalised to two digits, so "5" and "05"
                ' select the same rows. A text Sect forms a filter only in RRTC.
                If IsNumeric(c.Sect) Then
                    MultSqlString = MultSqlString & "Sect = '" & Format(CInt(c.Sect), "00") & "'"
                ElseIf AlleRelCommon.Station.CurrentContest.Name = "RRTC" Then
                    MultSqlString = MultSqlString & "Sect = '" & Replace(c.Sect, "'", "''") & "'"
                End If
            Case Else
                ' Any other object type is keyed by callsign when it starts with LZ0, and by the
                ' ConvertZone zone otherwise. A blank Sect is also filled in as a side effect.
                If Left(c.Callsign, 3) = "LZ0" Then
                    MultSqlString = "Call = '" & Replace(c.Callsign, "'", "''") & "'"
                Else
                    MultSqlString = MultSqlString & "Sect = '" & Format(ConvertZone(c), "00") & "'"
                    If Len(c.Sect) = 0 Then
                        c.Sect = ConvertZone(c)
                    End If

                End If
        End Select

        Return MultSqlString
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String

        If AlleRelCommon.Station.CurrentContest.Name = "RRTCT" Then
            ' RA and RA9 count as one multiplier. Doubling single quotes keeps the prefix inside
            ' the SQL literal.
            If c.CountryPrefix = "RA" Or c.CountryPrefix = "RA9" Then
                MultSqlString2 = "(CountryPrefix = 'RA' OR CountryPrefix = 'RA9')"
            Else
                MultSqlString2 = "CountryPrefix = '" & Replace(c.CountryPrefix, "'", "''") & "'"
            End If
        Else
            Return "EXIT"
        End If

    End Function

    ''' <summary>
    ''' Returns an empty string when the contact is valid, otherwise a message. A nonzero
    ''' MeterBandFor result of 80 or 160 is rejected before the exchange is checked.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""

        If AlleRelCommon.MeterBandFor(c.freq) Then
            Select Case AlleRelCommon.MeterBandFor(c.freq)
                Case 80, 160
                    QsoErrorString = "No contest on this band!"
                    Exit Function
            End Select
        End If

        With c
            If Len(.Sect) = 0 Then
                QsoErrorString = "Section"
                Exit Function
            ElseIf Len(.Sect) = 1 And Val(.Sect) < 10 Then
                .Sect = "0" & .Sect
            End If

            ' A numeric zone that evaluates to 0, such as "00", is rejected. A non-numeric entry
            ' must be exactly three characters, so "AB" fails and "ABC" passes.
            If IsNumeric(.Sect) And Val(.Sect) = 0 Then
                QsoErrorString = "Invalid Zone"
            End If

            If Not IsNumeric(.Sect) And Not Len(.Sect) = 3 Then
                QsoErrorString = "Invalid 3 letter ID"
            End If

        End With
        Return QsoErrorString
    End Function
    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String

        CreateKeysSQLString = ""

    End Function


    ''' <summary>
    ''' Sets the log columns and their widths. The second multiplier column is added only for RRTCT,
    ''' in line with Nummults.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim [CObj] As LogItems
        [CObj] = CObj_Renamed
        [CObj].Add(LogItem.LogItemNameType.Timestamp, 1500)
        [CObj].Add(LogItem.LogItemNameType.CallSign, 1200)
        [CObj].Add(LogItem.LogItemNameType.Frequency, 900)
        [CObj].Add(LogItem.LogItemNameType.SentReport, 500)
        [CObj].Add(LogItem.LogItemNameType.ReceiveReport, 500)
        [CObj].Add(LogItem.LogItemNameType.Section, 600)
        [CObj].Add(LogItem.LogItemNameType.IsMultiplier1, 500)
        If AlleRelCommon.Station.CurrentContest.Name = "RRTCT" Then [CObj].Add(LogItem.LogItemNameType.IsMultiplier2, 500)

        [CObj].Add(LogItem.LogItemNameType.Points, 600)

    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String


        If AlleRelCommon.Station.CurrentContest.Name = "RRTCT" Then
            FrameText = "Snt         Rcv          Exch"
        Else
            FrameText = "Snt          Rcv            Exch"
        End If

    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)

        Dim [CObj] As LogItems
        [CObj] = CObj_Renamed
        If AlleRelCommon.Station.CurrentContest.Name = "RRTCT" Then
            [CObj].Add(LogItem.LogItemNameType.SNTText, 600)
            [CObj].Add(LogItem.LogItemNameType.RCVText, 600)
            [CObj].Add(LogItem.LogItemNameType.SectionText, 700)
        Else

            [CObj].Add(LogItem.LogItemNameType.SNTText, 600)
            [CObj].Add(LogItem.LogItemNameType.RCVText, 600)
            [CObj].Add(LogItem.LogItemNameType.SectionText, 700)
        End If

        ' Looks up a fixed test callsign with the loaded country data. A result other than RA
        ' shows that the required country list is not loaded.
        Dim probe As New CountryClass
        Dim mess As String

        If AlleRelCommon.Station.CurrentContest.Name = "RRTCT" Then
            If Not DoItOnce Then
                DoItOnce = True
                probe.FindCountry("UA1ZZZ")
                Select Case probe.CountryPrefix
                    Case "RA"
                    Case Else
                        ' The warning text is in Russian when our own prefix is in this list, and
                        ' in English otherwise.
                        Select Case api.MyCountryPrefix
                            Case "UA", "UA2", "UA9", "EU", "UN", "ER"
                                mess = "Для данного контеста необходимо загрузить файл cty-CQM.dat в меню Tools/Import List from downloaded file. После окончания контеста и отправки отчета не забудьте переключиться обратно на wl_cty.dat файл!"
                            Case Else
                                mess = "For this contest you need country file cty-CQM.dat loaded. Go to Tools/Import List from downloaded file. Do not forget to switch back to wl_cty.dat after the contest!"
                        End Select
                        MsgBox(mess)
                End Select
            End If
        End If

    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

    End Sub


    ''' <summary>
    ''' Prefills an empty section box from the callsign. Text the operator has already typed is
    ''' never overwritten.
    ''' </summary>
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        Dim tempstring As String


        If Len(SectionTextBox.Text) = 0 Then
            tempstring = Left(c.callsign, 3)
            ' Calls starting R31 through R49 or LZ0 are left blank for manual entry.
            Select Case tempstring
                Case "R31" : Exit Sub
                Case "R32" : Exit Sub
                Case "R33" : Exit Sub
                Case "R34" : Exit Sub
                Case "R35" : Exit Sub
                Case "R36" : Exit Sub
                Case "R37" : Exit Sub
                Case "R38" : Exit Sub
                Case "R39" : Exit Sub
                Case "R40" : Exit Sub
                Case "R41" : Exit Sub
                Case "R42" : Exit Sub
                Case "R43" : Exit Sub
                Case "R44" : Exit Sub
                Case "R45" : Exit Sub
                Case "R46" : Exit Sub
                Case "R47" : Exit Sub
                Case "R48" : Exit Sub
                Case "R49" : Exit Sub
                Case "LZ0" : Exit Sub
            End Select
            ' RRTCT never prefills. Other variants get the ConvertZone result as two digits, so
            ' zone 8 shows as "08".
            If AlleRelCommon.Station.CurrentContest.Name <> "RRTCT" Then
                SectionTextBox.Text = Format(ConvertZone(c), "00")
            End If
        End If


    End Sub

    ''' <summary>
    ''' Starts from the country's IARU zone. For a K entity without a specific zone, the last
    ''' character of the WPX prefix decides: 1, 2, 3, 4, 8 or 9 gives 8; 5 or 0 gives 7; anything
    ''' else gives 6. So W6 gives 6 and K0 gives 7. An empty WPX prefix keeps the country zone.
    ''' </summary>
    Friend Function ConvertZone(ByRef c As Object) As Short
        With c
            ConvertZone = .Country.IARUZone
            If .CountryPrefix = "K" And Not .Country.IsSpecificIARUZone Then
                Dim ss As String
                ss = AlleRelCommon.WpxPrefixFromCall(.Callsign)
                If ss = "" Then Exit Function
                Select Case Mid(ss, Len(ss))
                    Case "1", "2", "3", "4", "8", "9"
                        ConvertZone = 8
                    Case "5", "0"
                        ConvertZone = 7
                    Case Else
                        ConvertZone = 6
                End Select
            End If
        End With
    End Function


    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)

        ExchTextBox.Text = c.Sect

    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub

    Friend Overrides Function Version() As String
        Version = My.Application.Info.Version.Major & "." &
        My.Application.Info.Version.Minor & "." &
        My.Application.Info.Version.Revision

    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        SpotInfo = ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        CabrilloFormat = 99

    End Function


    ''' <summary>
    ''' RRTC defaults to our own IARU zone. The other variant defaults to the literal "AAA".
    ''' </summary>
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        If ci.ContestName = "RRTC" Then
            Return api.IARUZone
        Else
            Return "AAA"
        End If

    End Function


    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean

        Return True

    End Function


    ''' <summary>
    ''' RRTCT Cabrillo category checks. Each unmet requirement appends its own CRLF-terminated line,
    ''' so the text holds up to three lines and stays empty when all are met.
    ''' </summary>
    Friend Overrides Function SpecialInstructions() As String

        SpecialInstructions = ""

        If AlleRelCommon.Station.CurrentContest.Name = "RRTCT" Then
            If AlleRelCommon.Station.CurrentContestInstance.IsMultiOne = False Then
                SpecialInstructions = "CATEGORY-Operator: MULTI-Op is requred!" + vbCrLf
            End If

            If AlleRelCommon.Station.CurrentContestInstance.TransmitterCategory <> "ONE" Then
                SpecialInstructions += "CATEGORY-TRANSMITTER: ONE is requred!" + vbCrLf
            End If

            If AlleRelCommon.Station.CurrentContestInstance.StationCategory <> "PORTABLE" Then
                SpecialInstructions += "CATEGORY-Station: PORTABLE is requred!" + vbCrLf
            End If

        End If

    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String

        DupeSqlString = ""

    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' Takes midnight of dte's date and subtracts its weekday counted from Saturday (Saturday 1
        ' through Friday 7). Adding 1.5 days then lands on noon of the Saturday on or before dte.
        ' For a Sunday: Sunday minus 2 plus 1.5 gives Saturday 12:00. For a Friday: minus 7 plus
        ' 1.5 gives the previous Saturday 12:00.
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + DateTime.FromOADate(1.5).ToOADate)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' One day after the start, which is Sunday noon.
        Return DateTime.FromOADate(StartOfContest(dte).ToOADate + 1)
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        ' Every multiplier counts once per band.
        Return IContest.MultPer.Onceperband


    End Function

    Friend Overrides Function MinimumOffTime() As Short

        MinimumOffTime = 30

    End Function

    Friend Overrides Function UsesWAECountries() As Boolean

        UsesWAECountries = False

    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String


        Return "EXIT"

    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String

        Return ""

    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer,
                                           ByRef Mult1Count As Integer,
                                           ByRef mult2Count As Integer,
                                           ByRef Mult3Count As Integer) As Decimal

        ' Points times the sum of all multiplier counts. For example, 100 points with 20 and 15
        ' multipliers gives 3500.
        ComputeScore = PointTotal * (Mult1Count + mult2Count + Mult3Count)

    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String

        Return "Mlt"

    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String

        ' Builds fixed-width fields: our call, sent report, sent exchange, their call, received
        ' report and Sect. The sent exchange is the last space-separated token of the configured
        ' exchange, zero-padded when numeric or upper-cased otherwise. Sect is padded to 8
        ' characters in a 9-wide field.
        CabrilloString =
                api.StrPad(api.MyCall, 13) &
                api.StrPad(c.snt, 3) &
                If(IsNumeric(AlleRelCommon.LastToken(api.ContestSentExch, " ")),
                            api.StrPad(Format(CInt(AlleRelCommon.LastToken(api.ContestSentExch, " ")), "00"), 5),
                            api.StrPad(Trim(SharedCode.UCase(AlleRelCommon.LastToken(api.ContestSentExch, " "))), 5)) &
                    " " &
                    api.StrPad(c.Callsign, 13) &
                    api.StrPad(c.RCV, 3) &
                    api.StrPad(Left(c.Sect & Space(8), 8), 9)

        ' Multi-multi logs append the networked computer number. Multi-one or multi-two logs
        ' append Run1Run2 minus 1, so run 1 writes 0 and run 2 writes 1.
        Select Case True
            Case api.IsMultiMulti
                CabrilloString = CabrilloString & " " & c.ContactNetworkedCompNr
            Case api.IsMultiOneOrTwo
                CabrilloString = CabrilloString & " " & (c.Run1Run2 - 1)

        End Select

    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String

        Return ""

    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean

        Return False

    End Function

    Friend Overrides Function GenericPrintStringHeader() As String

        Return ""

    End Function

    Friend Overrides Function MultiplierBands() As Short

        Return kAllHFContestBands

    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub

End Class
End Namespace
