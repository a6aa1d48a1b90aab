' Contest plug-in for a QSO party that registers itself with the host through the stored api
' object, checks each contact's exchange and serial-number-or-power text, scores points by the
' station's power class, and builds SQL fragments for the host's multiplier and dupe queries.
' Initialize must run first, because most members read api. Exchange1Changed writes c.Sect and
' c.Exchange1 from the typed exchange, and QsoErrorString, ComputePoints, MultSqlString and
' IsCallUsKlKh6 all read those fields. SpacePressed pre-fills an empty exchange box from stored
' data before the operator types.
#Region " Imports "

Option Explicit On
Imports Microsoft.VisualBasic

#End Region

Namespace AlleRel.Net
Friend Class CEQSO
    Inherits IContest

#Region " Methods and Properties "

    ''' <summary>
    ''' The multiplier window uses the same lookup list that Exchange1Changed and SpacePressed use
    ''' to validate sections.
    ''' </summary>
    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return StateProvinceListName()
        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)

        ' Stores the host interface that every later call through api depends on.
        api = interface_Renamed
        Call api.AddChgContest("EQSO", "Elecraft QSO Party", "EQSO", "BOTH", CShort(3), "Sect", "N/A", "N/A", CShort(1), CShort(1), "3.0")
        UsesDigitalTimeRoutine = False

    End Sub

    Friend Overrides Function IsShowMyCountryStations() As Boolean
        IsShowMyCountryStations = True
    End Function

    Friend Overrides Function IsShowWARCBands() As Boolean

        IsShowWARCBands = False

    End Function

    Friend Overrides Function ZoneType() As String

        Return "CQ"

    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean

        IsCQZoneMultContest = False

    End Function

    ''' <summary>
    ''' There is a single multiplier type, so MultSqlString2 and MultSqlString3 return EXIT.
    ''' </summary>
    Friend Overrides Function Nummults() As Short

        Nummults = 1

    End Function

    Friend Overrides Function RcvdExch(ByRef c As Object) As String

        ' Exchange1 holds only a validated section or country prefix, as written by
        ' Exchange1Changed.
        RcvdExch = c.Exchange1

    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String

        SentExch = api.ContestSentExch


    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
    End Sub

    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer

        Dim pwr As Short

        ' Any validation message gives the contact zero points.
        If Len(QsoErrorString(c)) > 0 Then
            Return 0
        End If

        ' A power value other than these three leaves pwr at 0, so the contact scores 0.
        Select Case api.ContestPower()
            Case "HIGH"
                pwr = 1
            Case "LOW"
                pwr = 7
            Case "QRP"
                pwr = 10
        End Select

        ComputePoints = 3 * pwr
        ' The base is 3 per power unit, or 5 when MiscText is a numeric serial of two or more
        ' characters. For example, LOW power with "123" scores 35, while "100W" is not numeric and
        ' scores 21.
        If IsNumeric(c.MiscText) And (Len(c.MiscText) > 1) Then
            ComputePoints = 5 * pwr
        End If

    End Function 'ComputePoints

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String

        ' Each failing check overwrites the earlier message, so the last one that matches wins.
        ' For example, "5" gives "SN# too short", "abc" gives "Not a SN# or Pwr", and "5W" passes
        ' because it contains W.
        QsoErrorString = ""
        If Len(c.Exchange1) = 0 Then
            QsoErrorString = "Missing or Invalid Exchange"
        Else
            If Len(c.MiscText) = 0 Then
                QsoErrorString = "Must Log SN# or Pwr"
            End If

            If (IsNumeric(c.MiscText)) And (Len(c.MiscText) < 2) Then
                QsoErrorString = "SN# too short"
            End If

            If (Not IsNumeric(c.MiscText)) And InStr(c.MiscText, "W") = 0 Then
                QsoErrorString = "Not a SN# or Pwr"
            End If
        End If

    End Function

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

        ' Both fields are cleared first so an edited exchange cannot keep a stale section.
        c.Sect = ""
        c.Exchange1 = ""

        Dim sect As String = ""
        ' A match in the section list sets both Sect and Exchange1.
        sect = DBSupport.ValidateInLookup(StateProvinceListName, ExchTextBox.Text, "", False)
        If Len(sect) > 0 Then
            c.Sect = sect
        End If

        ' With no section match, text equal to the contact's own country prefix is accepted into
        ' Exchange1 only, leaving Sect empty. Any other text leaves both fields empty, and
        ' QsoErrorString then reports a missing exchange.
        If Len(sect) = 0 And c.CountryPrefix = ExchTextBox.Text Then sect = ExchTextBox.Text
        If Len(sect) > 0 Then
            c.Exchange1 = sect
        End If

    End Sub

    Friend Overrides Function MultSqlString(ByRef c As Object) As String

        Dim TempString As String = "EXIT"
        ' Contacts with a missing exchange, and dupes, return the EXIT sentinel instead of a
        ' filter.
        If (InStr(QsoErrorString(c), "Exchange") > 0) Then Return TempString

        If c.IsDupe Then Return TempString
        ' DX stations with an exchange count once per country. In that case the query is, for
        ' example, "CountryPrefix = 'DL' and Mode = 'CW'".
        If Len(c.Exchange1) > 0 And Not IsCallUsKlKh6(c) Then
            TempString = "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
        Else
            ' Section stations match on the exchange but exclude rows whose CountryPrefix equals
            ' it, so a DX prefix logged as an exchange is not counted as a section.
            TempString = "Exchange1 = '" & Replace(CStr(c.Exchange1), "'", "''") & "' and CountryPrefix <> '" & Replace(CStr(c.Exchange1), "'", "''") & "'"
        End If

        ' Multipliers are split by mode, and every embedded value has its single quotes doubled.
        Return TempString & " and Mode = '" & Replace(CStr(c.Mode), "'", "''") & "'"

    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        Return "EXIT"
    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        Return "EXIT"
    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)

        ' Sets the log columns and their display widths in this order.
        Dim c As LogItems = CType(CObj_Renamed, LogItems)
        c.Add(LogItem.LogItemNameType.Timestamp, CShort(1500))
        c.Add(LogItem.LogItemNameType.CallSign, CShort(1200))
        c.Add(LogItem.LogItemNameType.Frequency, CShort(900))
        c.Add(LogItem.LogItemNameType.Mode, CShort(500))
        c.Add(LogItem.LogItemNameType.SentReport, CShort(500))
        c.Add(LogItem.LogItemNameType.ReceiveReport, CShort(500))
        c.Add(LogItem.LogItemNameType.Exchange1, CShort(700))
        c.Add(LogItem.LogItemNameType.MiscText, CShort(900))
        c.Add(LogItem.LogItemNameType.IsMultiplier1, CShort(400))
        c.Add(LogItem.LogItemNameType.Points, CShort(600))

    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        ' The labels line up with the four fields that EntryWindowInfo adds.
        Return "Snt    Rcv      Exch   SN#/Pwr"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)

        Dim c As LogItems = CType(CObj_Renamed, LogItems)
        c.Add(LogItem.LogItemNameType.SNTText, CShort(500))
        c.Add(LogItem.LogItemNameType.RCVText, CShort(500))
        c.Add(LogItem.LogItemNameType.Exchange1Text, CShort(700))
        c.Add(LogItem.LogItemNameType.MiscText, CShort(900))

    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)

        ' Each fill step runs only while the box is still empty. The priority is the stored
        ' Exchange1 for the call, then the call-history section, then the VE prefix lookup, and
        ' finally the DX country prefix.
        If Len(ExchTextBox.Text) = 0 Then ExchTextBox.Text = DBSupport.GetColumn(c.Callsign, "Exchange1")
        If Len(ExchTextBox.Text) = 0 And IsCallHistoryLookup Then
            ExchTextBox.Text = AlleRelCommon.Station.ActiveContact.CallHist.Sect
        End If

        If Len(ExchTextBox.Text) = 0 And c.IsVE Then
            Dim sect As String = c.WPXPrefix
            ' For VE stations, the WPX prefix is kept only if it appears in the section list.
            sect = DBSupport.ValidateInLookup(StateProvinceListName, sect, "", False)
            If Len(sect) > 0 Then ExchTextBox.Text = sect
        End If

        ' Non-US/VE stations outside KH6 and KL get their country prefix, but calls containing "/"
        ' are left empty for manual entry.
        If (Len(ExchTextBox.Text) = 0) AndAlso (Not c.IsUSVE And c.CountryPrefix <> "KH6" And c.CountryPrefix <> "KL") AndAlso
                InStr(c.Callsign, "/") = 0 Then
            ExchTextBox.Text = c.CountryPrefix
        End If

    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)

    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
        ' No log information needed

    End Sub

    Friend Overrides Function Version() As String
        ' The version string uses Major, Minor and Revision and leaves out the Build number.
        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short

        Return 99

    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String

        DefaultContestExchange = "00000"

    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean

        Return True

    End Function

    Friend Overrides Function SpecialInstructions() As String

        Return ""

    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String

        Dim TempString As String = ""
        ' For a call containing "/" and a non-blank exchange, the extra condition makes the same
        ' call from a different exchange a separate contact. Other calls add nothing to the dupe
        ' query.
        If InStr(c.Callsign, "/") <> 0 AndAlso Trim(c.Exchange1).Length > 0 Then
            TempString = " and exchange1 = '" & Replace(CStr(c.Exchange1), "'", "''") & "' "
        End If

        Return TempString

    End Function

    Friend Overrides Function StartOfContest(ByRef dte As System.DateTime) As System.DateTime
        ' With Saturday as the first day, Weekday gives Saturday 1 through Friday 7, so
        ' subtracting Weekday-1 from the date lands on the latest Saturday. The Format/CDate round
        ' trip drops the time of day, and 0.75 adds 18:00. For example, a Tuesday (Weekday 4)
        ' steps back 3 days to Saturday 18:00.
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1 + 0.75)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As System.DateTime) As System.DateTime

        ' The contest window lasts exactly one day after StartOfContest.
        EndOfContest = DateTime.FromOADate(StartOfContest(dte).ToOADate + 1)

    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As IContest.MultPer

        IsMultPer = IContest.MultPer.OncePerBandAndMode

    End Function

    Friend Overrides Function MinimumOffTime() As Short
        Return 30
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean

        UsesWAECountries = False

    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal

        ' The point total is multiplied by the sum of all multiplier counts. For example, 350
        ' points with 20 multipliers gives 7000.
        Return CDec(PointTotal * (Mult1Count + mult2Count + Mult3Count))

    End Function

    Friend Overrides Function ScoreSqlString() As String

        Return "Sum(points) as TotalScore"

    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String

        Return "Mlt"

    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String

        Dim aStr As String
        Dim MissingMults As String = ""

        If api.IsRoverMode Then
            ' In rover mode, a six-wide rover location is inserted right after the sent report.
            MissingMults = api.StrPad(c.RoverLocation, CShort(6))
        End If

        ' Each field is padded to a fixed width by StrPad, in the order: own call, sent report,
        ' sent exchange, call, received report, exchange, and serial or power.
        aStr = api.StrPad(api.MyCall(), CShort(15)) & api.StrPad(c.SNT, CShort(3)) & MissingMults & api.StrPad(api.ContestSentExch(), CShort(6)) & api.StrPad(c.Callsign, CShort(15)) & api.StrPad(c.RCV, CShort(3)) & api.StrPad(c.Exchange1, CShort(6)) & api.StrPad(c.MiscText, CShort(8))

        Select Case api.OperatorCategory
            Case "MULTI-OP"
                If api.IsMultiTwo Then
                    ' Multi-two logs append the run index reduced by one. Multi-multi logs append
                    ' the networked computer number.
                    aStr = aStr & (c.Run1Run2 - 1)
                End If
                If api.IsMultiMulti Then
                    aStr = aStr & c.ContactNetworkedCompNr
                End If
        End Select

        Return aStr

    End Function

    Friend Overrides Function GenericPrintStringHeader() As String

        Dim TempString = "Date     Time   Freq    Mode   MyCall            Exch          Call              Exch               Pts"
        If api.IsRoverMode() Then
            TempString &= "    RoverQTH"
        End If

        Return TempString

    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String

        Dim TempString = ""

        TempString &= Format(c.Timestamp, "yyyyMMdd")
        TempString &= " " & Format(c.Timestamp, "HHmm")
        ' Most fields are cut with Left and right-aligned with Space(width minus length). For
        ' example, frequency 14040.5 formats as seven characters behind two spaces.
        TempString &= Space(9 - Len(Format(c.Freq, "0.0"))) & Format(c.Freq, "0.0")
        TempString &= Space(7 - Len(Left(c.Mode & Space(4), 4))) & Left(c.Mode & Space(4), 4)
        ' Calls are left-aligned instead, truncated to 15 characters and padded to 16.
        TempString &= "  " & Left(Station.MyCall(), 15) & Space(16 - Len(Left(Station.MyCall(), 15)))
        TempString &= Space(4 - Len(Left(c.SNT, 3))) & Left(c.SNT, 3)
        TempString &= Space(10 - Len(Left(api.ContestSentExch, 6))) & Left(api.ContestSentExch, 6)
        TempString &= "  " & Left(c.Callsign, 15) & Space(16 - Len(Left(c.Callsign, 15)))
        TempString &= Space(4 - Len(Left(c.RCV, 3))) & Left(c.RCV, 3)
        TempString &= Space(7 - Len(Left(c.Exchange1, 6))) & Left(c.Exchange1, 6)
        TempString &= Space(9 - Len(Left(c.MiscText, 8))) & Left(c.MiscText, 8)
        ' Points are cut to two characters.
        TempString &= Space(3 - Len(Left(c.Points, 2))) & Left(c.Points, 2)

        If api.IsRoverMode() Then
            TempString &= Space(7 - Len(Left(c.RoverLocation, 6))) & Left(c.RoverLocation, 6)
        End If

        Return TempString

    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean

        Return False

    End Function

    Friend Overrides Function MultiplierBands() As Short

        Return kAllHFContestBands

    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)
    End Sub

#End Region

#Region " Working Methods "

    Private Function StateProvinceListName() As String

        ' This lookup list name is shared by section validation, the VE prefix check and the
        ' multiplier window.
        Return "50S13P"

    End Function

    ''' <summary>
    ''' Returns true when Exchange1Changed matched a section, or when the station is US/VE or has a
    ''' KH6 or KL prefix. MultSqlString uses it to pick section matching over country matching.
    ''' </summary>
    Private Function IsCallUsKlKh6(ByRef c As Object) As Boolean

        IsCallUsKlKh6 = False
        If Len(c.Sect) > 0 Then IsCallUsKlKh6 = True
        If c.IsUSVE Or c.CountryPrefix = "KH6" Or c.CountryPrefix = "KL" Then IsCallUsKlKh6 = True

    End Function

#End Region

    Friend Overrides Function DigitalModeSqlString(ByRef c As Object) As String
        ' CW matches only CW, and every other mode matches the group of digital modes.
        If Not c.Mode = "CW" Then
            Return " and (Mode = 'RTTY' or Mode = 'PSK31' or Mode = 'PSK63' or Mode = 'PSK125')"
        Else
            Return " and Mode = 'CW'"
        End If
    End Function

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
    End Sub

End Class
End Namespace
