' Contest plug-in for the BARTG HF RTTY contest: it registers the contest with the host API and
' supplies its QSO validation, exchange formatting, multiplier SQL, scoring, Cabrillo lines and
' contest window. There are three multipliers: country prefix and section count once per band, and
' continent counts once per contest. A section is only looked up for stations whose CountryPrefix
' is K, VE, JA or VK. Both ComputePoints and MultSqlString2 can fill c.Sect from the BARTG lookup,
' and MultSqlString2 only does so when Sect is still empty. SetSentTimeForContact writes the sent
' time into the shared Time field and into LastTimeLogged for the focused window.
Imports VB = Microsoft.VisualBasic

Namespace AlleRel.Net
    Friend Class CBARTGSpring
        Inherits IContest

        ''' <summary>
        ''' Both are set by SetSentTimeForContact; Time keeps the last HHmm string it returned.
        ''' </summary>
        Private Time, CallSgn As String

        Friend Overrides ReadOnly Property MultWindowType() As String
            Get
                'used only when MULTTYPES window used.
                Return "BARTG"
            End Get
        End Property

        Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
            api = interface_Renamed
            ' The column names CountryPrefix, Sect and Continent are the same ones queried by
            ' MultSqlString, MultSqlString2 and MultSqlString3.
            api.AddChgContest("BARTGSRTTY", "BARTG HF RTTY (March, was Spring RTTY Contest)", "BARTG-RTTY",
                              "RTTY", 2, "CountryPrefix", "Sect", "Continent", 2, 1, "2.0")
            UsesDigitalTimeRoutine = True
        End Sub

        Friend Overrides Function SelfSpotAllowed() As Boolean
            Return True
        End Function

        Friend Overrides Function IsShowMyCountryStations() As Boolean
            Return True
        End Function

        Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
            Return CStr(aStr)
        End Function

        Friend Overrides Function IsCQZoneMultContest() As Boolean
            Return False
        End Function

        Friend Overrides Function Nummults() As Short
            Return 3
        End Function

        Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
            ' Every QSO is worth one point; nothing below changes this value.
            Dim myComputePoints As Integer = 1
            Dim sqlCond As String

            ' Calls of two characters or fewer leave Sect as it was, but the continent is still
            ' copied below.
            If Len(c.CallSign) > 2 Then
                If IsBARTG(c) Then
                    ' The section becomes whatever ValidateInLookup returns for the WPX prefix in
                    ' the BARTG lookup.
                    sqlCond = ValidateInLookup("BARTG", c.WPXPrefix, "", False)
                    c.Sect = sqlCond
                Else
                    c.Sect = ""
                End If
            End If

            c.Continent = c.Country.Continent

            Return myComputePoints
        End Function

        Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        End Sub

        'uses rcv exch from logtemp - for parsing qsos
        Friend Overrides Function RcvdExch(ByRef c As Object) As String
            ' Received serial and time, each padded to four digits, e.g. NR 7 and Exchange1 "935"
            ' give "0007 0935"; CInt needs Exchange1 to hold digits, which QsoErrorString checks.
            Return Microsoft.VisualBasic.Format(c.NR, "0000") & " " & Microsoft.VisualBasic.Format(CInt(c.Exchange1), "0000")
        End Function

        'uses sent from contact object -  for parsing qsos
        Friend Overrides Function SentExch(ByRef c As Object) As String
            ' With blank MiscText the sent time comes from the QSO timestamp, e.g. SentNR 12 at
            ' 14:05 gives "0012 1405"; otherwise MiscText is used as the sent time.
            If c.misctext.trim = "" Then Return Microsoft.VisualBasic.Format(c.SentNR, "0000") & " " & Microsoft.VisualBasic.Format(c.timestamp, "HHmm")
            Return Microsoft.VisualBasic.Format(c.SentNR, "0000") & " " & Microsoft.VisualBasic.Format(CInt(c.MiscText), "0000")
        End Function

        Friend Overrides Function SectionADIFName() As String
            Return "COMMENT"
        End Function

        Friend Overrides Function MultSqlString(ByRef c As Object) As String
            ' Single quotes are doubled so the prefix can sit inside a SQL string literal.
            Return "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
        End Function

        Friend Overrides Function QsoErrorString(ByRef c As Object) As String
            Dim myQsoErrorString As String = ""
            If c.NR = 0 Then myQsoErrorString = "Missing/Invalid Serial Number"
            ' Colons and a trailing Z are stripped, so "14:05Z" becomes "1405".
            c.Exchange1 = Replace(c.Exchange1, ":", "")
            c.Exchange1 = Replace(c.Exchange1, "Z", "")

            ' Extra characters are cut off, e.g. "140530" becomes "1405".
            If Len(c.Exchange1) > 4 Then c.Exchange1 = Left(c.Exchange1, 4)

            ' Later checks overwrite earlier messages, so the last failing check wins: an empty
            ' time fails IsNumeric too and reports "Invalid Time only numbers", and "2500" reports
            ' "Invalid Time".
            If Len(c.Exchange1) = 0 Then myQsoErrorString = "Missing Time"
            If Val(c.Exchange1) > 2400 Then myQsoErrorString = "Invalid Time"
            If Not IsNumeric(c.exchange1) Then myQsoErrorString = "Invalid Time only numbers"

            Return myQsoErrorString
        End Function

        Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
            Return ""
        End Function

        Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
            Dim l As LogItems = CType(CObj_Renamed, LogItems)

            ' The three IsMultiplier flags each follow the field they count: CountryPrefix,
            ' Section and Continent.
            l.Add(LogItem.LogItemNameType.Timestamp, 1500)
            l.Add(LogItem.LogItemNameType.CallSign, 1200)
            l.Add(LogItem.LogItemNameType.Frequency, 900)
            l.Add(LogItem.LogItemNameType.SentReport, 500)
            l.Add(LogItem.LogItemNameType.SentNR, 600)
            l.Add(LogItem.LogItemNameType.ReceiveReport, 500)
            l.Add(LogItem.LogItemNameType.NR, 600)
            l.Add(LogItem.LogItemNameType.MiscText, 600)
            l.Add(LogItem.LogItemNameType.Exchange1, 600)
            l.Add(LogItem.LogItemNameType.CountryPrefix, 600)
            l.Add(LogItem.LogItemNameType.IsMultiplier1, 500)
            l.Add(LogItem.LogItemNameType.Section, 500)
            l.Add(LogItem.LogItemNameType.IsMultiplier2, 500)
            l.Add(LogItem.LogItemNameType.Continent, 500)
            l.Add(LogItem.LogItemNameType.IsMultiplier3, 500)
            l.Add(LogItem.LogItemNameType.Points, 500)
        End Sub

        Friend Overrides Function FrameText(ByRef c As Object) As String
            ' Header labels for the five entry fields added in EntryWindowInfo, in the same order.
            Return "Snt      SentNr      Rcv      RcvNr      Time"
        End Function

        Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
            Dim l As LogItems = CType(CObj_Renamed, LogItems)

            l.Add(LogItem.LogItemNameType.SNTText, 500)
            l.Add(LogItem.LogItemNameType.SntNrText, 600)
            l.Add(LogItem.LogItemNameType.RCVText, 500)
            l.Add(LogItem.LogItemNameType.RcvNrText, 600)
            l.Add(LogItem.LogItemNameType.Exchange1Text, 600)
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
            Return 99
        End Function

        Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
            Return "#"
        End Function

        Friend Overrides Function IsMultPer(ByRef m As Short) As IContest.MultPer
            ' Mults 1 and 2 (country and section) count per band, and mult 3 (continent) counts
            ' once per contest.
            Select Case m
                Case 0, 1, 2
                    Return IContest.MultPer.Onceperband
                Case 3
                    Return IContest.MultPer.OncePerContest
                Case Else
                    Return IContest.MultPer.NoMults
            End Select
        End Function

        Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
            Return True
        End Function

        Friend Overrides Function SpecialInstructions() As String
            Return ""
        End Function

        Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
            ' The date is cut to midnight, and Weekday with Saturday as day 1 steps back to the
            ' Saturday on or before it; the added 1/12 day gives 02:00, e.g. a Monday has weekday
            ' 3, so the result is the previous Saturday at 02:00.
            Return DateTime.FromOADate(CDate(VB.Format(dte, "yyyy-MM-dd")).ToOADate() - VB.Weekday(dte, FirstDayOfWeek.Saturday) + 1 + 0.08333333333333333)
        End Function

        Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
            ' Two days after the start, i.e. Monday at 02:00.
            Return DateTime.FromOADate(StartOfContest(dte).ToOADate() + 2)
        End Function

        Friend Overrides Function MinimumOffTime() As Short
            Return 180
        End Function

        Friend Overrides Function UsesWAECountries() As Boolean
            Return False
        End Function

        Friend Overrides Function MultSqlString2(ByRef c As Object) As String
            Dim sqlCond As String

            ' Fills the section only if ComputePoints has not already set it.
            If Len(c.Sect) = 0 Then
                If IsBARTG(c) = True Then
                    sqlCond = ValidateInLookup("BARTG", c.WPXPrefix, "", False)
                    c.Sect = sqlCond
                Else
                    c.Sect = ""
                End If
            End If

            If IsBARTG(c) Then
                Return "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
            Else
                ' Stations outside the four listed countries get the literal EXIT instead of a SQL
                ' condition.
                Return "EXIT"
            End If

        End Function


        Friend Function IsBARTG(ByRef c As Object) As Boolean

            ' Only these four country prefixes carry a section multiplier; all others get an empty
            ' Sect.
            Select Case c.CountryPrefix
                Case "K", "VE", "JA", "VK"
                    IsBARTG = True
                Case Else
                    IsBARTG = False
            End Select
        End Function

        Friend Overrides Function MultSqlString3(ByRef c As Object) As String
            ' Falls back to the country's continent when none has been set yet.
            If Len(c.Continent) = 0 Then c.Continent = c.Country.Continent
            Return " Continent = '" & Replace(CStr(c.Continent), "'", "''") & "'"
        End Function

        Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String


            Microsoft.VisualBasic.Format(GMTNow(), "HHmm")
            CallSgn = c.CallSign
            Time = Microsoft.VisualBasic.Format(GMTNow, "HHmm")
            ' The HHmm string goes through CDbl and CInt, so "0905" is stored as 905 for the
            ' focused entry window.
            LastTimeLogged(Station.FocusWindowNr) = CInt(CDbl(Time))

            Return Time
        End Function

        Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
            ' Points times the sum of the country and section mults, times the continent count,
            ' e.g. 100 points, 40 countries, 10 sections and 5 continents give 100 × 50 × 5 =
            ' 25000.
            Return PointTotal * (Mult1Count + mult2Count) * Mult3Count
        End Function

        Friend Overrides Function ScoreSqlString() As String
            Dim sql As String

            sql = "((sum(isMultiplier1) + sum(isMultiplier2)) * sum(points))* "
            ' The CASE turns a continent count of zero into 1, so the SQL total is not forced to
            ' zero.
            sql = sql & "case (sum(isMultiplier3)) when 0 then 1 else sum(isMultiplier3) end as TotalScore"

            Return sql
        End Function

        Friend Overrides Function ScoreSummaryMultNames() As String
            ' Labels for the three multipliers, in the order country, section (area) and
            ' continent.
            Return "DXC,Are,Con"
        End Function

        Friend Overrides Function CabrilloString(ByRef c As Object) As String
            Dim LN As String
            Dim Temp2 As String
            If c.misctext.trim = "" Then 'Changed 12/14/2015 to show ontime or late.
                ' Own call padded to 10, RST to 3, then a four-digit serial and the sent time,
                ' followed by a space.
                LN = api.StrPad(api.MyCall, 10) & api.StrPad(c.SNT, 3) & api.StrPad(Microsoft.VisualBasic.Format(c.SentNR, "0000"), 4) & Microsoft.VisualBasic.Format(c.timestamp, "HHmm") & " "
            Else
                LN = api.StrPad(api.MyCall, 10) & api.StrPad(c.SNT, 3) & api.StrPad(Microsoft.VisualBasic.Format(c.SentNR, "0000"), 4) & Microsoft.VisualBasic.Format(CInt(c.MiscText), "0000") & " "

            End If
            Temp2 = LN
            ' Appends the worked station's call, RST, four-digit serial and received time in the
            ' same layout.
            LN = Temp2 & api.StrPad(c.CallSign, 10) & api.StrPad(c.RCV, 3) & api.StrPad(Microsoft.VisualBasic.Format(c.NR, "0000"), 4) & Microsoft.VisualBasic.Format(CInt(c.Exchange1), "0000") & " "
            If api.OperatorCategory = "MULTI-OP" Then
                ' Multi-two appends Run1Run2 minus one, so run 1 prints 0; if both multi flags are
                ' true, both values are appended.
                If api.IsMultiTwo Then LN = LN & (c.Run1Run2 - 1)
                If api.IsMultiMulti Then LN = LN & c.ContactNetworkedCompNr
            End If
            Return LN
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
            ' Multipliers are tracked on all HF contest bands.
            Return kAllHFContestBands
        End Function

        Friend Overrides Sub CallsignChanged(ByRef c As Object)
            ' Keeps the continent in step with the country found for the new callsign.
            c.Continent = c.Country.Continent
        End Sub

        Friend Overrides Function DigitalModeSqlString(ByRef c As Object) As String
            Return ""
        End Function

        Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
            'Make sure nothing runs here, as the contest code interferes with the current operation of this contest.
        End Sub
    End Class
End Namespace
