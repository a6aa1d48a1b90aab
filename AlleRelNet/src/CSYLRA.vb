' Defines the SYLRA contest rules as an IContest plug-in. Initialize stores the plug-in API in api
' and registers the contest. SentExch and QsoErrorString later read the operator's setup through
' that same api, so Initialize must run before them. Each QSO's points come from its received
' Exchange1 (88 or 73), and the single multiplier is the station's CountryPrefix, counted once per
' band and mode. The contest window runs from a Saturday 10:00 to the Sunday 10:00 after it, and
' is derived from whatever date is passed in.
Namespace AlleRel.Net
Friend Class CSYLRA
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Keeps the passed API in the inherited api field, which later calls depend on. It then
    ''' registers the contest under the short name SYLRA with up to three bands, CountryPrefix as
    ''' the section label, newcontest 1 and defaultcontest 0.
    ''' </summary>
    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)

        'This gets calls when a contest is selected from the Contest Drop Down or at startup.

        Dim aContest As String
        Dim aFullname As String
        Dim aComment As String
        Dim newcontest As Short
        Dim defaultcontest As Short
        Dim maxbands As Short
        Dim SectionLabel As String
        Dim SectionValue As String
        Dim SectionTooltip As String
        Dim contestVersion As String

        api = interface_Renamed

        aContest = "SYLRA"
        aFullname = "Scandinavian YL - SYLRA"
        aComment = "SYLRA"
        maxbands = 3
        SectionLabel = "CountryPrefix"
        SectionValue = "N/A"
        SectionTooltip = "N/A"
        newcontest = 1
        defaultcontest = 0
        contestVersion = "3.0"

        ' The arguments are positional, so their order must match AddChgContest's parameter list;
        ' the literal BOTH sits between the comment and the band count.
        api.AddChgContest(aContest, aFullname, aComment, "BOTH", maxbands, SectionLabel, SectionValue,
                          SectionTooltip, newcontest, defaultcontest, contestVersion)

        ' This flag lives in shared AlleRelCommon state, so whichever contest's Initialize runs
        ' last decides its value.
        AlleRelCommon.UsesDigitalTimeRoutine = False

    End Sub

    Friend Overrides Function IsShowMyCountryStations() As Boolean

        IsShowMyCountryStations = False

    End Function

    Friend Overrides Function IsShowWARCBands() As Boolean

        IsShowWARCBands = False

    End Function

    Friend Overrides Function ZoneType() As String

        ZoneType = "CQ"

    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean

        'This returns True if this Contest has static CQ Zone Mults

        IsCQZoneMultContest = False

    End Function

    Friend Overrides Function Nummults() As Short

        Nummults = 1

    End Function

    ''' <summary>
    ''' Scores by the received Exchange1 text: 88 gives 10 points, 73 gives 2, and anything else,
    ''' including an empty exchange, gives 0. A QSO that QsoErrorString rejects therefore adds
    ''' nothing to the point total.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer

        'This will get the Points for one QSO.
        'Passed is an object of type ContactClass that should be of the QSO to compute

        Select Case c.Exchange1
            Case "88"
                ComputePoints = 10
            Case "73"
                ComputePoints = 2
            Case Else
                ComputePoints = 0
        End Select

    End Function

    Friend Overrides Function RcvdExch(ByRef c As Object) As String

        RcvdExch = c.Exchange1

    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String

        ' Converts the setup value to an integer and back with two digits, so 88 stays 88 and a
        ' single digit such as 7 becomes 07.
        SentExch = Format(CInt(api.ContestSentExch), "00")

    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

    End Sub

    Friend Overrides Function SectionADIFName() As String

        Return "COMMENT"

    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String

        'this is a generic function for handling a USState, Region, or similar type Field as a multiplier.
        'This function should just always use the same field regardless of contact countries.

        Dim result As String = "EXIT"
        ' Callsigns ending in /MM get the sentinel EXIT instead of a condition. Others match on
        ' CountryPrefix, with single quotes doubled so a prefix such as O'X becomes 'O''X' inside
        ' the SQL literal.
        If Right(c.Callsign, 3) <> "/MM" Then
            result = "CountryPrefix = '" & Replace(CStr(c.CountryPrefix), "'", "''") & "'"
        End If

        Return result

    End Function

    ''' <summary>
    ''' Checks the operator's own sent exchange first and returns the setup message before looking
    ''' at the contact, so a bad setup hides any exchange error. An empty result means both checks
    ''' passed.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        Dim result As String

        result = ""
        Select Case api.ContestSentExch()
            Case "88", "73"
                'ok
            Case Else
                Return "Check your SentExch Field in Setup, must be 73 for OM or 88 for YL"
        End Select

        ' Both comparisons must be true for an error, so only 73 or 88 pass; these are the same
        ' two values that earn points in ComputePoints.
        If c.Exchange1 <> "73" And c.Exchange1 <> "88" Then
            result = "Incorrect Exchange, must be 88 for YL's or 73 for OM's"
        End If

        Return result

    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String

        Return ""

    End Function

    ''' <summary>
    ''' Adds the log view columns in the order listed, each with its width. The passed object must
    ''' convert to LogItems on the assignment below.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim [CObj] As LogItems
        [CObj] = CObj_Renamed

        [CObj].Add(LogItem.LogItemNameType.Timestamp, 1500)
        [CObj].Add(LogItem.LogItemNameType.CallSign, 1200)
        [CObj].Add(LogItem.LogItemNameType.Frequency, 900)
        [CObj].Add(LogItem.LogItemNameType.Mode, 500)
        [CObj].Add(LogItem.LogItemNameType.SentReport, 500)
        [CObj].Add(LogItem.LogItemNameType.ReceiveReport, 500)
        [CObj].Add(LogItem.LogItemNameType.IsMultiplier1, 500)
        [CObj].Add(LogItem.LogItemNameType.Exchange1, 600)
        [CObj].Add(LogItem.LogItemNameType.Points, 600)
    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String

        ' The header is spaced to sit over the three fields EntryWindowInfo adds: sent report,
        ' received report and exchange.
        FrameText = "Snt     Rcv     Exch"

    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim [CObj] As LogItems
        [CObj] = CObj_Renamed

        [CObj].Add(LogItem.LogItemNameType.SNTText, 450)
        [CObj].Add(LogItem.LogItemNameType.RCVText, 450)
        [CObj].Add(LogItem.LogItemNameType.Exchange1Text, 600)
    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)

        ' Replaces whatever is in the exchange box with the value DBSupport.GetColumn returns for
        ' this callsign's Exchange1 column.
        ExchTextBox.Text = DBSupport.GetColumn(c.Callsign, "Exchange1")

    End Sub

    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)

    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)

    End Sub

    Friend Overrides Function Version() As String

        ' Builds Major.Minor.Revision from the running assembly's version and leaves out the build
        ' number.
        Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision

    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String

        Return ""

    End Function

    Friend Overrides Function CabrilloFormat() As Short

        Return 1

    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String

        ' Defaults to 73, one of the two exchanges QsoErrorString accepts.
        Return "73"

    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean

        IsWorkable = True

    End Function

    Friend Overrides Function SpecialInstructions() As String

        SpecialInstructions = ""
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String

        Return ""

    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date

        ' Formatting to yyyy-MM-dd and parsing back drops the time of day. Weekday with Saturday
        ' first numbers Saturday 1 through Friday 7, so subtracting it and adding 1 moves back 0
        ' to 6 days to the Saturday on or before dte. For example, a Wednesday (5) goes back 4
        ' days, and the 10/24 then makes it that Saturday at 10:00.
        StartOfContest = Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 1 + 10 / 24)

    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date

        ' Ends exactly one day after the start, which is the Sunday at 10:00.
        EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate + 1)

    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer

        ' Returns the same rule whatever multiplier number m is passed.
        Return MultPer.OncePerBandAndMode

    End Function

    Friend Overrides Function MinimumOffTime() As Short

        Return 30

    End Function

    Friend Overrides Function UsesWAECountries() As Boolean

        UsesWAECountries = False

    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String

        Return "EXIT"

    End Function

    Friend Overrides Function MultSqlString3(ByRef c As Object) As String

        Return "EXIT"

    End Function
    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String

        Return ""
    End Function
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal

        ' Sums all three multiplier counts before multiplying, so 50 points with counts 12, 0 and
        ' 0 scores 600.
        Return PointTotal * (Mult1Count + mult2Count + Mult3Count)

    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String

        Return "Mlt"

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

        ' Multipliers are counted across the HF contest band set named by this constant.
        Return kAllHFContestBands

    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub

End Class
End Namespace
