' Defines a worldwide RTTY contest for the logging host, which passes its ContestPlugInAPI to
' Initialize. Contacts arrive as late-bound objects, so member access such as c.Callsign depends
' on Option Strict Off. Stations with CountryPrefix K, VE, JA or VK count toward a second, area
' multiplier instead of the country one. That area value is looked up in the BARTG table by WPX
' prefix and cached in c.Sect. The score is QSO points times the sum of the multiplier counts,
' worked out both in code and as SQL.
Option Strict Off
Option Explicit On

Imports System.Data.SQLite

Namespace AlleRel.Net
Class CJARTSWW
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            MultWindowType = "BARTG"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)

        ' Initialize must run before scoring or export, because ComputePoints, SentExch and
        ' CabrilloString all call through the api field stored here.
        api = interface_Renamed

        api.AddChgContest("JARTSWWRTY",
                          "Japan Amateur Radio TTY, WorldWide RTTY contest",
                          "JARTS-WW-RTTY",
                          "RTTY",
                          2,
                          "CountryPrefix",
                          "Sect",
                          "N/A",
                          2,
                          1,
                          "3.0")

        AlleRelCommon.UsesDigitalTimeRoutine = False
    End Sub

    Friend Overrides Function IsShowMyCountryStations() As Boolean

        IsShowMyCountryStations = True
    End Function

    Friend Overrides Function IsShowWARCBands() As Boolean
        IsShowWARCBands = False
    End Function

    Friend Overrides Function ZoneType() As String
        ZoneType = "CQ"
    End Function

    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
        SetSentExch = CStr(aStr)
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        IsCQZoneMultContest = False
    End Function

    Friend Overrides Function Nummults() As Short
        Nummults = 2
    End Function

    ''' <summary>
    ''' Same continent scores 2 points, anything else 3. The method also fills c.Sect as a side
    ''' effect, so the area multiplier is ready before MultSqlString2 runs.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        If (True = api.IsSameContinent(c)) Then
            ComputePoints = 2
        Else
            ComputePoints = 3
        End If

        ' Calls of two characters or fewer are skipped, so a partly typed call does not trigger a
        ' table lookup.
        If Len(c.Callsign) > 2 Then
            If IsBARTG(c) Then
                c.Sect = DBSupport.ValidateInLookup("BARTG", c.WPXPrefix, "", False)
            Else
                c.Sect = ""
            End If

        End If

    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

    End Sub
    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        ' Numeric ages are zero-padded to two digits, so 5 becomes 05, while any other text is
        ' returned unchanged. Prefixing with "" turns a Nothing value into an empty string.
        If IsNumeric(c.Exchange1) Then
            RcvdExch = Format(CInt(c.Exchange1), "00")
        Else
            RcvdExch = "" & c.Exchange1
        End If
    End Function
    Friend Overrides Function SentExch(ByRef c As Object) As String
        SentExch = api.ContestSentExch
    End Function

    Friend Overrides Function SectionADIFName() As String
        SectionADIFName = "COMMENT"
    End Function

    ''' <summary>
    ''' This check mirrors IsBARTG, so a contact counts either as a country multiplier here or as an
    ''' area multiplier in MultSqlString2, never both.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        Dim Prefix = c.CountryPrefix
        If Prefix = "K" OrElse Prefix = "VE" OrElse Prefix = "JA" OrElse Prefix = "VK" Then
            MultSqlString = "EXIT"
        Else
            ' Single quotes are doubled so a prefix holding an apostrophe cannot end the SQL
            ' literal early.
            MultSqlString = "CountryPrefix = '" & Replace("" & c.CountryPrefix, "'", "''") & "'"
        End If

    End Function
    ''' <summary>
    ''' An empty or non-numeric received age gives the same message, and an empty string means the
    ''' contact is accepted.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        QsoErrorString = ""
        If Len(c.Exchange1) = 0 Then
            QsoErrorString = "Missing/Invalid Age"
        End If

        If Not IsNumeric(c.Exchange1) Then
            QsoErrorString = "Missing/Invalid Age"
        End If


    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        CreateKeysSQLString = ""
    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        ' Columns are added in display order, and each is paired with the width number passed to
        ' Add.
        Dim l = DirectCast(CObj_Renamed, LogItems)

        l.Add(LogItem.LogItemNameType.Timestamp, 1500)
        l.Add(LogItem.LogItemNameType.CallSign, 1200)
        l.Add(LogItem.LogItemNameType.Frequency, 900)
        l.Add(LogItem.LogItemNameType.SentReport, 500)

        l.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        l.Add(LogItem.LogItemNameType.Exchange1, 600)

        l.Add(LogItem.LogItemNameType.CountryPrefix, 600)

        l.Add(LogItem.LogItemNameType.IsMultiplier1, 500)
        l.Add(LogItem.LogItemNameType.Section, 500)
        l.Add(LogItem.LogItemNameType.IsMultiplier2, 500)
        l.Add(LogItem.LogItemNameType.Points, 500)
    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        FrameText = "Snt     Rcv   RcvAge"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)

        Dim l = DirectCast(CObj_Renamed, LogItems)

        ' The entry window shows sent report, received report and received age, which matches the
        ' FrameText captions.
        l.Add(LogItem.LogItemNameType.SNTText, 450)
        l.Add(LogItem.LogItemNameType.RCVText, 450)
        l.Add(LogItem.LogItemNameType.Exchange1Text, 600)

    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)

        ' The age is filled only when the box is empty. It comes first from this call's earlier
        ' Exchange1 in the log, and then from call history if that lookup is enabled and the
        ' record is valid.
        If Len(ExchTextBox.Text) = 0 Then
            ExchTextBox.Text = DBSupport.GetColumn(c.Callsign, "Exchange1")

            If Len(ExchTextBox.Text) = 0 And AlleRelCommon.IsCallHistoryLookup Then
                If c.CallHist.CallHistoryValid Then
                    Dim historyExchange As String = c.CallHist.Exchange1
                    If Len(historyExchange) > 0 Then
                        ExchTextBox.Text = historyExchange
                    End If
                End If
            End If
        End If

    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)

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
        CabrilloFormat = 99
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        DefaultContestExchange = "#"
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

        ' Truncates to midnight, then steps back to the Saturday on or before dte. Weekday with a
        ' Saturday start gives Saturday 1 and Monday 3, so a Monday goes back two days.
        StartOfContest = Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1)

    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' The contest window ends two days after that Saturday midnight, at the start of Monday.
        EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate + 2)
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        IsMultPer = MultPer.Onceperband
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        MinimumOffTime = 30
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        UsesWAECountries = False
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String


        ' Sect is cached on the contact, so the lookup runs only when ComputePoints has not
        ' already filled it.
        If Len(c.Sect) = 0 Then
            If IsBARTG(c) Then
                c.Sect = DBSupport.ValidateInLookup("BARTG", c.WPXPrefix, "", False)
            Else
                c.Sect = ""
            End If
        End If

        ' For a contact outside the four prefixes this returns the EXIT sentinel instead of a SQL
        ' condition, the same value MultSqlString3 always returns.
        If IsBARTG(c) Then
            MultSqlString2 = "Sect = '" & Replace("" & c.Sect, "'", "''") & "'"
        Else
            MultSqlString2 = "EXIT"
        End If

    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        MultSqlString3 = "EXIT"
    End Function
    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        SetSentTimeForContact = ""
    End Function
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' Example: 200 points with 40 country and 6 area multipliers scores 200 × 46 = 9200.
        ComputeScore = PointTotal * (Mult1Count + mult2Count + Mult3Count)
    End Function

    Friend Overrides Function ScoreSqlString() As String
        ' This matches ComputeScore using the two multiplier flag columns, since the third
        ' multiplier is never produced.
        ScoreSqlString = "(Sum(IsMultiplier1) + Sum(IsMultiplier2)) * Sum(Points) as TotalScore"
    End Function
    Friend Overrides Function ScoreSummaryMultNames() As String
        ScoreSummaryMultNames = "DXC,Are"
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String


        ' Both exchanges must be numeric before CInt runs. Otherwise the user gets a message box
        ' and the line text is INVALID.
        If Not IsNumeric(api.ContestSentExch) Then
            MsgBox("Invalid sent exchange. Fix in contest setup.", MsgBoxStyle.Critical, "Invalid Exchange")
            Return "INVALID"
        End If

        If Not IsNumeric(c.Exchange1) Then
            MsgBox("Invalid exchange " & c.Exchange1 & " Fix in contest setup.", MsgBoxStyle.Critical, "Invalid Exchange")
            Return "INVALID"
        End If

        ' Fields are laid out by position: own call and sent report through StrPad at widths 12
        ' and 3, then a two-digit sent age and five spaces. After that come the other call,
        ' received report and two-digit received age.
        Dim Temp As String = api.StrPad(api.MyCall, 12) & api.StrPad(c.SNT, 3)
        Temp = Temp & Format(CInt(api.ContestSentExch), "00") & "     "
        Temp = Temp & api.StrPad(c.Callsign, 12)
        Temp = Temp & "  "
        Temp = Temp & api.StrPad(c.RCV, 3)
        Temp = Temp & Format(CInt(c.Exchange1), "00") & " "


        Select Case api.OperatorCategory
            Case "MULTI-OP"
                If api.IsMultiTwo Then
                    ' Arithmetic binds tighter than &, so Run1Run2 minus 1 is worked out first and
                    ' appended as a number. For example, 1 becomes "0".
                    Temp = Temp & c.Run1Run2 - 1
                End If
                If api.IsMultiMulti Then
                    ' Multi-multi logs append the networked computer number, and single-op lines
                    ' end after the received age.
                    Temp = Temp & c.ContactNetworkedCompNr
                End If
        End Select

        Return Temp

    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        GenericPrintString = ""

    End Function
    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        IsQsoNumbersByBand = False
    End Function
    ''' <summary>
    ''' This is the prefix list MultSqlString uses to exclude these stations from the country
    ''' multiplier.
    ''' </summary>
    Friend Function IsBARTG(ByRef c As Object) As Boolean
        Dim Prefix = c.CountryPrefix

        If Prefix = "K" OrElse Prefix = "VE" OrElse Prefix = "JA" OrElse Prefix = "VK" Then
            IsBARTG = True
        Else
            IsBARTG = False
        End If
    End Function

    Friend Overrides Function GenericPrintStringHeader() As String
        GenericPrintStringHeader = ""
    End Function
    Friend Overrides Function MultiplierBands() As Short
        MultiplierBands = kAllHFContestBands
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)


    End Sub
    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)


    End Sub
End Class
End Namespace
