Option Explicit On

Namespace AlleRel.Net
Class CYOHFDX
    Inherits IContest

    Sub New()

    End Sub

    'REQUIRED: Put unique designator in below
    ' And whether it is section or dxcc for multipliers
    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return "YO"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed
        api.AddChgContest("YOHFDX", "Romanian Amateur Radio Federation - YO DX HF", "YO-DX-HF", "Both", 3, "CountryPrefix", "Sect", "N/A", 1, 1, "3.0")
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

    ''' <summary>
    ''' Only operators outside Romania get the second multiplier, YO sections.
    ''' </summary>
    Friend Overrides Function Nummults() As Short
        If IsMeYO() Then
            Return 1
        End If
        Return 2
    End Function

    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        Dim QsoPoints As Integer = 0

        If IsMeYO() Then
            ' Select Case True takes the first case that holds. YO-to-YO contacts score 0, other
            ' contacts on the same continent score 4 and contacts on other continents score 8.
            Select Case True
                Case IsYO(c)
                    QsoPoints = 0
                Case IsMeYO() And api.IsSameContinent(c)
                    QsoPoints = 4
                Case IsMeYO() And Not api.IsSameContinent(c)
                    QsoPoints = 8
            End Select
        Else
            ' Case order matters here. The same-country test must come before the same-continent
            ' test, or those contacts would score 2 instead of 1. Contacts with YO score 8 and
            ' other continents score 4.
            Select Case True
                Case IsYO(c)
                    QsoPoints = 8
                Case Not IsYO(c) And api.IsSameCountry(c)
                    QsoPoints = 1
                Case Not IsYO(c) And api.IsSameContinent(c)
                    QsoPoints = 2
                Case Not IsYO(c) And Not api.IsSameContinent(c)
                    QsoPoints = 4
            End Select
        End If

        Return QsoPoints
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        ' YO stations send their section and everyone else sends a serial, so the exchange goes to
        ' Sect or Exchange1. RcvdExch must read from the same field.
        If IsYO(c) Then
            c.Sect = aStr
        Else
            c.Exchange1 = aStr
        End If
    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        If IsYO(c) Then
            Return CStr(c.Sect)
        End If
        Return CStr(c.Exchange1)
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        If IsMeYO() Then
            Return api.ContestSentExch
        End If
        ' Operators abroad send a serial padded to three digits, for example 7 gives "007".
        ' Serials of 1000 or more print in full.
        Return Format$(c.SentNR, "000")
    End Function

    Friend Overrides Function SectionADIFName() As String
        Return "SECTION"
    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        Dim SQLOut As String = ""

        ' YO contacts never count as a country multiplier. EXIT stops the multiplier query.
        If IsYO(c) Then
            SQLOut = "EXIT"
        Else
            ' Doubling single quotes keeps a prefix containing ' inside the SQL string literal.
            SQLOut = SQLOut & " CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
        End If

        Return SQLOut
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        Dim SQLOut As String = ""

        ' Sections only count for operators abroad, and only once a section has been entered.
        If IsMeYO() Then Return "EXIT"
        If c.Sect = "" Then Return "EXIT"
        If IsYO(c) Then
            SQLOut = SQLOut & "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
        Else
            SQLOut = "EXIT"
        End If

        Return SQLOut
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        Return "EXIT"
    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        Dim ErrorString As String
        Dim tmpString As String = ""

        ErrorString = ""

        ' For operators abroad, a valid section is replaced by the value the lookup returns, so
        ' later multiplier queries match the stored key.
        If IsYO(c) Then
            If IsMeYO() Then
                ErrorString = "YO stations not allowed"
            Else
                tmpString = api.ValidateViaLookup("YO", c.Sect)
                If Len(tmpString) = 0 Then
                    ErrorString = "Missing/Invalid Section!"
                Else
                    c.Sect = tmpString
                End If
            End If
        Else
            ' Stations outside Romania must send a serial number. Any value IsNumeric accepts
            ' passes.
            If Len(c.Exchange1) = 0 Then
                ErrorString = "Serial number needed"
            ElseIf IsNumeric(c.Exchange1) Then
            Else
                ErrorString = "Only numbers allowed"
            End If
        End If

        Return ErrorString

    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim LI As LogItems

        LI = CObj_Renamed
        If IsMeYO() Then
            LI.Add(LogItem.LogItemNameType.Timestamp, 1500)
            LI.Add(LogItem.LogItemNameType.CallSign, 1200)
            LI.Add(LogItem.LogItemNameType.Frequency, 900)
            LI.Add(LogItem.LogItemNameType.Mode, 500)
            LI.Add(LogItem.LogItemNameType.SentReport, 500)
            LI.Add(LogItem.LogItemNameType.ReceiveReport, 500)
            LI.Add(LogItem.LogItemNameType.Exchange1, 600)
            LI.Add(LogItem.LogItemNameType.CountryPrefix, 500)
            LI.Add(LogItem.LogItemNameType.IsMultiplier1, 400)
            LI.Add(LogItem.LogItemNameType.Points, 500)
        Else
            LI.Add(LogItem.LogItemNameType.Timestamp, 1500)
            LI.Add(LogItem.LogItemNameType.CallSign, 1200)
            LI.Add(LogItem.LogItemNameType.Frequency, 900)
            LI.Add(LogItem.LogItemNameType.Mode, 400)
            LI.Add(LogItem.LogItemNameType.SentReport, 500)
            LI.Add(LogItem.LogItemNameType.SentNR, 400)
            LI.Add(LogItem.LogItemNameType.ReceiveReport, 500)
            ' The layout abroad adds the sent serial, the section and its multiplier flag. These
            ' match the second multiplier, which only these operators have.
            LI.Add(LogItem.LogItemNameType.Exchange1, 600)
            LI.Add(LogItem.LogItemNameType.Section, 500)
            LI.Add(LogItem.LogItemNameType.IsMultiplier2, 400)
            LI.Add(LogItem.LogItemNameType.CountryPrefix, 500)
            LI.Add(LogItem.LogItemNameType.IsMultiplier1, 400)
            LI.Add(LogItem.LogItemNameType.Points, 500)
        End If
    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String

        If IsMeYO() Then
            ' The labels follow the field order added in EntryWindowInfo for each case.
            Return "Snt    Rcv    Exch"

        Else
            Return "Snt       Nr       Rcv    Exch"
        End If

    End Function

    'REQUIRED: Define what goes on the Log Entry Screen
    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim LI As LogItems

        LI = CObj_Renamed
        If IsMeYO() Then
            LI.Add(LogItem.LogItemNameType.SNTText, 450)
            LI.Add(LogItem.LogItemNameType.RCVText, 450)
            LI.Add(LogItem.LogItemNameType.Exchange1Text, 700)
        Else
            LI.Add(LogItem.LogItemNameType.SNTText, 450)
            LI.Add(LogItem.LogItemNameType.SntNrText, 600)
            LI.Add(LogItem.LogItemNameType.RCVText, 450)
            LI.Add(LogItem.LogItemNameType.Exchange1Text, 700)
        End If

    End Sub

    'REQUIRED: Validate or reformat the exchange. Not all Exchnages are created equal
    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
        Dim Answer As String

        If IsYO(c) Then
            Answer = DBSupport.ValidateInLookup("YO", ExchTextBox.Text, "", False)
            c.Sect = Answer
        Else
            ' Val reads only the leading digits, so "12ab" is stored as "012". Text with no
            ' leading digits is stored as "000".
            c.Exchange1 = Format$(Val(ExchTextBox.Text), "000")
        End If

    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        ' Fills the section from earlier data only when the box is empty, so typed input is never
        ' overwritten.
        If IsYO(c) And Len(ExchTextBox.Text) = 0 Then
            If IsDupe Then
                ExchTextBox.Text = DBSupport.GetColumn(c.Callsign, "Sect")
            Else
                ExchTextBox.Text = DBSupport.GetColumn(c.Callsign, "Sect")
            End If
        End If

    End Sub

    'REQUIRED: Put the contact's exchange into the exchange textbox
    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)

        If IsYO(c) Then
            ExchTextBox.Text = c.Sect
        Else
            ExchTextBox.Text = Format$(Val(c.Exchange1), "000")
        End If
    End Sub

    'REQUIRED: To Get specific contact info you want to see on the CheckWindow and EditWindow
    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub

    'REQUIRED: The Version of this contest
    Friend Overrides Function Version() As String
        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    'REQUIRED: Define any information you want show in informtation line on EntryForm. 
    ' Return String.Empty if not needed.
    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Return String.Empty
    End Function

    'REQUIRED: How many differnt ways can the Cabrillo file be written. If this value<>0, DefaultContestExchange() is called
    Friend Overrides Function CabrilloFormat() As Short
        Return 1
    End Function

    'REQUIRED: Prefill the SentExch with this (if needed). Called after every Entry Window has been setup is called if this is defined
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        If IsMeYO() Then
            Return "County"
        Else
            Return "#"
        End If
    End Function

    'REQUIRED: if True, Entryform wil dim the text if station is not workable (e.g Band changes during contest)
    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        Return True
    End Function

    'REQUIRED: Define any instructions specific to this contest
    Friend Overrides Function SpecialInstructions() As String
        Return String.Empty
    End Function

    'REQUIRED: Force a specific dupe sql if computing dupes does not work using standard techniques
    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        Return String.Empty
    End Function

    'REQUIRED: return first second of contest on day specified by dte
    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' Takes the date part of dte and steps back to the Saturday on or before it; Weekday with
        ' FirstDayOfWeek.Saturday is 1 on Saturday and 7 on Friday. The added 0.5 day makes the
        ' start 12:00 that Saturday. For example, a Sunday gives Weekday 2, so 2 - 1 = 1 day back,
        ' which lands on Saturday 12:00.
        Return DateTime.FromOADate(CDate(Format$(dte, "yyyy-MM-dd")).ToOADate - DateAndTime.Weekday(dte, FirstDayOfWeek.Saturday) + 1 + 0.5)
    End Function

    'REQUIRED: return end of contest (last second possible)
    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' The window lasts exactly 24 hours, so it ends at Sunday 12:00 after the start computed
        ' above.
        Return DateTime.FromOADate(StartOfContest(dte).ToOADate + 1)
    End Function

    'REQUIRED: If Mult per coontest, return which Mult Type.
    '  Onceperband,
    '  OncePerBandMode,
    '  OncePerContest,
    '  PerQso,
    '  None
    Friend Overrides Function IsMultPer(ByRef m As Short) As IContest.MultPer
        ' Each multiplier counts once on each band.
        Return IContest.MultPer.Onceperband
    End Function

    'REQUIRED: If applicable return number of minutes. If not return 0 or less.
    Friend Overrides Function MinimumOffTime() As Short
        Return 10
    End Function

    'REQUIRED: If True, WAE country database is used in place of the standard Cty.dat
    '  WAE countries have some extra options not found in official DXCC
    Friend Overrides Function UsesWAECountries() As Boolean
        Return False
    End Function

    ' Required: Set SentTime if used by Contest. Called when contact is created.
    ' If used for contest, format must be: "dd-HHmm"  (e.g. 02-0035)
    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return String.Empty
    End Function

    ' Required: Compute score.
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' Must agree with ScoreSqlString. For example, 100 points with 20 countries and 10 YO
        ' sections gives 100 * (20 + 10 + 0) = 3000.
        Return PointTotal * (Mult1Count + mult2Count + Mult3Count)
    End Function

    ' Required: Define SQL string for computing score
    Friend Overrides Function ScoreSqlString() As String
        If IsMeYO() Then
            ' A YO operator has only the country multiplier, because MultSqlString2 always returns
            ' EXIT for them.
            Return "Sum(IsMultiplier1) * Sum(Points) as TotalScore"
        Else
            Return "(sum(isMultiplier1) + sum(IsMultiplier2)) * sum(Points) as TotalScore"
        End If
    End Function

    ' Required: Define multiplier text for score summary
    Friend Overrides Function ScoreSummaryMultNames() As String
        If IsMeYO() Then
            Return "DXC"
        Else
            Return "DXC,Cty"
        End If
    End Function

    'REQUIRED: When write the Cabrillo file, 
    ' return contact QSO: info in this function
    ' or Semicolon (;) if non-Cabrillo info
    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Return String.Empty
    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        Dim PrintString As String

        PrintString = ""
        PrintString = PrintString & Format$(c.Timestamp, "yyyyMMdd")
        PrintString = PrintString & " " & Format$(c.Timestamp, "HHmm")
        ' Right-aligns the frequency in 9 characters, for example 14025.5 is 7 characters and gets
        ' 2 spaces. Every padding below uses Space, which raises an error if a field is longer
        ' than its column.
        PrintString = PrintString & Space$(9 - Len(Format$(c.Freq, "0.0"))) & Format$(c.Freq, "0.0")
        PrintString = PrintString & " " & Left$(c.Mode & Space(4), 4)
        PrintString = PrintString & " " & AlleRelCommon.Station.MyCall & Space(12 - Len(AlleRelCommon.Station.MyCall))
        PrintString = PrintString & Space(4 - Len(Left(c.SNT, 3))) & Left(c.SNT, 3)
        If AlleRelCommon.Station.MyCountry.CountryPrefix = "YO" Then
            PrintString = PrintString & "  " & Trim(api.ContestSentExch) & Space(4 - Len(Trim(api.ContestSentExch)))
        Else
            ' Both branches are 5 characters wide ("  007" and " 1234"), so the Call column stays
            ' aligned with the header.
            If c.SentNR < 1000 Then
                PrintString = PrintString & "  " & Format$(c.SentNR, "000")
            Else
                PrintString = PrintString & " " & Format$(c.SentNR, "0000")
            End If
        End If
        PrintString = PrintString & "  " & c.Callsign & Space(15 - Len(c.Callsign))
        PrintString = PrintString & Space$(4 - Len(Left(c.RCV, 3))) & Left(c.RCV, 3)
        If IsNumeric(c.Exchange1) Then
            ' Numeric exchanges are right-aligned in 6 characters, for example "7" becomes "
            ' 007".
            PrintString = PrintString & Right$(Space(6) & Format$(CInt(c.Exchange1), "000"), 6)
        Else
            PrintString = PrintString & Right$(Space(6) & c.Exchange1, 6)
        End If
        If IsMeYO() Then
            If c.IsMultiplier1 Then
                PrintString = PrintString & "  " & c.CountryPrefix & Space(6 - Len(Left(c.CountryPrefix, 6)))
            Else
                PrintString = PrintString & "  " & Space(6)
            End If
        Else
            ' Operators abroad see the section when it was a new multiplier, otherwise the country
            ' prefix. A blank column of the same width keeps the points aligned.
            If c.IsMultiplier2 Then
                PrintString = PrintString & "  " & c.Sect & Space(6 - Len(Right(c.Sect, 6)))
            ElseIf c.IsMultiplier1 Then
                PrintString = PrintString & "  " & c.CountryPrefix & Space(6 - Len(Left(c.CountryPrefix, 6)))
            Else
                PrintString = PrintString & "  " & Space(6)
            End If
        End If
        PrintString = PrintString & " " & c.Points

        Return PrintString
    End Function

    'REQUIRED: This controls whether QSO:' numbers start at 1 every band or are contiguous over bands.
    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        Return False
    End Function

    'REQUIRED: This defines the printed output for the Print Log menu selection
    Friend Overrides Function GenericPrintStringHeader() As String
        ' Column spacing must match the widths built in GenericPrintString.
        Return "Date     Time   Freq  Mode  MyCall       RST  Snt  Call            RST   Rcv  Mult  Pts"
    End Function

    'REQUIRED: Define which bands are just for multipliers. Set QSO Number to 0 for these bands
    'Returns 0 if nothing defined.
    Friend Overrides Function MultiplierBands() As Short
        Return kAllHFContestBands
    End Function

    Friend Function IsYO(ByRef c As Object) As Boolean
        IsYO = False
        ' A contact is treated as Romanian only when its prefix is exactly "YO".
        If c.CountryPrefix = "YO" Then
            IsYO = True
        End If
    End Function

    Friend Function IsMeYO() As Boolean
        Dim aString As String

        IsMeYO = False
        aString = api.MyCountryPrefix
        If aString = "YO" Then
            IsMeYO = True
        End If
    End Function

    ' Required: called when contact callsign is changed. 
    ' Is really just a pass through for now.
    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub

    ' Required: When contact callsign is changed, called with the NameTextBox for updating
    ' Is really just a pass through for now.
    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub

    ' Required: to return true if contest can have mixed (numerical and non-numerical) serial numbering
    Friend Overrides Function IsMixedSerialNumberContest() As Boolean
        Return True
    End Function

    ' optional: Exchange lookup query sql. Must return a single column/single value or error results
    ' Return String.Empty if not used
    Friend Overrides Function ExchLookupQuery() As String
        Return "Select Key from lookup where type = 'YO'"
    End Function

    ' optional: Set the name of Callsign, Section cross reference textbox
    ' Return String.Empty if not used
    Friend Overrides Function SCPTextBoxName() As String
        Return "EXCHANGE1"
    End Function

End Class

End Namespace
