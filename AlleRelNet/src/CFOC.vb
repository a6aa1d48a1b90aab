' Defines the scoring and logging rules for one contest as an IContest override, which the host
' calls through the API object stored in Initialize. ComputePoints scores a contact from its
' exchange, its two multiplier flags and how many earlier scoring contacts with the same call are
' already logged, which it gets from QSOCount. SpacePressed copies the continent into MiscText,
' and MultSqlString2 later matches on that field to find the second multiplier. StartOfContest and
' EndOfContest give a fixed two-day window that starts on a Friday.
Namespace AlleRel.Net
Class CFOC
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return "N/A"
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)

        ' Keep the API reference, because SentExch reads the sent exchange through it later.
        api = interface_Renamed

        api.AddChgContest("FOCCW", "First Class Operators Club Marathon - CW", "FOC", "CW", 2,
            "CountryPrefix", "Continent", "N/A", 2, 2, "3.0")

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

    Friend Overrides Function Nummults() As Short
        Return 2
    End Function

    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        Dim retval As Integer = 0
        Dim pts As Short = 0

        ' Val of a blank or non-numeric exchange is 0, so such a contact scores 0.
        If Val(c.Exchange1) < 1 Then Return retval

        ' A call that starts with "G" and ends in "4FOC" gets a base of 2 instead of 1, and it
        ' also gets doubled bonuses below.
        If Left(c.callsign, 1) = "G" AndAlso Right(c.callsign, 4) = "4FOC" Then
            pts = 2
        Else
            pts = 1
        End If

        If c.IsMult Then pts += 2
        If c.IsMultiplier2 Then pts += 5

        ' QSOCount counts only earlier contacts with points. The bonus therefore applies only when
        ' exactly 4 or exactly 5 earlier contacts with this call exist. Example: an ordinary call
        ' with IsMult set and 4 earlier contacts scores 1+2+10 = 13. A G...4FOC call with 5
        ' earlier contacts and no multiplier scores 2+5+5 = 12.
        Select Case QSOCount(c)
            Case Is = 4
                pts += 10
                If Left(c.callsign, 1) = "G" AndAlso Right(c.callsign, 4) = "4FOC" Then
                    pts += 10
                End If

            Case Is = 5
                pts += 5
                If Left(c.callsign, 1) = "G" AndAlso Right(c.callsign, 4) = "4FOC" Then
                    pts += 5
                End If

        End Select

        retval = pts
        Return retval
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        ' The number is zero-padded to four digits, so "42" becomes "0042" and non-numeric text
        ' becomes "0000".
        Return Format(Val(c.Exchange1), "0000")
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        Return Format(Val(api.ContestSentExch()), "0000")
    End Function

    Friend Overrides Function SectionADIFName() As String
        Return "STATE"
    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        ' A contact with no valid number gets "EXIT" instead of a where clause. Otherwise the
        ' filter matches contacts from the same country prefix that have a positive number, and
        ' single quotes are doubled so the value stays inside the SQL literal.
        If Val(c.Exchange1) < 1 Then Return "EXIT"
        Return "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "' and Exchange1 > 0"

    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        Dim s As String = ""

        ' IsNumeric is False for an empty exchange, so a blank number is reported as well.
        If Not IsNumeric(c.Exchange1) Then s = "Missing/Invalid FOC Number"

        Return s
    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim [cObj] As LogItems = CType(CObj_Renamed, LogItems)

        ' Columns are added in display order, and the second value of each call is its width.
        [cObj].Add(LogItem.LogItemNameType.Timestamp, 1500)
        [cObj].Add(LogItem.LogItemNameType.CallSign, 1200)
        [cObj].Add(LogItem.LogItemNameType.Frequency, 900)
        [cObj].Add(LogItem.LogItemNameType.SentReport, 500)
        [cObj].Add(LogItem.LogItemNameType.ReceiveReport, 500)
        [cObj].Add(LogItem.LogItemNameType.Exchange1, 600)
        [cObj].Add(LogItem.LogItemNameType.CountryPrefix, 600)
        [cObj].Add(LogItem.LogItemNameType.IsMultiplier1, 500)
        [cObj].Add(LogItem.LogItemNameType.MiscText, 400)
        [cObj].Add(LogItem.LogItemNameType.IsMultiplier2, 500)
        [cObj].Add(LogItem.LogItemNameType.Points, 500)

    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        ' The labels follow the three entry fields that EntryWindowInfo adds, in the same order.
        Return "Snt         Rcv       FOCNr"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim [cObj] As LogItems = CType(CObj_Renamed, LogItems)

        [cObj].Add(LogItem.LogItemNameType.SNTText, 600)
        [cObj].Add(LogItem.LogItemNameType.RCVText, 600)
        [cObj].Add(LogItem.LogItemNameType.Exchange1Text, 850)

    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)


    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        ' Storing the continent in MiscText is what makes MultSqlString2 able to find contacts
        ' from the same continent.
        c.MiscText = c.Country.Continent

        ' The exchange is filled from call history only when the box is empty, lookup is enabled
        ' and CK is not negative, so typed text is never overwritten.
        If Len(ExchTextBox.Text) = 0 And IsCallHistoryLookup AndAlso Station.ActiveContact.CallHist.CK >= 0 Then
            ExchTextBox.Text = Station.ActiveContact.CallHist.CK
        End If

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
        Return "1234"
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
        ' Turning the date into a date-only string and back drops the time of day.
        Dim sdate As Date = Format(dte, "yyyy-MM-dd")
        ' Weekday counted from Friday is 1 on a Friday and 7 on a Thursday, so subtracting it and
        ' adding 1 lands on the Friday on or before dte. Adding 0.875 of a day sets 21:00.
        ' Example: for a Sunday the weekday is 3, giving Friday at 21:00.
        Return Date.FromOADate(sdate.ToOADate - Weekday(dte, FirstDayOfWeek.Friday) + 1 + 0.875)

    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' The end is exactly two days after the start, which is Sunday at 21:00.
        Return Date.FromOADate(StartOfContest(dte).ToOADate + 2)

    End Function
    Friend Overrides Function IsMultPer(ByRef m As Short) As IContest.MultPer
        Return IContest.MultPer.OncePerContest
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        Return 30
    End Function


    Friend Overrides Function UsesWAECountries() As Boolean
        Return False
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        If Val(c.Exchange1) < 1 Then Return "EXIT"
        ' The continent is compared with MiscText, which SpacePressed filled, and contacts without
        ' a valid number are excluded just as in MultSqlString.
        Return "MiscText = '" & Replace(CStr(c.Country.Continent), "'", "''") & "' and Exchange1 > 0"

    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        Return "EXIT"
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        ' The multiplier counts are ignored, so the score is the plain point total. Multiplier
        ' value comes in through the per-contact bonuses in ComputePoints.
        Return PointTotal
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        ' Two names are given, which matches the two multipliers reported by Nummults.
        Return "DXC,Con"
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

    Private Function QSOCount(ByRef c As Object) As Short
        Dim Count As Short = 0
        Dim strFilter As String = ""

        ' Counts logged contacts with the same call whose timestamp is strictly earlier than this
        ' contact's and whose points are positive. The current contact and unscored contacts are
        ' therefore left out.
        strFilter = "Select  count(Call) as Cnt  from dxlog where "
        strFilter = strFilter & Station.CurrentContest.ClaimedQSOSQLWhereString
        strFilter = strFilter & " and dxlog.call =  '" & Replace(CStr(c.CallSign), "'", "''") & "'"
        strFilter = strFilter & " and dxlog.ts < '" & uTS(c.Timestamp) & "' and points > 0"

        Using mySqlConnection As System.Data.SQLite.SQLiteDataReader = DXLogDb.ExecuteQuery(strFilter)
            ' A COUNT query always returns one row, so a single Read is enough. The result is
            ' narrowed to Short.
            mySqlConnection.Read()
            Count = Val(mySqlConnection("cnt"))

        End Using
        Return Count
    End Function
    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)


    End Sub

End Class

End Namespace
