' Implements the YU DX contest plug-in: the host calls these overrides for scoring, multiplier SQL
' conditions, contact checks, log and entry-window layout, contest timing, and Cabrillo and print
' lines. Nearly every choice depends on whether the operator's own prefix (api.MyCountryPrefix) is
' "YU". A YU operator sends a county with no sent serial and gets no second multiplier. Any other
' operator sends serial numbers and also counts the counties of YU stations. Initialize must run
' first, because it stores the host reference in api and most other members read it.
Imports Microsoft.VisualBasic.FileIO.FileSystem

Namespace AlleRel.Net
Friend Class CYUDX
    Inherits IContest

#Region " Properties "

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return "YUDX"
        End Get
    End Property

    Friend Overrides ReadOnly Property MultType() As String
        Get
            Return "Exchange1"
        End Get
    End Property
#End Region
#Region "Contest Configuration Methods"

    ''' <summary>
    ''' Stores the host interface in api before registering the contest, so every later call that
    ''' reads api sees this host; it also clears the shared digital-time flag in AlleRelCommon.
    ''' </summary>
    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed
        api.AddChgContest("YUDX", "Serbia Amateur Radio Union, YU DX", "YU-DX", "Both", 3,
                          "CountryPrefix", "Exchange1", "N/A", 1, 1, "3.0")
        AlleRelCommon.UsesDigitalTimeRoutine = False
    End Sub

    Friend Overrides Function IsShowMyCountryStations() As Boolean
        Return True
    End Function
    '
    Friend Overrides Function IsShowWARCBands() As Boolean
        Return False
    End Function

    Friend Overrides Function ZoneType() As String
        Return "CQ"
    End Function

    ''' <summary>
    ''' The sent exchange passes through unchanged apart from conversion to String.
    ''' </summary>
    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
        Return CStr(aStr)
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function

    Friend Overrides Function Nummults() As Short
        ' The two multipliers are backed by MultSqlString and MultSqlString2; MultSqlString3
        ' always yields "EXIT".
        Return 2
    End Function
    '============================================================================
    '======================     Point System!   =================================
    '============================================================================
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer

        ComputePoints = 0
        ' A branch runs only when its test holds. The
        ' last test is the negation of the one before it, so every contact not caught earlier
        ' scores 4.
        ' Any contact with a YU station scores 10 for a non-YU station and 1 for a YU station.
        ' This check comes before the same-country and same-continent checks.
        If c.Country.CountryPrefix = "YU" Then
            ' For example, an operator whose own prefix is "DL" gets 10 for a YU contact, while an
            ' operator whose own prefix is "YU" gets 1.
            If api.MyCountryPrefix <> "YU" Then
                ComputePoints = 10 ' Yu to world
            Else
                ComputePoints = 1 ' Yu to Yu
            End If
        ElseIf api.IsSameCountry(c) Then
            ComputePoints = 1
        ElseIf api.IsSameContinent(c) Then
            ComputePoints = 2
        ElseIf Not api.IsSameContinent(c) Then
            ComputePoints = 4
        End If
    End Function
    '============================================================================

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function SectionADIFName() As String
        Return "COMMENT"
    End Function

    ''' <summary>
    ''' Builds a condition that matches earlier contacts with the same CountryPrefix, doubling
    ''' apostrophes so the value stays one SQL literal (O'X becomes 'O''X'); callsigns ending in /MM
    ''' keep the marker "EXIT" instead.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        Dim Temp As String

        Temp = "EXIT"
        If Right(c.Callsign, 3) <> "/MM" Then
            Temp = "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
        End If

        Return Temp
    End Function
    '
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        Dim Temp As String

        Temp = "EXIT"
        If api.MyCountryPrefix <> "YU" Then
            If Right(c.Callsign, 3) <> "/MM" Then
                If c.CountryPrefix = "YU" Then
                    Temp = "Exchange1 = '" & Replace(CStr(c.Exchange1), "'", "''") & "'"
                Else
                    Return Temp
                End If
            End If
        End If

        Return Temp
    End Function

    ''' <summary>
    ''' YU contacts must carry a county; other contacts must have no county and a nonzero serial.
    ''' The serial test is reached only for non-YU contacts with an empty Exchange1. The country
    ''' test reads c.Country.CountryPrefix, unlike the SQL builders, which read c.CountryPrefix.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        If c.Country.CountryPrefix = "YU" Then
            If c.Exchange1.length = 0 Then
                Return "Missing/Invalid County!!"
            End If
        ElseIf c.exchange1.length > 0 Then
            Return "County not allowed"
        ElseIf c.nr = 0 Then
            Return "Invalid Serial Nr"
        End If

        Return ""
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        Return "EXIT"
    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        CreateKeysSQLString = ""

    End Function

    ''' <summary>
    ''' Columns depend on the operator: the SentNR and IsMultiplier2 columns are added only for
    ''' non-YU operators, matching FrameText, EntryWindowInfo and MultSqlString2.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        ' CObj is a reference to LogItems
        Dim [CObj] As LogItems
        [CObj] = CObj_Renamed

        'This routine determines the names of the fields to appear in the Log
        'window and their widths

        [CObj].Add(LogItem.LogItemNameType.Timestamp, 1500)
        [CObj].Add(LogItem.LogItemNameType.CallSign, 1200)
        [CObj].Add(LogItem.LogItemNameType.Frequency, 900)
        [CObj].Add(LogItem.LogItemNameType.Mode, 500)
        [CObj].Add(LogItem.LogItemNameType.SentReport, 500)
        [CObj].Add(LogItem.LogItemNameType.ReceiveReport, 500)
        If api.MyCountryPrefix <> "YU" Then [CObj].Add(LogItem.LogItemNameType.SentNR, 600)
        [CObj].Add(LogItem.LogItemNameType.NR, 600)
        [CObj].Add(LogItem.LogItemNameType.CountryPrefix, 500)
        [CObj].Add(LogItem.LogItemNameType.Exchange1, 400)
        [CObj].Add(LogItem.LogItemNameType.IsMultiplier1, 400)
        If api.MyCountryPrefix <> "YU" Then [CObj].Add(LogItem.LogItemNameType.IsMultiplier2, 400)
        [CObj].Add(LogItem.LogItemNameType.Points, 500)
    End Sub

    ''' <summary>
    ''' These captions follow the field order set by EntryWindowInfo, with the SntNR heading present
    ''' only when the SntNrText field is.
    ''' </summary>
    Friend Overrides Function FrameText(ByRef c As Object) As String
        If api.MyCountryPrefix = "YU" Then
            Return "Snt        Rcv         RcvNR    County"
        Else
            Return "Snt        SntNR      Rcv         RcvNR    County"
        End If
    End Function

    ''' <summary>
    ''' A YU operator gets four entry fields and any other operator gets five; the extra one is the
    ''' sent serial number.
    ''' </summary>
    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        ' CObj is a reference to LogItems
        Dim [CObj] As LogItems
        [CObj] = CObj_Renamed

        'This routine determines the names of the fields to appear in the data entry window   
        [CObj].Add(LogItem.LogItemNameType.SNTText, 500)
        If api.MyCountryPrefix <> "YU" Then [CObj].Add(LogItem.LogItemNameType.SntNrText, 600)
        [CObj].Add(LogItem.LogItemNameType.RCVText, 500)
        [CObj].Add(LogItem.LogItemNameType.RcvNrText, 600)
        [CObj].Add(LogItem.LogItemNameType.Exchange1Text, 400)
    End Sub

    ''' <summary>
    ''' FindCountry runs first so that c.CountryPrefix reflects the current callsign before it is
    ''' tested. If the call fails isTWValidCall and starts with neither YU nor YT, no field is
    ''' skipped. Otherwise YU contacts skip the received-serial field and all others skip the county
    ''' field.
    ''' </summary>
    Friend Overrides Function SkipItem(ByRef c As Contact, l As LogItem) As Boolean
        ' This routine if a LogItem should be skipped over during data entry
        c.Country.FindCountry(c.CallSign)
        If Not AlleRelCommon.isTWValidCall(c.CallSign) And
                          Left(c.CallSign, 2) <> "YU" And
                          Left(c.CallSign, 2) <> "YU" And
                          Left(c.CallSign, 2) <> "YT" And
                          Left(c.CallSign, 2) <> "YT" Then
            Return False
        ElseIf c.CountryPrefix = "YU" Then
            Return (l.ItemNameText = "RcvNrText")
        Else
            Return (l.ItemNameText = "Exchange1Text")
        End If
    End Function

    ''' <summary>
    ''' Only YU contacts get a county: the typed text is checked against the "YUDX" lookup and the
    ''' result is stored in exchange1. For other contacts, exchange1 is left untouched.
    ''' </summary>
    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
        If c.CountryPrefix = "YU" Then
            c.exchange1 = DBSupport.ValidateInLookup("YUDX", ExchTextBox.Text, "", False)
        End If
    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        ' This routine is called whenever SPACE is pressed in the callsign entry box
        ' You can add significance to this, like doing a prefix look up, 
        ' This is intended to be used when the Exchange doesn't happen in the callsign
        ' entry field. 
        ' Note that ExchTextBox is a TextBox object variable.
    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)
        ' This routine is called from the contact object and exists just to bridge the Object in the contact
        ' with TextBox on the form.
    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
    End Sub

    Friend Overrides Function Version() As String
        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Return ""
    End Function
#End Region

#Region "Log File Functions"


    Friend Overrides Function CabrilloFormat() As Short
        Return 99
    End Function

    ''' <summary>
    ''' A YU operator's default exchange is "URCOUNTY"; any other operator's is "#".
    ''' </summary>
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        If api.MyCountryPrefix = "YU" Then
            Return "URCOUNTY"
        Else
            Return "#"
        End If
    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        ' The comparison is strictly greater than, so a band value of exactly 1.8 is not workable.
        Return c.Band > 1.8
    End Function

    Friend Overrides Function SpecialInstructions() As String
        Return ""
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' Formatting to a date string drops the time of day. Weekday counts Saturday as 1 through
        ' Friday as 7, so subtracting it and adding 1 lands on the Saturday on or before dte, and
        ' the added 0.5 day sets 12:00. For example, a Monday has Weekday 3, so the result is two
        ' days earlier: Saturday at 12:00.
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate() - Weekday(dte, FirstDayOfWeek.Saturday) + 1 + 0.5)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' The contest lasts exactly one day from the start, ending Sunday at 12:00.
        Return DateTime.FromOADate(StartOfContest(dte).ToOADate() + 1)
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As IContest.MultPer
        ' Each multiplier counts once per band, over the bands given by MultiplierBands.
        Return IContest.MultPer.Onceperband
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
    ''' Points are multiplied by the sum of all multiplier counts: 500 points with 40 + 10 + 0
    ''' multipliers gives 25000.
    ''' </summary>
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        Return PointTotal * (Mult1Count + mult2Count + Mult3Count)
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        ' The two names line up with the two multipliers reported by Nummults.
        Return "DXC,Cty"
    End Function

    ' Close QSO:
    ' QSO: ***** *------** *-----** *---** **-- **-- *---** *** *-------------* *---** *------** .
    ' Compact QSO:
    '      ***** **-------** **** *---** **--- *-----** **** **--- -**--** - 
    '      FREQ  MODE   DATE       TIME CALL   RST EXCH NUM_SENT  CALL       RST EXCH TX NUM_RCVD X                    x

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        ' Where other operators put a 4-digit sent serial, a YU operator puts the last three
        ' characters of the sent exchange. The received part is the county for YU contacts and the
        ' 4-digit serial otherwise. StrPad already appends a space, so each padded field is
        ' followed by two spaces.
        Dim TempString As String = ""
        If api.MyCountryPrefix = "YU" Then
            TempString = StrPad(api.MyCall, 13) & " " & StrPad(c.SNT, 3) & " " & Right(api.ContestSentExch, 3) & " " & StrPad(c.CallSign, 13) & " " & StrPad(c.RCV, 3) & " "
        Else
            TempString = StrPad(api.MyCall, 13) & " " & StrPad(c.SNT, 3) & " " & Format(c.SentNR, "0000") & " " & StrPad(c.CallSign, 13) & " " & StrPad(c.RCV, 3) & " "
        End If
        If c.Country.CountryPrefix = "YU" Then
            TempString = TempString & c.Exchange1
        Else
            TempString = TempString & Format(c.NR, "0000")
        End If
        Return TempString

    End Function

    ''' <summary>
    ''' Pads with spaces or truncates to exactly length characters, then appends one space:
    ''' StrPad("YU1AA", 13) gives "YU1AA", eight spaces, then one more space, 14 characters in all.
    ''' </summary>
    Private Function StrPad(ByRef aStr As String, ByRef length As Short) As String
        StrPad = Left(aStr & Space(length), length) & " "
    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        Dim PrintString As String

        'This routine formats how the contact is printed on the screen 

        PrintString = ""
        PrintString = PrintString & Format(c.Timestamp, "yyyyMMdd")
        PrintString = PrintString & " " & Format(c.Timestamp, "HHmm")
        ' The frequency is right-aligned in 9 characters: 14025.0 formats to 7 characters and gets
        ' two leading spaces.
        PrintString = PrintString & Space(9 - Len(Format(c.Freq, "0.0"))) & Format(c.Freq, "0.0")
        PrintString = PrintString & " " & Left(c.Mode & Space(4), 4)
        PrintString = PrintString & " " & AlleRelCommon.Station.MyCall & Space(12 - Len(AlleRelCommon.Station.MyCall))
        PrintString = PrintString & Space(4 - Len(Left(c.SNT, 3))) & Left(c.SNT, 3)
        ' The sent exchange is shown as a 2-digit number; Val returns 0 for non-numeric text, so a
        ' county such as a name prints as "00".
        PrintString = PrintString & " " & Format(Val(Trim(api.ContestSentExch)), "00") & Space(Math.Max(0, 4 - Len(Trim(api.ContestSentExch))))
        PrintString = PrintString & "  " & c.Callsign & Space(15 - Len(c.Callsign))
        PrintString = PrintString & Space(4 - Len(Left(c.RCV, 3))) & Left(c.RCV, 3)
        ' The received serial is zero-padded to four digits, so 7 prints as "0007".
        PrintString = PrintString & Space(1) & Format(c.NR, "0000")
        If c.IsMultiplier1 Then
            ' The prefix is right-aligned in two columns only for a first-multiplier contact;
            ' Math.Max keeps Space from getting a negative count for longer prefixes.
            PrintString = PrintString & "   " & Space(Math.Max(0, CInt(2 - c.CountryPrefix.length))) & c.CountryPrefix
        Else
            PrintString = PrintString & "   " & Space(2)
        End If
        ' The county is printed only when the contact set the second multiplier; otherwise three
        ' blanks keep the Pts column aligned.
        If c.IsMultiplier2 Then
            PrintString = PrintString & "   " & c.exchange1
        Else
            PrintString = PrintString & "   " & Space(3)
        End If
        PrintString = PrintString & "  " & Format(c.Points, "00")

        Return PrintString
    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        Return False
    End Function

    Friend Overrides Function GenericPrintStringHeader() As String
        ' These column captions are meant to sit over the fixed-width lines built by
        ' GenericPrintString.
        Return "Date     Time   Freq   Mode MyCall       Snt Exch   Call            Rec Exch Mult1 Mult2 Pts"
    End Function

    Friend Overrides Function MultiplierBands() As Short
        ' Multipliers count on every band in kAllHFContestBands, which combines with the
        ' once-per-band rule in IsMultPer.
        Return kAllHFContestBands
    End Function


#End Region

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub

End Class
End Namespace
