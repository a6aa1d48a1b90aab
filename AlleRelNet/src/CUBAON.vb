' Supplies the contest-specific rules for a family of section contests told apart by contest name
' (UBAON, UBASPRING, UBAWINTER), as IContest overrides that the host calls. Nearly every decision
' turns on three tests: which contest name is active, whether the own station's country prefix is
' ON, and whether the worked station's prefix is ON. The received exchange lives in the contact's
' Sect field. For ON stations it holds a section, and for others in UBAWINTER it holds a serial
' number. SpacePressed fills Sect, QsoErrorString checks it, and the multiplier, score, Cabrillo
' and print routines read it back. Initialize must run first, because the contest-name checks read
' through the api it stores.
Namespace AlleRel.Net
Class CUBAON
    
    Inherits IContest
    Public Sub New()
        MyBase.New()
    End Sub
    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return "UBASECT"
        End Get
    End Property
    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        ' Keep the host interface. IsUBAON, IsUBAWINTER, IsUBASPRING and every export routine go
        ' through api, so nothing else works before this assignment.
        api = interface_Renamed

        ' Registers the two contest definitions with the host. Only UBASPRING names CountryPrefix
        ' as a second multiplier field, which matches Nummults and MultSqlString2 giving UBAON no
        ' country multiplier.
        api.AddChgContest("UBAON", "Belgium Amateur Radio, UBA ON", "UBA-ON", "BOTH", 2, "Sect", "N/A", "N/A", 1, 1, "3.0")
        api.AddChgContest("UBASPRING", "Belgium Amateur Radio, UBA Spring", "UBA-SPRING", "BOTH", 2, "Sect", "CountryPrefix", "N/A", 1, 1, "3.0")
        AlleRelCommon.UsesDigitalTimeRoutine = False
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

    Friend Overrides Function Nummults() As Short
        Dim Res As Short = 0

        ' Only an ON station gets the second (country) multiplier in UBAWINTER and UBASPRING, and
        ' any other contest name gives 0.
        If IsUBAON() Then
            Res = 1
        ElseIf IsUBAWINTER() Or IsUBASPRING() Then
            If IsMeON() Then
                Res = 2
            Else
                Res = 1
            End If
        End If

        Return Res
    End Function

    ''' <summary>
    ''' UBAWINTER gives 3 points for every QSO. The other contests give 3 points when at least one
    ''' side is an ON station and 0 otherwise, so a non-ON to non-ON contact scores nothing.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        Dim Res As Integer
        If IsUBAWINTER() Then
            Res = 3
        ElseIf IsMeON() Or IsON(c) = True Then
            Res = 3
        Else
            Res = 0
        End If

        Return Res
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        Return c.Sect
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        Return api.ContestSentExch()
    End Function
    Friend Overrides Function SectionADIFName() As String
        Return "SECT"
    End Function

    ''' <summary>
    ''' Only ON contacts with a non-empty section form a section-multiplier filter. The apostrophe
    ''' doubling keeps the value a valid SQL string literal, for example O'X becomes 'O''X'. Every
    ''' other case returns "EXIT" instead of a filter.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        Dim Res As String = "EXIT"

        If c.Sect <> "" Then
            If IsON(c) Then
                Res = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
            End If
        End If
        Return Res
    End Function
    ''' <summary>
    ''' The country multiplier exists only outside UBAON, and only when an ON station works a non-ON
    ''' station. The filter then matches on the contact's CountryPrefix.
    ''' </summary>
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        Dim Res As String = "EXIT"
        If Not IsUBAON() Then
            If Not IsON(c) Then
                If IsMeON() Then
                    Res = "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
                End If
            End If
        End If
        Return Res

    End Function
    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        Return "EXIT"
    End Function

    Friend Function IsMultsPerBand() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' The checks run in a fixed order, and the first failure wins. First, outside UBAWINTER a QSO
    ''' with no ON station on either end is refused. Next, ON contacts need a section that the
    ''' UBASECT lookup accepts. In UBAWINTER a non-ON contact needs a numeric serial in Sect. Any
    ''' remaining case has Sect cleared. An empty result means the QSO passed.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String

        Dim Res As String = ""
        If Not IsUBAWINTER() Then
            If Not IsMeON() Then
                If Not IsON(c) Then
                    Res = "Only ON stations allowed"
                    Return Res
                End If
            End If
        End If

        If IsUBAWINTER() And IsON(c) Then
            ' In UBAWINTER an ON station sends a section rather than a number, so the received
            ' number is forced to 0 before the section checks below.
            c.NR = 0
        End If

        If IsON(c) Then
            If Len(c.Sect) = 0 Then
                Res = "Empty section"
                Return Res
            End If
            ' An empty return from the lookup is treated as "not found". For example, a made-up
            ' section that is missing from the UBASECT list is rejected here.
            Dim ValidSect As String = api.ValidateViaLookup("UBASECT", c.Sect)
            If Len(ValidSect) = 0 Then
                Res = "Not a valid Section"
                Return Res
            End If
        ElseIf IsUBAWINTER() Then
            If Len(c.Sect) = 0 Then
                Res = "Missing qsonr!!"
                Return Res
            End If
            If Not IsNumeric(c.Sect) Then
                Res = "Invalid qsonr!!"
                Return Res
            End If
        Else
            ' A non-ON station in UBASPRING or UBAON sends no section, so any typed text is
            ' dropped to keep it out of the section multiplier.
            c.Sect = ""
        End If
        Return Res

    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        Return " "
    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        ' Widths are in the host's column units. Mode is shown only for mixed or digital
        ' categories. The country column and the second multiplier flag are hidden in UBAON
        ' because that contest has no second multiplier.
        Dim items As LogItems = CType(CObj_Renamed, LogItems)
        items.Add(LogItem.LogItemNameType.Timestamp, 1500)
        items.Add(LogItem.LogItemNameType.CallSign, 1200)
        items.Add(LogItem.LogItemNameType.Frequency, 900)
        If AlleRelCommon.IsModeCatgryMixedOrDigital Then
            items.Add(LogItem.LogItemNameType.Mode, 500)
        End If
        items.Add(LogItem.LogItemNameType.SentReport, 500)
        items.Add(LogItem.LogItemNameType.SentNR, 500)
        items.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        items.Add(LogItem.LogItemNameType.NR, 500)
        items.Add(LogItem.LogItemNameType.Section, 500)
        items.Add(LogItem.LogItemNameType.IsMultiplier1, 400)
        If Not IsUBAON() Then
            items.Add(LogItem.LogItemNameType.CountryPrefix, 500)
            items.Add(LogItem.LogItemNameType.IsMultiplier2, 400)
        End If
        items.Add(LogItem.LogItemNameType.Points, 500)
    End Sub
    Friend Overrides Function FrameText(ByRef c As Object) As String
        Dim Res As String
        If IsUBAWINTER() Then
            Res = "Snt      Nr        Rcv       Nr/Sect"
        Else
            Res = "Snt      Nr        Rcv       Nr   Section"
        End If

        Return Res
    End Function

    ''' <summary>
    ''' Picks the entry fields from the own station's country and the contest. An ON station in
    ''' UBAWINTER gets no number fields. Any other ON setup gets sent and received numbers. A non-ON
    ''' station drops the received number only in UBAWINTER.
    ''' </summary>
    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim items As LogItems = CType(CObj_Renamed, LogItems)
        If IsMeON() Then
            If IsUBAWINTER() Then
                items.Add(LogItem.LogItemNameType.SNTText, 1200)
                items.Add(LogItem.LogItemNameType.RCVText, 1200)
                items.Add(LogItem.LogItemNameType.SectionText, 2100)
                Exit Sub
            End If
            items.Add(LogItem.LogItemNameType.SNTText, 1200)
            items.Add(LogItem.LogItemNameType.SntNrText, 1200)
            items.Add(LogItem.LogItemNameType.RCVText, 1300)
            items.Add(LogItem.LogItemNameType.RcvNrText, 1300)
            items.Add(LogItem.LogItemNameType.SectionText, 2100)
            Exit Sub
        End If
        'Own station is not ON
        items.Add(LogItem.LogItemNameType.SNTText, 1200)
        items.Add(LogItem.LogItemNameType.SntNrText, 1200)
        items.Add(LogItem.LogItemNameType.RCVText, 1300)
        If Not IsUBAWINTER() Then
            items.Add(LogItem.LogItemNameType.RcvNrText, 1300)
        End If
        items.Add(LogItem.LogItemNameType.SectionText, 2100)

    End Sub
    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        ' A foreign station's winter exchange is a number, so Val keeps only the leading digits
        ' (an empty box stays empty).
        If IsUBAWINTER() And IsMeON() And Not IsON(c) Then
            c.Sect = If(Len(SectionTextBox.Text) = 0, "", CStr(Val(SectionTextBox.Text)))
            Exit Sub
        End If

        ' When the section box is empty for an ON call, it is pre-filled from the stored Sect for
        ' that call. A dupe always takes the stored value. Otherwise a purely numeric stored value
        ' is not copied.
        If Len(SectionTextBox.Text) = 0 And IsON(c) Then
            Dim Str As String = DBSupport.GetColumn(c.Callsign, "Sect")
            If IsDupe Then
                SectionTextBox.Text = Str
            ElseIf Not IsNumeric(Str) Then
                SectionTextBox.Text = Str
            End If
        End If

        c.Sect = SectionTextBox.Text
    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)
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
        Return 99
    End Function

    ''' <summary>
    ''' The suggested sent exchange matches what CabrilloString and GenericPrintString later parse.
    ''' They read the last space-separated token, so the default "001 Section" yields "Section".
    ''' </summary>
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        Dim Res As String

        If IsMeON() Then
            If IsUBAWINTER() Then
                Res = "Section"
            Else
                Res = "001 Section"
            End If
        Else
            Res = "#"
        End If

        Return Res
    End Function

    ''' <summary>
    ''' Mirrors the first check in QsoErrorString. UBAWINTER accepts anyone, and otherwise at least
    ''' one end of the QSO must be an ON station.
    ''' </summary>
    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        Dim Res As Boolean = False
        If IsUBAWINTER() Then
            Res = True
        ElseIf IsMeON() Then
            Res = True
        ElseIf IsON(c) Then
            Res = True
        End If

        Return Res
    End Function
    Friend Overrides Function SpecialInstructions() As String
        Return ""
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' With Saturday as the first weekday, Weekday returns 1 for Saturday through 7 for Friday.
        ' Subtracting it and adding 2 lands on the Sunday of that Saturday-to-Friday week, and
        ' 0.25 day adds 06:00. For example, a Wednesday (5) moves back 3 days to Sunday 06:00, and
        ' a Saturday (1) moves forward 1 day to the next Sunday.
        Return Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, vbSaturday) + 2 + 0.25)
    End Function
    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' 10/60 of a day is 4 hours, so the contest ends at 10:00 on the same Sunday.
        Return Date.FromOADate(StartOfContest(dte).ToOADate + 10 / 60)
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As IContest.MultPer

        Dim Res As IContest.MultPer

        ' A multiplier counts once per band. It counts once per band and mode when the category is
        ' mixed or digital.
        If AlleRelCommon.IsModeCatgryMixedOrDigital() Then
            Res = IContest.MultPer.OncePerBandAndMode
        Else
            Res = IContest.MultPer.Onceperband
        End If

        Return Res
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

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' The multipliers are summed, then multiplied by the points. For example, 120 points with
        ' 6 sections and 4 countries gives 120 × 10 = 1200.
        Return PointTotal * (Mult1Count + mult2Count + Mult3Count)
    End Function

    Friend Overrides Function ScoreSqlString() As String
        Dim Res As String

        ' This SQL must agree with ComputeScore and Nummults. The second multiplier is added only
        ' for an ON station outside UBAON.
        If IsMeON() Then
            If IsUBAON() Then
                Res = "Sum(IsMultiplier1) * Sum(Points) as TotalScore"
            Else
                Res = "(Sum(IsMultiplier1) + Sum(IsMultiplier2)) * Sum(Points) as TotalScore"
            End If
        Else
            Res = "Sum(IsMultiplier1) * Sum(Points) as TotalScore"

        End If


        Return Res
    End Function
    Friend Overrides Function ScoreSummaryMultNames() As String
        Dim Result As String
        If IsMeON() Then
            If IsUBAON() Then
                Result = "Sec"
            Else
                Result = "Sec, DXC"
            End If
        Else
            Result = "Sec"
        End If
        Return Result
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Dim Res As String
        ' Builds a fixed-width QSO line with StrPad: own call (13), RST (4), sent number (3), and
        ' the sent section (4) for ON stations.
        Res = api.StrPad(api.MyCall(), 13)

        Res += api.StrPad(c.SNT, 4)
        Res += api.StrPad(Format(c.SentNR, "000"), 3)

        If IsMeON() Then
            ' The sent section is the last token of the configured exchange. If that token is not
            ' 3 characters, or is still the "001" or "#" placeholder, "???" is written. For
            ' example, the default "001 Section" gives the 7-character token "Section", so the
            ' line shows "???".
            If Len(AlleRelCommon.LastToken(api.ContestSentExch(), " ")) <> 3 _
            OrElse AlleRelCommon.LastToken(api.ContestSentExch(), " ") = "001" OrElse AlleRelCommon.LastToken(api.ContestSentExch(), " ") = "#" Then
                Res += api.StrPad("???", 4)
            Else
                Res += api.StrPad(Trim(AlleRelCommon.LastToken(api.ContestSentExch(), " ")), 4)
            End If
        Else
            Res += api.StrPad("", 4)
        End If

        Res += api.StrPad(c.Callsign, 13)
        Res += api.StrPad(c.RCV, 3)

        ' UBAWINTER has no received serial column, because a non-ON station's number is carried in
        ' Sect instead.
        If Not IsUBAWINTER() Then
            Res += api.StrPad(Format(c.NR, "000"), 3)
        End If

        ' An ON contact's section follows a space. A non-ON contact's Sect is formatted as a
        ' number and right-aligned in 4 characters.
        If IsON(c) Then
            Res += " " & api.StrPad(c.Sect, 4)
        Else
            If c.sect.length = 0 Then
                Res += Space(4 - Len(Trim(Format(c.Sect, "---")))) & Format(c.Sect, "---")
            Else
                Res += Space(4 - Len(Trim(Format(c.Sect, "000")))) & Format(c.Sect, "000")
            End If
        End If
        Dim s As String = api.OperatorCategory()
        ' Multi-operator logs get one extra trailing field. For multi-two it is the Run1Run2 value
        ' minus 1. For multi-multi it is the networked computer number.
        If s = "MULTI-OP" Then
            If api.IsMultiTwo() Then
                Res &= c.Run1Run2 - 1
            End If
            If api.IsMultiMulti() Then
                Res &= c.ContactNetworkedCompNr
            End If
        End If

        Return Res
    End Function
    ''' <summary>
    ''' These column headings line up with the fields that GenericPrintString appends for the same
    ''' contest and station cases.
    ''' </summary>
    Friend Overrides Function GenericPrintStringHeader() As String

        Dim Res As String

        If True = IsUBAWINTER() Then
            Res = "Date     Time   Freq   Mode MyCall       RST  Snt  Call            RST  Rcvd   Mult  Pts"
        Else
            If IsMeON() Then
                Res = "Date     Time  Freq   Mode MyCall       RST  Snt  Sect Call            RST  Rcvd    Sect  Mult Pts"
            Else
                Res = "Date     Time  Freq   Mode MyCall       RST  Snt  Call            RST  Rcvd   Sect  Mult  Pts"
            End If
        End If

        Return Res
    End Function
    Friend Overrides Function IsQsoNumbersByBand() As Boolean

        Return False

    End Function


    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        Dim Res As String = ""
        Res &= Format(c.Timestamp, "yyyyMMdd")
        Res &= " " & Format(c.Timestamp, "HHmm")
        ' The frequency is right-aligned in 9 characters with one decimal place. For example,
        ' 3525.0 is padded with 3 spaces.
        Res &= Space(9 - Len(Format(c.Freq, "0.0"))) & Format(c.Freq, "0.0")
        Res &= " " & Left(c.Mode & Space(3), 3)
        Res &= " " & AlleRelCommon.Station.MyCall & Space(12 - Len(AlleRelCommon.Station.MyCall))
        Res &= Space(4 - Len(Left(c.SNT, 3))) & Left(c.SNT, 3)

        If (api.ContestName() <> CStr(IsUBAWINTER())) Then
            ' Serial numbers below 1000 print as 3 digits after two spaces, and larger ones as 4
            ' digits after one space, so the column stays 5 wide. For example, 42 prints as "
            ' 042" and 1234 as " 1234".
            If c.SentNR < 1000 Then
                Res &= "  " & Format(c.SentNR, "000")
            Else
                Res &= " " & Format(c.SentNR, "0000")
            End If
        End If

        If IsMeON() Then
            If Len(AlleRelCommon.LastToken(api.ContestSentExch(), " ")) <> 3 _
            OrElse AlleRelCommon.LastToken(api.ContestSentExch(), " ") = "001" OrElse AlleRelCommon.LastToken(api.ContestSentExch(), " ") = "#" Then
                Res &= "  " & "???"
            Else
                Res &= "  " & Trim(AlleRelCommon.LastToken(api.ContestSentExch(), " ")) & Space(3 - Len(Trim(AlleRelCommon.LastToken(api.ContestSentExch(), " "))))
            End If
        End If

        Res &= "  " & c.Callsign & Space(15 - (Len(c.Callsign)))
        Res &= Space(4 - Len(Left(c.RCV, 3))) & Left(c.RCV, 3)

        If Not IsUBAWINTER() Then
            Res &= Right(Space(6) & Format(c.NR, "000"), 6)
        End If
        If IsON(c) Then
            ' ON sections are right-aligned in 5 characters. For other stations, Val turns Sect
            ' into a number first, so "7" prints as "  007".
            Res &= "  " & Space(5 - Len(Right(CStr(c.Sect), 5))) & Right(CStr(c.Sect), 5)
        Else
            Res &= "  " & Space(5 - Len(Right(Format(Val(c.Sect), "000"), 5))) & Format(Val(c.Sect), "000")
        End If
        ' The multiplier column shows the section when the first multiplier flag is set. Failing
        ' that, it shows the country prefix, except in UBAON. Otherwise it is left blank.
        If c.IsMultiplier1 Or c.IsMultiplier2 Then
            If c.IsMultiplier1 Then
                Res &= "  " & Space(5 - Len(Right(CStr(c.Sect), 5))) & Right(CStr(c.Sect), 5)
            Else
                If Not IsUBAON() Then
                    Res &= "  " & Space(5 - Len(c.CountryPrefix)) & c.CountryPrefix
                Else
                    Res &= "  " & Space(5)
                End If
            End If
        Else
            Res &= "  " & Space(5)
        End If

        Res &= "  " & c.Points
        Return Res
    End Function

    Friend Overrides Function MultiplierBands() As Short
        Return kAllHFContestAnd6And2
    End Function
    Friend Overrides Sub CallsignChanged(ByRef c As Object)
    End Sub

    ''' <summary>
    ''' Decides ON status by the worked station's resolved country prefix, not by the callsign text.
    ''' </summary>
    Private Function IsON(ByRef c As Object) As Boolean
        Dim Res As Boolean
        If c.Country.CountryPrefix = "ON" Then
            Res = True
        Else
            Res = False
        End If

        Return Res
    End Function

    Private Function IsMeON() As Boolean
        Dim Res As Boolean
        If AlleRelCommon.Station.MyCountry.CountryPrefix = "ON" Then
            Res = True
        Else
            Res = False
        End If

        Return Res
    End Function

    Friend Function IsUBAON() As Boolean
        Return (api.ContestName = "UBAON")
    End Function
    Friend Function IsUBAWINTER() As Boolean
        Return (api.ContestName = "UBAWINTER")
    End Function
    Friend Function IsUBASPRING() As Boolean
        Return (api.ContestName = "UBASPRING")
    End Function
    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
    End Sub
    ''' <summary>
    ''' Only UBAWINTER is reported as a mixed serial-number contest, matching its use of Sect for
    ''' either a section or a number.
    ''' </summary>
    Friend Overrides Function IsMixedSerialNumberContest() As Boolean
        Dim Res As Boolean
        If IsUBAWINTER() Then
            Res = True
        Else
            Res = False
        End If

        Return Res
    End Function

    Friend Overrides Function ExchLookupQuery() As String
        Return "Select Key from lookup where type = 'UBASECT'"
    End Function
    Friend Overrides Function SCPTextBoxName() As String
        Return "SECT"
    End Function

End Class
End Namespace
