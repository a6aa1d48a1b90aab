' Implements a New Year RTTY contest plug-in for the host logger. It registers the contest, sets
' up the entry and log columns, scores contacts and builds the multiplier SQL filters. It also
' formats the Cabrillo line and the printed log line. Multiplier 1 is the country prefix for
' stations outside a fixed list of eleven prefixes, and multiplier 2 is the WPX prefix for
' stations inside it. That list appears in IsScand, MultSqlString and MultSqlString2, so all three
' must change together. Initialize stores the api reference that SentExch, CabrilloString and
' GenericPrintString later read, so it must run before them.
Namespace AlleRel.Net
    Friend Class CSartgNYRTY
        Inherits IContest
        Friend Overrides ReadOnly Property MultWindowType As String
            Get
                ' The same key names the lookup that ComputePoints queries with ValidateInLookup.
                Return "Scand"
            End Get
        End Property
        Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
            api = interface_Renamed
            ' The "CountryPrefix" and "WPXPrefix" arguments name the columns that MultSqlString
            ' and MultSqlString2 filter on.
            api.AddChgContest("SartgNYRTY", "Scandinavian Amateur Radio, SARTG New Year RTTY", "SARTG-NY-RTTY", "RTTY", 2, "CountryPrefix", "WPXPrefix", "N/A", 1, 1, "3.0")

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
            Return True
        End Function

        ''' <summary>
        ''' Two multipliers are counted, matching MultSqlString and MultSqlString2; MultSqlString3
        ''' returns "EXIT" for every contact.
        ''' </summary>
        Friend Overrides Function Nummults() As Short
            Return 2
        End Function

        Friend Overrides Function MinimumOffTime() As Short
            Return 30
        End Function

        ''' <summary>
        ''' Every contact scores 1 point here. For callsigns longer than two characters, Sect is
        ''' filled from the "Scand" lookup keyed by WPXPrefix when the country is in the list, and
        ''' cleared otherwise. For example, CountryPrefix "SM" triggers the lookup, while "DL" sets
        ''' Sect to "". Callsigns of two characters or fewer leave Sect as it was.
        ''' </summary>
        Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
            ComputePoints = 1
            If Len(c.Callsign) > 2 Then
                If IsScand(c) Then
                    Dim Sect As String = ValidateInLookup("Scand", c.WPXPrefix, "", False)
                    c.Sect = Sect
                Else
                    c.Sect = ""
                End If
            End If
        End Function

        Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
            Return
        End Sub

        Friend Overrides Function RcvdExch(ByRef c As Object) As String
            ' Pads the serial to at least four digits, so 7 becomes "0007"; values of 10000 and
            ' above are shown in full.
            RcvdExch = Format(c.NR, "0000")
        End Function

        Friend Overrides Function SentExch(ByRef c As Object) As String
            ' Mid from position 4 drops the first three characters of the configured exchange,
            ' which hold the placeholder serial "001" from DefaultContestExchange. So with SentNR
            ' 7 and the exchange "001 NAME", the result is "0007 NAME".
            SentExch = Format(c.SentNR, "0000") & Mid(api.ContestSentExch(), 4)
        End Function

        Friend Overrides Function SectionADIFName() As String
            SectionADIFName = "COMMENT"
        End Function

        ''' <summary>
        ''' For listed prefixes this returns "EXIT" so they never count as multiplier 1; for any
        ''' other prefix, such as "DL", it returns the filter "CountryPrefix = 'DL'".
        ''' </summary>
        Friend Overrides Function MultSqlString(ByRef c As Object) As String
            Select Case c.CountryPrefix
                Case "JW", "JX", "LA", "OH", "OH0", "OJ0", "OX", "OY", "OZ", "SM", "TF"
                    MultSqlString = "EXIT"
                Case Else
                    MultSqlString = "CountryPrefix = '" & c.CountryPrefix & "'"
            End Select
        End Function

        Friend Overrides Function QsoErrorString(ByRef c As Object) As String
            QsoErrorString = ""
            ' A contact is flagged only when the received name/text field is empty; the serial is
            ' not checked.
            If Len(c.MiscText) = 0 Then
                QsoErrorString = "Missing/Invalid Exch"
            End If
        End Function

        Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
            CreateKeysSQLString = ""
        End Function

        Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
            ' Columns are added in display order, each with its width.
            Dim LI As LogItems = CType(CObj_Renamed, LogItems)
            LI.Add(LogItem.LogItemNameType.Timestamp, 1500)
            LI.Add(LogItem.LogItemNameType.CallSign, 1200)
            LI.Add(LogItem.LogItemNameType.Frequency, 900)
            LI.Add(LogItem.LogItemNameType.SentReport, 500)
            LI.Add(LogItem.LogItemNameType.ReceiveReport, 500)
            LI.Add(LogItem.LogItemNameType.SentNR, 600)
            LI.Add(LogItem.LogItemNameType.NR, 600)
            LI.Add(LogItem.LogItemNameType.MiscText, 1200)
            LI.Add(LogItem.LogItemNameType.CountryPrefix, 600)
            LI.Add(LogItem.LogItemNameType.IsMultiplier1, 500)
            LI.Add(LogItem.LogItemNameType.IsMultiplier2, 500)
            LI.Add(LogItem.LogItemNameType.Points, 500)

        End Sub

        Friend Overrides Function FrameText(ByRef c As Object) As String
            ' The labels line up with the three entry fields that EntryWindowInfo adds.
            FrameText = "SntNR     RcvNR   Name/New Year"
        End Function

        Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
            Dim LI As LogItems = CType(CObj_Renamed, LogItems)
            LI.Add(LogItem.LogItemNameType.SntNrText, 700)
            LI.Add(LogItem.LogItemNameType.RcvNrText, 600)
            LI.Add(LogItem.LogItemNameType.MiscText, 2000)
        End Sub

        Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
        End Sub

        Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
            ' The box is filled only while it is empty, so anything already typed is kept. Dupes
            ' and new contacts both get the stored "Exchange1" value for the callsign.
            If Len(ExchTextBox.Text) = 0 Then
                Dim Name As String = GetColumn(c.Callsign, "Exchange1")
                If IsDupe Then
                    ExchTextBox.Text = GetColumn(c.Callsign, "Exchange1")
                Else
                    ExchTextBox.Text = GetColumn(c.Callsign, "Exchange1")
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
            Return 99
        End Function

        Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
            ' The default exchange is "001 " followed by the first word of the station name in
            ' upper case. SentExch and CabrilloString depend on this layout: a three-character
            ' serial, then the name as the last space-separated token.
            Return "001 " & Trim(SharedCode.UCase(FirstToken(Station.Name, " ")))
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
            ' Format drops the time, and Weekday with Saturday as day 1 gives the number of days
            ' since the latest Saturday. A Wednesday gives 5, so 4 days are subtracted, landing on
            ' Saturday at 00:00. A Saturday stays on the same day.
            Return Date.FromOADate((CDate(Format(dte, "yyyy-MM-dd")).ToOADate) - (Weekday(dte, FirstDayOfWeek.Saturday) - 1))
        End Function
        Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
            ' The contest window ends two days after the start, which is the Monday at 00:00.
            Return Date.FromOADate((StartOfContest(dte).ToOADate) + 2)
        End Function

        Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
            ' Every multiplier index counts once per band.
            Return MultPer.Onceperband
        End Function
        Friend Overrides Function MultSqlString2(ByRef c As Object) As String

            ' This is the mirror of MultSqlString: listed countries count by WPX prefix, and every
            ' other country returns "EXIT".
            Select Case c.CountryPrefix
                Case "JW", "JX", "LA", "OH", "OH0", "OJ0", "OX", "OY", "OZ", "SM", "TF"
                    MultSqlString2 = "WPXPrefix = '" & c.WPXPrefix & "'"
                Case Else
                    MultSqlString2 = "EXIT"
            End Select

        End Function
        Friend Overrides Function UsesWAECountries() As Boolean
            Return True
        End Function
        Friend Overrides Function MultSqlString3(ByRef c As Object) As String
            Return "EXIT"
        End Function
        Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
            Return ""

        End Function
        Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
            ' The score is points times the sum of all multipliers, so 100 points with 20 and 5
            ' multipliers gives 2500. ScoreSqlString gives the same figure without Mult3, which is
            ' never counted.
            Return PointTotal * (Mult1Count + mult2Count + Mult3Count)
        End Function

        Friend Overrides Function ScoreSqlString() As String
            ScoreSqlString = "(Sum(IsMultiplier1) + Sum(IsMultiplier2)) * Sum(Points) as TotalScore"
        End Function
        Friend Overrides Function ScoreSummaryMultNames() As String
            ' The two labels follow multiplier order: country first, then the listed-area prefix.
            ScoreSummaryMultNames = "DXC,Sca"
        End Function

        Friend Overrides Function CabrilloString(ByRef c As Object) As String
            Dim theString As String

            ' Builds a fixed-width line. The function name CabrilloString serves as a scratch
            ' variable for the name fields until it takes the final value below.
            theString = api.StrPad(api.MyCall, 13)
            theString = theString & api.StrPad(c.SNT, 3)
            theString = theString & Format(c.SentNR, "0000") & " "
            ' The sent name is the last space-separated token of the configured exchange, cut
            ' before any "/". So "001 NAME/HNY" yields "NAME", which is trimmed, limited to 10
            ' characters and padded to 11.
            If InStr(LastToken(api.ContestSentExch, " "), "/", CompareMethod.Binary) > 0 Then
                CabrilloString = Left(LastToken(api.ContestSentExch, " "), InStr(LastToken(api.ContestSentExch, " "), "/", CompareMethod.Binary) - 1)
            Else
                CabrilloString = LastToken(api.ContestSentExch, " ")
            End If
            theString = theString & api.StrPad(Left(Trim(CabrilloString), 10), 11)
            theString = theString & api.StrPad(c.Callsign, 13)
            theString = theString & api.StrPad(c.RCV, 5)
            theString = theString & Format(c.NR, "0000") & " "
            ' The received name is cut from MiscText in the same way, before any "/".
            If InStr(c.MiscText, "/", CompareMethod.Binary) > 0 Then
                CabrilloString = Left(c.MiscText, InStr(c.MiscText, "/", CompareMethod.Binary) - 1)
            Else
                CabrilloString = c.MiscText
            End If
            theString = theString & api.StrPad(Left(Trim(CabrilloString), 10), 11)
            If Len(theString) > 0 Then
                If api.IsMultiMulti Then
                    theString = theString & c.ContactNetworkedCompNr
                End If
                If api.IsMultiOneOrTwo Then
                    ' Subtraction binds tighter than &, so a Run1Run2 of 1 appends "0" and a value
                    ' of 2 appends "1".
                    theString = theString & c.Run1Run2 - 1
                End If
            End If

            CabrilloString = theString
        End Function

        Friend Overrides Function GenericPrintString(ByRef c As Object) As String
            Dim theString As String = ""
            Dim T As String = ""

            ' The band, date, time and left-aligned callsign come first. The later columns are
            ' right-aligned by padding with spaces to a fixed width.
            theString = theString & Space(1) & MeterBandFor(c.Freq) & "m "
            theString = theString & Format(c.Timestamp, "yyyyMMdd")
            theString = theString & " " & Format(c.Timestamp, "HHmm")
            theString = theString & "  " & c.Callsign & Space(15 - Len(c.Callsign))

            theString = theString & Space(5 - Len(Left(c.SNT, 3))) & Left(c.SNT, 3)
            ' Serials below 1000 get a leading space and three digits, so the column stays four
            ' wide: 7 becomes " 007", and 1234 stays "1234".
            If c.SentNR < 1000 Then
                theString = theString & " " & Format(c.SentNR, "000")
            Else
                theString = theString & Format(c.SentNR, "0000")
            End If

            ' The sent name is taken the same way as in CabrilloString, from the last token of the
            ' exchange before any "/".
            If InStr(LastToken(api.ContestSentExch, " "), "/", CompareMethod.Binary) > 0 Then
                T = Left(LastToken(api.ContestSentExch, " "), InStr(LastToken(api.ContestSentExch, " "), "/", CompareMethod.Binary) - 1)
            Else
                T = LastToken(api.ContestSentExch, " ")
            End If
            T = Left(Trim(T), 10)

            theString = theString & Space(11 - Len(T)) & T

            theString = theString & Space(5 - Len(Left(c.RCV, 3))) & Left(c.RCV, 3)
            If c.NR < 1000 Then
                theString = theString & " " & Format(c.NR, "000")
            Else
                theString = theString & Format(c.NR, "0000")
            End If
            If InStr(c.MiscText, "/", CompareMethod.Binary) > 0 Then
                T = Left(c.MiscText, InStr(c.MiscText, "/", CompareMethod.Binary) - 1)
            Else
                T = c.MiscText
            End If
            T = Left(T, 10)
            theString = theString & Space(11 - Len(T)) & T

            ' Prefixes appear only on contacts flagged as multipliers; the others get five blanks
            ' to keep the columns aligned.
            If c.IsMultiplier1 Then
                theString = theString & Space(5 - Len(c.CountryPrefix)) & c.CountryPrefix
            Else
                theString = theString & Space(5)
            End If
            If c.IsMultiplier2 Then
                theString = theString & Space(5 - Len(c.WPXPrefix)) & c.WPXPrefix
            Else
                theString = theString & Space(5)
            End If
            theString = theString & Space(6 - Len(CStr(c.Points))) & c.Points
            ' A contact with zero points is marked as a dupe, although ComputePoints in this class
            ' always gives 1.
            If c.Points = 0 Then
                theString = theString & " DUPE"
            End If

            ' Only the first true case runs, so on a multi-multi setup the computer number is
            ' shown and the run number is not.
            Select Case True
                Case api.IsMultiMulti
                    theString = theString & " " & c.ContactNetworkedCompNr
                Case api.IsMultiOneOrTwo
                    theString = theString & " " & c.Run1Run2 - 1
            End Select

            GenericPrintString = theString

        End Function
        Friend Overrides Function IsQsoNumbersByBand() As Boolean
            Return False
        End Function

        ''' <summary>
        ''' The prefix list must match the lists in MultSqlString and MultSqlString2, so that a
        ''' station that is not multiplier 1 can still be multiplier 2.
        ''' </summary>
        Friend Function IsScand(ByRef c As Object) As Boolean
            IsScand = False
            Select Case c.CountryPrefix
                Case "JW", "JX", "LA", "OH", "OH0", "OJ0", "OX", "OY", "OZ", "SM", "TF"
                    IsScand = True
                Case Else
                    IsScand = False
            End Select
        End Function
        Friend Overrides Function GenericPrintStringHeader() As String
            ' The header columns follow the field order and widths built in GenericPrintString.
            GenericPrintStringHeader = " BAND  DATE   TIME  CALLSIGN          EXCHANGE_SENT        EXCHANGE_RECEIVED  MULT1 MULT2 POINTS"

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
