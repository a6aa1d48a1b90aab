' Supplies the contest-specific rules for one contest as an IContest subclass whose overridden
' members the host calls. Initialize must run first, because it stores the plug-in API in api, and
' ComputePoints, LogInfo and CabrilloString then read from it. Each contact arrives late-bound as
' Object. Its points come from comparing its country and continent with the operator's, and its
' two multipliers come from the country prefix and, for YV stations only, a district section that
' MultSqlString2 writes back onto the contact. The score is points times the sum of the multiplier
' counts.
Imports System.Xml.XPath
Imports System.Data.SQLite

Namespace AlleRel.Net
Class CYV : Inherits IContest
    Friend Overrides ReadOnly Property MultWindowType As String
        Get
            Return "YV"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed
        ' Registers the contest with the host; the two multiplier field names passed here,
        ' CountryPrefix and Sect, are the same columns MultSqlString and MultSqlString2 filter on.
        api.AddChgContest("YV", "Independence of Venezuela Contest", "YV", "Both", 3, "CountryPrefix", "Sect",
                              "N/A", 1, 1, "3.0")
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
    ''' Two multipliers, matching MultSqlString and MultSqlString2; MultSqlString3 never yields a
    ''' real clause.
    ''' </summary>
    Friend Overrides Function Nummults() As Short
        Return 2
    End Function
    ''' <summary>
    ''' The checks run in order, so a contact in the operator's own country scores 1 even though it
    ''' is also on the same continent; same continent elsewhere scores 3 and anything else 5.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        If True = api.IsSameCountry(c) Then
            Return 1
        ElseIf True = api.IsSameContinent(c) Then
            Return 3
        Else
            Return 5
        End If
    End Function
    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
    End Sub
    ''' <summary>
    ''' A numeric exchange is zero-padded to at least three digits, e.g. 7 becomes 007 while 1234
    ''' stays 1234, and non-numeric text is returned unchanged.
    ''' </summary>
    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        If IsNumeric(c.Exchange1) Then
            Return Format((CInt(c.Exchange1)), "000")
        Else
            Return CStr(c.Exchange1)
        End If
    End Function
    Friend Overrides Function SentExch(ByRef c As Object) As String
        Return Format(c.SentNR, "000")
    End Function
    Friend Overrides Function SectionADIFName() As String
        Return "SECT"
    End Function
    ''' <summary>
    ''' Doubling each single quote escapes it inside the SQL literal, so a prefix containing a quote
    ''' cannot end the literal early.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        Return "CountryPrefix = '" + Replace(CStr(c.CountryPrefix), "'", "''") + "'"
    End Function
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String

        ' Only YV contacts get a section: YV plus the last character of the WPX prefix, e.g. WPX
        ' prefix YV5 gives YV5. The section is stored on the contact, where GenericPrintString
        ' later reads c.Sect. Other countries get an empty section and EXIT instead of a WHERE
        ' clause.
        If c.CountryPrefix = "YV" Then
            c.Sect = ("YV" + Right(CStr(c.WPXPrefix), 1))
            Return "Sect = '" + Replace(CStr(c.Sect), "'", "''") + "'"
        Else
            MultSqlString2 = "EXIT"
            c.Sect = ""
        End If
    End Function
    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
            ' EXIT here is the same value MultSqlString2 returns for non-YV contacts.
            Return "EXIT"
    End Function
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        Dim s As String = ""
        ' Only a received number of zero is flagged; an empty string means no error.
        If c.NR = 0 Then s = "Invalid received number!"
        Return s
    End Function
    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        Return " "
    End Function
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim f As LogItems
        f = CType(CObj_Renamed, LogItems)
        With f
            .Add(LogItem.LogItemNameType.Timestamp, 1500)
            .Add(LogItem.LogItemNameType.CallSign, 1200)
            .Add(LogItem.LogItemNameType.Frequency, 900)
            ' The mode column appears only when the mode category is MIXED.
            If api.ModeCategory = "MIXED" Then
                .Add(LogItem.LogItemNameType.Mode, 500)
            End If
            .Add(LogItem.LogItemNameType.SentReport, 500)
            .Add(LogItem.LogItemNameType.SentNR, 400)
            .Add(LogItem.LogItemNameType.ReceiveReport, 500)
            .Add(LogItem.LogItemNameType.NR, 500)
            .Add(LogItem.LogItemNameType.CountryPrefix, 500)
            .Add(LogItem.LogItemNameType.IsMultiplier1, 400)
            .Add(LogItem.LogItemNameType.Section, 500)
            .Add(LogItem.LogItemNameType.IsMultiplier2, 400)
            .Add(LogItem.LogItemNameType.Points, 500)
        End With

    End Sub
    Friend Overrides Function FrameText(ByRef c As Object) As String
        Return "Snt    SentNR    Rcv  RcvNr"
    End Function
    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim e As LogItems
        e = CType(CObj_Renamed, LogItems)
        With e
            .Add(LogItem.LogItemNameType.SNTText, 600)
            .Add(LogItem.LogItemNameType.SntNrText, 800)
            .Add(LogItem.LogItemNameType.RCVText, 600)
            .Add(LogItem.LogItemNameType.RcvNrText, 800)
        End With

    End Sub
    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
    End Sub
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
    End Sub
    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)
    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
    End Sub
    Friend Overrides Function Version() As String
        ' Joins major, minor and revision with dots, so the build number is left out.
        Return My.Application.Info.Version.Major & "." & _
        My.Application.Info.Version.Minor & "." & _
        My.Application.Info.Version.Revision
    End Function
    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Return ""
    End Function
    Friend Overrides Function CabrilloFormat() As Short
        Return 99
    End Function
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        Return "#"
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
        ' Formatting to a date string drops the time of day, and with Saturday as the first
        ' weekday, Weekday returns 1 for Saturday through 7 for Friday, so the result is the most
        ' recent Saturday at midnight. E.g. a Wednesday has weekday 5, and 5 minus 1 moves back
        ' four days to Saturday. A Saturday maps to itself.
        Return Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1)
    End Function
    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' Two days after the Saturday start, i.e. Monday at midnight.
        Return Date.FromOADate(StartOfContest(dte).ToOADate + 2)
    End Function
    Friend Overrides Function IsMultPer(ByRef m As Short) As IContest.MultPer
        ' Every multiplier counts once per band, whatever m is.
        Return IContest.MultPer.Onceperband
    End Function
    Friend Overrides Function MinimumOffTime() As Short
        Return 30
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Return True
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""
    End Function
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer,
                               ByRef Mult1Count As Integer,
                               ByRef mult2Count As Integer,
                               ByRef Mult3Count As Integer) As Decimal

        ' The three counts are added, not multiplied: 200 points with 30 countries and 10 sections
        ' gives 200 × 40 = 8000.
        Return CDec(PointTotal * (Mult1Count + mult2Count + Mult3Count))
    End Function
    Friend Overrides Function ScoreSummaryMultNames() As String
        Return "DXC,Are"
    End Function
    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Dim s As String
        ' StrPad gives fixed widths: own call 13, sent report 3, sent number 6, worked call 13,
        ' received report 3, received number 4.
        s = api.StrPad(api.MyCall, 13)
        s = s & api.StrPad(c.SNT, 3)
        s = s & api.StrPad(Format(c.SentNR, "000"), 6)
        s = s & api.StrPad(c.Callsign, 13)
        s = s & api.StrPad(c.RCV, 3)
        s = s & api.StrPad(Format(c.NR, "000"), 4)
        ' Multi-op logs get a transmitter field. Multi-two appends Run1Run2 minus one, multi-multi
        ' appends the networked computer number, and both are appended if both flags are set.
        If api.OperatorCategory = "MULTI-OP" Then
            If api.IsMultiTwo Then
                s = s & (c.Run1Run2 - 1)
            End If
            If api.IsMultiMulti Then
                s = s & c.ContactNetworkedCompNr
            End If
        End If
        Return s
    End Function
    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        ' Builds one fixed-column line laid out under GenericPrintStringHeader.
        Dim S As String = ""
        S = S & Format(c.Timestamp, "yyyyMMdd")
        S = S & " " & Format(c.Timestamp, "HHmm")
        ' Frequency is right-aligned in nine characters with one decimal, e.g. 14025 gives
        ' "14025.0" preceded by two spaces.
        S = S & Space(9 - Len(Format(c.Freq, "0.0"))) & Format(c.Freq, "0.0")
        S = S & " " & Left(c.Mode & Space(4), 4)
        S = S & " " & Station.MyCall & Space(12 - Len(Station.MyCall))

        S = S & Space(4 - Len(Left(c.SNT, 3))) & Left(c.SNT, 3)
        ' Numbers below 1000 get two spaces and three digits, and larger ones get one space and
        ' four digits, so the column width stays the same up to 9999.
        If c.SentNR < 1000 Then
            S = S & "  " & Format(c.SentNR, "000")
        Else
            S = S & " " & Format(c.SentNR, "0000")
        End If
        S = S & "  " & c.Callsign & Space(15 - Len(c.Callsign))

        S = S & Space(4 - Len(Left(c.RCV, 3))) & Left(c.RCV, 3)
        If c.NR < 1000 Then
            S = S & "  " & Format(c.NR, "000")
        Else
            S = S & " " & Format(c.NR, "0000")
        End If

        ' The prefix and section are printed only when the matching IsMultiplier flag is set;
        ' otherwise a blank of the same width keeps the columns aligned.
        If c.IsMultiplier1 Then
            S = S & "  " & c.CountryPrefix & Space(6 - Len(Left(c.CountryPrefix, 6)))
        Else
            S = S & "  " & Space(6)
        End If
        If c.IsMultiplier2 Then
            S = S & "  " & c.Sect & Space(6 - Len(Right(c.Sect, 6)))
        Else
            S = S & "  " & Space(6)
        End If

        S = S & " " & c.Points
        GenericPrintString = S

    End Function
    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        Return False
    End Function
    Friend Overrides Function GenericPrintStringHeader() As String
        Return "Date     Time   Freq  Mode  MyCall       RST  Snt  Call            RST  Rcv  Mult1  Mult2  Pts"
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
