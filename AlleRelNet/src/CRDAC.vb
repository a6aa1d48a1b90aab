' Defines the scoring and entry rules for the RDAC contest as a plug-in class that the host drives
' through the IContest overrides, after Initialize has stored the api handle that most members
' read. Nearly every rule branches on two tests: IsMeRD checks the logger's own country prefix and
' IsRD checks the worked station's, both against the set UA, UA2, UA9 and R1FJ. Country and /P
' call multipliers are produced only for a logger inside that set, while the district multiplier
' depends only on the worked station. A logger outside the set sends a four-digit serial and
' scores only set stations. Exchange text, whether typed or parsed into Exchange1, is copied into
' Sect for set stations and into NR otherwise, and the multiplier, error and score members then
' read those fields.
Option Explicit On

Namespace AlleRel.Net
    Friend Class CRDAC
        Inherits IContest

        Public Sub New()
            MyBase.New()
        End Sub
        Friend Overrides ReadOnly Property MultWindowType As String
            Get
                Return "RDAC"
            End Get
        End Property

        Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
            ' Stores the host interface in api; this must run before any member that reads api,
            ' which includes IsMeRD and so most of the class.
            api = interface_Renamed
            ' The column names CountryPrefix and Sect passed here are the same ones MultSqlString
            ' and MultSqlString2 build their conditions on.
            api.AddChgContest("RDAC", "Russian District Award Contest", "RDAC", "Both", 3, "CountryPrefix", "Sect", "N/A", 1, 1, "3.0")

            AlleRelCommon.UsesDigitalTimeRoutine = False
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
            ' Takes the six characters starting at column 49 of the fixed-width record; if the
            ' record is shorter, Mid$ returns a shorter or empty string rather than failing.
            Return Mid$(CStr(aStr), 49, 6)
        End Function

        Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
            ' The callsign sits in columns 56 to 68 and the exchange in columns 74 to 79 of the
            ' same record; IsRD below reads c.Country, not the callsign just stored.
            c.Callsign = Trim$(Mid$(aStr, 56, 13))

            ' This branch follows the worked station's country, not the logger's own. A
            ' non-numeric number becomes 0 through Val.
            If IsRD(c) Then
                c.Exchange1 = Trim$(Mid$(aStr, 74, 6))
                c.Sect = c.Exchange1
            Else
                c.Exchange1 = Trim$(Mid$(aStr, 74, 6))
                c.NR = Val(c.Exchange1)
            End If
        End Sub
        Friend Overrides Function IsCQZoneMultContest() As Boolean
            Return False
        End Function
        Friend Overrides Function Nummults() As Short
            Return 3
        End Function
        Friend Overrides Function SentExch(ByRef c As Object) As String
            ' Set loggers send whatever the host holds as the contest exchange; others send the
            ' serial padded to four digits, so 7 becomes 0007.
            If IsMeRD() Then
                Return api.ContestSentExch()
            Else
                Return Format$(c.SentNR, "0000")
            End If
        End Function
        Friend Overrides Function RcvdExch(ByRef c As Object) As String
            ' Mirrors SentExch: district text for set stations, otherwise NR padded to four
            ' digits.
            If IsRD(c) Then
                Return c.Exchange1
            Else
                Return Format$(c.NR, "0000")
            End If
        End Function

        Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
            ' A set logger gets 10 for a set station whose call ends /P, /A or /M, 1 or 2 for
            ' other set stations on its own or another continent, and 3 or 5 for stations outside
            ' the set. For example, a station outside the set on another continent scores 5. A
            ' logger outside the set gets 10 per set station and nothing otherwise.
            ComputePoints = 0
            If IsMeRD() Then
                If IsRD(c) And Right$(c.Callsign, 2) = "/P" Then
                    ComputePoints = 10
                ElseIf IsRD(c) And Right$(c.Callsign, 2) = "/A" Then
                    ComputePoints = 10
                ElseIf IsRD(c) And Right$(c.Callsign, 2) = "/M" Then
                    ComputePoints = 10
                ElseIf IsRD(c) Then
                    Select Case c.Country.Continent = api.MyContinent
                        Case True
                            ComputePoints = 1
                        Case False
                            ComputePoints = 2
                    End Select
                Else
                    Select Case c.Country.Continent = api.MyContinent
                        Case True
                            ComputePoints = 3
                        Case False
                            ComputePoints = 5
                    End Select
                End If
            Else
                If IsRD(c) Then
                    ComputePoints = 10
                Else
                    ComputePoints = 0
                End If
            End If

        End Function
        Friend Overrides Function SectionADIFName() As String
            Return "RDA"
        End Function

        Friend Overrides Function MultSqlString(ByRef c As Object) As String
            ' Country multiplier: only a set logger gets a condition, and every other case returns
            ' the text EXIT in its place. Single quotes are doubled so that a prefix containing
            ' one stays inside the SQL literal.
            MultSqlString = "EXIT"
            If IsMeRD() Then
                MultSqlString = "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
            End If
        End Function
        Friend Overrides Function MultSqlString2(ByRef c As Object) As String
            ' District multiplier: this needs a non-empty Sect and a set station, whatever the
            ' logger's own country.
            MultSqlString2 = "EXIT"
            If Len(c.Sect) <> 0 Then
                If IsRD(c) Then
                    MultSqlString2 = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
                End If
            End If
        End Function
        Friend Overrides Function MultSqlString3(ByRef c As Object) As String
            MultSqlString3 = "EXIT"
            ' The call multiplier exists only for single-operator entries, matching the
            ' IsMultiplier3 column that LogInfo adds under the same test.
            If Not AlleRelCommon.Station.CurrentContestInstance.IsMultiOp Then

                If (IsRD(c) And (IsMeRD)) Then
                    ' InStr finds /P anywhere in the call, unlike the Right$ suffix checks in
                    ' ComputePoints and IsPortable1.
                    If InStr(c.Callsign, "/P") <> 0 Then
                        MultSqlString3 = "Call = '" & Replace(CStr(c.Callsign), "'", "''") & "'"
                    Else
                        MultSqlString3 = "EXIT"
                    End If
                End If
            End If
        End Function
        Friend Overrides Function QsoErrorString(ByRef c As Object) As String
            QsoErrorString = ""
            ' Set stations other than /MM must carry a four-character district of two letters
            ' followed by two digits, such as AB12. A failing value is replaced in Sect by the raw
            ' Exchange1 text.
            If IsRD(c) And Right$(c.Callsign, 3) <> "/MM" Then
                If Len(c.Sect) = 4 AndAlso AllAlpha(Left$(c.Sect, 2)) AndAlso IsNumeric(Right$(c.Sect, 2)) Then
                Else
                    QsoErrorString = "Missing/Invalid Section!"
                    c.Sect = c.Exchange1
                End If
            Else
                ' The numeric serial is checked only when a set logger works a station outside the
                ' set or a /MM station; loggers outside the set get no check in this branch.
                If IsMeRD() Then
                    If Len(c.Exchange1) = 0 Or Not (IsNumeric(c.Exchange1)) Then
                        QsoErrorString = "Missing/Invalid NR"
                    End If
                End If
            End If
        End Function
        Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
            ' Matches ComputePoints: a logger outside the set may log only set stations, which are
            ' the only ones that score for it.
            If IsMeRD() Then
                IsWorkable = True
            Else
                IsWorkable = (IsRD(c))
            End If
        End Function
        Friend Overrides Function CabrilloFormat() As Short
            Return 1
        End Function
        Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
            Select Case IsMeRD()
                Case True
                    Return "District"
                Case Else
                    Return "#"
            End Select
        End Function
        Friend Overrides Function FrameText(ByRef c As Object) As String
            If IsMeRD() Then
                Return " Snt         Rcv      Exch "
            Else
                Return " Snt       SentNr     Rcv       Exch "
            End If
        End Function
        Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
            Dim LogItems As LogItems = CType(CObj_Renamed, LogItems)
            ' The extra SntNr field for loggers outside the set lines up with the extra SentNr
            ' heading in FrameText.
            If IsMeRD() Then
                LogItems.Add(LogItem.LogItemNameType.SNTText, 600)
                LogItems.Add(LogItem.LogItemNameType.RCVText, 600)
                LogItems.Add(LogItem.LogItemNameType.Exchange1Text, 900)
            Else
                LogItems.Add(LogItem.LogItemNameType.SNTText, 600)
                LogItems.Add(LogItem.LogItemNameType.SntNrText, 600)
                LogItems.Add(LogItem.LogItemNameType.RCVText, 600)
                LogItems.Add(LogItem.LogItemNameType.Exchange1Text, 900)
            End If
        End Sub
        Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
            Dim LogItems As LogItems = CType(CObj_Renamed, LogItems)

            ' Columns are added in sequence. Mode appears only for mixed or digital categories,
            ' SentNR only for loggers outside the set, and IsMultiplier3 only for single-op
            ' entries.
            LogItems.Add(LogItem.LogItemNameType.Timestamp, 1500)
            LogItems.Add(LogItem.LogItemNameType.CallSign, 1200)
            LogItems.Add(LogItem.LogItemNameType.Frequency, 900)

            If AlleRelCommon.IsModeCatgryMixedOrDigital() Then LogItems.Add(LogItem.LogItemNameType.Mode, 500)

            LogItems.Add(LogItem.LogItemNameType.SentReport, 500)
            If (Not IsMeRD()) Then
                LogItems.Add(LogItem.LogItemNameType.SentNR, 500)
            End If
            LogItems.Add(LogItem.LogItemNameType.ReceiveReport, 500)
            LogItems.Add(LogItem.LogItemNameType.Exchange1, 600)

            If (Not AlleRelCommon.Station.CurrentContestInstance.IsMultiOp) Then
                LogItems.Add(LogItem.LogItemNameType.IsMultiplier3, 500)
            End If

            LogItems.Add(LogItem.LogItemNameType.IsMultiplier2, 500)
            LogItems.Add(LogItem.LogItemNameType.IsMultiplier1, 500)

            LogItems.Add(LogItem.LogItemNameType.Points, 600)
        End Sub
        Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
            ' Keeps Sect or NR in step with the exchange box. Val reads leading digits, so 12A
            ' gives an NR of 12 and text with no leading digit gives 0.
            If IsRD(c) Then
                c.Sect = ExchTextBox.Text
            Else
                c.NR = Val(ExchTextBox.Text)
            End If
        End Sub
        Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
            ' Prefills the district for set stations. A stored non-numeric Exchange1 for this call
            ' wins, and a stored numeric one leaves the box untouched. A guess is made only when
            ' nothing is stored and the box doesn't already hold four characters.
            If IsRD(c) Then
                Dim pos As Short

                Dim constr = DBSupport.GetColumn(c.Callsign, "Exchange1")
                If constr <> "" Then
                    If IsNumeric(constr) Then
                    Else
                        ExchTextBox.Text = constr
                        Exit Sub
                    End If
                Else
                    If Len(ExchTextBox.Text) <> 4 Then
                        ' UA2 and R1FJ get fixed text; UA2 then falls through to the caret step
                        ' below, while R1FJ exits.
                        If c.Country.CountryPrefix = "UA2" Then
                            ExchTextBox.Text = "KA"

                        ElseIf c.Country.CountryPrefix = "R1FJ" Then
                            ExchTextBox.Text = "AR"
                            Exit Sub
                        ElseIf InStr(c.Callsign, "/") > 0 Then
                            ' A call with a slash is guessed only for /P, /M or /A endings. It is
                            ' cleared when the fourth character from the end is also a slash, as
                            ' in R1ABC/1/P.
                            If Not IsPortable1(c) Then
                                ExchTextBox.Text = ""
                                Exit Sub
                            End If
                            If Mid$(c.Callsign, Len(c.Callsign) - 3, 1) = "/" Then
                                ExchTextBox.Text = ""
                                Exit Sub
                            End If
                            ' Takes two characters starting at the first digit, so UA3ABC looks up
                            ' 3A in OBLAST. With no digit, the loop ends one past the end and the
                            ' key is empty.
                            For pos = 1 To Len(c.Callsign)
                                If IsNumeric(Mid$(c.Callsign, pos, 1)) Then
                                    Exit For
                                End If
                            Next
                            ExchTextBox.Text = DBSupport.ValidateInLookup("OBLAST", Mid$(c.Callsign, pos, 2), "", False)
                        Else
                            For pos = 1 To Len(c.Callsign)
                                If IsNumeric(Mid$(c.Callsign, pos, 1)) Then
                                    Exit For
                                End If
                            Next
                            ExchTextBox.Text = DBSupport.ValidateInLookup("OBLAST", Mid$(c.Callsign, pos, 2), "", False)

                        End If
                        ' A two-character result leaves the caret after it, so the operator can
                        ' type the two digits that QsoErrorString requires.
                        If Len(ExchTextBox.Text) = 2 Then
                            ExchTextBox.SelectionStart = 2
                            ExchTextBox.SelectionLength = 3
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
            Version = My.Application.Info.Version.Major & "." &
                      My.Application.Info.Version.Minor & "." &
                      My.Application.Info.Version.Revision
        End Function
        Friend Overrides Function SpotInfo(ByRef c As Object) As String
            SpotInfo = ""
        End Function
        Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
            ' Weekday counted with Saturday as 1 is one more than the days since the latest
            ' Saturday, so subtracting it and adding 1 steps the OADate of uDate(dte) back to that
            ' Saturday. For a Monday, Weekday gives 3, a move of two days; the extra 0.5 adds 12
            ' hours.
            Return Date.FromOADate(CDate(uDate(dte)).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1 + 0.5)
        End Function
        Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
            ' The window runs exactly one day (24 hours) from that start.
            Return (Date.FromOADate(StartOfContest(dte).ToOADate() + 1))
        End Function
        Friend Overrides Function MinimumOffTime() As Short
            Return 30
        End Function
        Friend Overrides Function SpecialInstructions() As String
            Return ""
        End Function
        Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
            ' Multipliers 1 and 3 count once per band for a set logger and once per contest
            ' otherwise; multiplier 2, the district, and any other number count once per contest.
            IsMultPer = MultPer.OncePerContest
            Select Case m
                Case 1
                    If IsMeRD() Then
                        Return MultPer.Onceperband
                    End If
                Case 2
                    Return MultPer.OncePerContest
                Case 3
                    If IsMeRD() Then
                        Return MultPer.Onceperband
                    End If

            End Select
            Return MultPer.OncePerContest
        End Function
        Friend Overrides Function UsesWAECountries() As Boolean
            Return False
        End Function
        Private Function IsMeRusU() As Boolean
            ' Tests the first two letters of the logger's own call, not its country prefix,
            ' against UA through UI.
            IsMeRusU = True
            Select Case Left$(api.MyCall(), 2)
                Case "UA", "UB", "UC", "UD", "UE", "UF", "UG", "UH", "UI"
                Case Else
                    Return False
            End Select
        End Function
        Private Function IsRusU(ByRef c As Object) As Boolean
            ' Same letter test as IsMeRusU, applied to the worked station's callsign.
            IsRusU = True
            Select Case Left$(c.Callsign, 2)
                Case "UA", "UB", "UC", "UD", "UE", "UF", "UG", "UH", "UI"
                Case Else
                    Return False
            End Select
        End Function
        Friend Function IsPortable1(ByRef c As Object) As Boolean
            ' Only these three endings count; a /MM call ends in MM and returns False.
            Select Case Right$(c.Callsign, 2)
                Case "/P", "/M", "/A"
                    Return True
                Case Else
                    Return False
            End Select
        End Function
        Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
            Return ""
        End Function
        Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
            ' The score is points times the sum of the first two multiplier counts, and Mult3Count
            ' takes no part. For example, 500 points with 40 countries and 60 districts gives 500
            ' × 100 = 50000; ScoreSqlString computes the same product in SQL.
            Return CDec(PointTotal * (Mult1Count + mult2Count))
        End Function
        Friend Overrides Function ScoreSqlString() As String
            ScoreSqlString = "(Sum(IsMultiplier1) + Sum(IsMultiplier2)) * Sum(Points) as TotalScore"
        End Function
        Friend Overrides Function ScoreSummaryMultNames() As String
            ScoreSummaryMultNames = "DXC,RDA"
        End Function
        Friend Overrides Function CabrilloString(ByRef c As Object) As String
            CabrilloString = ""
        End Function
        Friend Overrides Function GenericPrintString(ByRef c As Object) As String
            GenericPrintString = ""
        End Function
        Friend Overrides Function IsQsoNumbersByBand() As Boolean
            Return False
        End Function
        Friend Overrides Function GenericPrintStringHeader() As String
            GenericPrintStringHeader = ""
        End Function
        Friend Overrides Function MultiplierBands() As Short
            Return kAllHFContestBands
        End Function

        Private Function IsMeRD() As Boolean
            ' The result starts as True. A prefix in the set hits the empty Case and keeps it, and
            ' any other prefix returns False; IsRD applies the same set to the worked station's
            ' Country.
            IsMeRD = True
            Select Case api.MyCountryPrefix()
                Case "UA", "UA2", "UA9", "R1FJ"
                Case Else
                    Return False
            End Select
        End Function
        Private Function IsRD(ByRef c As Object) As Boolean
            IsRD = True
            Select Case c.Country.CountryPrefix
                Case "UA", "UA2", "UA9", "R1FJ"
                Case Else
                    Return False
            End Select
        End Function
        Friend Overrides Sub CallsignChanged(ByRef c As Object)

        End Sub

        Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
        End Sub

        Friend Overrides Function ExchLookupQuery() As String
            ' Lists the same OBLAST lookup type that SpacePressed validates its guesses against.
            Return ("Select Key from lookup where type = 'OBLAST'")
        End Function
        Friend Overrides Function SCPTextBoxName() As String
            Return ("EXCHANGE1")
        End Function


        '  End of Class
    End Class
    '  End of Namespace
End Namespace
