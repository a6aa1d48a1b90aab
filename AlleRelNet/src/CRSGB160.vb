' Acts as the contest plug-in for the RSGB 160 m contests: Initialize registers three contest
' entries and keeps the host API object that most other methods call back into, so it must run
' first. Each contact is classed as British or not by its country prefix, and the operator is
' classed the same way from the station's own country. That split picks which multiplier flag
' earns points, whether the district is filtered, looked up and validated, and whether the
' operator's own district is written into the sent exchange, Cabrillo and printed lines. The score
' is the plain sum of contact points, with multipliers only steering those points.
Imports System.Data.SQLite
Namespace AlleRel.Net
Class CRSGB160
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return "RSGB"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)

        ' Stored for later calls such as ContestSentExch, ValidateViaLookup and StrPad, which fail
        ' if Initialize has not run.
        api = interface_Renamed
        api.AddChgContest("RSGB160CW", "RSGB 160 CW", "RSGB-1.8-CW", "CW", 2, "CountryPrefix", "Sect", "N/A", 1, 1, "3.0")
        api.AddChgContest("RSGB1ST160", "RSGB 160 1-st", "RSGB-1st1.8", "BOTH", 3, "CountryPrefix", "Sect", "N/A", 1, 1, "3.0")
        api.AddChgContest("RSGB2ND160", "RSGB 160 2-nd", "RSGB-2nd1.8", "CW", 2, "CountryPrefix", "Sect", "N/A", 1, 1, "3.0")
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

    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
        Return CStr(aStr)
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function

    Friend Overrides Function Nummults() As Short
        Return 2
    End Function

    ''' <summary>
    ''' Points start at 2 and gain 5 when the contact is a multiplier. For a British contact the
    ''' second multiplier flag counts; for others the first one does. The operator's own country
    ''' gives the same result on either branch. Example: a GW contact that is a new district scores
    ''' 2+5=7, a repeat one scores 2.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        'if I am a RSGB station and it is a RSGB station worked
        'count number of RSGB stations for score
        'If I am not a RSGB station (or am not represented by IARU society) and it is a RSGB station worked
        'count each section/society worked for score
        Dim subPointTotal As Integer = 2

        If IsMeRSGB() = True Then         'code for RSGB station
            If IsRSGB(c) Then            'code for RSGB station
                If c.IsMultiplier2 Then 'code for RSGB station
                    subPointTotal = subPointTotal + 5
                End If
            Else
                If c.IsMult Then subPointTotal = subPointTotal + 5
            End If
        Else                                ' not code for RSGB station
            If IsRSGB(c) Then            'code for RSGB station
                If c.IsMultiplier2 Then 'code for RSGB station
                    subPointTotal = subPointTotal + 5
                End If
            Else
                If c.IsMult Then subPointTotal = subPointTotal + 5
            End If
        End If
        Return subPointTotal

    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
    End Sub


    Friend Overrides Function RcvdExch(ByRef c As Object) As String

        ' The serial is zero-padded to three digits and joined with the district by a space, so
        ' serial 7 gives "007" followed by the district text.
        Return Format(c.NR, "000") & " " & c.Sect

    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        ' British operators send their configured exchange text unchanged, while everyone else
        ' sends only the serial padded to three digits.
        If IsMeRSGB() = True Then
            Return api.ContestSentExch()
        Else
            Return Format(c.SentNR, "000")
        End If

    End Function


    Friend Overrides Function SectionADIFName() As String
        Return "SECT"
    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        ' Single quotes are doubled so a prefix that holds an apostrophe cannot end the SQL
        ' literal early.
        MultSqlString = "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
    End Function

    ''' <summary>
    ''' Gives an empty string, meaning no district filter, when the section is blank or the contact
    ''' is not British. Only British contacts with a district get a Sect condition.
    ''' </summary>
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        Dim srchString As String
        srchString = ""
        If c.Sect <> "" Then
            If IsRSGB(c) Then            'code for RSGB station
                srchString = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
            End If
        End If
        Return srchString
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        ' Returns the fixed text EXIT where the first two methods return filter clauses.
        Return "EXIT"
    End Function


    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        Dim tempret As String

        QsoErrorString = ""

        ' Only British contacts are checked, and the district test comes first. A non-British
        ' contact always passes with an empty error string.
        If IsRSGB(c) Then
            tempret = api.ValidateViaLookup("RSGB", c.Sect)
            ' An empty lookup result marks the district as unknown. Serial zero is then the only
            ' other rejected case.
            If Len(tempret) = 0 Then
                QsoErrorString = "Not a valid district"
                Exit Function

            End If
            If c.NR = 0 Then
                QsoErrorString = "Invalid serial number"
                Exit Function

            End If
        End If

    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        CreateKeysSQLString = " "
    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim [CObj] As LogItems
        [CObj] = CType(CObj_Renamed, LogItems)
        [CObj].Add(LogItem.LogItemNameType.Timestamp, 1550)
        [CObj].Add(LogItem.LogItemNameType.CallSign, 1200)
        [CObj].Add(LogItem.LogItemNameType.Frequency, 900)
        [CObj].Add(LogItem.LogItemNameType.Mode, 500)
        [CObj].Add(LogItem.LogItemNameType.SentReport, 500)
        [CObj].Add(LogItem.LogItemNameType.SentNR, 500)
        [CObj].Add(LogItem.LogItemNameType.ReceiveReport, 500)
        [CObj].Add(LogItem.LogItemNameType.NR, 500)
        [CObj].Add(LogItem.LogItemNameType.Section, 500)
        [CObj].Add(LogItem.LogItemNameType.IsMultiplier1, 400)
        [CObj].Add(LogItem.LogItemNameType.IsMultiplier2, 400)
        [CObj].Add(LogItem.LogItemNameType.Points, 500)
    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        FrameText = "Snt      SntNr     Rcv    RcvNr    District"

    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim [CObj] As LogItems
        [CObj] = CType(CObj_Renamed, LogItems)
        [CObj].Add(LogItem.LogItemNameType.SNTText, 500)
        [CObj].Add(LogItem.LogItemNameType.SntNrText, 600)
        [CObj].Add(LogItem.LogItemNameType.RCVText, 500)
        [CObj].Add(LogItem.LogItemNameType.RcvNrText, 600)
        [CObj].Add(LogItem.LogItemNameType.SectionText, 700)
    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)


        Dim tempC As Object
        Dim TempSectionString As String
        tempC = c


        If IsRSGB(c) Then            'code for RSGB station
            ' The typed district is replaced by whatever the lookup returns, which may be empty
            ' for an unknown district.
            TempSectionString = api.ValidateViaLookup("RSGB", tempC.Sect)
            tempC.Sect = TempSectionString
        End If

        tempC = Nothing

    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        Dim TempString As String


        ' A district is filled in from earlier data only when the field is still empty, so a value
        ' the operator typed is never overwritten. Dupes and new contacts get the same stored
        ' value.
        If (IsRSGB(c)) And (Len(SectionTextBox.Text) = 0) Then
            TempString = DBSupport.GetColumn(c.Callsign, "Sect")
            If IsDupe Then
                SectionTextBox.Text = TempString
            Else
                SectionTextBox.Text = TempString
            End If
        End If

    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)
    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
    End Sub

    Friend Overrides Function Version() As String
        ' Built from the Major, Minor and Revision parts; the Build part is left out.
        Version = CStr(My.Application.Info.Version.Major) + "." + CStr(My.Application.Info.Version.Minor) + "." + CStr(My.Application.Info.Version.Revision)
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        Return 99
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        If IsMeRSGB() = True Then
            ' British operators get a serial-plus-district template; others get just "#".
            Return "001 District"
        Else
            Return "#"
        End If

    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        IsWorkable = True
    End Function


    Friend Overrides Function SpecialInstructions() As String
        Return ""
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        DupeSqlString = ""
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' Weekday with Saturday as first day gives 1 for Saturday up to 7 for Friday. Subtracting
        ' it from the date's midnight and adding 1.5 days lands on Saturday 12:00 of the
        ' Saturday-to-Friday week holding dte. Example: a Sunday gives midnight minus 2 plus 1.5,
        ' which is the Saturday before at noon.
        Return Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + Date.FromOADate(1.5).ToOADate)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' The contest is taken to run exactly one day, so it ends Sunday 12:00.
        Return Date.FromOADate(Me.StartOfContest(dte).ToOADate + 1)
    End Function
    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        IsMultPer = MultPer.Onceperband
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
        ' Multiplier counts are ignored because multiplier value is already folded into each
        ' contact's points by ComputePoints.
        Return PointTotal

    End Function

    Friend Overrides Function ScoreSqlString() As String
        Return "Sum(points) as TotalScore"
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Return "DXC,Dis"
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Dim value As String
        ' Fixed-width columns: 13 for the call, 3 for the report and 4 for the serial.
        value = api.StrPad(api.MyCall(), 13)
        value = value + api.StrPad(c.SNT, 3)
        value = value + api.StrPad(Format(c.SentNR, "000"), 4)

        If IsMeRSGB() = True Then
            ' For British operators the last space-separated word of the sent exchange is written
            ' as their district, upper-cased. With the default "001 District" this would be
            ' "DISTRICT".
            value = value + api.StrPad(Trim(UCase(LastToken(api.ContestSentExch, " "))), 6)
        End If

        value = value + api.StrPad(c.Callsign, 13)
        value = value + api.StrPad(c.RCV, 3)
        value = value + api.StrPad(Format(c.NR, "000"), 4)
        ' The received district gets a 5-wide column.
        value = value + api.StrPad(c.Sect, 5)


        Select Case api.OperatorCategory
            Case "MULTI-OP"
                ' In multi-op logs a transmitter number is appended: Run1Run2 minus one for
                ' two-transmitter entries, or the networked computer number for multi-multi.
                If api.IsMultiTwo Then value = value & c.Run1Run2 - 1
                If api.IsMultiMulti Then value = value & c.ContactNetworkedCompNr
        End Select
        Return value
    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String

        GenericPrintString = ""

        GenericPrintString = GenericPrintString & Format(c.Timestamp, "yyyyMMdd")
        GenericPrintString = GenericPrintString & " " & Format(c.Timestamp, "HHmm")

        ' The frequency is right-aligned in 9 characters with one decimal.
        GenericPrintString = GenericPrintString & Space(9 - Len(Format(c.Freq, "0.0"))) & Format(c.Freq, "0.0")
        GenericPrintString = GenericPrintString & " " & Left(c.Mode & Space(4), 4)

        GenericPrintString = GenericPrintString & " " & AlleRelCommon.Station.MyCall & Space(12 - Len(AlleRelCommon.Station.MyCall))

        GenericPrintString = GenericPrintString & Space(4 - Len(Left(c.SNT, 3))) & Left(c.SNT, 3)

        ' Serials under 1000 get two spaces and three digits, larger ones one space and four, so
        ' both take 5 characters. Example: 42 gives "  042" and 1234 gives " 1234".
        If c.SentNR < 1000 Then
            GenericPrintString = GenericPrintString & "  " & Format(c.SentNR, "000")
        Else
            GenericPrintString = GenericPrintString & " " & Format(c.SentNR, "0000")
        End If

        If IsMeRSGB() = True Then
            GenericPrintString = GenericPrintString & "  " & Trim(UCase(LastToken(api.ContestSentExch, " ")))
        End If

        GenericPrintString = GenericPrintString & "  " & c.Callsign & Space(15 - Len(c.Callsign))
        GenericPrintString = GenericPrintString & Space(4 - Len(Left(c.RCV, 3))) & Left(c.RCV, 3)

        If c.NR < 1000 Then
            GenericPrintString = GenericPrintString & "  " & Format(c.NR, "000")
        Else
            GenericPrintString = GenericPrintString & " " & Format(c.NR, "0000")
        End If

        If IsRSGB(c) Then
            ' The district is padded to 4 characters, and non-British contacts get 4 blanks so the
            ' points column stays aligned.
            GenericPrintString = GenericPrintString & "  " & c.Sect & Space(4 - Len(Right(c.Sect, 4)))
        Else
            GenericPrintString = GenericPrintString & "  " & Space(4)
        End If


        GenericPrintString = GenericPrintString & "  " & c.Points


    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        Return False
    End Function

    Friend Overrides Function GenericPrintStringHeader() As String
        Return "Date     Time  Freq    Mode MyCall       RST  Snt      Call            RST  Rcvd      Pts"

    End Function

    Friend Overrides Function MultiplierBands() As Short
        Return kAllHFContestBands
    End Function
    Friend Overrides Sub CallsignChanged(ByRef c As Object)
    End Sub

    ''' <summary>
    ''' Recognises eight prefixes; IsMeRSGB must list the same ones, or contact and operator would
    ''' be classed differently.
    ''' </summary>
    Private Function IsRSGB(ByRef c As Object) As Boolean
        Dim CountryPrefix = c.Country.CountryPrefix
        IsRSGB = False
        If CountryPrefix = "G" OrElse CountryPrefix = "GD" OrElse CountryPrefix = "GI" OrElse CountryPrefix = "GJ" OrElse CountryPrefix = "GM" OrElse CountryPrefix = "GM/S" OrElse CountryPrefix = "GU" OrElse CountryPrefix = "GW" Then IsRSGB = True

    End Function

    Private Function IsMeRSGB() As Boolean
        ' Reads the station's own country, not a contact's, so the result is the same for every
        ' contact.
        Dim MyCountryPrefix As String = AlleRelCommon.Station.MyCountry.CountryPrefix
        IsMeRSGB = False
        Select Case MyCountryPrefix
            Case "G", "GD", "GI", "GJ", "GM", "GM/S", "GU", "GW"
                IsMeRSGB = True
        End Select
    End Function


    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
    End Sub

End Class
End Namespace
