' Holds the settings of one contest definition read from a SQLite row, and passes most
' contest-specific rules (scoring, exchange parsing, SQL fragments, multiplier handling) on to a
' pluggable IContest rules object. FromRow sets Name first, looks up the rules object by that
' name, initializes it with the shared ContestPlugInAPI, and then copies the remaining columns.
' The contestobj getter supplies a CCqWw default whenever no rules object is held, so
' contest-specific behavior follows the default rules until FromRow or the setter provides one.
' Some answers are worked out here from string tests on Name or from DupeType. Others come from
' Station's current contest instance, its active radio or its current contact rather than from
' this object's fields.
Imports System.Data.SQLite

Namespace AlleRel.Net
Friend Class Contest
#Region "Constructor"
    Sub New()
        rdr = Nothing
    End Sub
#End Region
#Region "Properties"
    ''' <summary>
    ''' FromRow's parameter of the same name shadows this property, so FromRow reads its argument
    ''' and never this value.
    ''' </summary>
    Public Property rdr As SQLiteDataReader
    ''' <summary>
    ''' One ContestPlugInAPI instance is handed to Initialize. Both the contestobj getter and
    ''' FromRow create it only when none is held, so an instance assigned earlier is reused by the
    ''' next rules object.
    ''' </summary>
    Public Property ContestPlugInAPI As ContestPlugInAPI
        Get
            Return mvarContestPlugInAPI
        End Get
        Set(ByVal value As ContestPlugInAPI)
            mvarContestPlugInAPI = value
        End Set
    End Property
    Public Property contestobj() As IContest
        Get
            ' The first read with no rules object set creates a CCqWw default, reusing the
            ' ContestPlugInAPI already held or creating one if none. Initialize runs inside a
            ' database transaction; if it throws, CommitTransaction is not reached.
            If IsNothing(mvarContestObj) Then
                mvarContestObj = New CCqWw
                DXLogDb.BeginTransaction()
                If IsNothing(ContestPlugInAPI) Then ContestPlugInAPI = New ContestPlugInAPI
                mvarContestObj.Initialize(ContestPlugInAPI)
                DXLogDb.CommitTransaction()
            End If

            Return mvarContestObj
        End Get
        Set(ByVal value As IContest)
            ' The setter only stores the value and does not call Initialize; FromRow calls
            ' Initialize itself after the lookup. Storing Nothing makes the next read create and
            ' initialize the CCqWw default.
            mvarContestObj = value
        End Set
    End Property
    Public Property IsShowMyCountryStations As Boolean
        Get
            Return mvarIsShowMyCountryStations
        End Get
        Set(ByVal value As Boolean)
            mvarIsShowMyCountryStations = value
        End Set
    End Property
    Public Property CabrilloName As String
        Get
            Return mvarCabrilloName
        End Get
        Set(ByVal value As String)
            mvarCabrilloName = value
        End Set
    End Property
    Public Property DisplayName As String
        Get
            Return mvarDisplayName
        End Get
        Set(ByVal value As String)
            mvarDisplayName = value
        End Set
    End Property
    Public Property PointsPerContact As Short
        Get
            Return mvarPointsPerContact
        End Get
        Set(ByVal value As Short)
            mvarPointsPerContact = value
        End Set
    End Property
    Public Property StartDate As Date
        Get
            Return mvarStartDate
        End Get
        Set(ByVal value As Date)
            mvarStartDate = value
        End Set
    End Property
    Public Property Multiplier3Name As String
        Get
            Return mvarMultiplier3Name
        End Get
        Set(ByVal value As String)
            mvarMultiplier3Name = value
        End Set
    End Property
    Public Property Multiplier2Name As String
        Get
            Return mvarMultiplier2Name
        End Get
        Set(ByVal value As String)
            mvarMultiplier2Name = value
        End Set
    End Property
    Public Property Multiplier1Name As String
        Get
            Return mvarMultiplier1Name
        End Get
        Set(ByVal value As String)
            mvarMultiplier1Name = value
        End Set
    End Property
    Public Property Period As Short
        Get
            Return mvarPeriod
        End Get
        Set(ByVal value As Short)
            mvarPeriod = value
        End Set
    End Property
    Public Property DupeType As Short
        Get
            Return mvarDupeType
        End Get
        Set(ByVal value As Short)
            mvarDupeType = value
        End Set
    End Property
    Public Property Mode As String
        Get
            Return mvarMode
        End Get
        Set(ByVal value As String)
            mvarMode = value
        End Set
    End Property
    Public Property Name As String
        Get
            Return mvarName
        End Get
        Set(ByVal value As String)
            mvarName = value
        End Set
    End Property
    Public Property MasterDTA As String
        Get
            ' Len treats both Nothing and "" as length 0, so an unset or emptied value falls back
            ' to the master file name from FilePathMgr. Assigning "" restores that fallback.
            If Len(mvarMasterDTA) = 0 Then
                Return FilePathMgr.Master_Scp.FileName
            Else
                Return mvarMasterDTA
            End If
        End Get
        Set(ByVal value As String)
            mvarMasterDTA = value
        End Set
    End Property
    Private mvarName As String = ""
    Private mvarMode As String = ""
    Private mvarDupeType As Short = 0
    Private mvarPeriod As Short = 0
    Private mvarMultiplier1Name As String = ""
    Private mvarMultiplier2Name As String = ""
    Private mvarMultiplier3Name As String = ""
    Private mvarStartDate As Date
    Private mvarPointsPerContact As Short = 0
    ''' <summary>
    ''' Unlike its neighbours this field has no initializer, so DisplayName stays Nothing until
    ''' FromRow or the setter assigns it.
    ''' </summary>
    Private mvarDisplayName As String
    Private mvarCabrilloName As String = ""
    ''' <summary>
    ''' Starts as True but is overwritten by FromRow with the rules object's answer.
    ''' </summary>
    Private mvarIsShowMyCountryStations As Boolean = True
    Private mvarContestObj As IContest
    Private mvarContestPlugInAPI As ContestPlugInAPI
    Private mvarMasterDTA As String = ""
    Private mvarSSBMessages As String = ""
    Private mvarCWMessages As String = ""
    Private mvarDigiMessages As String = ""
    Private mvarCabrilloVersion As String = ""
    Private mvarCallHistFileName As String = ""
#End Region

#Region "Methods"
#Region "Contest Attributes and Characteristics"
    Public Function EarliestTS() As Date
        ' Counts Period whole days back from the local clock. For example, Period 2 read at 12:00
        ' gives 12:00 two days earlier, and Period 0 gives the current time.
        EarliestTS = DateAdd(DateInterval.Day, -Period, Now())
    End Function
    'Does the contest use all bands as one multiplier?
    Public Function IsAllBand() As Boolean
        ' The DupeType codes 1 to 4 are tested one per function; any other value makes IsAllBand,
        ' IsEachBand, IsEachBandMode and IsAllDupesAllowed all return False.
        IsAllBand = (DupeType = 1)
    End Function

    'Does the contest count each band as a seperate contest?
    Public Function IsEachBand() As Boolean
        IsEachBand = (DupeType = 2)
    End Function
    'Does the contest count each band/mode as a seperate contest?
    Public Function IsEachBandMode() As Boolean
        IsEachBandMode = (DupeType = 3)
    End Function
    'Does the user defined contest have a name?
    Public Function IsUDC() As Boolean
        ' Reads UserDefContest.CName rather than this instance's Name, so every Contest object
        ' gives the same answer.
        IsUDC = (UserDefContest.CName.Length > 0)
    End Function
    'Are all duplicate possible in a contest? (Example: WPX SSB & CW are separate contests.)
    Public Function IsAllDupesAllowed() As Boolean
        IsAllDupesAllowed = (DupeType = 4)
    End Function
    Public Function IsCQWWRTTY() As Boolean
        IsCQWWRTTY = (Name = "CQWWRTTY")
    End Function
    Public Function IsRTTY() As Boolean
        ' This is a substring test, so any name containing RTTY qualifies, including both CQWWRTTY
        ' and RRRTTY.
        IsRTTY = InStr(Name, "RTTY") > 0
    End Function
    Public Function IsARRLSS() As Boolean
        ' The prefix test is only a shortcut. Just the exact names SSCW and SSSSB return True, so
        ' a name such as SSB passes the prefix check but still returns False.
        If Left$(Name, 2) <> "SS" Then Return False
        If Name = "SSCW" Or Name = "SSSSB" Then Return True
        IsARRLSS = False
    End Function
    Public Function IsARRLRR() As Boolean
        ' Works the same way as IsARRLSS: the RR prefix is required, and only the three exact
        ' names listed return True.
        If Left$(Name, 2) <> "RR" Then Return False
        If Name = "RRCW" Or Name = "RRSSB" Or Name = "RRRTTY" Then Return True
        IsARRLRR = False
    End Function
    Public Function IsWAE() As Boolean
        ' This is a prefix match, so any name beginning with WAE counts, whatever follows it.
        Return Left$(Name, 3) = "WAE"
    End Function
    Public Function IsARRL10() As Boolean
        IsARRL10 = Name = "ARRL10M"
    End Function
    Public Function IsVhfUhf() As Boolean
        ' These are substring tests, so EUHFC would match on UHF; it is excluded by name after the
        ' four tests.
        IsVhfUhf = (InStr(Name, "VHF") > 0 Or InStr(Name, "UHF") > 0 Or
                    InStr(Name, "GHZ") > 0 Or InStr(Name, "ARRL-222") > 0) And Name <> "EUHFC"
    End Function
    Public Function UsesWAECountries() As Boolean
        UsesWAECountries = contestobj.UsesWAECountries()
    End Function


    Public Function ContactMode() As String
        ' Starts from the current instance's mode category. The clearing rules run before the SSB
        ' check, so a DX contest or a mixed or digital category returns "" and never reaches
        ' NormalSSBMode.
        ContactMode = Station.CurrentContestInstance.ModeCategory
        'A DX contest is a CW contest
        If Name = "DX" Then ContactMode = ""
        If IsModeCatgryMixedOrDigital() Then ContactMode = ""
        If ContactMode = "SSB" Then
            ' SSB is replaced by the mode that NormalSSBMode gives for the active radio's
            ' frequency, so the result can change when the radio is retuned.
            ContactMode = NormalSSBMode(Station.ActiveRadio.Frequency)
        End If

    End Function
    Public Function IsNAbutUsesKm() As Boolean
        IsNAbutUsesKm = Name = "ARRL-222" Or Name = "ARRL10GHZ"
    End Function
    Public Function IsDX() As Boolean
        Return Name = "DX"
    End Function

    ''' <summary>
    ''' Because PACC uses countries as multiplier.  This name is used to decide if 
    ''' a WAE country list should be used for casting and in PLCountryListForm()
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsPACC() As Boolean
        Return Name = "PACC"
    End Function


    Public Function IsQSOParty() As Boolean
        IsQSOParty = Name = "QSOPARTY"
    End Function

    Public Function MultType() As String
        Return contestobj.MultType()
    End Function

    Public Function MultWindowType() As String
        Return contestobj.MultWindowType()
    End Function
    ''' <summary>
    ''' c is late-bound as Object, so its members are resolved at run time. Unclaimed contacts score
    ''' 0 without consulting the rules object. Any exception, including one from a missing member on
    ''' c, is passed to HandleError, and the method then returns 0.
    ''' </summary>
    Public Function ComputePoints(ByRef c As Object) As Integer
        Try
            If c.IsClaimedQso = 0 Then
                Return 0
            Else
                Return contestobj.ComputePoints(c)
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
        Return 0
    End Function

    Friend Function LogInfo() As LogItems
        ' Each call builds a fresh LogItems that the rules object fills in, so callers never share
        ' a collection between calls.
        LogInfo = New LogItems

        contestobj.LogInfo(LogInfo)
    End Function
    Friend Function EntryWindowInfo() As LogItems
        EntryWindowInfo = New LogItems
        contestobj.EntryWindowInfo(EntryWindowInfo)
    End Function

    Public Function SQLWhereString() As String
        ' This and ClaimedQSOSQLWhereString read Station's current contest instance, not this
        ' object's fields.
        Return Station.CurrentContestInstance.SQLWhereString()
    End Function

    Public Function ClaimedQSOSQLWhereString() As String
        Return Station.CurrentContestInstance.ClaimedQSOSQLWhereString()
    End Function

    Public Property CabrilloVersion As String
        Get
            ' Returns the stored value, except for QSOPARTY, where the version is looked up on
            ' every read from Name and the current instance's SubType and the stored value is
            ' ignored.
            CabrilloVersion = mvarCabrilloVersion
            Select Case Name
                Case "QSOPARTY"
                    CabrilloVersion = DBSupport.CabrilloVersionFor(Name, Station.CurrentContestInstance.SubType)
            End Select

        End Get
        Set(ByVal value As String)
            mvarCabrilloVersion = value
        End Set
    End Property

    Public Function MultiplierBands() As Short
        MultiplierBands = contestobj.MultiplierBands()
    End Function

    Public Function IsShowWARCBands() As Boolean
        IsShowWARCBands = contestobj.IsShowWARCBands()
    End Function

    Public Function FrameText() As String
        ' Builds the frame text from Station's focus contact and not from any contact passed in.
        FrameText = contestobj.FrameText(Station.FocusContact())
    End Function

    Public Function SentExch(ByRef c As Object) As String
        SentExch = contestobj.SentExch(c)
    End Function

    Public Function RcvdExch(ByRef c As Contact) As String
        RcvdExch = contestobj.RcvdExch(c)
    End Function
    Public Function SectionADIFName() As String
        Dim rv = SharedCode.UCase(contestobj.SectionADIFName())
        ' The rules object's name is uppercased first. An empty result falls back to ARRL_SECT, so
        ' callers always get a non-empty name.
        If rv = "" Then Return "ARRL_SECT"
        Return rv
    End Function

    Public Function ExchLookupQuery() As String
        ExchLookupQuery = contestobj.ExchLookupQuery()
    End Function

    Public Function SCPTextBoxName() As String
        SCPTextBoxName = contestobj.SCPTextBoxName()
    End Function

    Public Function IsCQZoneMultContest() As Boolean
        IsCQZoneMultContest = contestobj.IsCQZoneMultContest()
    End Function

    Public Function QsoErrorString(ByVal c As Contact) As String
        ' Allowed characters:
        ' Letters (A-Z), numbers (0-9), and forward slash
        Dim allowedChars As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ1234567890/"
        Dim getChar As String

        ' Every character must be an uppercase letter, a digit or a slash; String.Contains is
        ' case-sensitive, so lowercase letters are rejected too. The first bad character ends the
        ' check, so W1A-B returns "Call contains '-'" without asking the rules object. An empty
        ' callsign skips the loop.
        For i = 0 To c.CallSign.Length - 1
            ' Get char from callsign
            getChar = c.CallSign(i)

            ' Ensure char is in allowedChars
            If allowedChars.Contains(getChar) = False Then
                Return "Call contains '" & getChar & "'"
            End If
        Next

        ' Pass back to contest function
        Return contestobj.QsoErrorString(c)
    End Function

    ''' <summary>
    ''' This overload takes a radio number instead of a contact. It checks only for a question mark,
    ''' not the full character set, before passing that radio's current contact to the rules object.
    ''' </summary>
    Public Function QsoErrorString(ByRef RadioNR As Short) As String
        If InStr(Station.CurrentContact(RadioNR).CallSign, "?") > 0 Then
            Return ("Call has a '?' in it")
        End If
        Return contestobj.QsoErrorString(Station.CurrentContact(RadioNR))
    End Function
    Public Function ZoneType() As String
        ZoneType = contestobj.ZoneType()
    End Function

    'Return true if exchange value contains only allowed characters.  Currently used to allow error free CW messages containing '&'
    Public Function IsExchTextValid(ByVal Str As String) As Boolean
        Return contestobj.IsExchTextValid(Str)
    End Function
#End Region
#Region "Processing"

    Public Function SetSentExch(ByRef aStr As String) As String
        SetSentExch = contestobj.SetSentExch(aStr)
    End Function
    Public Sub SetRcvdExch(ByRef aStr As String, ByRef c As Contact)
        contestobj.SetRcvdExch(aStr, c)
    End Sub
    Public Function IsMultPer(ByRef m As Short) As IContest.MultPer
        Return contestobj.IsMultPer(m)
    End Function
    Public Function IsMultsPerBand() As Boolean
        ' Only multiplier 0 is consulted. OncePerBand or OncePerBandAndMode gives True here, and
        ' IsMultsPerMode accepts OncePerMode or OncePerBandAndMode in the same way.
        IsMultsPerBand = (IsMultPer(0) = IContest.MultPer.OncePerBandAndMode Or IsMultPer(0) = IContest.MultPer.OncePerBand)
    End Function

    Public Function IsMultsPerMode() As Boolean
        IsMultsPerMode = (IsMultPer(0) = IContest.MultPer.OncePerBandAndMode Or IsMultPer(0) = IContest.MultPer.OncePerMode)
    End Function

    Public Function IsModeAMult() As IContest.MultPer
        ' Makes the same mode test on multiplier 0 as IsMultsPerMode, but reads the value from
        ' contestobj directly.
        Dim t As Short = CShort(contestobj.IsMultPer(0))
        Return (t = IContest.MultPer.OncePerMode) Or (t = IContest.MultPer.OncePerBandAndMode)
    End Function

    Public Function DigitalModeSqlString(ByRef c As Object) As String
        DigitalModeSqlString = contestobj.DigitalModeSqlString(c)
    End Function

    Public Function MultSqlString(ByRef c As Object) As String
        MultSqlString = contestobj.MultSqlString(c)
    End Function

    Public Function MultSqlString2(ByRef c As Object) As String
        MultSqlString2 = contestobj.MultSqlString2(c)
    End Function

    Public Function MultSqlString3(ByRef c As Object) As String
        MultSqlString3 = contestobj.MultSqlString3(c)
    End Function

    Public Function DupeSqlString(ByRef c As Object) As String
        DupeSqlString = contestobj.DupeSqlString(c)
    End Function

    Public Function SentSerialNrEditAllowed() As Boolean
        SentSerialNrEditAllowed = contestobj.SentSerialNrEditAllowed()
    End Function

    Public Function SelfSpotAllowed() As Boolean
        SelfSpotAllowed = contestobj.SelfSpotAllowed()

    End Function
    Public Function Nummults() As Short
        Nummults = contestobj.Nummults()
    End Function
    Public Function CreateKeysSQLString() As String
        ' The rules object receives the contact held for RadioNumber.Invalid.
        CreateKeysSQLString = contestobj.CreateKeysSQLString(Station.CurrentContact(RadioNumber.Invalid))
    End Function

    Public Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)
        contestobj.Exchange1Changed(c, ExchTextBox)
    End Sub

    Public Sub NameChanged(ByRef c As Object, ByRef NameTextBox As System.Windows.Forms.TextBox)
        contestobj.NameChanged(c, NameTextBox)
    End Sub


    Public Sub DerivedColumnFixup(ByVal c As Contact)
        contestobj.DerivedColumnFixup(c)
    End Sub

    Public Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean,
                            ByRef ExchTextBox As Object, ByRef SectionTextBox As Object,
                            ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        contestobj.SpacePressed(c, IsDupe, ExchTextBox, SectionTextBox, CQZoneTextBox, GridSquareTextBox)
    End Sub

    Public Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)
        contestobj.UpdateContactInfoFromContact(c, ExchTextBox)
    End Sub

    Public Function SkipItem(ByRef c As Contact, ByRef l As LogItem) As Boolean
        SkipItem = contestobj.SkipItem(c, l)
    End Function

    Public Function Version() As String
        Version = contestobj.Version()
    End Function

    Private Function GenericLogInfo() As LogItems
        GenericLogInfo = New LogItems

        contestobj.GenericLogInfo(GenericLogInfo)
    End Function

    Public Function IsWorkable(ByRef c As Object) As Boolean
        ' And evaluates both sides, so the rules object's IsWorkable runs even for the station's
        ' own callsign, and the result is still False in that case.
        IsWorkable = contestobj.IsWorkable(c) And (c.CallSign <> Station.MyCall)

    End Function

    Public Function StartOfContest(ByRef dte As Date) As Date
        StartOfContest = contestobj.StartOfContest(dte)
    End Function
    Public Function EndOfContest(ByRef dte As Date) As Date
        EndOfContest = contestobj.EndOfContest(dte)
    End Function

    Public Function Description(ByRef dte As Date, ByRef qs As Integer) As String
        ' The format is the display name, then start and end times from the rules object as
        ' year-month-day and hour-minute with a literal Z, then the QSO count. With qs = 12 the
        ' text ends in " - 12 QSOs".
        Description = Me.DisplayName() & " - " & Format(contestobj.StartOfContest(dte), "yyyy-MM-dd HHmmZ") _
            & " to " & Format(contestobj.EndOfContest(dte), "yyyy-MM-dd HHmmZ") & " - " & qs & " QSOs"
    End Function

    Public Function MinimumOffTime() As Short
        MinimumOffTime = (contestobj.MinimumOffTime())
    End Function

    Public Function SetSentTimeForContact(ByRef c As Object) As String
        SetSentTimeForContact = contestobj.SetSentTimeForContact(c)
    End Function
    Public Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer, ByRef mult2Count As Integer,
                                 ByRef Mult3Count As Integer) As Decimal
        ComputeScore = contestobj.ComputeScore(PointTotal, Mult1Count, mult2Count, Mult3Count)
    End Function
    Public Function ScoreSqlString() As String
        ScoreSqlString = contestobj.ScoreSqlString
    End Function
    Public Function ScoreSummaryMultNames() As String
        ScoreSummaryMultNames = contestobj.ScoreSummaryMultNames
    End Function

    Public Function IsQsoNumbersByBand() As Boolean
        IsQsoNumbersByBand = contestobj.IsQsoNumbersByBand()
    End Function
    Public Function BandChangeCountMax() As Short
        ' These values are fixed here and not taken from the rules object, so every contest gets
        ' the same numbers.
        BandChangeCountMax = 6
    End Function
    Public Function BandChangeTimerDuration() As Short
        BandChangeTimerDuration = 60
    End Function
    Public Function IsCountableBandChange(ByRef c As Contact) As Boolean
        ' The contact argument is ignored, so every band change counts.
        IsCountableBandChange = True
    End Function
    Public Sub CallsignChanged(ByRef c As Contact)
        contestobj.CallsignChanged(c)
    End Sub
    Friend Function IsShowYearInLog() As Boolean
        Return contestobj.IsShowYearInLog()
    End Function
    Public Function MultNames() As String()
        ' Room is made for three names. They are filled in order, skipping any whose uppercase
        ' form is N/A, and the array is then shrunk to the count filled. For example, Zones, n/a,
        ' Countries gives ZONES and COUNTRIES, and three N/A entries give an empty array.
        Dim n(2) As String
        Dim x As String
        Dim i As Short

        i = 0
        x = SharedCode.UCase(Multiplier1Name)
        If x <> "N/A" Then
            n(i) = SharedCode.UCase(Multiplier1Name)
            i += 1
        End If
        x = SharedCode.UCase(Multiplier2Name)
        If x <> "N/A" Then
            n(i) = SharedCode.UCase(Multiplier2Name)
            i += 1
        End If
        x = SharedCode.UCase(Multiplier3Name)
        If x <> "N/A" Then
            n(i) = SharedCode.UCase(Multiplier3Name)
            i += 1
        End If
        ReDim Preserve n(i - 1)
        Return n
    End Function

    ''' <summary>
    ''' No return type is declared, so the result is an Object holding a Boolean: False for WRTC and
    ''' RRTCT, and True for every other name.
    ''' </summary>
    Public Function IsCheckAllowed()
        Select Case Name
            Case "WRTC", "RRTCT"
                Return False
            Case Else
                Return Not False
        End Select
    End Function
#End Region
#Region "Database Interface"

    ''' <summary>
    ''' Name must be read first because the rules lookup uses it. Columns are read by name and
    ''' converted implicitly, so a null in any column other than CabrilloVersion throws. HandleError
    ''' then catches it, and the properties assigned before that column keep their new values while
    ''' later ones keep their old values.
    ''' </summary>
    Public Sub FromRow(ByRef rdr As SQLiteDataReader)


        Try
            With rdr
                Name = .Item("name")
                contestobj = Nothing
                ' TypeName returns Nothing for an unset reference, so an existing API instance is
                ' kept and shared with the rules object about to be initialized.
                If TypeName(ContestPlugInAPI) = "Nothing" Then
                    ContestPlugInAPI = New ContestPlugInAPI
                End If
                contestobj = SetupContests.CObj_Renamed(Name, False)
                ' The field is tested directly; a later read of contestobj goes through the getter,
                ' which substitutes the CCqWw default when the lookup returned Nothing.
                If Not IsNothing(mvarContestObj) Then
                    contestobj.Initialize(ContestPlugInAPI)
                End If

                Mode = .Item("Mode")
                DupeType = .Item("DupeType")
                Multiplier1Name = .Item("Multiplier1Name")
                Multiplier2Name = .Item("Multiplier2Name")
                Period = .Item("Period")
                PointsPerContact = .Item("PointsPerContact")
                DisplayName = .Item("DisplayName")
                CabrilloName = .Item("CabrilloName")
                Multiplier3Name = .Item("Multiplier3Name")
                ' NullsOk guards only this column. The setter stores the value, but a QSOPARTY
                ' contest's getter ignores it.
                CabrilloVersion = NullsOk(.Item("CabrilloVersion"))

            End With
            ' This runs after the row is read, so the value comes from whichever rules object is
            ' now held, or from the default if the lookup found none.
            IsShowMyCountryStations = contestobj.IsShowMyCountryStations()

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try


    End Sub
    Public Sub SetMode(ByRef AFreq As Double, ByRef RadioNR As Short)
        ' Routine to set the mode on rig
        Station.RadioFor(RadioNR).SetMode(ModeClass.RadioModeWithFreq(RadioNR, AFreq), False, True)
    End Sub
    Public Function CabrilloString() As String

        ' Produces one Cabrillo header line ending in CRLF, for example "CONTEST: " followed by
        ' the CabrilloName value.
        CabrilloString = "CONTEST: " & CabrilloName() & vbCrLf
    End Function
    Public Function SQLRealQWhereString() As String
        ' Appends a condition that keeps only rows with an empty ContactType. The base clause must
        ' end in a complete condition for the joined text to stay valid.
        SQLRealQWhereString = Station.CurrentContestInstance.SQLWhereString & " and ContactType = ''"
    End Function

    Public Function UpdateCountMessage(ByRef rdr As SQLiteDataReader) As String
        Return "Not yet implemented"
    End Function

    Public Function IsRSTContest() As Boolean
        Dim temp As Boolean = False
        ' Reads Station's current contest and not Me, so the answer follows the station's active
        ' contest even when called on another instance. It is True if any entry window item is
        ' named SNTText.
        Dim LogLine As LogItems = Station.CurrentContest().EntryWindowInfo
        For Each i As LogItem In LogLine
            If i.ItemNameText = "SNTText" Then temp = True
        Next
        Return temp
    End Function

    Public Function OtherCountyMultString() As String
        ' Like most members here, these last three pass the rules object's answer through
        ' unchanged.
        OtherCountyMultString = contestobj.OtherCountyMultString
    End Function
    Public Function IsMixedSerialNumberContest() As Boolean
        IsMixedSerialNumberContest = contestobj.IsMixedSerialNumberContest
    End Function
    Public Function IsMyQPContest() As Boolean
        IsMyQPContest = contestobj.IsMyQPContest()
    End Function
#End Region
#End Region

End Class
End Namespace
