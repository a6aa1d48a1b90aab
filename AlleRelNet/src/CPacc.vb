' Rules for a contest registered as "PACC", where nearly every decision depends on whether the own
' station has the "PA" country prefix. Initialize stores the host API in api, which almost every
' other method reads, so it must run before anything else. The host then calls the overrides to
' check contacts, build multiplier SQL, lay out the log and entry windows, and format Cabrillo and
' printed lines. Exchange1Changed splits a typed exchange into a serial (NR) or a province (Sect),
' and UpdateContactInfoFromContact, QsoErrorString and the formatters read those fields back. Home
' status is tested both through AlleRelCommon.Station.IsPA() and through api.MyCountryPrefix =
' "PA".
Namespace AlleRel.Net
Class CPacc
    Inherits IContest

    Public Sub New()
        MyBase.New()
    End Sub

    Friend Overrides ReadOnly Property MultWindowType As String
        Get
            Return "Provincie"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        ' The api field must be set first because the other members call into it.
        api = interface_Renamed
        api.AddChgContest("PACC", "Netherlands - PACC", "PACC", "Both", 3, "CountryPrefix", "N/A", "N/A", 1, 1, "3.0")

        AlleRelCommon.UsesDigitalTimeRoutine = False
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

    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String

        Return CStr(aStr)
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean

        Return False
    End Function

    Friend Overrides Function Nummults() As Short

        Return 1
    End Function

    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer

        Return 1

    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)


    End Sub

    ''' <summary>
    ''' A numeric exchange is zero-padded to three digits, so "7" becomes "007" and "1234" stays
    ''' "1234". A province abbreviation or other text is returned unchanged.
    ''' </summary>
    Friend Overrides Function RcvdExch(ByRef c As Object) As String

        Dim s As String
        If IsNumeric(c.Exchange1) Then
            s = Format(CInt(c.Exchange1), "000")
        Else
            s = c.Exchange1
        End If
        Return s
    End Function

    ''' <summary>
    ''' A home station sends the configured contest exchange text. Any other station sends its
    ''' serial padded to three digits, so 5 becomes "005".
    ''' </summary>
    Friend Overrides Function SentExch(ByRef c As Object) As String

        Dim s As String
        If AlleRelCommon.Station.IsPA() Then
            s = api.ContestSentExch
        Else
            s = Format(c.SentNR, "000")
        End If
        Return s
    End Function

    Friend Overrides Function SectionADIFName() As String

        Return "SECT"

    End Function

    ''' <summary>
    ''' Returns a condition that matches earlier contacts with the same multiplier, or "EXIT" when
    ''' the contact cannot count as one. For a home station the multiplier is the country prefix,
    ''' except in the listed large countries, where the call area is used instead. For any other
    ''' station, only PA contacts count, and their province is the multiplier. Single quotes are
    ''' doubled so that the value stays a valid SQL string literal.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String

        Dim s As String
        Dim mysect As String
        s = "EXIT"
        If AlleRelCommon.Station.IsPA() Then
            Select Case c.CountryPrefix
                Case "UA9", "CE", "JA", "LU", "PY", "VE", "K", "VK", "ZS", "ZL"
                    mysect = c.Callarea
                Case Else
                    mysect = c.CountryPrefix
            End Select
            s = "CountryPrefix = '" & Replace(mysect, "'", "''") & "'"
        Else
            If c.Country.CountryPrefix = "PA" Then
                s = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
            End If
        End If
        Return s
    End Function

    ''' <summary>
    ''' Returns "" when the contact passes, otherwise a message. The mode check runs first and the
    ''' exchange check second. Each failure assigns the return value again, so only the last failing
    ''' check is reported. A valid province also rewrites c.Sect to the value returned by the
    ''' lookup.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String

        Dim s As String

        Dim lenofexch As String

        QsoErrorString = ""
        ' Under the MIXED category any mode is accepted, so the mode check is skipped.
        Select Case api.ModeCategory
            Case "MIXED"
            Case Else
                ' Any mode ending in "SB" (such as USB or LSB), or FM or AM, counts as phone.
                Dim CSBMode = Right(c.Mode, 2) = "SB" Or c.Mode = "FM" Or c.Mode = "AM"
                Dim CWMode As Boolean
                CWMode = (Left(c.Mode, 2) = "CW")

                If CSBMode = True Then
                    If api.ModeCategory = "CW" Then
                        QsoErrorString = "No CW qso allowed in Mode Category SSB"
                    End If
                ElseIf CWMode Then
                    If api.ModeCategory = "SSB" Then
                        QsoErrorString = "No SSB qso allowed in Mode Category CW"
                    End If
                ElseIf api.ModeCategory = "MIXED" Then
                    ' cool, nothing to check
                Else
                    ' Reached when the contact's mode is neither phone nor CW, for example a
                    ' digital mode.
                    QsoErrorString = "3Invalid Mode Category selected"
                End If

        End Select

        If (AlleRelCommon.Station.IsPA()) Then

            If c.Country.CountryPrefix = "PA" Then
                ' The province must resolve through the PROVINCIE lookup. An empty result means
                ' the province is unknown.
                s = (api.ValidateViaLookup("PROVINCIE", c.Sect))
                If Len(s) = 0 Then
                    QsoErrorString = "Ongeldige provincie!!"
                Else
                    c.Sect = s
                End If
            ElseIf IsRSGB(c) And c.Freq <= 2000 Then
                'UBA number check. Only when they worked Dutch on 80m or lower
                If IsNumeric(c.Exchange1) Then
                    If c.Exchange1 = 0 Then
                        QsoErrorString = "Ongeldig volgnummer"
                    End If
                Else
                    ' For UK stations at or below 2000, a non-numeric exchange must be at least
                    ' three characters, end in two non-digits and start with digits. "12AB"
                    ' passes, while "AB" and "1234X5" fail.
                    lenofexch = Len(c.Exchange1)
                    If lenofexch < 3 Then
                        QsoErrorString = "Ongeldig volgnummer!"
                    ElseIf (IsNumeric(Right(c.Exchange1, 2))) Or Not IsNumeric(Left(c.Exchange1, lenofexch - 2)) Then
                        QsoErrorString = "Ongeldig volgnummer!."
                    End If
                End If
            Else
                ' All other foreign stations must send a non-zero numeric serial.
                If Not IsNumeric(c.Exchange1) Then
                    QsoErrorString = "Ongeldig volgnummer!!"
                ElseIf c.Exchange1 = 0 Then
                    QsoErrorString = "Ongeldig volgnummer!!"
                End If
            End If
        Else
            ' A non-home station may log only PA stations, and their province must resolve through
            ' the lookup.
            If Not c.Country.CountryPrefix = "PA" Then
                QsoErrorString = "Missing/Invalid Only PA stations!!"
            Else
                s = (api.ValidateViaLookup("PROVINCIE", c.Sect))
                If Len(s) = 0 Then
                    QsoErrorString = "Missing/Invalid Province!"
                Else
                    c.Sect = s
                End If
            End If
        End If

        Return QsoErrorString

    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String

        Return " "
    End Function

    ''' <summary>
    ''' A home station's log shows the received exchange and country prefix. Any other station's log
    ''' shows the sent serial and the section instead. The Mode column is added only under the MIXED
    ''' category.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)

        Dim li As LogItems
        li = CType(CObj_Renamed, LogItems)

        If api.MyCountryPrefix = "PA" Then
            li.Add(LogItem.LogItemNameType.Timestamp, 1500)
            li.Add(LogItem.LogItemNameType.CallSign, 1200)
            li.Add(LogItem.LogItemNameType.Frequency, 900)
            If api.ModeCategory = "MIXED" Then
                li.Add(LogItem.LogItemNameType.Mode, 500)
            End If
            li.Add(LogItem.LogItemNameType.SentReport, 500)
            li.Add(LogItem.LogItemNameType.ReceiveReport, 500)
            li.Add(LogItem.LogItemNameType.Exchange1, 500)
            li.Add(LogItem.LogItemNameType.CountryPrefix, 500)
            li.Add(LogItem.LogItemNameType.IsMultiplier1, 400)
            li.Add(LogItem.LogItemNameType.Points, 500)
        Else
            li.Add(LogItem.LogItemNameType.Timestamp, 1500)
            li.Add(LogItem.LogItemNameType.CallSign, 1200)
            li.Add(LogItem.LogItemNameType.Frequency, 900)
            If api.ModeCategory = "MIXED" Then
                li.Add(LogItem.LogItemNameType.Mode, 500)
            End If
            li.Add(LogItem.LogItemNameType.SentReport, 500)
            li.Add(LogItem.LogItemNameType.SentNR, 400)
            li.Add(LogItem.LogItemNameType.ReceiveReport, 500)
            li.Add(LogItem.LogItemNameType.Section, 500)
            li.Add(LogItem.LogItemNameType.IsMultiplier1, 400)
            li.Add(LogItem.LogItemNameType.Points, 500)
        End If

    End Sub

    ''' <summary>
    ''' The header text matches the entry fields added by EntryWindowInfo for the same station type.
    ''' </summary>
    Friend Overrides Function FrameText(ByRef c As Object) As String

        Dim s As String
        If api.MyCountryPrefix = "PA" Then

            s = "Snt     Rcv     Nr/Prov"
        Else
            s = "Snt    SentNR    Rcv  Province"
        End If
        Return s
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)


        Dim li As LogItems
        li = CType(CObj_Renamed, LogItems)

        If api.MyCountryPrefix = "PA" Then
            li.Add(LogItem.LogItemNameType.SNTText, 600)
            li.Add(LogItem.LogItemNameType.RCVText, 600)
            li.Add(LogItem.LogItemNameType.Exchange1Text, 800)
        Else
            li.Add(LogItem.LogItemNameType.SNTText, 600)
            li.Add(LogItem.LogItemNameType.SntNrText, 600)
            li.Add(LogItem.LogItemNameType.RCVText, 600)
            li.Add(LogItem.LogItemNameType.SectionText, 600)
        End If


    End Sub

    ''' <summary>
    ''' Splits the typed exchange into a serial or a province. For UK stations at or below 2000,
    ''' "57" gives NR 57 and "12AB" gives NR "12", with Sect cleared in both cases. Elsewhere,
    ''' digits go to NR. Text is looked up as a province and written back to both Sect and
    ''' Exchange1, which stay empty if the lookup fails, and NR is set to 0.
    ''' UpdateContactInfoFromContact relies on that 0.
    ''' </summary>
    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

        Dim l As String
        Dim tc As Object
        tc = c
        If IsRSGB(c) And c.Freq <= 2000 Then
            'UBA number check. Only when they worked Dutch on 80m or lower
            If Not IsNumeric(tc.Exchange1) Then
                l = Len(tc.Exchange1)
                If l >= 3 Then
                    If Not IsNumeric(Right(tc.Exchange1, 2)) And IsNumeric(Left(tc.Exchange1, l - 2)) Then
                        tc.NR = Left(tc.Exchange1, l - 2)
                        tc.Sect = ""
                    End If
                End If
            Else
                tc.NR = tc.Exchange1
                tc.Sect = ""
            End If
        Else
            If IsNumeric(tc.Exchange1) Then
                tc.NR = tc.Exchange1
                tc.Sect = ""
            Else
                Dim sect As String
                sect = api.ValidateViaLookup("PROVINCIE", tc.Exchange1)

                tc.Sect = sect
                tc.Exchange1 = sect
                tc.NR = 0
            End If
        End If


        tc = Nothing


    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)

        Dim callsign As String

        Dim myCall As String
        callsign = c.CallSign

        ' Prefill happens only for home stations, and only while the exchange box is still empty.
        If api.MyCountryPrefix = "PA" Then   ''sent as Prov

            If Len(ExchTextBox.Text) = 0 Then
                ' First tries the Sect column stored for this call, accepting it only if it
                ' resolves as a province.
                Dim sect = DBSupport.GetColumn(callsign, "Sect")
                Dim result = api.ValidateViaLookup("PROVINCIE", sect)
                If result.Length > 0 Then
                    ExchTextBox.Text = result
                    AlleRelCommon.SetForOverwrite(ExchTextBox, "")
                Else

                    ' Falls back to call history. If the plain call is not found, it retries once
                    ' with the normalized call, but only when normalizing actually changed it.
                    If AlleRelCommon.IsCallHistoryLookup Then
                        c.CallHist.Lookup(callsign)

                        If Not c.CallHist.CallHistoryValid Then
                            myCall = AlleRelCommon.NormalizeCall(callsign)
                            If myCall <> callsign Then
                                c.CallHist.Lookup(myCall)
                            End If
                        End If
                        If c.CallHist.CallHistoryValid Then
                            result = api.ValidateViaLookup("PROVINCIE", c.CallHist.Sect)
                            If result.Length > 0 Then
                                ExchTextBox.Text = result
                                AlleRelCommon.SetForOverwrite(ExchTextBox, "")
                            End If
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' NR = 0 marks a province exchange, as set by Exchange1Changed, so the box shows Sect.
    ''' Otherwise it shows the serial.
    ''' </summary>
    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)

        Dim tc As Object
        tc = c
        If tc.NR = 0 Then
            ExchTextBox.Text = tc.Sect
        Else
            ExchTextBox.Text = tc.NR
        End If
        tc = Nothing

    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub

    ''' <summary>
    ''' The assembly version is built as Major.Minor.Revision, leaving out the build number.
    ''' </summary>
    Friend Overrides Function Version() As String

        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String

        Return ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short

        Return 99
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String

        Dim s As String

        ' A home station's default exchange is the province abbreviation placeholder. Any other
        ' station's default is "#".
        If api.MyCountryPrefix = "PA" Then        'nr/pr
            s = "ProvincieAfkorting"
        Else
            s = "#"
        End If
        Return s
    End Function

    ''' <summary>
    ''' A home station may work anyone. Any other station may work only PA stations.
    ''' </summary>
    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean

        Dim b As Boolean

        If api.MyCountryPrefix = "PA" Then
            b = True
        Else
            b = CBool(c.CountryPrefix = "PA")
        End If
        Return b
    End Function

    Friend Overrides Function SpecialInstructions() As String

        Return ""
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String

        Return ""
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date

        ' Format and CDate drop the time of day. Weekday counted from Saturday is 1 on Saturday
        ' through 7 on Friday, so subtracting it and adding 1.5 days gives noon on the latest
        ' Saturday on or before dte. A Sunday gives Sunday minus 2 plus 1.5, which is Saturday
        ' 12:00. A Friday gives Friday minus 7 plus 1.5, which is the previous Saturday 12:00.
        Return Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate() - Weekday(dte, FirstDayOfWeek.Saturday) + Date.FromOADate(1.5).ToOADate())

    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date

        ' The contest ends exactly one day after the start, at Sunday 12:00.
        Return Date.FromOADate(StartOfContest(dte).ToOADate() + 1)

    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As IContest.MultPer


        ' Every multiplier counts once per band and mode, whatever m is.
        Return MultPer.OncePerBandAndMode

    End Function

    Friend Overrides Function MinimumOffTime() As Short

        Return 30

    End Function

    Friend Overrides Function UsesWAECountries() As Boolean

        Return False
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String

        ' "EXIT" is the same no-match value that MultSqlString returns, since Nummults reports a
        ' single multiplier.
        Return "EXIT"
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String

        Return "EXIT"

    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String

        Return ""
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal

        ' Points are multiplied by the sum of all multiplier counts. With 100 points and counts of
        ' 20, 0 and 0, the score is 2000.
        Return CDec(PointTotal * (Mult1Count + mult2Count + Mult3Count))

    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String

        Return "Cty"

    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String

        Dim cabStr As String

        ' Columns are padded through StrPad to 13, 3, 6, 13, 3 and 4 characters: own call, sent
        ' RST, sent exchange, worked call, received RST, received exchange.
        cabStr = api.StrPad(api.MyCall, 13)
        cabStr = cabStr & api.StrPad(c.SNT, 3)
        If api.MyCountryPrefix = "PA" Then
            ' A home station sends the last space-separated token of its contest exchange. For
            ' "599 UT" that is "UT".
            cabStr = cabStr & api.StrPad(Trim(AlleRelCommon.LastToken(api.ContestSentExch, " ")), 6)
        Else
            cabStr = cabStr & api.StrPad(Format(c.SentNR, "000"), 6)
        End If
        cabStr = cabStr & api.StrPad(c.Callsign, 13)
        cabStr = cabStr & api.StrPad(c.RCV, 3)
        ' A PA contact supplies its province, and any other contact supplies its serial padded to
        ' three digits.
        If c.Country.CountryPrefix = "PA" Then
            cabStr = cabStr & api.StrPad(c.Sect, 4)
        Else
            cabStr = cabStr & api.StrPad(Format(c.NR, "000"), 4)
        End If

        ' Multi-multi logs add the networked computer number. Multi-one and multi-two logs add
        ' Run1Run2 minus 1.
        If api.IsMultiMulti Then
            cabStr = cabStr & c.ContactNetworkedCompNr
        End If
        If api.IsMultiOneOrTwo Then
            cabStr = cabStr & (c.Run1Run2 - 1)
        End If


        Return cabStr
    End Function

    ''' <summary>
    ''' Builds one fixed-column line that matches GenericPrintStringHeader. The frequency is
    ''' right-aligned in 9 characters, so 3512.3 becomes "   3512.3". The mode is cut or padded to 4
    ''' characters.
    ''' </summary>
    Friend Overrides Function GenericPrintString(ByRef c As Object) As String

        Dim returnstr As String

        returnstr = ""
        returnstr = returnstr & Format(c.Timestamp, "yyyyMMdd")
        returnstr = returnstr & " " & Format(c.Timestamp, "HHmm")
        returnstr = returnstr & Space(9 - Len(Format(c.Freq, "0.0"))) & Format(c.Freq, "0.0")
        returnstr = returnstr & " " & Left((c.Mode & Space(4)), 4)
        returnstr = returnstr & " " & AlleRelCommon.Station.MyCall & Space(12 - Len(AlleRelCommon.Station.MyCall))
        returnstr = returnstr & Space(4 - Len(Left(c.SNT, 3))) & Left(c.SNT, 3)
        If AlleRelCommon.Station.MyCountry.CountryPrefix = "PA" Then

            ' A sent exchange longer than two characters prints as "??". A shorter one is padded
            ' to four characters.
            If Len(api.ContestSentExch) > 2 Then    'hopefully im at home
                returnstr = returnstr & "  ??"
            Else
                returnstr = returnstr & "  " & Trim(api.ContestSentExch) & Space(4 - Len(Trim(api.ContestSentExch)))
            End If
        Else    'it is a non-PA
            ' A serial below 1000 prints as three digits after two spaces, and a larger one as
            ' four digits after one space, so the column keeps the same width.
            If c.SentNR < 1000 Then
                returnstr = returnstr & "  " & Format(c.SentNR, "000")
            Else
                returnstr = returnstr & " " & Format(c.SentNR, "0000")
            End If
        End If
        returnstr = returnstr & "  " & c.Callsign & Space(15 - Len(c.Callsign))
        returnstr = returnstr & Space(4 - Len(Left(c.RCV, 3))) & Left(c.RCV, 3)
        If AlleRelCommon.Station.MyCountry.CountryPrefix = "PA" Then
            ' A home station's received exchange goes through RcvdExch and is right-aligned in six
            ' characters.
            returnstr = returnstr + Right(Space(6) & RcvdExch(c), 6)
        Else
            returnstr = returnstr & Space(5) & c.Sect
        End If
        ' The multiplier column shows the country prefix or the section only when the contact is a
        ' multiplier. Otherwise it is blank.
        If c.IsMultiplier1 Then
            If AlleRelCommon.Station.MyCountry.CountryPrefix = "PA" Then
                returnstr = returnstr + "  " & c.CountryPrefix & Space(6 - Len(Left(c.CountryPrefix, 6)))
            Else
                returnstr = returnstr + "  " & c.Sect & Space(6 - Len(Right(c.Sect, 6)))
            End If

        Else
            returnstr = returnstr + "  " & Space(6)
        End If

        returnstr = returnstr & " " & c.Points

        Return returnstr

    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean

        Return False
    End Function

    Friend Overrides Function GenericPrintStringHeader() As String

        Return "Date     Time   Freq  Mode  MyCall       RST  Snt   Call            RST   Rcv  Mult  Pts"

    End Function

    Friend Overrides Function MultiplierBands() As Short

        Return kAllHFContestBands
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub

    ''' <summary>
    ''' Returns True only for the listed UK prefixes. It is used to apply the number-and-letters
    ''' exchange check at or below 2000.
    ''' </summary>
    Private Function IsRSGB(ByRef c As Object) As Boolean

        IsRSGB = False
        Select Case c.Country.CountryPrefix
            Case "G", "GD", "GI", "GJ", "GM", "GM/S", "GU", "GW"
                IsRSGB = True
        End Select

    End Function

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub

    Friend Overrides Function IsMixedSerialNumberContest() As Boolean
        Return True
    End Function

End Class
End Namespace
