' Implements an RTTY contest plug-in on the IContest base. Initialize registers the contest with
' the host API, and the host then calls the overrides for scoring, exchange text, log layout and
' contest dates. Points depend on whether the contact is in my country, my continent or elsewhere,
' with call-area distinctions inside K, VE, JA and VK. Two multipliers are counted: the country
' prefix, and, only for those four prefixes, an area looked up in the "BARTG" table and stored in
' c.Sect. ComputePoints and MultSqlString2 both write c.Sect, but MultSqlString2 fills it only
' when it is still empty.
Option Explicit On

Namespace AlleRel.Net
Friend Class CSARTGRTTY
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return "BARTG"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed
        ' Passes CountryPrefix and Sect, the same fields that MultSqlString and MultSqlString2
        ' filter on.
        api.AddChgContest("SARTGRTTY", "Scandinavian Amateur Radio, WorldWide RTTY", "SARTG-RTTY",
                          "RTTY", 2, "CountryPrefix", "Sect", "N/A",
                          2, 1, "3.0")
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
        Return 2
    End Function

    ''' <summary>
    ''' Select Case True takes the first branch whose test is true, so a same-country contact never
    ''' reaches the continent test. A same-country contact scores 10 when its prefix is K, VE, JA or
    ''' VK and the last character of its WPX prefix differs from the last character of my call area;
    ''' otherwise it scores 5. Other same-continent contacts score 10, and everything else scores
    ''' 15. Example: with my call area ending in 1, a same-country contact with WPXPrefix W6 gives
    ''' 10, and one with W1 gives 5.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        Dim Temp1 As Object
        Dim wasEnt As String
        Select Case True
            Case True = True And api.IsSameCountry(c) = True
                Temp1 = c.CountryPrefix
                If Temp1 = "K" OrElse Temp1 = "VE" OrElse Temp1 = "JA" OrElse Temp1 = "VK" Then
                    If Right(api.MyCallArea(), 1) <> Right(c.WPXPrefix, 1) Then
                        ComputePoints = 10
                    Else
                        ComputePoints = 5
                    End If
                Else
                    ComputePoints = 5
                End If
            Case True = True And api.IsSameContinent(c) = True
                ComputePoints = 10
            Case Else
                ComputePoints = 15
        End Select
        ' Besides scoring, this refreshes c.Sect for calls longer than two characters. K, VE, JA
        ' and VK prefixes get the BARTG lookup result, and everyone else gets an empty string, so
        ' a contact that moves out of those four prefixes loses its old area.
        If Len(c.CallSign) > 2 Then
            If IsBARTG(c) Then
                wasEnt = DBSupport.ValidateInLookup("BARTG", CStr(c.WPXPrefix), "", False)
                c.Sect = wasEnt
            Else
                c.Sect = ""
            End If
        End If
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        ' The received exchange is the report plus the serial padded to four digits: RCV "599" and
        ' NR 7 give "599 0007". SentExch builds the same shape from SNT and SentNR.
        Return c.RCV & " " & Format(c.NR, "0000")
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        Return c.SNT & " " & Format(c.SentNR, "0000")
    End Function

    Friend Overrides Function SectionADIFName() As String
        Return "COMMENT"
    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        ' Doubling single quotes keeps the prefix inside one SQL string literal, so a value such
        ' as O'X becomes 'O''X'.
        Return "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        Dim ErrMsg As String
        ErrMsg = ""
        Select Case True
            ' Only a zero serial is flagged; any non-zero NR passes, and an empty string means no
            ' error.
            Case c.NR = 0
                ErrMsg = "Missing/Invalid Serial Number"
        End Select
        Return ErrMsg
    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        ' Unlike the entry window, the log shows both serials, the country prefix, both multiplier
        ' flags and Section, the field that MultSqlString2 filters on.
        Dim c As LogItems = DirectCast(CObj_Renamed, LogItems)
        c.Add(LogItem.LogItemNameType.Timestamp, 1500)
        c.Add(LogItem.LogItemNameType.CallSign, 1200)
        c.Add(LogItem.LogItemNameType.Frequency, 900)
        c.Add(LogItem.LogItemNameType.SentReport, 500)
        c.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        c.Add(LogItem.LogItemNameType.SentNR, 600)
        c.Add(LogItem.LogItemNameType.NR, 600)
        c.Add(LogItem.LogItemNameType.CountryPrefix, 600)
        c.Add(LogItem.LogItemNameType.IsMultiplier1, 500)
        c.Add(LogItem.LogItemNameType.Section, 500)
        c.Add(LogItem.LogItemNameType.IsMultiplier2, 500)
        c.Add(LogItem.LogItemNameType.Points, 500)
    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        Return "Snt    Rcv    SntNR     RcvNr"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim c As LogItems = DirectCast(CObj_Renamed, LogItems)
        c.Add(LogItem.LogItemNameType.SNTText, 450)
        c.Add(LogItem.LogItemNameType.RCVText, 450)
        c.Add(LogItem.LogItemNameType.SntNrText, 700)
        c.Add(LogItem.LogItemNameType.RcvNrText, 700)
    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)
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
        ' Format followed by CDate drops the time of day. Weekday with FirstDayOfWeek.Saturday
        ' counts Saturday as 1 through Friday as 7, so subtracting it and adding 1 lands on the
        ' Saturday on or before dte. Example: a Monday has weekday 3, which gives the date minus
        ' 2, the preceding Saturday at midnight.
        Return Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - (Weekday(dte, FirstDayOfWeek.Saturday)) + 1)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' Two days after that Saturday midnight, which is Monday at 00:00.
        Return Date.FromOADate(StartOfContest(dte).ToOADate + 2)
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        ' Indices 0 to 2 count once per band; any other index has no multiplier.
        Select Case m
            Case 0, 1, 2
                Return MultPer.Onceperband
        End Select
        Return MultPer.NoMults
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        Return 30
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Return False
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        ' Fills c.Sect only when it is empty, using the same rule as ComputePoints, so an area
        ' that is already set is kept.
        If Len(c.Sect) = 0 Then
            If IsBARTG(c) Then
                Dim r As String
                r = DBSupport.ValidateInLookup("BARTG", CStr(c.WPXPrefix), "", False)
                c.Sect = r
            Else
                c.Sect = ""
            End If
        End If

        ' Contacts outside K, VE, JA and VK return "EXIT" instead of a Sect filter. BARTG contacts
        ' filter on their area, with single quotes doubled.
        If IsBARTG(c) Then
            MultSqlString2 = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
        Else
            MultSqlString2 = "EXIT"
        End If
    End Function

    ''' <summary>
    ''' True only for the exact country prefixes K, VE, JA and VK; ComputePoints repeats the same
    ''' test inline.
    ''' </summary>
    Friend Function IsBARTG(ByRef c As Object) As Boolean
        Dim temp As Object
        temp = c.CountryPrefix
        If temp = "K" OrElse temp = "VE" OrElse temp = "JA" OrElse temp = "VK" Then
            IsBARTG = True
        Else
            IsBARTG = False
        End If
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        MultSqlString3 = "EXIT"
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        SetSentTimeForContact = ""
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' The score is points times the sum of all multiplier counts: 100 points with 40 and 10
        ' multipliers give 5000. ScoreSqlString computes the same product from the first two
        ' multiplier columns.
        Return PointTotal * (Mult1Count + mult2Count + Mult3Count)

    End Function

    Friend Overrides Function ScoreSqlString() As String
        ScoreSqlString = "(sum(isMultiplier1) + sum(IsMultiplier2)) * sum(Points) as TotalScore"
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Return "DXC, Are"

    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        CabrilloString = ""

    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        GenericPrintString = ""
    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        IsQsoNumbersByBand = False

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
End Class
End Namespace
