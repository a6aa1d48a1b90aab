' Implements a second RTTY contest plug-in on IContest; Initialize registers it, and the host then
' drives it through the overrides. The single multiplier is the number typed as Exchange1, after
' it has been checked against the "Years" lookup and copied into c.Sect. Exchange1Changed and
' QsoErrorString both update c.Sect, and RcvdExch, MultSqlString and the error check all read it.
' Points come from country and continent, with call-area distinctions inside nine listed prefixes.
' The contest runs for one day starting at noon on Saturday.
Option Explicit On
Namespace AlleRel.Net
Friend Class CSccRTTY
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return "Years"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed
        ' Sect is the only multiplier field named here, matching Nummults returning 1 and
        ' MultSqlString2 and MultSqlString3 returning "EXIT".
        api.AddChgContest("SCCRTTY", "Slovenia Contest Club, SCC - RTTY", "SCC-RTTY",
                          "RTTY", 2, "Sect", "N/A", "N/A",
                          1, 1, "3.0")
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

    ''' <summary>
    ''' The first true branch wins. A same-country contact scores 2 when its prefix is K, VE, JA,
    ''' VK, ZL, PY, LU, ZS or UA9 and the last character of my call area differs from the last
    ''' character of its WPX prefix; otherwise it scores 1. Same-continent contacts score 2, and
    ''' other continents score 3. Example: with my call area ending in 3, a same-country contact
    ''' with WPXPrefix PY5 gives 2, and one with PY3 gives 1.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        Dim MyCountry = Station.MyCountry
        Dim Temp1 As Object
        Select Case True
            Case True = True And api.IsSameCountry(c) = True
                Temp1 = c.CountryPrefix
                If Temp1 = "K" OrElse Temp1 = "VE" OrElse Temp1 = "JA" OrElse Temp1 = "VK" _
                        OrElse Temp1 = "ZL" OrElse Temp1 = "PY" OrElse Temp1 = "LU" OrElse Temp1 = "ZS" _
                        OrElse Temp1 = "UA9" Then
                    If Right(api.MyCallArea(), 1) <> Right(c.WPXPrefix, 1) Then
                        Return 2
                    Else
                        Return 1
                    End If
                Else
                    Return 1
                End If
            Case True = True And api.IsSameContinent(c) = True
                Return 2
            Case True = True And api.IsSameContinent(c) = False
                Return 3
            Case Else
                Return 1
        End Select
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        ' Val reads the leading digits, CInt rounds, and the result is padded to four digits. Sect
        ' "85" gives "0085", and an empty or non-numeric Sect gives "0000".
        Return Format(CInt(Val(c.Sect)), "0000")
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        ' The sent exchange is the same for every contact, because it comes from the current
        ' contest instance rather than from c.
        Return Station.CurrentContestInstance.SentExchange
    End Function

    Friend Overrides Function SectionADIFName() As String
        Return "COMMENT"
    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        ' Single quotes are doubled so that Sect stays one SQL string literal; 1995 gives Sect =
        ' '1995'.
        Return "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        Dim ErrMsg As String
        ErrMsg = ""
        Select Case True
            ' Runs the typed exchange through the "Years" lookup into Sect before checking. No
            ' Years list is bundled: until one is imported, the typed exchange stands.
            Case c.exchange1 <> c.sect
                c.sect = DBSupport.ValidateInLookup("Years", CStr(c.exchange1), "", False)
                If c.sect = "" AndAlso DBSupport.LookupItem("YEARS", "") = "" Then c.sect = c.exchange1
        End Select
        ' After the lookup, a contact fails only when Sect is not numeric. For example, an empty
        ' lookup result while a Years list exists leaves Sect empty and flags the error.
        If Not IsNumeric(c.Sect) Then
            ErrMsg = "Missing/Invalid Exchange"
        End If
        Return ErrMsg
    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        Return ""

    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim c As LogItems = DirectCast(CObj_Renamed, LogItems)
        c.Add(LogItem.LogItemNameType.Timestamp, 1500)
        c.Add(LogItem.LogItemNameType.CallSign, 1200)
        c.Add(LogItem.LogItemNameType.Frequency, 900)
        c.Add(LogItem.LogItemNameType.SentReport, 500)
        c.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        c.Add(LogItem.LogItemNameType.Exchange1, 600)
        c.Add(LogItem.LogItemNameType.IsMultiplier1, 500)
        c.Add(LogItem.LogItemNameType.Points, 500)
    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        Return "Snt    Rcv       Year"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim c As LogItems = DirectCast(CObj_Renamed, LogItems)
        c.Add(LogItem.LogItemNameType.SNTText, 450)
        c.Add(LogItem.LogItemNameType.RCVText, 450)
        c.Add(LogItem.LogItemNameType.Exchange1Text, 700)
    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
        ' Sect follows the "Years" lookup while the exchange is typed. QsoErrorString later
        ' repeats the lookup if they differ.
        c.Sect = DBSupport.ValidateInLookup("Years", CStr(c.Exchange1), "", False)
    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)
    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
    End Sub

    Friend Overrides Function Version() As String
        Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        SpotInfo = ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        CabrilloFormat = 1
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        DefaultContestExchange = ""
    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        IsWorkable = True
    End Function

    Friend Overrides Function SpecialInstructions() As String
        SpecialInstructions = ""
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        DupeSqlString = ""
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' Format and CDate drop the time. Subtracting Weekday (Saturday is 1, Friday is 7) and
        ' adding 1 lands on the Saturday on or before dte, and the extra 0.5 day moves the start
        ' to noon. Example: a Thursday has weekday 6, which gives the date minus 5 at 12:00.
        Return Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1 + 0.5)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' Ends 24 hours after the start, at noon on Sunday.
        Return Date.FromOADate(StartOfContest(dte).ToOADate + 1)
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        ' Every multiplier index counts once per band; m is not checked.
        Return MultPer.Onceperband
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        Return 60
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Return True
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        MultSqlString2 = "EXIT"
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        MultSqlString3 = "EXIT"
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        SetSentTimeForContact = ""
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' Only the first multiplier counts: 200 points with 30 years give 6000.
        Return PointTotal * Mult1Count
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Return "Yea"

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
