' Defines the TARA Grid Dip contest rules as an IContest plug-in. Initialize stores the API in api
' and registers the contest. The sent exchange, default exchange, error check and Cabrillo line
' all read the operator's setup through api afterwards, so Initialize must run first. Each QSO
' scores 1 point, the received grid square is the only multiplier once per band, and both
' ComputeScore and the SQL from ScoreSqlString multiply points by multipliers. The window runs
' from a Friday 19:00 to the Sunday 04:00 after it.
Namespace AlleRel.Net
Friend Class CTaraGrid
    Inherits IContest

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Keeps the passed API in the inherited api field, then registers TARAGRID with up to two
    ''' bands, GridSquare as the section label, newcontest 1 and defaultcontest 1.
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

        aContest = "TARAGRID"
        aFullname = "Troy Amateur Radio Association, TARA Grid Dip"
        aComment = "TARA_GRID_DIP"
        maxbands = 2
        SectionLabel = "GridSquare"
        SectionValue = "N/A"
        SectionTooltip = "N/A"
        newcontest = 1
        defaultcontest = 1
        contestVersion = "3.0"

        api.AddChgContest(aContest, aFullname, aComment, "BOTH", maxbands, SectionLabel, SectionValue,
                          SectionTooltip, newcontest, defaultcontest, contestVersion)

        ' This flag lives in shared AlleRelCommon state, so the last contest initialized decides
        ' its value.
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

    Friend Overrides Function IsCQZoneMultContest() As Boolean

        'This returns True if this Contest has static CQ Zone Mults

        IsCQZoneMultContest = False

    End Function

    Friend Overrides Function Nummults() As Short

        Nummults = 1

    End Function

    ''' <summary>
    ''' Every QSO scores 1 whatever its content, so the summed points are simply the QSO count.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer

        'This will get the Points for one QSO.
        'Passed is an object of type ContactClass that should be of the QSO to compute
        Return 1

    End Function

    Friend Overrides Function RcvdExch(ByRef c As Object) As String

        RcvdExch = c.GridSquare

    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String

        ' Sends only the first four characters of the setup value, so FN32ab becomes FN32,
        ' matching the four-character check in QsoErrorString.
        SentExch = Mid(api.ContestSentExch, 1, 4)

    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

    End Sub

    Friend Overrides Function SectionADIFName() As String

        Return "GRID"

    End Function

    ''' <summary>
    ''' Matches the multiplier on the received GridSquare, with single quotes doubled to keep the
    ''' SQL literal intact.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String

        'this is a generic function for handling a USState, Region, or similar type Field as a multiplier.
        'This function should just always use the same field regardless of contact countries.

        Return "GridSquare = '" & Replace(CStr(c.GridSquare), "'", "''") & "'"

    End Function

    Friend Overrides Function QsoErrorString(ByRef c As Object) As String

        ' Grid validation is left to api.GridErrorString with a length of 4, and its result is
        ' returned unchanged.
        Return api.GridErrorString(c.GridSquare, 4)

    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String

        Return ""

    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim [CObj] As LogItems
        [CObj] = CObj_Renamed

        ' Adds the log view columns in the order listed, each with its width; the name and grid
        ' columns replace the report columns used by other contests.
        [CObj].Add(LogItem.LogItemNameType.Timestamp, 1500)
        [CObj].Add(LogItem.LogItemNameType.CallSign, 1200)
        [CObj].Add(LogItem.LogItemNameType.Frequency, 900)
        [CObj].Add(LogItem.LogItemNameType.Mode, 700)
        [CObj].Add(LogItem.LogItemNameType.opname, 1000)
        [CObj].Add(LogItem.LogItemNameType.GridSquare, 1000)
        [CObj].Add(LogItem.LogItemNameType.IsMultiplier1, 500)
        [CObj].Add(LogItem.LogItemNameType.Points, 600)

    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String

        'Returns a String that will be the Entry Window Header.

        FrameText = "Name               Grid"

    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim [CObj] As LogItems
        [CObj] = CObj_Renamed

        [CObj].Add(LogItem.LogItemNameType.NameText, 1100)
        ' Only name and grid are entered, matching the two headings in FrameText.
        [CObj].Add(LogItem.LogItemNameType.GridSquareText, 1100)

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

        Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision

    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String

        Return ""

    End Function

    Friend Overrides Function CabrilloFormat() As Short

        Return 99

    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String

        ' Takes the first four characters of the station's own grid, the same width SentExch
        ' sends.
        Return Left(api.MyGridSquare, 4)

    End Function

    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean

        Return True

    End Function

    Friend Overrides Function SpecialInstructions() As String

        Return ""

    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String

        Dim result As String

        result = ""
        If TypeName(c) = "Contact" Then
            result = ""
        End If

        Return result

    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date

        ' Without the +1 used in SYLRA, this lands on the Friday on or before dte, at 19:00. For
        ' example, a Saturday or Sunday dte gives the Friday just before it, a Friday the same day.
        StartOfContest = Date.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - (Weekday(dte, FirstDayOfWeek.Saturday) Mod 7) + 19 / 24)

    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date

        ' Adds 1 day and 9 hours to the Friday 19:00 start, ending on Sunday at 04:00, 33 hours
        ' later.
        EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate + 1 + 9 / 24)

    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer

        ' Each grid counts once per band, whatever the mode, and m is ignored.
        Return MultPer.Onceperband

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

        ' Only Mult1Count is used. For example, 40 QSOs at 1 point each with 15 grids gives 600.
        Return PointTotal * Mult1Count

    End Function

    Friend Overrides Function ScoreSqlString() As String

        ' Computes the same product in SQL: the sum of the multiplier flags times the sum of the
        ' points.
        Return "sum(IsMultiplier1) * sum(points) as TotalScore"

    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String

        Return "Grd"

    End Function


    Friend Overrides Function CabrilloString(ByRef c As Object) As String

        ' Builds one fixed-width line of 13, 14, 13 and 14 characters: own call, sent grid, worked
        ' call, then the name and grid joined by a space.
        Return api.StrPad(api.MyCall, 13) & api.StrPad(api.ContestSentExch, 14) &
           api.StrPad(c.Callsign, 13) & api.StrPad(c.name + " " + c.GridSquare, 14)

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

        ' Multipliers are counted across the VHF band set named by this constant.
        Return kAllVHFBands

    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub

End Class
End Namespace
