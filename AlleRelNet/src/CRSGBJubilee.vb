' Scores and validates contacts for a Commonwealth-only CW contest in which only stations in
' Commonwealth call areas count. The private helpers IsMeCommonwealth, IsHimCommonwealth,
' IsSameCCA, IsMeHqStation and the UK checks decide eligibility, and ComputePoints, MultSqlString,
' QsoErrorString, IsWorkable and SpacePressed all build on them. MultSqlString derives a call-area
' key, writes it into a Contact's Exchange1 and returns a WHERE fragment. ComputePoints adds its
' bonus only when Exchange1 is already filled, so it depends on that key. HQ stations form a
' second multiplier through MultSqlString2, and contest timing, log columns, entry fields and the
' Cabrillo line are also fixed here.
Namespace AlleRel.Net
Friend Class CRSGBJubilee
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType As String
        Get
            Return "CCA"
        End Get
    End Property

    ''' <summary>
    ''' Keeps the plug-in interface in api, because later calls such as IsSameContinent,
    ''' IsSameCountry, MyCallArea, ContestSentExch and StrPad go through it. Then registers the
    ''' contest with its fixed parameters.
    ''' </summary>
    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed
        api.AddChgContest("RSGBBERU", "RSGB Commonwealth (only) contest", "RSGB-BERU", "CW", 2, "CountryPrefix", "Sect", "N/A", 1, 5, "3.0")
        UsesDigitalTimeRoutine = False
    End Sub

    Friend Overrides Function SelfSpotAllowed() As Boolean
        Return True
    End Function

    Friend Overrides Function IsShowMyCountryStations() As Boolean
        Return True
    End Function

    Friend Overrides Function IsShowWARCBands() As Boolean
        Return False
    End Function

    Friend Overrides Function ZoneType() As String
        Return "CQ"

    End Function


    ''' <summary>
    ''' Returns the sent exchange unchanged.
    ''' </summary>
    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
        Return aStr
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Two multiplier kinds are scored: the call-area key from MultSqlString and the HQ key from
    ''' MultSqlString2. MultSqlString3 always answers "EXIT".
    ''' </summary>
    Friend Overrides Function Nummults() As Short
        Return 2
    End Function

    ''' <summary>
    ''' Base points need both sides to be Commonwealth. A non-HQ contact is worth 5 on the same
    ''' continent and 10 otherwise. An HQ contact is worth 25 or 30 and returns at once, so it never
    ''' gets the bonus. Example: a non-HQ contact on another continent keyed "VE3" with two earlier
    ''' non-HQ "VE3" contacts on the band gets 10+20=30. With three earlier ones it gets 10.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer

        Dim DupeList As String = ""
        Dim aQSO As System.Data.SQLite.SQLiteDataReader = Nothing

        Try
            ' Zero is the default result for every path that exits without setting a value,
            ' including non-Commonwealth stations on either side.
            ComputePoints = 0

            ' Contacts at or below 3000 score nothing. MultSqlString stops them the same way with
            ' "EXIT".
            If c.Freq <= 3000 Then
                ComputePoints = 0
                Exit Function
            End If

            Dim TmpCountry = Station.MyCountry
            If IsMeCommonwealth() Then
                If IsHimCommonwealth(c) Then
                    ' The same-CCA and UK-to-UK exclusions apply only when neither side is HQ. An
                    ' HQ station, or a contact with an HQ station, falls through to the HQ or
                    ' normal scoring below.
                    If Not IsMeHqStation() AndAlso c.Sect <> "HQ" Then
                        If IsSameCCA(c) Then
                            ComputePoints = 0
                            Exit Function
                        Else

                            ' Two stations that both have UK call-area country prefixes score zero
                            ' against each other even when their prefixes differ, for example "G"
                            ' and "GM".
                            If IsMeUK_CD_CCA() Then
                                If IsHimUK_CD_CCA(c) Then
                                    ComputePoints = 0
                                    Exit Function
                                End If
                            End If
                        End If
                    End If

                    If c.Sect = "HQ" Then
                        If api.IsSameContinent(c) Then
                            ComputePoints = 25
                        Else
                            ComputePoints = 30
                        End If
                        Exit Function
                    Else
                        If api.IsSameContinent(c) Then
                            ComputePoints = 5
                        Else
                            ComputePoints = 10
                        End If
                    End If

                Else    'Not a commonwealth country
                    ComputePoints = 0
                End If
            Else        'I'm not commonwealth
                ComputePoints = 0
            End If

            ' The bonus query counts claimed contacts with the same Exchange1 key on the same
            ' band, stamped before this one and not HQ. The key's quotes are doubled so a quote in
            ' it cannot end the SQL literal.
            If ComputePoints > 0 Then
                If c.exchange1 <> "" Then
                    DupeList = "select Count(*) as Cnt from DXLog where " & Station.CurrentContestInstance.ClaimedQSOSQLWhereString() &
                                      " and Exchange1 = '" & Replace(CStr(c.exchange1), "'", "''") & "' and TS < '" & uTS(c.timestamp) & "' and band = " & uNum(c.band)
                    DupeList = DupeList & " and sect <> 'HQ'"
                    aQSO = DXLogDb.ExecuteQuery(DupeList)
                    aQSO.Read()
                    If aQSO("Cnt") < 3 Then
                        ' Up to three contacts per key and band earn the extra 20, because the
                        ' count excludes the current contact.
                        ComputePoints = ComputePoints + 20    'Special bonus for unworked multi
                    End If

                End If
            End If

        Catch exp As Exception
            HandleError(exp, "", "", "")
            ComputePoints = 0
        Finally
            CloseSQLiteDataReader(aQSO)
        End Try
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

    End Sub

    ''' <summary>
    ''' Serial numbers are shown with four digits, for example 7 becomes "0007". CabrilloString uses
    ''' three digits instead.
    ''' </summary>
    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        RcvdExch = Format(c.NR, "0000")

    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String

        SentExch = Format(c.SentNR, "0000")

    End Function

    ''' <summary>
    ''' Names STATE as the ADIF field for the section value, which in this contest holds only "HQ"
    ''' or nothing.
    ''' </summary>
    Friend Overrides Function SectionADIFName() As String
        SectionADIFName = "STATE"
    End Function

    ''' <summary>
    ''' Builds the WHERE fragment that identifies this contact's multiplier and, for objects whose
    ''' TypeName is "Contact", stores the same key in Exchange1. Other objects only get the
    ''' fragment. "EXIT" means not a multiplier. An empty string results when the contact is not
    ''' Commonwealth.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String

        If c.Freq <= 3000 Then
            MultSqlString = "EXIT"
            Exit Function
        End If

        Dim exchStr As String
        Dim sqlStr = ""
        MultSqlString = ""
        ' Commonwealth operators get keys that exclude HQ rows. Other operators, or contacts with
        ' an empty CountryPrefix, use the Else branch below without that filter.
        If IsMeCommonwealth() And c.CountryPrefix <> "" Then
            If IsHimCommonwealth(c) Then
                sqlStr = "Sect <> 'HQ' and "

                Select Case c.CountryPrefix   '//Not a special callsign

                    ' For these countries the key depends on the WPX prefix. Several prefixes
                    ' collapse into one key, and in other cases the country prefix plus the last
                    ' character of the WPX prefix is used. Example: VE with WPX "VE3" gives "VE3",
                    ' and VE with WPX "CY2" gives "VO2".
                    Case "VE", "VK", "ZL", "ZS", "CE9", "1S"


                        Select Case c.WPXPrefix    '//Is a special callsign or portable
                            Case "CH1", "CY1", "VD1", "XJ1", "XN1", "VO1"
                                exchStr = "VO1"
                                If TypeName(c) = "Contact" Then
                                    c.Exchange1 = exchStr
                                End If
                                sqlStr = sqlStr & "Exchange1 = '" & exchStr & "'"

                            Case "CH2", "CY2", "VD2", "XJ2", "XN2", "VO2"
                                exchStr = "VO2"
                                If TypeName(c) = "Contact" Then
                                    c.Exchange1 = exchStr
                                End If
                                sqlStr = sqlStr & "Exchange1 = '" & exchStr & "'"

                            Case "CI0", "CZ0", "VF0", "XK0", "XO0", "VY0"
                                exchStr = "VY0"
                                If TypeName(c) = "Contact" Then
                                    c.Exchange1 = exchStr
                                End If
                                sqlStr = sqlStr & "Exchange1 = '" & exchStr & "'"

                            Case "CI1", "CZ1", "VF1", "XK1", "XO1", "VY1"
                                exchStr = "VY1"
                                If TypeName(c) = "Contact" Then
                                    c.Exchange1 = exchStr
                                End If
                                sqlStr = sqlStr & "Exchange1 = '" & exchStr & "'"


                            Case "CI2", "CZ2", "VF2", "XK2", "XO2", "VY2"
                                exchStr = "VY2"
                                If TypeName(c) = "Contact" Then
                                    c.Exchange1 = exchStr
                                End If
                                sqlStr = sqlStr & "Exchange1 = '" & exchStr & "'"

                            ' These WPX prefixes form a key only under CE9, where they all become
                            ' "VP8/A". Under VE, VK, ZL, ZS or 1S they yield "EXIT".
                            Case "VP8", "VU3", "AX0", "AT10", "VH0", "VI0", "VJ0", "VK0", "VL0", "VM0", "VN0", "VZ0", "ZL5", "ZM5", "ZS7"
                                If c.CountryPrefix = "CE9" Then
                                    ' Dealing with VP8/A
                                    If TypeName(c) = "Contact" Then
                                        c.Exchange1 = "VP8/A"
                                    End If
                                    sqlStr = sqlStr & "Exchange1 = 'VP8/A'"
                                Else
                                    sqlStr = "EXIT"
                                End If

                            ' Under 1S the prefix 9M0 is its own key. Under the other countries in
                            ' this group a 9M0 prefix leaves the fragment as "Sect <> 'HQ' and "
                            ' with no Exchange1 term and leaves Exchange1 unchanged.
                            Case "9M0"
                                If c.CountryPrefix = "1S" Then
                                    ' Dealing with Book Ship
                                    If TypeName(c) = "Contact" Then
                                        c.Exchange1 = "9M0"
                                    End If
                                    sqlStr = sqlStr & "Exchange1 = '9M0'"

                                End If

                            ' Example: VK with WPX "VK4" gives "VK4". A CE9 or 1S contact whose
                            ' prefix is not listed above gets the country prefix plus the last
                            ' character, for example "CE9" plus the WPX prefix's final character.
                            Case Else
                                exchStr = c.CountryPrefix + Right(c.WPXPrefix, 1)
                                If TypeName(c) = "Contact" Then
                                    c.Exchange1 = exchStr
                                End If
                                sqlStr = sqlStr & "Exchange1 = '" & exchStr & "'"
                        End Select

                    ' Each UK prefix is its own key, so "G" and "GM" are separate multipliers.
                    Case "G", "GM", "GW", "GU", "GJ", "GI", "GD"
                        If TypeName(c) = "Contact" Then
                            c.Exchange1 = c.CountryPrefix
                        End If
                        sqlStr = sqlStr & "Exchange1 = '" & c.CountryPrefix & "'"

                    ' The four island-group prefixes count only when the WPX prefix is exactly
                    ' VP8. Any other prefix gives "EXIT" while the contact is still logged.
                    Case "VP8/G", "VP8/H", "VP8/O", "VP8/S"
                        If c.WPXPrefix = "VP8" Then
                            exchStr = c.CountryPrefix
                            If TypeName(c) = "Contact" Then
                                c.Exchange1 = exchStr
                            End If
                            sqlStr = sqlStr & "Exchange1 = '" & exchStr & "'"
                        Else
                            'All other prefixes except VP8 not allowed for Island Group DXCC's
                            'Log contact at editors request so comment can be added.
                            sqlStr = "EXIT"
                        End If

                    Case "E5/N"
                        If TypeName(c) = "Contact" Then
                            c.Exchange1 = "E5/N"
                        End If
                        sqlStr = sqlStr & "Exchange1 = 'E5/N'"

                    Case "E5/S"
                        If TypeName(c) = "Contact" Then
                            c.Exchange1 = "E5/S"
                        End If
                        sqlStr = sqlStr & "Exchange1 = 'E5/S'"

                    Case Else
                        If TypeName(c) = "Contact" Then
                            c.Exchange1 = c.CountryPrefix
                        End If
                        sqlStr = sqlStr & "Exchange1 = '" & c.CountryPrefix & "'"

                End Select

                ' The same-CCA and HQ overrides below replace the fragment with "EXIT" after
                ' Exchange1 has already been written, so the key still appears in the log.
                MultSqlString = sqlStr

                If IsSameCCA(c) Then
                    'Not a multiplier if same CCA.
                    MultSqlString = "EXIT"
                End If

                If c.Sect = "HQ" Then
                    'Not a multiplier if Commonwealth HQ station.
                    MultSqlString = "EXIT"
                End If
            End If
        Else
            ' A non-Commonwealth operator keys VE, VK, ZL and ZS by call area and all other
            ' Commonwealth countries by country prefix. It does not use the finer WPX mapping
            ' above, and it has no same-CCA or HQ exclusion.
            If IsHimCommonwealth(c) Then
                Select Case c.CountryPrefix
                    Case "VE", "VK", "ZL", "ZS"
                        ' The four WPX prefixes VO1, VO2, VY1 and VY2 become keys as they stand.
                        ' Any other prefix becomes the country plus its last character, for
                        ' example VK with "VK6" gives "VK6".
                        If c.WPXPrefix <> "VO1" And c.WPXPrefix <> "VO2" And c.WPXPrefix <> "VY1" And c.WPXPrefix <> "VY2" Then
                            exchStr = c.CountryPrefix & Right(c.WPXPrefix, 1)
                            If TypeName(c) = "Contact" Then
                                c.Exchange1 = c.CountryPrefix & Right(c.WPXPrefix, 1)
                            End If
                            sqlStr = sqlStr & "Exchange1 = '" & exchStr & "'"
                        Else
                            If TypeName(c) = "Contact" Then
                                c.Exchange1 = c.WPXPrefix
                            End If
                            sqlStr = sqlStr & "Exchange1 = '" & c.WPXPrefix & "'"
                        End If

                    Case "G", "GM", "GW", "GU", "GJ", "GI", "GD"
                        If TypeName(c) = "Contact" Then
                            c.Exchange1 = c.CountryPrefix
                        End If
                        sqlStr = sqlStr & "Exchange1 = '" & c.CountryPrefix & "'"

                    Case Else
                        If TypeName(c) = "Contact" Then
                            c.Exchange1 = c.CountryPrefix
                        End If
                        sqlStr = sqlStr & "Exchange1 = '" & c.CountryPrefix & "'"

                End Select
                MultSqlString = sqlStr
            End If
        End If

    End Function

    ''' <summary>
    ''' The second multiplier counts HQ stations, keyed by their Exchange1 value with quotes
    ''' doubled. Non-HQ contacts get an empty fragment, and an HQ contact also clears the status
    ''' line.
    ''' </summary>
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        Dim sqlStr As String

        sqlStr = ""
        If c.Sect = "HQ" Then
            sqlStr = "Sect = 'HQ'"
            sqlStr = sqlStr & " and Exchange1 = '" & Replace(CStr(c.Exchange1), "'", "''") & "'"
            ShowStatus(" ", False, False, 1, False)
        End If
        MultSqlString2 = sqlStr
    End Function
    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        MultSqlString3 = "EXIT"       '// exit only in this case

    End Function
    ''' <summary>
    ''' The checks run in order and each failing one overwrites the message, so the last failing
    ''' check is returned. The result is empty when none fires.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""
        If Not IsHimCommonwealth(c) Then
            QsoErrorString = "QSO not valid - not Commonwealth area."
        End If
        ' A zero serial counts as missing only when the received-number box on the focused entry
        ' window is also empty. In that case the later checks are skipped.
        If c.Nr = 0 AndAlso Station.FocusWindow.RcvNrText.Text = "" Then
            QsoErrorString = "Missing Serial Number"
        Else

            ' The section field accepts only "HQ" or nothing.
            If Len(c.Sect) > 0 And c.Sect <> "HQ" Then
                QsoErrorString = "Only HQ is allowed in HQ field."
            End If

            ' Two stations in the same CCA may work each other only when the other one is HQ.
            ' IsSameCCA always returns False for an HQ operator, so an HQ operator never reaches
            ' this message.
            If IsSameCCA(c) Then
                If Len(c.CallSign) > 0 And c.Sect <> "HQ" Then
                    ShowStatus("QSO not permitted", True, False, 1, False)
                    QsoErrorString = "QSO not permitted"
                End If
            End If

            If Station.MyCall = c.CallSign Then
                QsoErrorString = "QSO not permitted"
            End If
        End If

    End Function

    ''' <summary>
    ''' Sets the log grid's column order and widths. The Section column shows the HQ marker, and the
    ''' Exchange1 column shows the multiplier key set by MultSqlString.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)

        Dim aList As LogItems = CObj_Renamed

        aList.Add(LogItem.LogItemNameType.Timestamp, 1500)
        aList.Add(LogItem.LogItemNameType.CallSign, 1200)
        aList.Add(LogItem.LogItemNameType.Frequency, 900)
        aList.Add(LogItem.LogItemNameType.SentReport, 500)
        aList.Add(LogItem.LogItemNameType.SentNR, 600)
        aList.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        aList.Add(LogItem.LogItemNameType.NR, 600)
        aList.Add(LogItem.LogItemNameType.Section, 600)
        aList.Add(LogItem.LogItemNameType.Exchange1, 600)
        aList.Add(LogItem.LogItemNameType.Points, 500)

    End Sub

    ''' <summary>
    ''' Column labels for the entry window. They line up with the five fields added in
    ''' EntryWindowInfo, and the section field is labelled HQ.
    ''' </summary>
    Friend Overrides Function FrameText(ByRef c As Object) As String
        Return "Snt     SntNR     Rcv    RcvNR    HQ"
    End Function
    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)

        Dim aList As LogItems = CObj_Renamed

        aList.Add(LogItem.LogItemNameType.SNTText, 450)
        aList.Add(LogItem.LogItemNameType.SntNrText, 700)
        aList.Add(LogItem.LogItemNameType.RCVText, 450)
        aList.Add(LogItem.LogItemNameType.RcvNrText, 700)
        aList.Add(LogItem.LogItemNameType.SectionText, 700)

    End Sub
    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
    End Sub

    ''' <summary>
    ''' Gives the same warning as QsoErrorString for a same-CCA non-HQ contact. When the section is
    ''' HQ it clears the status line instead, so an earlier warning disappears once HQ is entered.
    ''' </summary>
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        If IsSameCCA(c) And Len(c.CallSign) > 0 Then
            If c.Sect <> "HQ" Then
                ShowStatus("QSO not permitted", True, False, 1, False)
            End If
        End If
        If Len(c.CallSign) > 0 Then
            If c.Sect = "HQ" Then
                ShowStatus(" ", False, False, 1, False)
            End If
        End If
    End Sub


    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)

    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub

    Friend Overrides Function Version() As String
        ' Only the major, minor and revision parts are joined; the build number is left out, for
        ' example "2.1.5".
        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function
    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        SpotInfo = ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        '*********************************************************
        '* 0   = no cabrillo format.
        '*       NO cabrillo header or contacts are output at all.
        '* 1   = Old ARRL Cabrillo 2.0 format
        '*       Required for ARRL contests. A lot of old contests
        '*       are in this format.
        '* 2   = CQ WW Cabrillo
        '*       This is used for CQ WW CW, SSB, DX contests.
        '*       It is based on the ARRL cabrillo format V2.0
        '* 3   = ARRL 160m format.
        '*       Contact data is only NOT in 2.0 format. Use special
        '*       function to write contact data lines.
        '* 4  = VHF format.
        '*       Based on the old V2.0 format but with 6 digit grid square
        '*       instead of section.
        '*********************************************************
        CabrilloFormat = 99
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        DefaultContestExchange = "#"
    End Function
    ''' <summary>
    ''' An empty call is never workable. Otherwise the station must be Commonwealth, and within the
    ''' operator's own CCA it must also be marked HQ. An HQ operator may work any Commonwealth
    ''' station.
    ''' </summary>
    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        If Len(c.CallSign) = 0 Then
            Return False
        End If

        ' An HQ station may work any Commonwealth callsign, even within its own CCA.
        If IsMeHqStation() Then
            Return IsHimCommonwealth(c)
        End If

        If IsSameCCA(c) Then
            Return IsHimCommonwealth(c) AndAlso c.Sect = "HQ"
        Else
            Return IsHimCommonwealth(c)
        End If
    End Function

    Friend Overrides Function SpecialInstructions() As String
        Return ""
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        Return ""
    End Function


    ''' <summary>
    ''' Weekday with Saturday as first day is 1 for Saturday and 7 for Friday. Subtracting it minus
    ''' one moves the date from uDate back to the latest Saturday on or before it, and ten hours are
    ''' then added. Example: a Monday gives 3, so two days back is Saturday, then 10:00.
    ''' </summary>
    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        Return DateAdd(DateInterval.Hour, 10, Date.FromOADate(CDate(uDate(dte)).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1))
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' OADate values count days, so adding 1 ends the contest exactly 24 hours after it starts.
        Return Date.FromOADate(StartOfContest(dte).ToOADate + 1)
    End Function

    ''' <summary>
    ''' Every multiplier kind counts once per band, so the same key on another band scores again.
    ''' </summary>
    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer

        Return MultPer.Onceperband

    End Function

    Friend Overrides Function MinimumOffTime() As Short
        'Minimum off time between exchanges in minutes

        MinimumOffTime = 60
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Return False
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""
    End Function

    ''' <summary>
    ''' The score is the plain point total and the multiplier counts do not enter it. The +20
    ''' per-key bonus in ComputePoints takes the place of multiplying.
    ''' </summary>
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ComputeScore = PointTotal
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Return ""
    End Function

    ''' <summary>
    ''' Builds the fixed-width contact columns: own call, report, three-digit sent serial, the
    ''' operator's HQ marker or "--", then the worked call, report, received serial and that
    ''' station's HQ marker or "--". The widths are passed to api.StrPad.
    ''' </summary>
    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        CabrilloString = api.StrPad(api.MyCall(), 13)
        CabrilloString = CabrilloString & api.StrPad(c.SNT, 3)
        CabrilloString = CabrilloString & api.StrPad(Format(c.SentNR, "000"), 4)
        If IsMeHqStation() Then
            CabrilloString = CabrilloString & api.StrPad("HQ", 6)
        Else
            CabrilloString = CabrilloString & api.StrPad("--", 6)
        End If
        CabrilloString = CabrilloString & api.StrPad(c.CallSign, 13)
        CabrilloString = CabrilloString & api.StrPad(c.RCV, 3)
        CabrilloString = CabrilloString & api.StrPad(Format(c.NR, "000"), 4)
        If c.Sect = "HQ" Then
            CabrilloString = CabrilloString & api.StrPad(c.Sect, 2)
        Else
            CabrilloString = CabrilloString & api.StrPad("--", 2)
        End If

    End Function


    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        IsQsoNumbersByBand = False
    End Function

    Friend Overrides Function GenericPrintStringHeader() As String
        GenericPrintStringHeader = "Freq  Md Date       Time MyCall        Exch            Call          Exch               Pt Comment"

    End Function

    Friend Overrides Function MultiplierBands() As Short
        'return the number of band groupings that have separate mults
        'This is used only for the mult line of the score display.
        MultiplierBands = kAllHFContestBands
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)
    End Sub
    ''' <summary>
    ''' Decides whether the contact lies in the operator's own call area. An HQ operator always gets
    ''' False unless InclHQ is set. VK, ZL and ZS compare the last call-area character within the
    ''' same country. VE compares it only when both calls begin with two-letter prefixes from the
    ''' same group below. Any other country counts as one area and compares prefixes only.
    ''' </summary>
    Private Function IsSameCCA(ByRef c As Object, Optional ByRef InclHQ As Boolean = False) As Boolean

        IsSameCCA = False

        If IsMeHqStation() And Not InclHQ Then
            Exit Function
        End If

        Select Case c.Country.CountryPrefix
            Case "VK", "ZL", "ZS"
                If api.IsSameCountry(c) = True And
                                Right(c.WPXCallArea, 1) = Right(api.MyCallArea(), 1) Then
                    IsSameCCA = True
                End If
            Case "VE"
                Select Case Left(c.WPXPrefix, 2)

                    ' Both calls must start in the same prefix group before their area digits are
                    ' compared. A VE-group call and a VO-group call are never in the same CCA,
                    ' even with matching digits.
                    Case "VE", "VA", "VB", "VC", "CF", "CG", "CJ", "CK", "VG", "VX", "XL", "XM"
                        Select Case Left(Station.MyCall, 2)
                            Case "VE", "VA", "VB", "VC", "CF", "CG", "CJ", "CK", "VG", "VX", "XL", "XM"
                                If Right(c.WPXCallArea, 1) = Right(api.MyCallArea(), 1) Then
                                    IsSameCCA = True
                                End If
                            Case Else
                        End Select

                    Case "CH", "CY", "VD", "XJ", "XN", "VO"
                        Select Case Left(Station.MyCall, 2)
                            Case "CH", "CY", "VD", "XJ", "XN", "VO"
                                If Right(c.WPXCallArea, 1) = Right(api.MyCallArea(), 1) Then
                                    IsSameCCA = True
                                End If
                            Case Else
                        End Select

                    Case "CI", "CZ", "VF", "XK", "XO", "VY"
                        Select Case Left(Station.MyCall, 2)
                            Case "CI", "CZ", "VF", "XK", "XO", "VY"
                                If Right(c.WPXCallArea, 1) = Right(api.MyCallArea(), 1) Then
                                    IsSameCCA = True
                                End If
                            Case Else
                        End Select

                End Select
            Case Else
                If Station.MyCountry.CountryPrefix = c.Country.CountryPrefix Then
                    IsSameCCA = True
                End If
        End Select

    End Function

    ''' <summary>
    ''' The four island-group prefixes are Commonwealth only with the WPX prefix VP8. Otherwise the
    ''' contact's IsCommonwealth flag decides, and CE9 with a listed WPX prefix or 1S with 9M0 are
    ''' added even when that flag is false.
    ''' </summary>
    Private Function IsHimCommonwealth(ByRef c As Object) As Boolean

        IsHimCommonwealth = False
        Select Case c.CountryPrefix
            Case "VP8/G", "VP8/H", "VP8/O", "VP8/S"
                If c.WPXPrefix = "VP8" Then
                    IsHimCommonwealth = True
                Else
                    IsHimCommonwealth = False
                End If


            Case Else

                If c.IsCommonwealth = True Then
                    IsHimCommonwealth = True
                Else
                    Select Case c.CountryPrefix
                        Case "CE9"
                            Select Case c.WPXPrefix
                                Case "VP8", "VU3", "AX0", "AT10", "VH0", "VI0", "VJ0", "VK0", "VL0", "VM0", "VN0", "VZ0", "ZL5", "ZM5", "ZS7"
                                    IsHimCommonwealth = True
                            End Select
                    End Select
                    Select Case c.CountryPrefix
                        Case "1S"
                            Select Case c.WPXPrefix
                                Case "9M0"
                                    IsHimCommonwealth = True
                            End Select
                    End Select

                End If
        End Select

    End Function

    ''' <summary>
    ''' Applies the same rules as IsHimCommonwealth to the operator's own station, using
    ''' Station.MyCallArea() in place of the WPX prefix and api.IsCommonwealth in place of the
    ''' contact's flag.
    ''' </summary>
    Private Function IsMeCommonwealth() As Boolean
        IsMeCommonwealth = False
        Select Case Station.MyCountry.CountryPrefix
            Case "VP8/G", "VP8/H", "VP8/O", "VP8/S"
                Select Case Station.MyCallArea()
                    Case "VP8"
                        IsMeCommonwealth = True
                    Case Else
                        IsMeCommonwealth = False
                End Select


            Case Else
                If api.IsCommonwealth Then
                    IsMeCommonwealth = True
                Else
                    If Station.MyCountry.CountryPrefix = "CE9" Then
                        Select Case Station.MyCallArea()
                            Case "VP8", "VU3", "AX0", "AT10", "VH0", "VI0", "VJ0", "VK0", "VL0", "VM0", "VN0", "VZ0", "ZL5", "ZM5", "ZS7"
                                IsMeCommonwealth = True
                        End Select
                    End If
                    If Station.MyCountry.CountryPrefix = "1S" Then
                        Select Case Station.MyCallArea()
                            Case "9M0"
                                IsMeCommonwealth = True
                        End Select
                    End If
                End If
        End Select

    End Function

    Private Function IsMeHqStation() As Boolean
        ' The operator counts as HQ when the last space-separated token of the configured sent
        ' exchange is "HQ", so an exchange ending in " HQ" qualifies.
        IsMeHqStation = LastToken(api.ContestSentExch(), " ") = "HQ"
    End Function

    ''' <summary>
    ''' Matches the seven UK country prefixes. Only ComputePoints uses this check, pairing it with
    ''' IsMeUK_CD_CCA to give zero points between UK stations.
    ''' </summary>
    Private Function IsHimUK_CD_CCA(ByRef c As Object) As Boolean
        Select Case c.CountryPrefix
            Case "G", "GM", "GW", "GU", "GJ", "GI", "GD"
                IsHimUK_CD_CCA = True
            Case Else
                IsHimUK_CD_CCA = False
        End Select
    End Function

    Private Function IsMeUK_CD_CCA() As Boolean
        Select Case Station.MyCountry.CountryPrefix
            Case "G", "GM", "GW", "GU", "GJ", "GI", "GD"
                IsMeUK_CD_CCA = True
                Exit Function
            Case Else
                IsMeUK_CD_CCA = False
        End Select

    End Function

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub
End Class
End Namespace
