' Holds the contest rules for one contest, and most behaviour depends on two checks. IsMe4X tests
' whether the logging station's country prefix is "4X", and Is4X tests the same for the worked
' station. Initialize must run first, because it stores the plugin API in api, which later calls
' use for continent and country checks, lookups and the sent exchange. The received exchange goes
' into Sect for 4X contacts and into Exchange1 for all others, and the exchange, validation and
' entry-box methods all branch the same way to keep that split. Multipliers are matched through
' SQL fragments on Sect and CountryPrefix, and the score is the point total times the sum of the
' multiplier counts.
Imports AlleRel.Net.AlleRelCommon


Namespace AlleRel.Net
Class CHOLYLAND
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return "HOLYLAND"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed
        ' The first argument "HOLYLAND" is the same key that MultWindowType returns and that the
        ' section lookups in QsoErrorString and Exchange1Changed use.
        api.AddChgContest("HOLYLAND", "NEW HOLYLAND DX (WWHC)", "HOLYLAND-DX", "BOTH", 3, "Sect",
                          "CountryPrefix", "N/A", 1, 1, "3.0")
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

    ''' <summary>
    ''' Both branches return 2, which matches the two multiplier SQL builders; MultSqlString3
    ''' returns only the marker string "EXIT".
    ''' </summary>
    Friend Overrides Function Nummults() As Short
        If IsMe4X() Then
            Return 2
        End If
        Return 2
    End Function

    ''' <summary>
    ''' Select Case True takes the first case that holds, so order decides points. For example, a 4X
    ''' logger working a non-4X station on another continent gets 8, and a non-4X logger working any
    ''' 4X station also gets 8. Every branch ends in a pair of opposite cases, so PointsTotal never
    ''' stays 0.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        Dim PointsTotal As Integer = 0

        If IsMe4X() Then
            Select Case True
                ' The maritime mobile suffix is tested before the country checks, so a 4X station
                ' signing /MM scores 4 rather than 1 or 8.
                Case Right(CStr(c.CallSign), 3) = "/MM" : PointsTotal = 4

                Case Is4X(c) : PointsTotal = 1
                Case api.IsSameContinent(c) : PointsTotal = 2
                Case Not api.IsSameContinent(c) : PointsTotal = 8
            End Select
        Else
            Select Case True
                Case Right(CStr(c.CallSign), 3) = "/MM" : PointsTotal = 4

                Case Is4X(c) : PointsTotal = 8
                ' Same country is tested before same continent, so a contact in the logger's own
                ' country scores 1 instead of 2.
                Case Not (Is4X(c)) And api.IsSameCountry(c) : PointsTotal = 1
                Case Not (Is4X(c)) And api.IsSameContinent(c) : PointsTotal = 2
                Case Not (Is4X(c)) And Not api.IsSameContinent(c) : PointsTotal = 4
            End Select
        End If

        Return PointsTotal
    End Function

    ''' <summary>
    ''' 4X stations send a section, which goes into Sect; all others send a serial number, which
    ''' goes into Exchange1. RcvdExch reads back from the same field.
    ''' </summary>
    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        If Is4X(c) Then
            c.Sect = aStr
        Else
            c.Exchange1 = aStr
        End If
    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        If Is4X(c) Then
            Return CStr(c.Sect)
        End If
        Return CStr(c.Exchange1)
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        If IsMe4X() Then
            Return api.ContestSentExch()
        End If
        ' Non-4X loggers send their zero-padded serial, e.g. SentNR 7 becomes "0007"; 4X loggers
        ' send the fixed exchange from the API instead.
        Return Format(c.SentNR, "0000")
    End Function

    Friend Overrides Function SectionADIFName() As String
        Return "SECT"
    End Function


    ''' <summary>
    ''' Returns an empty string for /MM calls or an empty Sect. Single quotes are doubled, so a Sect
    ''' of AB'C gives Sect = 'AB''C'.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        Dim Sqlstring = ""
        Dim TempSqlString = ""

        If Right(c.CallSign, 3) <> "/MM" Then
            If Not c.Sect = "" Then
                TempSqlString = TempSqlString & "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
                Sqlstring = TempSqlString
            End If
        End If
        Return Sqlstring
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        Dim Sqlstring = ""
        Dim TempSqlString = ""

        If Right(c.CallSign, 3) <> "/MM" Then
            ' Unlike the section fragment, this one is built even when CountryPrefix is empty;
            ' only /MM calls get an empty string.
            TempSqlString = TempSqlString & " CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
            Sqlstring = TempSqlString
        End If
        Return Sqlstring
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        Return "EXIT"
    End Function

    ''' <summary>
    ''' An empty return means the contact is valid. For non-4X contacts the empty check comes first,
    ''' so a blank serial reports "Serial number needed" rather than the non-numeric message.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        Dim retStr As String = ""

        If Is4X(c) Then
            Dim SectionToValidate As String = c.Sect
            Dim ReturnedValue As String = api.ValidateViaLookup("HOLYLAND", SectionToValidate)
            ' Sect takes whatever SectionToValidate holds after the lookup call. A non-empty
            ' lookup result then replaces it with the returned value.
            c.Sect = SectionToValidate

            Select Case Len(ReturnedValue)
                Case 0
                    Return "Missing/Invalid Section!"
                Case Else
                    c.Sect = ReturnedValue
            End Select

            Return retStr
        End If

        Select Case True
            Case Len(c.Exchange1) = 0 : retStr = "Serial number needed"
            Case Not IsNumeric(c.Exchange1) : retStr = "Only numbers allowed"

        End Select

        Return retStr
    End Function

    ''' <summary>
    ''' The numbers are column widths. The 4X-logger layout adds a CountryPrefix column and drops
    ''' SentNR, since that side does not send a serial.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim LogItems As LogItems = CObj_Renamed

        If IsMe4X() Then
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
            LogItems.Add(LogItem.LogItemNameType.IsMultiplier2, 400)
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
            LogItems.Add(LogItem.LogItemNameType.Section, 600)
            LogItems.Add(LogItem.LogItemNameType.IsMultiplier1, 400)
            LogItems.Add(LogItem.LogItemNameType.IsMultiplier2, 400)
            LogItems.Add(LogItem.LogItemNameType.Points, 500)
        End If
    End Sub

    ''' <summary>
    ''' The header text is the same for every station, although the 4X entry layout has no SntNr
    ''' box.
    ''' </summary>
    Friend Overrides Function FrameText(ByRef c As Object) As String
        Return "Snt     SntNr     Rcv    Exch/Area"
    End Function

    ''' <summary>
    ''' The entry boxes follow the same split as SentExch: the SntNrText box appears only for non-4X
    ''' loggers.
    ''' </summary>
    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim LogItems As LogItems = CObj_Renamed

        If IsMe4X() Then
            LogItems.Add(LogItem.LogItemNameType.SNTText, 450)
            LogItems.Add(LogItem.LogItemNameType.RCVText, 450)
            LogItems.Add(LogItem.LogItemNameType.Exchange1Text, 1000)
        Else
            LogItems.Add(LogItem.LogItemNameType.SNTText, 450)
            LogItems.Add(LogItem.LogItemNameType.SntNrText, 600)
            LogItems.Add(LogItem.LogItemNameType.RCVText, 450)
            LogItems.Add(LogItem.LogItemNameType.Exchange1Text, 1000)
        End If
    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
        If Is4X(c) Then
            ' The validated value, not the raw text, is stored in Sect; other stations keep the
            ' typed text as is.
            Dim Section As String = DBSupport.ValidateInLookup("HOLYLAND", ExchTextBox.Text, "", False)
            c.Sect = Section
        Else
            c.Exchange1 = ExchTextBox.Text
        End If
    End Sub

    ''' <summary>
    ''' Acts only for a 4X contact with an empty exchange box, filling it with the Sect stored for
    ''' that callsign. Dupe and non-dupe contacts are filled the same way.
    ''' </summary>
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)

        If Is4X(c) And Len(ExchTextBox.Text) = 0 Then
            Select Case True
                Case IsDupe
                    ExchTextBox.Text = DBSupport.GetColumn(c.Callsign, "Sect")

                Case Else
                    ExchTextBox.Text = DBSupport.GetColumn(c.Callsign, "Sect")
            End Select
        End If
    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)
        If Is4X(c) Then
            ExchTextBox.Text = c.Sect
        Else
            ExchTextBox.Text = c.Exchange1
        End If
    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
    End Sub

    Friend Overrides Function Version() As String
        ' Built from Major, Minor and Revision, so the Build part is left out.
        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." &
               My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        Return 1
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        Return ""
    End Function

    ''' <summary>
    ''' Every path returns True, so any station can be worked.
    ''' </summary>
    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        If IsMe4X() Then Return True
        If Is4X(c) Then Return True

        Return True
    End Function

    Friend Overrides Function SpecialInstructions() As String
        Return ""
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As DateTime) As DateTime
        ' Weekday with Friday as first day gives 1 for Friday and 2 for Saturday, and the time
        ' of day is dropped first. A Saturday date therefore gives the Friday before at 21:00
        ' (0.875 of a day), and a Friday date gives that same Friday at 21:00.
        Dim dteStart As DateTime = DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate _
                                                       - (Weekday(dte, FirstDayOfWeek.Friday) - 1) + 0.875)
        Return dteStart
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As DateTime) As DateTime
        ' The window is one day from StartOfContest, e.g. Friday 21:00 to Saturday 21:00. A Sunday
        ' date gives Weekday 3, so the start moves back two days to that Friday.
        Return DateTime.FromOADate(StartOfContest(dte).ToOADate + 1)
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        Return MultPer.Onceperband
    End Function

    ''' <summary>
    ''' The match is exact, so a prefix with different case or extra characters counts as non-4X.
    ''' </summary>
    Friend Function Is4X(ByRef c As Object) As Boolean
        Dim Iscontest4X As Boolean = False
        If c.CountryPrefix = "4X" Then Iscontest4X = True
        Return Iscontest4X
    End Function

    Friend Function IsMe4X() As Boolean
        Dim IsLogger4X As Boolean = False
        ' Uses the station's own country from Station.MyCountry, not from the contact, so the
        ' result is the same for every contact.
        If Station.MyCountry.CountryPrefix = "4X" Then IsLogger4X = True
        Return IsLogger4X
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
    ''' Points are multiplied by the sum of the counts, e.g. 500 points with 10 areas, 40 countries
    ''' and no third multiplier gives 500 × 50 = 25000.
    ''' </summary>
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer,
                                           ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        Return PointTotal * (Mult1Count + mult2Count + Mult3Count)
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        ' The order follows the multiplier numbering: Mult1 is the Sect area and Mult2 is the DXCC
        ' country prefix.
        Return "Are,DXC"
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Return ""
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

    ''' <summary>
    ''' The fragment starts with " and", so it is appended to an existing WHERE clause. Any mode
    ''' other than CW gets the digital-mode filter.
    ''' </summary>
    Friend Overrides Function DigitalModeSqlString(ByRef c As Object) As String
        Dim DigitalSQLString As String = ""

        If Not (c.Mode = "CW") Then
            DigitalSQLString = " and (Mode = 'RTTY' or Mode = 'PSK31' or Mode = 'PSK63' or Mode = 'PSK125')"
        Else
            DigitalSQLString = " and Mode = 'CW'"
        End If

        Return DigitalSQLString
    End Function

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
        ' Do nothing
    End Sub

    Friend Overrides Function IsMixedSerialNumberContest() As Boolean
        Return True
    End Function
End Class
End Namespace
