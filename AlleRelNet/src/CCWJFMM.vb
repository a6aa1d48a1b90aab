' Scores a CW contest open only to North and South American stations, where the received exchange
' starts with SA or NA and may carry a suffix such as /C, /M, /QRP or /YL. Initialize must run
' first, because it stores the plug-in API that the scoring, multiplier, export and
' default-exchange methods later query for the operator's continent, country and call.
' QsoErrorString, ComputePoints and MultSqlString each read the same Sect string and contact
' continent. CabrilloString and GenericPrintString lay a stored contact out in fixed-width
' columns.
Namespace AlleRel.Net
Class CCWJFMM
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType As String
        Get
            Return "Section"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef [interface] As ContestPlugInAPI)

        ' Every method that later reads api depends on this assignment, so no such method may be
        ' called before Initialize.
        api = [interface]

        api.AddChgContest("CWJFMM", "CWJF MM", "CWJF-MM", "CW", 2, "WPXPrefix", "N/A", "N/A", 2, 2, "3.0")
        UsesDigitalTimeRoutine = False

    End Sub

    Friend Overrides Function IsShowMyCountryStations() As Boolean
        Return True
    End Function

    Friend Overrides Function IsShowWARCBands() As Boolean

        Return False
    End Function

    Friend Overrides Function ZoneType() As String
        Return "CQ"
    End Function

    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
        Return aStr
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function

    Friend Overrides Function Nummults() As Short
        Return 1
    End Function

    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer

        ' 5 if out of area
        ' 1 same country
        ' 2 same continent
        ' 3 other continent

        Select Case c.country.Continent
            ' Contacts outside South and North America score nothing, before the exchange is even
            ' examined.
            Case "SA", "NA"
            Case Else
                Return 0
        End Select

        ' A suffix outranks the continent and country tests: an American contact sending NA/QRP
        ' scores 5 wherever the operator is. The length test keeps a plain SA or NA out of the
        ' suffix checks.
        If Len(c.Sect) > 2 Then
            If Right(c.Sect, 2) = "/M" Then
                Return 5
            End If
            If Right(c.Sect, 4) = "/QRP" Then
                Return 5
            End If
            If Right(c.Sect, 3) = "/YL" Then
                Return 5
            End If
        End If

        ' Without a scoring suffix, only a bare continent or one ending in /C scores; any other
        ' exchange, including an empty one, gives 0.
        Select Case c.Sect
            Case "SA", "NA", "SA/C", "NA/C"
            Case Else
                Return 0 'Score 0
        End Select

        ' For example, for a North American operator, an SA/C contact from South America scores 3,
        ' a North American contact from another country 2, and a contact from the operator's own
        ' country 1.
        If api.IsSameCountry(c) Then
            Return 1
        End If

        If api.MyContinent = c.Country.Continent Then
            Return 2
        End If

        Return 3

    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        Return c.Sect
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        Return c.Sect
    End Function

    Friend Overrides Function SectionADIFName() As String
        Return "SECTION"
    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String

        Dim strSQL As String
        ' EXIT stays the result when the section is empty, when the contact is outside the
        ' Americas, or when the operator's continent is neither SA nor NA.
        strSQL = "EXIT"
        If c.Sect <> "" Then
            Select Case c.Country.Continent
                Case "SA", "NA"
                    If api.MyContinent = "SA" Then
                        ' Doubling each single quote keeps a prefix that contains one inside the
                        ' SQL string literal. For a South American operator, a prefix from either
                        ' American continent can form a multiplier clause.
                        strSQL = "WPXPrefix = '" & Replace(c.WPXPrefix, "'", "''") & "'"
                    ElseIf api.MyContinent = "NA" Then
                        ' For a North American operator, only South American prefixes form a
                        ' multiplier clause; a North American contact returns EXIT at once.
                        If c.country.Continent = "SA" Then
                            strSQL = "WPXPrefix = '" & Replace(c.WPXPrefix, "'", "''") & "'"
                        Else
                            Return "EXIT"
                        End If
                    End If
            End Select
        End If

        Return strSQL
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        Return "EXIT"
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        Return "EXIT"
    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String

        QsoErrorString = ""
        ' A contact from outside the Americas gets this message straight away, and the exchange
        ' checks below are skipped.
        Select Case c.Country.Continent
            Case "SA", "NA"
            Case Else
                Return "Only American stations allowed"
        End Select

        ' The message is set only when the exchange starts with neither "SA" nor "NA".
        If Left(c.sect, 2) <> "SA" Then
            If Left(c.Sect, 2) <> "NA" Then
                QsoErrorString = "Start Exchange: SA or NA"
            End If
        End If

        'Check for / : M, YL, QRP or Empty

        Dim hasSlash As Boolean
        ' The slash is expected as the third character, straight after the two-letter continent.
        ' The nested tests return the slash message only when hasSlash differs from all three
        ' suffix tests: SA/X has a slash but no listed suffix and is rejected, NA/QRP matches /QRP
        ' and passes, and a plain NA has no slash and no suffix and passes. This Return replaces
        ' any start-exchange message set above.
        hasSlash = (Mid(c.Sect, 3, 1) = "/")
        If hasSlash <> (Right(c.Sect, 2) = "/M") Then
            If hasSlash <> (Right(c.Sect, 4) = "/QRP") Then
                If hasSlash <> (Right(c.Sect, 3) = "/YL") Then
                    Return "After / : M, YL, QRP or Empty"
                End If
            End If
        End If

    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        Return ""
    End Function

    ''' <summary>
    ''' Adds the log grid columns in display order, each with a numeric size.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef [CObj] As Object)

        Dim LogList As LogItems
        LogList = [CObj]

        LogList.Add(LogItem.LogItemNameType.Timestamp, 1500)
        LogList.Add(LogItem.LogItemNameType.CallSign, 1200)
        LogList.Add(LogItem.LogItemNameType.Frequency, 900)
        LogList.Add(LogItem.LogItemNameType.SentReport, 500)
        LogList.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        LogList.Add(LogItem.LogItemNameType.Section, 700)
        LogList.Add(LogItem.LogItemNameType.WPXPrefix, 600)
        LogList.Add(LogItem.LogItemNameType.IsMultiplier1, 500)
        LogList.Add(LogItem.LogItemNameType.Points, 500)
    End Sub


    Friend Overrides Function FrameText(ByRef c As Object) As String
        Return "Snt         Rcv      Exchange"
    End Function

    ''' <summary>
    ''' The entry window gets three fields: sent report, received report and the section that holds
    ''' the exchange.
    ''' </summary>
    Friend Overrides Sub EntryWindowInfo(ByRef [CObj] As Object)

        Dim LogList As LogItems
        LogList = [CObj]

        LogList.Add(LogItem.LogItemNameType.SNTText, 600)
        LogList.Add(LogItem.LogItemNameType.RCVText, 600)
        LogList.Add(LogItem.LogItemNameType.SectionText, 1000)
    End Sub


    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

    End Sub


    ''' <summary>
    ''' When the contact's section is still empty, the box is filled with the contact's own
    ''' continent. Contacts from other continents, or with a section already set, leave the box
    ''' untouched.
    ''' </summary>
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)

        Select Case c.Country.Continent
            Case "SA"
                If Len(c.Sect) = 0 Then
                    SectionTextBox.Text = "SA"
                    Exit Sub
                End If
            Case "NA"
                If Len(c.Sect) = 0 Then
                    SectionTextBox.Text = "NA"
                    Exit Sub
                End If
        End Select

    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)

    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef [CObj] As Object)


    End Sub

    Friend Overrides Function Version() As String
        ' Gives major.minor.revision; the build number is left out.
        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        Return 99
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        ' The sent exchange defaults to the operator's own continent code, which matches the start
        ' that QsoErrorString requires.
        Return api.MyContinent
    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean

        If c.Country.Continent = "SA" Or c.Country.Continent = "NA" Then
            Return True
        Else
            Return False
        End If

    End Function

    Friend Overrides Function SpecialInstructions() As String
        Return ""
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As DateTime) As DateTime

        ' Weekday with Saturday as first day gives 1 for Saturday up to 7 for Friday. Subtracting
        ' it and adding 1 steps back to the Saturday on or before dte. For a Monday, 3 is
        ' subtracted and 1 added, which lands two days back. The added 0.625 day sets the time to
        ' 15:00.
        Return Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1 + 0.625)

    End Function

    Friend Overrides Function EndOfContest(ByRef dte As DateTime) As DateTime
        ' Adding 1.375 days to Saturday 15:00 gives 00:00 of the following Monday, a 33-hour
        ' period.
        Return Date.FromOADate(StartOfContest(dte).ToOADate + 1.375)
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As IContest.MultPer
        Return IContest.MultPer.Onceperband
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        Return 60
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Return False
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' For example, 120 points with 15 first multipliers and zero in the other two counts gives
        ' 1800.
        Return PointTotal * (Mult1Count + mult2Count + Mult3Count)
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Return "Pfx"
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String

        ' Fields are padded with api.StrPad to fixed widths: own call, sent report, the trimmed
        ' upper-cased sent exchange, the worked call, received report and received section.
        CabrilloString = api.StrPad(api.MyCall, 13)
        CabrilloString = CabrilloString & api.StrPad(c.SNT, 3)
        CabrilloString = CabrilloString & api.StrPad(Trim(UCase(api.ContestSentExch)), 7)
        CabrilloString = CabrilloString & api.StrPad(c.Callsign, 12)
        CabrilloString = CabrilloString & api.StrPad(c.RCV, 3)
        CabrilloString = CabrilloString & api.StrPad(c.Sect, 8)

        Select Case api.OperatorCategory
            Case "MULTI-OP"
                If api.IsMultiTwo Then
                    ' The two flag tests are independent. Multi-two appends the contact's Run1Run2
                    ' value minus one, multi-multi appends the networked computer number, and both
                    ' are appended if both flags are set.
                    CabrilloString = CabrilloString & c.Run1Run2 - 1
                End If

                If api.IsMultiMulti Then
                    CabrilloString = CabrilloString & c.ContactNetworkedCompNr
                End If

        End Select

    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String

        GenericPrintString = ""

        ' Columns line up under GenericPrintStringHeader. Frequency is right-aligned in nine
        ' characters with one decimal, and each report is cut to three characters and
        ' right-aligned in four.
        GenericPrintString = GenericPrintString & Format(c.Timestamp, "yyyyMMdd")
        GenericPrintString = GenericPrintString & " " & Format(c.Timestamp, "HHMM")
        GenericPrintString = GenericPrintString & Space(9 - Len(Format(c.Freq, "0.0"))) & Format(c.Freq, "0.0")
        GenericPrintString = GenericPrintString & " " & Left(c.Mode & Space(4), 4)
        GenericPrintString = GenericPrintString & " " & Station.MyCall & Space(12 - Len(Station.MyCall))
        GenericPrintString = GenericPrintString & Space(4 - Len(Left(c.SNT, 3))) & Left(c.SNT, 3)
        GenericPrintString = GenericPrintString & "  " & Trim(api.ContestSentExch) & Space(7 - Len(Trim(api.ContestSentExch)))
        GenericPrintString = GenericPrintString & "  " & c.Callsign & Space(15 - Len(c.Callsign))
        GenericPrintString = GenericPrintString & Space(4 - Len(Left(c.RCV, 3))) & Left(c.RCV, 3)
        GenericPrintString = GenericPrintString & "   " & c.Sect & Space(7 - Len(c.Sect))

        ' The prefix column is filled only for contacts flagged as a first multiplier. Otherwise
        ' six spaces keep the points column aligned.
        If CBool(c.IsMultiplier1) = True Then
            GenericPrintString = GenericPrintString & "   " & c.WPXPrefix & Space(6 - Len(Left(c.WPXPrefix, 6)))
        Else
            GenericPrintString = GenericPrintString & "   " & Space(6)
        End If

        GenericPrintString = GenericPrintString & " " & c.Points

    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        Return False
    End Function

    Friend Overrides Function GenericPrintStringHeader() As String
        Return "Date     Time   Freq   Mode MyCall       Exchange      Call            Exchange        Mult  Pts"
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
