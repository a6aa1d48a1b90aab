' Registers and runs two contest variants, CW and SSB, deciding nearly every rule from two tests:
' whether the operator's own country prefix is in a fixed set (IsMeREF) and whether the worked
' station's prefix is in that same set (IsREF). Stations in the set send a configured exchange,
' and their contacts with other set stations earn section multipliers. Stations outside the set
' send a four-digit serial number and may only log set stations. QsoErrorString checks the
' received department, pads it and resolves it through a lookup into Sect. The multiplier queries,
' points, log columns, entry fields and printed lines all branch on those same two tests, so
' changing the prefix set changes the whole contest.
Namespace AlleRel.Net
''' <summary>
''' Holds no state of its own beyond what IContest provides; it reaches the host only through the
''' api object stored in Initialize and through AlleRelCommon.Station, so Initialize must run before
''' any method that calls api.
''' </summary>
Friend Class CREF
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return "REF"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed
        ' The two registrations differ only in key, description, short name and mode; every other
        ' argument is identical.
        api.AddChgContest("REFCW", "French REF DX contest - CW", "REF-CW", "CW", 2, "Sect", "CountryPrefix", "N/A", 1, 1, "3.0")
        api.AddChgContest("REFSSB", "French REF DX contest - SSB", "REF-SSB", "SSB", 2, "Sect", "CountryPrefix", "N/A", 1, 1, "3.0")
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
        Return CStr(aStr)
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Gives 2 for an operator in the set, who counts sections plus country prefixes, and 1
    ''' otherwise. This matches MultSqlString2, which builds a query only for such an operator.
    ''' </summary>
    Friend Overrides Function Nummults() As Short
        If IsMeREF() Then
            Nummults = 2
        Else
            Nummults = 1
        End If
        Return Nummults
    End Function

    ''' <summary>
    ''' Points depend on both tests and on the continent: set to set gives 6 on the same continent
    ''' and 15 otherwise; a set operator working an outside station gives 1 or 2; an outside
    ''' operator gives 1 or 3. For example, an outside operator on another continent scores 3 for
    ''' any contact.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        If IsMeREF() Then
            If IsREF(c) Then
                ' if 2 REFs and same continent then 6 pts else 15 pts
                If api.MyContinent() = c.Country.Continent Then
                    ComputePoints = 6
                Else
                    ComputePoints = 15
                End If
            Else
                If api.MyContinent() = c.Country.Continent Then
                    ComputePoints = 1
                Else
                    ComputePoints = 2
                End If
            End If
        Else
            If api.MyContinent() = c.Country.Continent Then
                ComputePoints = 1
            Else
                ComputePoints = 3
            End If
        End If
    End Function

    ''' <summary>
    ''' Set stations store the received text in Sect and other stations store it in Exchange1;
    ''' RcvdExch reads back from the same field.
    ''' </summary>
    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        If IsREF(c) Then
            c.Sect = aStr
        Else
            c.Exchange1 = aStr
        End If
    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        If IsREF(c) Then
            Return c.Sect
        Else
            Return c.Exchange1
        End If
    End Function

    ''' <summary>
    ''' A set operator sends the single exchange configured for the contest, while any other
    ''' operator sends the contact's own serial number.
    ''' </summary>
    Friend Overrides Function SentExch(ByRef c As Object) As String
        If IsMeREF() Then
            SentExch = api.ContestSentExch()
        Else
            ' Zero-pads to four digits, so serial 7 is sent as "0007".
            SentExch = Format(c.SentNR, "0000")
        End If
    End Function

    Friend Overrides Function SectionADIFName() As String
        Return "SECTION"
    End Function

    ''' <summary>
    ''' Builds the section-multiplier filter, doubling single quotes so a Sect of O'X becomes
    ''' 'O''X'. A set station with an empty Sect yields an empty string, and a station outside the
    ''' set yields the "EXIT" marker.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String

        Dim SqlString As String = ""

        If IsREF(c) Then
            If c.Sect <> "" Then SqlString = SqlString & "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
            MultSqlString = SqlString
        Else
            MultSqlString = "EXIT"
        End If

    End Function

    ''' <summary>
    ''' The second multiplier is the country prefix, and it is queried only when the operator is in
    ''' the set and the contact is not. Every other combination keeps the "EXIT" default set on the
    ''' next line.
    ''' </summary>
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String

        Dim SqlString As String = ""
        MultSqlString2 = "EXIT"
        If IsMeREF() AndAlso Not IsREF(c) Then
            SqlString = SqlString & " CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
            MultSqlString2 = SqlString
        End If
    End Function

    ''' <summary>
    ''' The third multiplier is never queried, so it always returns "EXIT".
    ''' </summary>
    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        Return "EXIT"
    End Function

    ''' <summary>
    ''' Returns the first problem found, or an empty string when the contact is acceptable. It also
    ''' rewrites Exchange1 and Sect, so it must run before the multiplier queries that read Sect.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String

        Dim PossibleCall As String

        QsoErrorString = ""
        If IsREF(c) Then
            ' A contact with this callsign must carry department "00"; any other value is rejected
            ' before the general checks run.
            If c.CallSign = "F6REF" And c.Exchange1 <> "00" Then
                QsoErrorString = "F6REF has department 00"
                Exit Function
            End If
            ' Under prefix F the department must be numeric, while under any other prefix in the
            ' set it must not be numeric.
            If c.CountryPrefix = "F" And Not IsNumeric(c.Exchange1) = True Then
                QsoErrorString = "Invalid department."
                Exit Function
            End If
            If c.CountryPrefix <> "F" And IsNumeric(c.Exchange1) = True Then
                QsoErrorString = "Invalid department.."
                Exit Function
            End If
            ' Pads a one-character department to two characters, so "5" becomes "05" before the
            ' lookup.
            If Len(c.Exchange1) = 1 And Val(c.Exchange1) < 10 Then
                c.Exchange1 = "0" & c.Exchange1
            End If
            ' Resolves the department through the "REF" lookup. An empty result means it is
            ' unknown, and a found value replaces Sect, which is the field the section multiplier
            ' filter uses.
            PossibleCall = api.ValidateViaLookup("REF", c.Exchange1)
            If Len(PossibleCall) = 0 Then
                QsoErrorString = "Missing/Invalid Section!"
                Exit Function
            End If
            c.Sect = PossibleCall
        ElseIf IsMeREF() And Not IsREF(c) Then
            c.Sect = ""
            If Len(c.Exchange1) = 0 Then
                QsoErrorString = "Serial number needed"
            ElseIf Not IsNumeric(c.Exchange1) Then
                QsoErrorString = "Only numbers allowed"
                Exit Function
            End If
        Else
            ' An outside operator working an outside station is refused, which agrees with
            ' IsWorkable returning False for that pair.
            QsoErrorString = "Only REF stations can be logged!"
            Exit Function
        End If
    End Function

    ''' <summary>
    ''' Adds log columns with their widths in display order. A set operator gets the Section,
    ''' CountryPrefix and IsMultiplier2 columns, while any other operator gets a SentNR column
    ''' instead.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)

        Dim LogItems As LogItems = CObj_Renamed
        If IsMeREF() Then
            LogItems.Add(LogItem.LogItemNameType.Timestamp, 1500)
            LogItems.Add(LogItem.LogItemNameType.CallSign, 1200)
            LogItems.Add(LogItem.LogItemNameType.Frequency, 900)
            LogItems.Add(LogItem.LogItemNameType.Mode, 500)
            LogItems.Add(LogItem.LogItemNameType.SentReport, 500)
            LogItems.Add(LogItem.LogItemNameType.ReceiveReport, 500)
            LogItems.Add(LogItem.LogItemNameType.Exchange1, 600)
            LogItems.Add(LogItem.LogItemNameType.Section, 500)
            LogItems.Add(LogItem.LogItemNameType.IsMultiplier1, 400)
            LogItems.Add(LogItem.LogItemNameType.CountryPrefix, 500)
            LogItems.Add(LogItem.LogItemNameType.IsMultiplier2, 500)
            LogItems.Add(LogItem.LogItemNameType.Points, 500)
        Else
            LogItems.Add(LogItem.LogItemNameType.Timestamp, 1500)
            LogItems.Add(LogItem.LogItemNameType.CallSign, 1200)
            LogItems.Add(LogItem.LogItemNameType.Frequency, 900)
            LogItems.Add(LogItem.LogItemNameType.Mode, 400)
            LogItems.Add(LogItem.LogItemNameType.SentReport, 500)
            LogItems.Add(LogItem.LogItemNameType.SentNR, 400)
            LogItems.Add(LogItem.LogItemNameType.ReceiveReport, 500)
            LogItems.Add(LogItem.LogItemNameType.Exchange1, 600)
            LogItems.Add(LogItem.LogItemNameType.IsMultiplier1, 400)
            LogItems.Add(LogItem.LogItemNameType.Points, 500)
        End If

    End Sub
    ''' <summary>
    ''' The labels follow the same order as the fields that EntryWindowInfo adds for each case.
    ''' </summary>
    Friend Overrides Function FrameText(ByRef c As Object) As String
        If IsMeREF() Then
            FrameText = "Snt    Rcv    Exch"
        Else
            FrameText = "Snt    SnrNr    Rcv    Department"
        End If
    End Function

    ''' <summary>
    ''' Operators outside the set get an extra sent-number field between the sent and received
    ''' reports.
    ''' </summary>
    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim EntryItems As LogItems = CObj_Renamed
        If IsMeREF() Then
            EntryItems.Add(LogItem.LogItemNameType.SNTText, 650)
            EntryItems.Add(LogItem.LogItemNameType.RCVText, 650)
            EntryItems.Add(LogItem.LogItemNameType.Exchange1Text, 700)
        Else
            EntryItems.Add(LogItem.LogItemNameType.SNTText, 650)
            EntryItems.Add(LogItem.LogItemNameType.SntNrText, 650)
            EntryItems.Add(LogItem.LogItemNameType.RCVText, 650)
            EntryItems.Add(LogItem.LogItemNameType.Exchange1Text, 700)
        End If

    End Sub

    ''' <summary>
    ''' For set stations the typed text is passed through the "REF" lookup and the returned value,
    ''' not the raw text, is stored in Exchange1.
    ''' </summary>
    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

        If IsREF(c) Then
            Dim PossibleCall As String

            PossibleCall = DBSupport.ValidateInLookup("REF", ExchTextBox.Text, "", False)

            c.Exchange1 = PossibleCall
        Else
            c.Exchange1 = ExchTextBox.Text
        End If
    End Sub

    ''' <summary>
    ''' Fills an empty exchange box in two stages: first from a stored Exchange1 column for a set
    ''' station's callsign, then from call history if the box is still empty. SetForOverwrite is
    ''' applied to whichever value was filled in.
    ''' </summary>
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean,
                                      ByRef ExchTextBox As Object,
                                      ByRef SectionTextBox As Object,
                                      ByRef CQZoneTextBox As Object,
                                      ByRef GridSquareTextBox As Object)
        Dim PossibleCall As String = c.CallSign
        If IsREF(c) And Len(ExchTextBox.Text) = 0 Then
            Dim Sec As String
            Sec = DBSupport.GetColumn(PossibleCall, "Exchange1")
            If Sec.Length > 0 Then
                ExchTextBox.Text = Sec
                SetForOverwrite(ExchTextBox, "")
            End If
        End If

        If Len(ExchTextBox.Text) <= 0 Then
            If IsCallHistoryLookup Then
                c.CallHist.Lookup(PossibleCall)
                ' When the raw callsign is not found in call history, it retries with the
                ' normalized call, but only if normalizing actually changed the call.
                If CBool(Not c.CallHist.CallHistoryValid) Then
                    Dim NewCall As String
                    NewCall = NormalizeCall(PossibleCall)
                    If NewCall <> PossibleCall Then
                        c.CallHist.Lookup(NewCall)
                    End If
                End If
                If c.CallHist.CallHistoryValid Then
                    ExchTextBox.Text = c.CallHist.Exchange1
                    SetForOverwrite(ExchTextBox, "")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the same field that RcvdExch returns: Sect for set stations and Exchange1 for others.
    ''' </summary>
    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)
        If IsREF(c) Then
            ExchTextBox.Text = CStr(c.Sect)
        Else
            ExchTextBox.Text = CStr(c.Exchange1)
        End If

    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub

    Friend Overrides Function Version() As String
        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function


    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        Return 1
    End Function


    ''' <summary>
    ''' A set operator is prompted for a department, while any other operator is shown "#" for a
    ''' serial number.
    ''' </summary>
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        If IsMeREF() Then
            Return "Department"
        Else
            Return "#"
        End If
    End Function

    ''' <summary>
    ''' A set operator may work anyone, but any other operator may work only set stations.
    ''' </summary>
    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        If IsMeREF() Then
            Return True
        Else
            If IsREF(c) Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    Friend Overrides Function SpecialInstructions() As String
        Return "Note: Before submitting the Cabrillo file, edit the LOCATION line to designate your Department/Prefix."
    End Function


    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        DupeSqlString = ""
    End Function


    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date

        ' Strips the time, then steps back by the Sunday-based weekday number modulo 7 (Sunday is 1,
        ' Saturday is 0) and adds a quarter day. A Wednesday gives 4, so the start is the previous
        ' Saturday at 06:00. A Saturday gives 0 and stays on the same day.
        Return Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - (Weekday(dte, FirstDayOfWeek.Sunday) Mod 7) + 0.25)

    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date

        ' Adds a day and a half to the start, so a Saturday 06:00 start ends on Sunday at 18:00.
        Return Date.FromOADate(StartOfContest(dte).ToOADate + 1.5)

    End Function

    ''' <summary>
    ''' Every multiplier counts again on each band, whatever index is passed.
    ''' </summary>
    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        Return MultPer.Onceperband
    End Function

    ''' <summary>
    ''' Tests the worked station's country prefix against the fixed set. For the CE9 prefix, the
    ''' callsign must also begin with "F", so only some stations under that prefix qualify.
    ''' </summary>
    Friend Function IsREF(ByRef c As Object) As Boolean
        IsREF = False
        Select Case c.CountryPrefix
            Case "F", "TK" ' "Metropol France & Cors. 
                IsREF = True
            Case "FG", "FH", "FJ", "FM", "FP", "FS", "FW", "FY" ' Caribbean islands: Guadeloupe = FG; Martinique = FM; French Guiana = FY; St. Pierre & Miquelon = FP; Guadeloupe = FG ; "French West Indies"
                IsREF = True
            Case "FK", "FK/c", "TX0" ' New Caledonia  "New Caldenia and Dependencies"
                IsREF = True
            Case "FO", "FO/a", "FO/c", "FT/m" ' French Oceania "French Polynesa" =FO; Austral Is. = FO/a; Clipperton = FO/c
                IsREF = True
            Case "FR", "FR/g", "FR/j", "FR/t" ' Reunion Island
                IsREF = True
            Case "FT5X", "FT5Y", "FT5Z", "FT5W" ' Crozet
                IsREF = True
            Case "FT8X", "FT8Y", "FT8Z", "FT8W" ' Amsterdam & Saint Paul
                IsREF = True
            Case "CE9"
                If Left(c.CallSign, 1) = "F" Then ' Not counting FT8WW/CE9
                    IsREF = True
                End If
        End Select
    End Function

    ''' <summary>
    ''' Applies the same prefix set to the operator's own station, reading AlleRelCommon.Station
    ''' again on each call. Any change to this list must also be made in IsREF, or points and
    ''' multipliers will disagree.
    ''' </summary>
    Friend Function IsMeREF() As Boolean
        IsMeREF = False
        Select Case AlleRelCommon.Station.MyCountry.CountryPrefix
            Case "F", "TK" ' "Metropol France & Cors. 
                IsMeREF = True
            Case "FG", "FH", "FJ", "FM", "FP", "FS", "FW", "FY" ' Caribbean islands: Guadeloupe = FG; Martinique = FM; French Guiana = FY; St. Pierre & Miquelon = FP
                IsMeREF = True
            Case "FK", "FK/c", "TX0" ' New Caledonia
                IsMeREF = True
            Case "FO", "FO/a", "FO/c", "FT/m" ' French Oceania "French Polynesan Islands" =FO; Austral Is. = FO/a; Clipperton = FO/c
                IsMeREF = True
            Case "FR", "FR/g", "FR/j", "FR/t" ' Reunion Island
                IsMeREF = True
            Case "FT5X", "FT5Y", "FT5Z", "FT5W" ' Crozet
                IsMeREF = True
            Case "FT8X", "FT8Y", "FT8Z", "FT8W"
                IsMeREF = True
            Case "CE9"
                If Left(AlleRelCommon.Station.MyCall, 1) = "F" Then
                    IsMeREF = True
                End If
        End Select
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        Return 30
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Return False
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""
    End Function

    ''' <summary>
    ''' Multiplies points by the sum of all multiplier counts, so 100 points with 20 sections, 30
    ''' prefixes and no third multiplier scores 5000.
    ''' </summary>
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ComputeScore = CDec(PointTotal * (Mult1Count + mult2Count + Mult3Count))
    End Function

    Friend Overrides Function ScoreSqlString() As String
        ' Applies the same formula in SQL, but only the first two multiplier columns are included.
        Return "(Sum(IsMultiplier1) + Sum(IsMultiplier2)) * Sum(Points) as TotalScore"
    End Function

    ''' <summary>
    ''' The names follow the multiplier count from Nummults: two names for a set operator and one
    ''' for any other operator.
    ''' </summary>
    Friend Overrides Function ScoreSummaryMultNames() As String
        If IsMeREF() Then
            Return "Sec,DXC"
        Else
            Return "Sec"
        End If
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Return ""
    End Function

    ''' <summary>
    ''' Builds one fixed-width printed line whose columns line up with GenericPrintStringHeader for
    ''' the same operator case.
    ''' </summary>
    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        Dim PrintString As String

        PrintString = ""
        PrintString = PrintString & Format(c.Timestamp, "yyyyMMdd")
        PrintString = PrintString & " " & Format(c.Timestamp, "HHmm")
        ' Right-justifies the frequency in nine characters, so 14025.3 gets two leading spaces.
        PrintString = PrintString & Space(9 - Len(Format(c.Freq, "0.0"))) & Format(c.Freq, "0.0")
        PrintString = PrintString & " " & Left(c.Mode & Space(4), 4)
        PrintString = PrintString & " " & AlleRelCommon.Station.MyCall & Space(12 - Len(AlleRelCommon.Station.MyCall))

        PrintString = PrintString & Space(4 - Len(Left(c.SNT, 3))) & Left(c.SNT, 3)
        If IsMeREF() Then
            ' A configured exchange longer than two characters cannot fit its column and is
            ' printed as "??"; a shorter one is padded to four characters.
            If Len(api.ContestSentExch) > 2 Then
                PrintString = PrintString & "  ??  "
            Else
                PrintString = PrintString & "  " & Trim(api.ContestSentExch) & Space(4 - Len(Trim(api.ContestSentExch)))
            End If
        Else
            ' Both branches fill five characters: serial 42 prints as two spaces followed by
            ' "042", and serial 1234 prints as one space followed by "1234".
            If c.SentNR < 1000 Then
                PrintString = PrintString & "  " & Format(c.SentNR, "000")
            Else
                PrintString = PrintString & " " & Format(c.SentNR, "0000")
            End If
        End If
        PrintString = PrintString & "  " & c.CallSign & Space(15 - Len(c.CallSign))
        PrintString = PrintString & Space(4 - Len(Left(c.RCV, 3))) & Left(c.RCV, 3)

        If IsMeREF() Then
            ' A set operator sees the received exchange formatted to three digits and
            ' right-justified in six characters.
            PrintString = PrintString & Right(Space(6) & Format(c.Exchange1, "000"), 6)
        Else
            PrintString = PrintString & Space(5) & c.Sect
        End If

        ' The multiplier column shows Sect for set stations and CountryPrefix for others, padded
        ' to six characters, and is left blank when the contact is not a multiplier.
        If c.IsMultiplier1 Or c.IsMultiplier2 Then
            If IsREF(c) Then
                PrintString = PrintString & "  " & c.Sect & Space(6 - Len(Right(c.Sect, 6)))
            Else
                PrintString = PrintString & "  " & c.CountryPrefix & Space(6 - Len(Left(c.CountryPrefix, 6)))
            End If
        Else
            PrintString = PrintString & "  " & Space(6)
        End If

        PrintString = PrintString & " " & c.Points

        GenericPrintString = PrintString
    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        IsQsoNumbersByBand = False
    End Function

    ''' <summary>
    ''' Each header's spacing matches the column widths produced by the corresponding branch of
    ''' GenericPrintString.
    ''' </summary>
    Friend Overrides Function GenericPrintStringHeader() As String

        If IsMeREF() Then
            GenericPrintStringHeader = "Date     Time   Freq  Mode  MyCall       RST  Snt   Call            RST   Rcv  Mult  Pts"
        Else
            GenericPrintStringHeader = "Date     Time   Freq  Mode  MyCall       RST  Snt  Call            RST    Rcv Mult   Pts"
        End If
    End Function

    ''' <summary>
    ''' Multipliers are counted across the full set of HF contest bands that kAllHFContestBands
    ''' stands for.
    ''' </summary>
    Friend Overrides Function MultiplierBands() As Short
        MultiplierBands = kAllHFContestBands
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub
    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub
    ''' <summary>
    ''' Returns True, which marks serial numbers as part of the exchange for this contest even
    ''' though only operators outside the set send them.
    ''' </summary>
    Friend Overrides Function IsMixedSerialNumberContest() As Boolean
        Return True
    End Function
End Class
End Namespace
