Namespace AlleRel.Net
    Friend Class CEUHFC
        Inherits IContest


        ''' <summary>
        ''' Gets the multiplier window type.
        ''' </summary>
        ''' <value>
        ''' The multiplier window type.
        ''' </value>
        Friend Overrides ReadOnly Property MultWindowType As String
            Get
                ' Keep this key the same as the lookup key in QsoErrorString.
                MultWindowType = "0099"
            End Get
        End Property

        ''' <summary>
        ''' Initializes the specified interface.
        ''' </summary>
        ''' <param name="interface_Renamed">The contest plug-in interface.</param>
        Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
            api = interface_Renamed
            ' The first argument is the name that ContestName is compared with throughout this
            ' class, so "EUHFC" and "KVP" must be spelled the same in every comparison.
            api.AddChgContest("EUHFC", "European (only) HF Championship", "EUHFC", "Both", CShort(3), "Sect", "N/A",
                              "N/A", CShort(1), CShort(1), "3.0")
            api.AddChgContest("KVP", "KVP(Slovenian)", "KVP", "Both", CShort(3), "Sect", "N/A", "N/A", CShort(1),
                              CShort(1), "3.0")
            AlleRelCommon.UsesDigitalTimeRoutine = False
        End Sub


        Friend Overrides Function SelfSpotAllowed() As Boolean
            ' Only EUHFC allows self-spotting.
            Select Case api.ContestName
                Case "EUHFC"
                    SelfSpotAllowed = True
                Case Else
                    SelfSpotAllowed = False
            End Select
        End Function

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

        ''' <summary>
        ''' There is one multiplier, since only MultSqlString returns a condition and MultSqlString2
        ''' and MultSqlString3 always return "EXIT".
        ''' </summary>
        Friend Overrides Function Nummults() As Short
            'NOTE - Change this routine if multipliers contest
            Nummults = 1
        End Function

        ''' <summary>
        '''     Computes the points.
        ''' </summary>
        ''' <param name="c">The contact object.</param>
        ''' <returns></returns>
        Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
            ComputePoints = 0
            If api.ContestName = "EUHFC" Then
                ' And evaluates both sides, so c.Country must be set even when my continent is not
                ' EU.
                If api.MyContinent = "EU" And c.Country.Continent = "EU" Then
                    ComputePoints = 1
                End If
            ElseIf (api.MyCountryPrefix = "S5") And (c.CountryPrefix = "S5") And (c.Band = 3.5) Then
                If (c.Mode = "LSB") Then
                    ComputePoints = 1
                End If

                If (c.Mode = "CW") Then
                    ComputePoints = 2
                End If
            End If
        End Function

        ''' <summary>
        ''' Sets the received exchange data.
        ''' </summary>
        ''' <param name="aStr">The received exchange string.</param>
        ''' <param name="c">The contact object.</param>
        Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)
        End Sub

        ''' <summary>
        '''     Returns the recevied exchange.
        ''' </summary>
        ''' <param name="c">The contact object.</param>
        ''' <returns></returns>
        Friend Overrides Function RcvdExch(ByRef c As Object) As String
            If IsNumeric(c.Sect) Then
                ' Numeric years are padded to two digits, so 7 becomes "07".
                RcvdExch = Format(CInt(c.Sect), "00")
            Else
                RcvdExch = CStr(c.Sect)
            End If
        End Function

        ''' <summary>
        '''     Returns the sent exchange.
        ''' </summary>
        ''' <param name="c">The contact object.</param>
        ''' <returns></returns>
        Friend Overrides Function SentExch(ByRef c As Object) As String
            SentExch = Station.CurrentContestInstance.SentExchange
        End Function

        Friend Overrides Function SectionADIFName() As String
            SectionADIFName = "ARRL_SECT"
        End Function

        ''' <summary>
        ''' Constructs the mult SQL string.
        ''' </summary>
        ''' <param name="c">The c.</param>
        ''' <returns>The mult SQL string.</returns>
        Friend Overrides Function MultSqlString(ByRef c As Object) As String
            MultSqlString = ""
            ' A missing year gives an empty string here rather than "EXIT".
            If (c.Sect = "") Then Exit Function
            If api.ContestName = "EUHFC" Then
                If api.MyContinent = "EU" And c.Country.Continent = "EU" Then
                    ' This uses the same eligibility as ComputePoints, so a year counts as a
                    ' multiplier only on a contact that scores. Quotes are doubled to keep them
                    ' inside the SQL literal, so O'K becomes 'O''K'.
                    MultSqlString = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
                Else
                    MultSqlString = "EXIT"
                End If
            ElseIf (api.MyCountryPrefix = "S5") And (c.CountryPrefix = "S5") And (c.Band = 3.5) Then
                MultSqlString = "Sect = '" & Replace(CStr(c.Sect), "'", "''") & "'"
            Else
                MultSqlString = "EXIT"
            End If
        End Function

        Friend Overrides Function MultSqlString2(ByRef c As Object) As String
            MultSqlString2 = "EXIT"
        End Function

        Friend Overrides Function MultSqlString3(ByRef c As Object) As String
            MultSqlString3 = "EXIT"
        End Function

        ''' <summary>
        '''     Set up QSO error strings.
        ''' </summary>
        ''' <param name="c">The contact object.</param>
        ''' <returns></returns>
        Friend Overrides Function QsoErrorString(ByRef c As Object) As String
            Dim NewSect As String
            QsoErrorString = ""
            ' Empty and non-numeric input are caught first, so the lookup below only sees a
            ' non-empty numeric string.
            If Len(c.Sect) = 0 Then QsoErrorString = "Not a 2 digit year" : Exit Function
            If Not IsNumeric(c.Sect) Then QsoErrorString = "Exchange Not numeric" : Exit Function

            ' This uses the same "0099" key as MultWindowType. An empty result is reported as not
            ' a 2 digit year.
            NewSect = api.ValidateViaLookup("0099", c.Sect)
            If Len(NewSect) = 0 Then QsoErrorString = "Not a 2 digit year" : Exit Function
            If api.ContestName = "EUHFC" Then
                ' For EUHFC a non-EU contact only shows a status message and returns no error
                ' string, unlike the KVP checks below. ComputePoints and MultSqlString give such a
                ' contact no points and no multiplier.
                If api.MyContinent <> "EU" Or c.Country.Continent <> "EU" Then
                    ShowStatus("Only EU-EU contacts allowed", False, False, 1, False)
                End If
            ElseIf api.MyCountryPrefix <> "S5" Or c.CountryPrefix <> "S5" Then
                QsoErrorString = "Only S5 to S5 contacts allowed"
            ElseIf (c.Band <> 3.5) Then
                QsoErrorString = "Only 80 m contacts allowed"
            End If
        End Function

        Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
            CreateKeysSQLString = ""
        End Function

        ''' <summary>
        '''     Sets log items. This is called when the log frame is created.
        ''' </summary>
        ''' <param name="CObj_Renamed">The log items object.</param>
        ''' <remarks>
        ''' </remarks>
        Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
            Dim c As LogItems = CObj_Renamed
            c.Add(LogItem.LogItemNameType.Timestamp, 1500)
            c.Add(LogItem.LogItemNameType.CallSign, 1200)
            c.Add(LogItem.LogItemNameType.Frequency, 900)
            c.Add(LogItem.LogItemNameType.SentReport, 500)
            c.Add(LogItem.LogItemNameType.ReceiveReport, 500)
            c.Add(LogItem.LogItemNameType.Section, 600)
            c.Add(LogItem.LogItemNameType.IsMultiplier1, 500)
            c.Add(LogItem.LogItemNameType.Points, 500)
        End Sub

        ''' <summary>
        '''     Returns a header line for the log frame.
        ''' </summary>
        ''' <param name="c">The contact object.</param>
        ''' <returns></returns>
        Friend Overrides Function FrameText(ByRef c As Object) As String
            FrameText = "Snt    Rcv      Year"
        End Function

        ''' <summary>
        '''     Shows exchange entry info for single exchange contests.
        ''' </summary>
        ''' <param name="CObj_Renamed">The log items object.</param>
        Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
            Dim c As LogItems = CObj_Renamed
            c.Add(LogItem.LogItemNameType.SNTText, 450)
            c.Add(LogItem.LogItemNameType.RCVText, 450)
            c.Add(LogItem.LogItemNameType.SectionText, 500)
        End Sub

        ''' <summary>
        '''     Processes a change in exchange. Exchange is the text in the exchange box on the entry form.
        ''' </summary>
        ''' <param name="c">The contact object.</param>
        Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

        End Sub

        Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object,
                                          ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object,
                                          ByRef GridSquareTextBox As Object)
            Dim sect As String

            If Len(SectionTextBox.Text) = 0 Then
                sect = GetColumn(c.Callsign, "Sect")
                ' A dupe gets the stored section as it is. For a new
                ' contact a stored numeric year is not prefilled, and only a non-numeric value is
                ' copied.
                If IsDupe Then
                    SectionTextBox.Text = sect
                Else
                    If Not IsNumeric(sect) Then SectionTextBox.Text = sect
                End If
            End If
        End Sub

        Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)
        End Sub

        ''' <summary>
        '''     Generic log items for those that need it.
        ''' </summary>
        ''' <param name="CObj_Renamed">The log items object.</param>
        Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
        End Sub

        ''' <summary>
        '''     Returns the version of the plug-in.
        ''' </summary>
        ''' <returns></returns>
        Friend Overrides Function Version() As String
            Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." &
                      My.Application.Info.Version.Revision
        End Function

        ''' <summary>
        '''     Returns the spot info appropriate for the spot command.
        ''' </summary>
        ''' <param name="c">The contact object.</param>
        ''' <returns></returns>
        Friend Overrides Function SpotInfo(ByRef c As Object) As String
            SpotInfo = ""
        End Function

        ''' <summary>
        '''     Used for Cabrillo QSO line data. See the Cabrillo nd SubstituteCabrilloTokens routine
        ''' </summary>
        ''' <returns></returns>
        Friend Overrides Function CabrilloFormat() As Short
            CabrilloFormat = 1
        End Function

        ''' <summary>
        '''     Returns the default contest exchange.
        ''' </summary>
        ''' <param name="ci">The contest instance.</param>
        ''' <returns></returns>
        Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
            DefaultContestExchange = "year(2)"
        End Function

        Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
            If api.ContestName = "EUHFC" Then
                ' Only the other station's continent is checked here. Our own continent is checked
                ' in ComputePoints and QsoErrorString.
                IsWorkable = (c.Country.Continent = "EU")
            Else
                ' Only the other station's prefix is checked here. Our own prefix and the band are
                ' checked in QsoErrorString.
                IsWorkable = (c.CountryPrefix = "S5")
            End If
        End Function

        Friend Overrides Function SpecialInstructions() As String
            SpecialInstructions = ""
        End Function

        ''' <summary>
        '''     Construct a SQL string for doing dupe check.
        ''' </summary>
        ''' <param name="c">The contact object.</param>
        ''' <returns></returns>
        Friend Overrides Function DupeSqlString(ByRef c As Object) As String
            DupeSqlString = ""
        End Function

        ''' <summary>
        '''     Returns the start of contest DTG based on the passed date.
        ''' </summary>
        ''' <param name="dte">The date &amp; time passed.</param>
        ''' <returns></returns>
        Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
            ' Formatting and parsing the date again drops the time of day, so the offset below
            ' counts from midnight.
            Dim Tdte As Date = CDate(Format(dte, "yyyy-MM-dd"))

            ' Weekday with Saturday as first day gives 1 for Saturday up to 7 for Friday, so the
            ' start is always the Saturday on or before dte at 12:00. A Sunday gives Tdte - 2 +
            ' 1.5, which is the previous Saturday at noon, and a Friday gives Tdte - 5.5.
            StartOfContest = Date.FromOADate(Tdte.ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1.5)
        End Function

        Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
            ' Half a day after the Saturday 12:00 start, so the end is Sunday 00:00.
            EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate() + 0.5)
        End Function

        ''' <summary>
        '''     Returns an enumerated value for being a multiplier when the band changes or when the mode changes.
        ''' </summary>
        ''' <param name="m">The multiplier number.</param>
        ''' <returns></returns>
        Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
            If api.ContestName = "EUHFC" Then
                IsMultPer = MultPer.Onceperband
            Else
                ' KVP counts a year once per band and mode, so the same year can be a multiplier
                ' on both CW and LSB.
                IsMultPer = MultPer.OncePerBandAndMode
            End If
        End Function

        Friend Overrides Function MinimumOffTime() As Short
            MinimumOffTime = 60
        End Function

        Friend Overrides Function UsesWAECountries() As Boolean
            UsesWAECountries = True
        End Function

        Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
            SetSentTimeForContact = "" ' Dont change the sent time -- Use the clocl time
        End Function

        Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer,
                                               ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
            ' Points are multiplied by the sum of all multiplier counts, so 150 points and 40
            ' years give 6000.
            ComputeScore = (PointTotal*(Mult1Count + mult2Count + Mult3Count))
        End Function

        Friend Overrides Function ScoreSqlString() As String
            ' This uses only the first multiplier. It equals ComputeScore when mult2Count and
            ' Mult3Count are zero.
            ScoreSqlString = "Sum(IsMultiplier1) * Sum(Points) as TotalScore"
        End Function

        ''' <summary>
        '''     Return the labels for the multipliers.
        ''' </summary>
        ''' <returns></returns>
        Friend Overrides Function ScoreSummaryMultNames() As String
            ScoreSummaryMultNames = "Yea"
        End Function

        '''--------------------------------------------------------------------------------
        '''Generate the Cabrillo line for A QSO
        '''--------------------------------------------------------------------------------

        '''<param name="C">The contact(QSO) used to generate the line</param>
        '''<remarks></remarks>
        '''

        Friend Overrides Function CabrilloString(ByRef c As Object) As String
            CabrilloString = ""
        End Function

        Friend Overrides Function GenericPrintString(ByRef c As Object) As String
            GenericPrintString = ""
        End Function

        ''' <summary>
        '''     Return true if the contest has QSO numbers by band rather than continuous.
        ''' </summary>
        ''' <returns></returns>
        Friend Overrides Function IsQsoNumbersByBand() As Boolean
            IsQsoNumbersByBand = False
        End Function

        Friend Overrides Function GenericPrintStringHeader() As String
            GenericPrintStringHeader = ""
        End Function

        Friend Overrides Function MultiplierBands() As Short
            MultiplierBands = kAllHFContestBands
        End Function

        ''' <summary>
        '''     Called when the callsign is changed but before serial number call or other processing.
        ''' </summary>
        ''' <param name="c">The contact object.</param>
        Friend Overrides Sub CallsignChanged(ByRef c As Object)
        End Sub

        Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)
        End Sub
    End Class
End Namespace
