' Implements the contest plug-in for a contest in which UK and non-UK stations work each other,
' with almost every rule chosen by whether our own station (IsMeRSGB) and the contacted one
' (IsRSGB) have a UK country prefix. Initialize must run first, because it stores the host
' interface that the rest of the code calls through. The typed exchange goes to Exchange1Changed,
' which splits it into a number or a looked-up district. QsoErrorString then validates and
' normalizes the contact before ComputePoints and MultSqlString score it. CabrilloString and
' GenericPrintString turn the same contact fields into fixed-width log lines.
Namespace AlleRel.Net
Class CRSGB2128
    Inherits IContest
    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return ("RSGB")
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        ' VB names are case-insensitive, so api and API are the same member; every later API call
        ' depends on this assignment.
        api = interface_Renamed

        api.AddChgContest("RSGB2128", "RSGB 21/28 MHz", "RSGB-21/28", "Both", 3, "CountryPrefix", "N/A", "N/A", 1, 1, "3.0")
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
        Return ("CQ")
    End Function

    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
        Return (CStr(aStr))
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function

    Friend Overrides Function Nummults() As Short
        Return 1
    End Function

    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        Dim NumPts As Integer = 0
        ' The condition reduces to (me UK Or them UK) And Not (both UK), so exactly one side must
        ' be in the UK: UK working a K station gives 3, and UK–UK or non-UK–non-UK gives 0.
        If Not (Not IsMeRSGB() And Not IsRSGB(c)) AndAlso Not (IsMeRSGB() And IsRSGB(c)) Then
            NumPts = 3
        End If

        Return NumPts
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String

        ' A numeric exchange is a serial number and is shown zero-padded to three digits, so 7
        ' becomes "007"; a district is returned unchanged.
        If IsNumeric(c.Exchange1) Then
            Return Format(CInt(c.Exchange1), "000")
        End If

        Return (CStr(c.Exchange1))
    End Function
    Friend Overrides Function SentExch(ByRef c As Object) As String
        ' A UK station sends its configured serial-and-district exchange; a non-UK station sends
        ' only its serial, padded to three digits.
        If IsMeRSGB() Then
            Return API.ContestSentExch
        End If

        Return (Format(c.SentNR, "000"))
    End Function

    Friend Overrides Function SectionADIFName() As String
        Return "SECT"
    End Function
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        Dim CountryPrefix As String

        ' "EXIT" is the result whenever no multiplier applies; every path that does set a filter
        ' leaves at once.
        MultSqlString = "EXIT"

        If IsMeRSGB() Then
            ' Contacts between two UK stations count as no multiplier for a UK station.
            If IsRSGB(c) Then
                Exit Function
            End If

            Select Case c.CountryPrefix
                ' For these six prefixes the call area is copied into Sect and becomes the
                ' multiplier, so different call areas count separately instead of one country.
                Case "K", "VE", "VK", "ZL", "ZS", "JA"
                    c.Sect = c.Callarea
                    ' Single quotes are doubled so the value cannot end the SQL string literal
                    ' early.
                    MultSqlString = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
                    Exit Function
                Case Else
                    CountryPrefix = c.CountryPrefix
                    MultSqlString = "CountryPrefix = '" & Replace(CountryPrefix, "'", "''") & "'"
                    Exit Function
            End Select

        End If
        ' A non-UK station gets one multiplier per UK district; a non-UK contact falls through and
        ' keeps "EXIT".
        If IsRSGB(c) = True Then
            MultSqlString = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
            Exit Function
        End If
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        MultSqlString2 = "EXIT"
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        MultSqlString3 = "EXIT"
    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        Dim Answer As String
        ' An empty result means the contact is accepted; the checks run in order and the first
        ' failure is returned.
        QsoErrorString = ""

        If Not IsMeRSGB() And Not IsRSGB(c) Then
            QsoErrorString = "Only UK stations allowed!!"
            Exit Function
        End If

        If IsMeRSGB() And IsRSGB(c) Then
            QsoErrorString = "Only non-UK stations allowed!!"
            Exit Function
        End If


        If IsRSGB(c) Then
            ' A UK contact's district must resolve through the RSGB lookup. The returned value
            ' replaces Sect, so later multiplier and log output use the lookup's form.
            Answer = API.ValidateViaLookup("RSGB", c.Sect)
            If Len(Answer) = 0 Then
                QsoErrorString = "Invalid District!!"
                Exit Function
            End If

            c.Sect = Answer
        End If

        ' Checked last, so a missing serial is reported only when the station pairing and district
        ' are valid.
        If c.NR = 0 Then
            QsoErrorString = "Invalid Number!!"
            Exit Function
        End If

    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        Return (" ")
    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)

        Dim li As LogItems = CObj_Renamed

        li.Add(LogItem.LogItemNameType.Timestamp, 1500)
        li.Add(LogItem.LogItemNameType.CallSign, 1200)
        li.Add(LogItem.LogItemNameType.Frequency, 900)


        ' The mode column is shown only in mixed-mode entries.
        If API.ModeCategory() = "MIXED" Then
            li.Add(LogItem.LogItemNameType.Mode, 500)
        End If

        li.Add(LogItem.LogItemNameType.SentReport, 500)
        li.Add(LogItem.LogItemNameType.SentNR, 400)
        li.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        li.Add(LogItem.LogItemNameType.NR, 400)
        ' A UK operator logs the raw exchange and the country prefix, which is its multiplier; a
        ' non-UK operator logs the section (district).
        If IsMeRSGB() = True Then
            li.Add(LogItem.LogItemNameType.Exchange1, 500)
            li.Add(LogItem.LogItemNameType.CountryPrefix, 500)
        Else
            li.Add(LogItem.LogItemNameType.Section, 500)
        End If
        li.Add(LogItem.LogItemNameType.IsMultiplier1, 400)
        li.Add(LogItem.LogItemNameType.Points, 500)

    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String

        ' Column labels line up with the five entry fields added in EntryWindowInfo.
        FrameText = "Snt    SentNr        Rcv       RcvNR        District"

    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)

        Dim items As LogItems = CObj_Renamed

        items.Add(LogItem.LogItemNameType.SNTText, 500)
        items.Add(LogItem.LogItemNameType.SntNrText, 600)
        items.Add(LogItem.LogItemNameType.RCVText, 500)
        items.Add(LogItem.LogItemNameType.RcvNrText, 600)
        items.Add(LogItem.LogItemNameType.Exchange1Text, 800)

    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

        ' Digits are taken as the received serial and clear any district. Anything else is run
        ' through the district lookup, and the result overwrites both Sect and the typed text.
        If IsNumeric(c.Exchange1) Then
            c.NR = c.Exchange1
            c.Sect = ""
        Else
            Dim District As String
            District = API.ValidateViaLookup("RSGB", c.Exchange1)
            c.Sect = District
            c.Exchange1 = District
        End If
    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean,
                                      ByRef ExchTextBox As Object, ByRef SectionTextBox As Object,
                                      ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)


        ' Prefill happens only when the operator has typed nothing, so typed text is never
        ' overwritten.
        If Len(ExchTextBox.Text) = 0 Then
            Dim Tempstring As String

            ' Reads the Exchange1 value stored earlier for this callsign.
            Tempstring = DBSupport.GetColumn(CStr(c.Callsign), "Exchange1")
            ' A dupe is
            ' prefilled with whatever was stored, even a number, while a new contact is prefilled
            ' only with a non-numeric stored value.
            If IsDupe Then

                ExchTextBox.Text = Tempstring
                Exit Sub
            End If

            If Not IsNumeric(Tempstring) Then
                ExchTextBox.Text = Tempstring
                Exit Sub
            End If

        End If
    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)
        ' Reverses Exchange1Changed: a contact with no serial shows its district, otherwise its
        ' serial.
        If c.NR = 0 Then

            ExchTextBox.Text = c.Sect
        Else
            ExchTextBox.Text = c.NR
        End If
    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub

    Friend Overrides Function Version() As String
        ' Uses Major.Minor.Revision and leaves out the Build part.
        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision


    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Return ("")
    End Function

    Friend Overrides Function CabrilloFormat() As Short


        Return 99

    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        If IsMeRSGB() Then
            ' A UK station sends a serial and a district; anyone else gets "#".
            Return ("001 District")
        Else
            Return ("#")
        End If

    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        ' A UK station may work anyone here, while a non-UK station may work only UK stations.
        If IsMeRSGB() Then
            Return True
        Else
            Return IsRSGB(c)
        End If

    End Function

    Friend Overrides Function SpecialInstructions() As String

        Return ""

    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String


        Return ""

    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date

        ' Format strips the time of day. Weekday counts from Saturday as 1, so subtracting it and
        ' adding 1.5 gives 12:00 on the most recent Saturday. A Monday date has weekday 3: Monday
        ' minus 3 plus 1.5 is Saturday 12:00. A Saturday date has weekday 1, giving that same
        ' Saturday 12:00.
        Return Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate() - Weekday(dte, FirstDayOfWeek.Saturday) + 1.5)

    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date

        ' The window lasts one day, from Saturday 12:00 to Sunday 12:00.
        Return Date.FromOADate(StartOfContest(dte).ToOADate() + 1)

    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer

        Return MultPer.OncePerBandAndMode

    End Function

    Friend Overrides Function MinimumOffTime() As Short

        Return 30

    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Return False
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ("")
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal


        ' Only the first multiplier is ever set, because the second and third filters return
        ' "EXIT". For example, 30 scoring contacts at 3 points give 90 points, and with 20
        ' multipliers the score is 90 × 20 = 1800.
        Return PointTotal * (Mult1Count + mult2Count + Mult3Count)

    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String


        If IsMeRSGB() Then
            Return "Cty"
        Else
            Return "Dis"
        End If

    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Dim strTemp As String

        strTemp = API.StrPad(api.MyCall(), 13)
        strTemp &= API.StrPad(c.SNT, 3)
        strTemp &= API.StrPad(Format(c.SentNR, "000"), 4)
        If IsMeRSGB() Then
            ' The sent district is taken as the last space-separated token of the configured
            ' exchange. If that token is a number, no district was configured and "??" holds the
            ' column.
            If IsNumeric(LastToken(api.ContestSentExch, " ")) = True Then
                strTemp &= "??     "
            Else
                strTemp = strTemp & API.StrPad(Trim(LastToken(api.ContestSentExch, " ")), 6)
            End If
        Else
            ' A non-UK sender has no district, so "--" fills the column.
            strTemp &= "--     "
        End If

        strTemp &= API.StrPad(c.Callsign, 13)
        strTemp &= API.StrPad(c.RCV, 3)
        strTemp = strTemp & API.StrPad(Format(c.NR, "000"), 4)

        If IsRSGB(c) Then
            ' A UK contact's district is padded to 4 characters; other contacts get "--".
            strTemp &= API.StrPad(Trim(c.Sect), 4)
        Else
            strTemp &= "--"
        End If

        Select Case api.OperatorCategory()
            Case "MULTI-OP"
                If api.IsMultiTwo Then
                    ' In two-transmitter multi-op the run value is shifted down by one, so run 1
                    ' is written as 0.
                    strTemp &= c.Run1Run2 - 1
                End If
                If api.IsMultiMulti Then
                    strTemp &= c.ContactNetworkedCompNr
                End If
        End Select
        Return strTemp

    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        Dim TempString As String = ""
        TempString = Format(c.Timestamp, "yyyyMMdd")
        TempString = TempString & " " & Format(c.Timestamp, "HHmm")
        TempString = TempString & Space(9 - Len(Format(c.Freq, "0.0"))) & Format(c.Freq, "0.0")
        TempString = TempString & " " & Microsoft.VisualBasic.Left(c.Mode & Space(4), 4)
        TempString = TempString & " " & station.MyCall & Space(12 - Len(station.MyCall))
        TempString = TempString & Space(4 - Len(Microsoft.VisualBasic.Left(c.SNT, 3))) & Microsoft.VisualBasic.Left(c.SNT, 3)
        ' Serials below 1000 take two spaces and three digits, and larger ones take one space and
        ' four digits, so the field stays six characters wide: 42 becomes "  042" and 1234 becomes
        ' " 1234".
        If c.SentNR < 1000 Then
            TempString = TempString & "  " & Format(c.SentNR, "000")
        Else
            TempString = TempString & " " & Format(c.SentNR, "0000")
        End If

        If IsMeRSGB() Then
            ' In this printout the sent district must be exactly two characters, otherwise "??" is
            ' printed.
            If Len(LastToken(api.ContestSentExch, " ")) <> 2 Then
                TempString &= "  ??"
            Else
                TempString &= "  " & Trim(LastToken(api.ContestSentExch, " "))
            End If
        Else
            TempString &= "  --"
        End If

        TempString &= "    " & c.Callsign & Space(15 - Len(c.Callsign))
        TempString = TempString & Space(4 - Len(Microsoft.VisualBasic.Left(c.RCV, 3))) & Microsoft.VisualBasic.Left(c.RCV, 3)

        If c.NR < 1000 Then
            TempString = TempString & "  " & Format(c.NR, "000")
        Else
            TempString = TempString & " " & Format(c.NR, "0000")
        End If

        If IsMeRSGB() Then
            ' Right-aligns Exchange1 in six characters; longer values lose their leading
            ' characters.
            TempString &= Microsoft.VisualBasic.Right(Space(5) & c.Exchange1, 6)
        Else
            TempString &= Space(3) & c.Sect
        End If

        ' The multiplier column is filled only on the contact that first counted the multiplier:
        ' with the country prefix for a UK operator and the district otherwise. Either way it is
        ' padded to six characters.
        If c.IsMultiplier1 Then

            If IsMeRSGB() Then
                TempString = TempString & "    " & c.CountryPrefix & Space(6 - Len(Microsoft.VisualBasic.Left(c.CountryPrefix, 6)))
            Else
                TempString = TempString & "    " & c.Sect & Space(6 - Len(Microsoft.VisualBasic.Right(c.Sect, 6)))
            End If
        Else
            TempString = TempString & "    " & Space(6)
        End If

        TempString = TempString & " " & c.Points

        Return TempString

    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean

        Return False

    End Function

    Friend Overrides Function GenericPrintStringHeader() As String

        ' Column spacing matches the padding built in GenericPrintString.
        Return "Date     Time   Freq  Mode  MyCall       RST  Snt        Call            RST  Rcv         Mult   Pts"

    End Function

    Friend Overrides Function MultiplierBands() As Short

        Return kAllHFContestBands

    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub
    Private Function IsRSGB(ByRef c As Object) As Boolean
        IsRSGB = False
        ' A contact counts as UK when its country prefix is one of these eight entries; IsMeRSGB
        ' applies the same list to our own station.
        Select Case c.Country.CountryPrefix
            Case "G", "GD", "GI", "GJ", "GM", "GM/S", "GU", "GW"
                IsRSGB = True
        End Select
    End Function
    Private Function IsMeRSGB() As Boolean
        IsMeRSGB = False
        Select Case station.MyCountry.CountryPrefix
            Case "G", "GD", "GI", "GJ", "GM", "GM/S", "GU", "GW"
                IsMeRSGB = True
        End Select
    End Function
    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub
End Class
End Namespace
