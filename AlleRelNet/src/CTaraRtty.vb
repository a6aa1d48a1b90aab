' Plugs the TARA RTTY Melee rules into the contest host. Initialize stores the api handle, and
' SentExch, LogInfo, FrameText and EntryWindowInfo then branch on api.IsUSVE, so Initialize must
' run before them. A contact's received exchange is split between NR (a numeric serial) and Sect
' (a section found in the lookup). Exchange1Changed and SetRcvdExch fill these fields, and
' QsoErrorString, MultSqlString and UpdateContactInfoFromContact read them back. Each contact
' scores one point, and the single multiplier counts once per contest.
Namespace AlleRel.Net
Friend Class CTaraRtty
    Inherits IContest

    Public Sub New()
    End Sub
    ''' <summary>
    ''' The same lookup key is passed to DBSupport.ValidateInLookup in Exchange1Changed, so the
    ''' multiplier window and section validation use one table.
    ''' </summary>
    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return "48S14P"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        ' Later members call api without checking it, so it must be set here first.
        api = interface_Renamed
        api.AddChgContest("TARARTTY", "Troy Amateur Radio Association, TARA RTTY Melee", "TARARTTY", "RTTY", 2, "CountryPrefix", "N/A", "N/A", 1, 1, "3.0")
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

    Friend Overrides Function Nummults() As Short
        Return 1
    End Function

    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        Return 1
    End Function

    ''' <summary>
    ''' Exchange1 keeps the raw text. The contact's own IsUSVE decides whether that text becomes a
    ''' section or a serial number.
    ''' </summary>
    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        c.Exchange1 = aStr
        If c.IsUSVE Then
            c.Sect = aStr
        Else
            ' Val reads leading digits and returns 0 when there are none. For example, "12A" gives
            ' 12 and "ABC" gives 0.
            c.NR = Val(aStr)
        End If
    End Sub
    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        Return c.Exchange1
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        ' This tests the logging station rather than the contact: US/VE stations send the
        ' configured exchange and all others send a serial number.
        If api.IsUSVE() Then
            Return api.ContestSentExch()
        Else
            Return c.SentNR
        End If
    End Function
    Friend Overrides Function SectionADIFName() As String
        Return "SECTION"
    End Function
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        Dim SqlStrMult1, SqlStrMult2 As String
        SqlStrMult1 = ""
        SqlStrMult2 = ""

        Select Case c.CountryPrefix
            Case "K", "VE"
                ' A K or VE contact with no section yet yields no multiplier clause, because
                ' SqlStrMult2 is still empty at this point.
                If Len(c.Sect) = 0 Then
                    Return SqlStrMult2
                End If
                ' Single quotes are doubled so the value stays inside the SQL literal. A section
                ' O'X becomes Sect = 'O''X'.
                SqlStrMult1 &= "Sect = '" & Replace(c.Sect, "'", "''") & "'"

            Case Else
                SqlStrMult1 &= "CountryPrefix = '" & Replace(c.CountryPrefix, "'", "''") & "'"

        End Select
        Return SqlStrMult1

    End Function
    ''' <summary>
    ''' Returns an empty string when the contact passes every check. Otherwise it returns the first
    ''' failing message.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        Dim tstr As String
        tstr = ""
        Select Case CStr(c.CountryPrefix)
            Case "K", "VE"
                ' A K or VE callsign ending in /MM returns with no error and skips all later
                ' checks.
                If (Right(c.Callsign, 3) <> "/MM") Then
                    ' A K or VE contact must send a section, so a nonzero serial is flagged. With
                    ' NR = 0, the checks continue below.
                    If (c.NR <> 0) Then
                        tstr = "Missing/Invalid Exch"
                        Return tstr
                    End If
                Else
                    Return tstr
                End If
            Case Else
                ' A non-K/VE contact must send a serial, so any stored section is flagged.
                If c.Sect <> "" Then
                    tstr = "Missing/Invalid Exch"
                    Return tstr
                End If
        End Select
        If Len(c.Exchange1) = 0 Then
            tstr = "Missing/Invalid Exch"
        ElseIf (Not IsNumeric(c.Exchange1) And c.Sect = "") Then
            tstr = "Missing/Invalid Section"
        End If
        Return tstr

    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        ' Excludes the HI and AK keys from the keys query for every contact.
        Return " and key <> 'HI' and key <> 'AK'"
    End Function

    ''' <summary>
    ''' The second number in each entry is the column width. Non-US/VE stations get an extra SentNR
    ''' column, matching the extra SntNr label in FrameText.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        With CType(CObj_Renamed, LogItems)
            If (api.IsUSVE()) Then
                .Add(LogItem.LogItemNameType.Timestamp, 1500)
                .Add(LogItem.LogItemNameType.CallSign, 1200)
                .Add(LogItem.LogItemNameType.Frequency, 900)
                .Add(LogItem.LogItemNameType.SentReport, 500)
                .Add(LogItem.LogItemNameType.ReceiveReport, 500)
                .Add(LogItem.LogItemNameType.Exchange1, 600)
                .Add(LogItem.LogItemNameType.IsMultiplier1, 400)
                .Add(LogItem.LogItemNameType.Points, 600)
            Else
                .Add(LogItem.LogItemNameType.Timestamp, 1500)
                .Add(LogItem.LogItemNameType.CallSign, 1200)
                .Add(LogItem.LogItemNameType.Frequency, 900)
                .Add(LogItem.LogItemNameType.SentReport, 500)
                .Add(LogItem.LogItemNameType.ReceiveReport, 500)
                .Add(LogItem.LogItemNameType.SentNR, 600)
                .Add(LogItem.LogItemNameType.Exchange1, 600)
                .Add(LogItem.LogItemNameType.IsMultiplier1, 400)
                .Add(LogItem.LogItemNameType.Points, 600)
            End If
        End With
    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        If (api.IsUSVE()) Then
            Return ("Snt    Rcv    Exch")
        Else
            Return ("Snt    Rcv     SntNr    Exch")
        End If
    End Function
    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        With CType(CObj_Renamed, LogItems)
            If (api.IsUSVE()) Then
                .Add(LogItem.LogItemNameType.SNTText, 450)
                .Add(LogItem.LogItemNameType.RCVText, 450)
                .Add(LogItem.LogItemNameType.Exchange1Text, 600)
            Else
                .Add(LogItem.LogItemNameType.SNTText, 450)
                .Add(LogItem.LogItemNameType.RCVText, 450)
                ' The SntNr field appears only for non-US/VE stations, matching the SentExch and
                ' LogInfo branches.
                .Add(LogItem.LogItemNameType.SntNrText, 700)
                .Add(LogItem.LogItemNameType.Exchange1Text, 600)
            End If

        End With


    End Sub

    ''' <summary>
    ''' Keeps NR and Sect mutually exclusive, so a contact holds either a serial or a section. Text
    ''' that is neither numeric nor found in the lookup leaves the contact unchanged.
    ''' </summary>
    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

        If IsNumeric(ExchTextBox.Text) Then
            c.NR = Val(ExchTextBox.Text)
            c.Sect = ""
        Else
            If Len(ExchTextBox.Text) > 0 Then
                Dim result As String
                result = DBSupport.ValidateInLookup("48S14P", ExchTextBox.Text, "", False)
                ' An empty result means no lookup match. In that case the earlier NR and Sect
                ' values stay as they were.
                If Len(result) > 0 Then
                    c.Sect = result
                    c.Exchange1 = result
                    c.NR = 0
                End If
            End If
        End If
    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)

    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)
        ' Relies on the rule from Exchange1Changed: NR = 0 means the exchange is a section.
        If c.NR = 0 Then
            ExchTextBox.Text = c.Sect
        Else
            ExchTextBox.Text = c.NR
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

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        Return ""
    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        Return True
    End Function

    Friend Overrides Function SpecialInstructions() As String
        Return ""
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' Weekday with Saturday as the first day returns 1 for Saturday through 7 for Friday.
        ' Subtracting it from the date-only value and adding 1 gives the Saturday on or before dte
        ' at midnight. For example, a Monday has weekday 3, so 3 − 1 = 2 days are taken off, which
        ' lands on Saturday.
        Return Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' The contest window is one day, from Saturday 00:00 to Sunday 00:00.
        Return Date.FromOADate(StartOfContest(dte).ToOADate + 1)
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        Return MultPer.OncePerContest
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        Return 30
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Return False
    End Function
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        Return "EXIT"

    End Function
    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        Return "EXIT"
    End Function
    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' Points are multiplied by the sum of all multiplier counts. With one point per contact,
        ' 100 contacts and 30 multipliers give 3000.
        Return CDec(PointTotal * (Mult1Count + mult2Count + Mult3Count))
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Return ""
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

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub
    Friend Overrides Function IsMixedSerialNumberContest() As Boolean
        ' Reports mixed exchanges, since non-US/VE stations send serials while US/VE stations send
        ' sections.
        Return True
    End Function


End Class
End Namespace
