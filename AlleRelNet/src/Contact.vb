' Holds one logged contact as properties over private mvar fields, and can load a stored contact
' from the DXLog table. Many setters compare the old and new value and set IsChanged only on a
' real difference, so callers can tell an edited contact from an untouched one. Some setters do
' more: Freq recomputes Band, GridSquare raises GridChanged, and CallSign looks up the country,
' copies its prefix, raises CallsignChanged and refreshes the WPX prefix. The constructor must run
' first because it creates the Country object that the CallSign setter calls into. FromDb and
' FromTSAndCall build a query from the current contest filter, a callsign and a timestamp, load
' the first matching row through FromRow, and close the reader in a Finally block.
Namespace AlleRel.Net
<DebuggerDisplay("{CallSign},{Band},{Mode},{Timestamp}")>
Partial Public Class Contact
    ''' <summary>
    ''' Raised through CallChanged from the CallSign setter with the previous and new callsign, so
    ''' the first assignment on a new contact reports an old value of "".
    ''' </summary>
    Public Event CallsignChanged As CallsignChangedEventHandler
    Public Event ContactLogged As ContactLoggedEventHandler

    ''' <summary>
    ''' Raised through RaiseGridChanged, which the GridSquare setter calls only when the grid
    ''' actually differs, passing this contact as the argument.
    ''' </summary>
    Public Event GridChanged As GridChangedEventHandler

    Public Property RS() As SQLite.SQLiteDataReader
        Get
            RS = mvarRs
        End Get
        Set(value As SQLite.SQLiteDataReader)
            mvarRs = value
        End Set
    End Property
    Public Property SunRise() As Double
        Get
            SunRise = mvarSunrise
        End Get
        Set(value As Double)
            mvarSunrise = value
        End Set
    End Property
    Public Property SunSet() As Double
        Get
            SunSet = mvarSunset
        End Get
        Set(value As Double)
            mvarSunset = value
        End Set
    End Property

    Public Property count() As Int16
        Get
            count = mvarCount
        End Get
        Set(value As Int16)
            mvarCount = value
        End Set
    End Property
    Public Property MiscText() As String
        Get
            MiscText = mvarMiscText
        End Get
        Set(ByVal Value As String)
            mvarMiscText = Value
        End Set
    End Property
    Public Property Continent() As String
        Get
            Continent = mvarContinent
        End Get
        Set(ByVal Value As String)
            mvarContinent = Value
        End Set
    End Property
    Public Property ZN() As Integer
        Get
            ZN = mvarZN
        End Get
        Set(ByVal Value As Integer)
            mvarZN = Value
        End Set
    End Property
    Public Property WPXPrefix() As String
        Get
            WPXPrefix = mvarWPXPrefix
        End Get
        Set(ByVal Value As String)
            mvarWPXPrefix = Value
        End Set
    End Property
    Public Property CountryPrefix() As String
        Get
            CountryPrefix = mvarCountryPrefix
        End Get
        Set(ByVal Value As String)
            mvarCountryPrefix = Value
        End Set
    End Property
    Public Property Band() As Single
        Get
            Band = mvarBand
        End Get
        Set(ByVal Value As Single)
            mvarBand = Value
        End Set
    End Property
    Public Property Mode() As String
        Get
            Mode = mvarMode
        End Get
        Set(ByVal Value As String)
            mvarMode = Value
        End Set
    End Property
    Public Property CallSent() As String
        Get
            CallSent = mvarCallSent
        End Get
        Set(ByVal Value As String)
            mvarCallSent = Value
        End Set
    End Property
    Public Property ContestNR() As Int16
        Get
            ContestNR = mvarContestNR
        End Get
        Set(ByVal Value As Int16)
            mvarContestNR = Value
        End Set
    End Property
    ''' <summary>
    ''' The comparison uses trimmed text, so setting "CQ " over "CQ" counts as equal and keeps the
    ''' old spacing; only a trimmed difference is stored and flags a change.
    ''' </summary>
    Public Property ContactType() As String
        Get
            ContactType = mvarContactType
        End Get
        Set(ByVal Value As String)
            If mvarContactType.Trim <> Value.Trim Then
                Me.IsChanged = True
                mvarContactType = Value
            End If
        End Set
    End Property

    Public Property Run1Run2() As Integer
        Get
            Run1Run2 = mvarRun1Run2
        End Get
        Set(ByVal Value As Integer)
            '------------------------------------------------------------
            ' R1R2 is special because responding to a seach and pounce
            ' can result in the same call with multiple R1R2 values.
            ' If this field causes an update, the DB then can get
            ' confused.
            '------------------------------------------------------------
            If mvarRun1Run2 <> Value Then
                ' The backing field is Int16, so a Value outside -32768..32767 passes this
                ' comparison but overflows on the assignment below.
                Me.IsChanged = True
            End If
            mvarRun1Run2 = Value
        End Set
    End Property

    Public Property RadioInterfaced() As Int16
        Get
            RadioInterfaced = mvarRadioInterfaced
        End Get
        Set(ByVal Value As Int16)
            If mvarRadioInterfaced <> Value Then
                Me.IsChanged = True
            End If
            mvarRadioInterfaced = Value
        End Set
    End Property

    ''' <summary>
    ''' A dirty flag: the property setters in this class only ever set it True, so clearing it after
    ''' a save is up to the caller.
    ''' </summary>
    Public Property IsChanged() As Boolean
        Get
            IsChanged = (mvarIsChanged)
        End Get
        Set(ByVal Value As Boolean)
            mvarIsChanged = Value
        End Set
    End Property
    Public Property Exchange1() As String
        Get
            Exchange1 = mvarExchange1
        End Get
        Set(ByVal Value As String)
            If mvarExchange1 <> Value Then
                Me.IsChanged = True
            End If
            mvarExchange1 = Value
        End Set
    End Property
    Public Property RoverLocation() As String
        Get
            RoverLocation = mvarRoverLocation
        End Get
        Set(ByVal Value As String)
            mvarRoverLocation = Value
        End Set
    End Property
    Public Property Op() As String
        Get
            Op = mvarOperator
        End Get
        Set(ByVal Value As String)
            If mvarOperator <> Value Then
                Me.IsChanged = True
            End If
            mvarOperator = Value
        End Set
    End Property
    ''' <summary>
    ''' The field is written before RaiseGridChanged, so handlers that read GridSquare inside the
    ''' event already see the new grid; an equal value raises nothing.
    ''' </summary>
    Public Property GridSquare() As String
        Get
            GridSquare = mvarGridSquare
        End Get
        Set(ByVal Value As String)
            If mvarGridSquare <> Value Then
                Me.IsChanged = True
                mvarGridSquare = Value
                RaiseGridChanged()
            End If
            mvarGridSquare = Value
        End Set
    End Property
    Public Property Power() As String
        Get
            Power = mvarPower
        End Get
        Set(ByVal Value As String)
            If mvarPower <> Value Then
                Me.IsChanged = True
            End If
            mvarPower = Value
        End Set
    End Property
    Public Property CallHist() As CallHistory
        Get
            CallHist = mvarCallHist
        End Get
        Set(ByVal Value As CallHistory)
            mvarCallHist = Value
        End Set
    End Property
    ''' <summary>
    ''' A change is flagged only when a country was already present and its CountryPrefix differs,
    ''' so the first assignment from the constructor leaves IsChanged untouched.
    ''' </summary>
    Public Property Country() As CountryClass
        Get
            Country = mvarCountry
        End Get
        Set(ByVal Value As CountryClass)
            If Not IsNothing(mvarCountry) Then
                If mvarCountry.CountryPrefix <> Value.CountryPrefix Then
                    Me.IsChanged = True
                End If
            End If
            mvarCountry = Value
        End Set

    End Property
    Public Property IsMultiplier3() As Int16
        Get
            IsMultiplier3 = mvarIsMultiplier3
        End Get
        Set(ByVal Value As Int16)
            If mvarIsMultiplier3 <> Value Then
                Me.IsChanged = True
            End If
            mvarIsMultiplier3 = Value
        End Set
    End Property
    Public Property IsMultiplier2() As Int16
        Get
            IsMultiplier2 = mvarIsMultiplier2
        End Get
        Set(ByVal Value As Int16)
            If mvarIsMultiplier2 <> Value Then
                Me.IsChanged = True
            End If
            mvarIsMultiplier2 = Value
        End Set
    End Property

    Public Property IsMultiplier1() As Int16
        Get
            IsMultiplier1 = mvarIsMultiplier1
        End Get
        Set(ByVal Value As Int16)
            If mvarIsMultiplier1 <> Value Then
                Me.IsChanged = True
            End If
            mvarIsMultiplier1 = Value
        End Set
    End Property
    Public Property Points() As Integer
        Get
            Points = mvarPoints
        End Get
        Set(ByVal Value As Integer)
            If mvarPoints <> Value Then
                Me.IsChanged = True
            End If
            mvarPoints = Value
        End Set
    End Property
    Public Property SentNR() As Integer
        Get
            SentNR = mvarSentNR
        End Get
        Set(ByVal Value As Integer)
            If mvarSentNR <> Value Then
                Me.IsChanged = True
            End If
            mvarSentNR = Value
        End Set
    End Property
    Public Property CK() As Integer
        Get
            CK = mvarCK
        End Get
        Set(ByVal Value As Integer)
            If mvarCK <> Value Then
                Me.IsChanged = True
            End If
            mvarCK = Value
        End Set
    End Property
    Public Property Prec() As String
        Get
            Prec = mvarPrec
        End Get
        Set(ByVal Value As String)
            If mvarPrec <> Value Then
                Me.IsChanged = True
            End If
            mvarPrec = Value
        End Set
    End Property
    Public Property Sect() As String
        Get
            Sect = mvarSect
        End Get
        Set(ByVal Value As String)
            If mvarSect <> Value Then
                Me.IsChanged = True
            End If
            mvarSect = Value
        End Set
    End Property
    Public Property NR() As Integer
        Get
            NR = mvarNR
        End Get
        Set(ByVal Value As Integer)
            If mvarNR <> Value Then
                Me.IsChanged = True
            End If
            mvarNR = Value
        End Set
    End Property
    Public Property Comment() As String
        Get
            Comment = mvarComment
        End Get
        Set(ByVal Value As String)
            If mvarComment <> Value Then
                Me.IsChanged = True
            End If
            mvarComment = Value
        End Set
    End Property
    Public Property Name() As String
        Get
            Name = mvarName
        End Get
        Set(ByVal Value As String)
            If mvarName <> Value Then
                Me.IsChanged = True
            End If
            mvarName = Value
        End Set
    End Property
    Public Property QTH() As String
        Get
            QTH = mvarQTH
        End Get
        Set(ByVal Value As String)
            If mvarQTH <> Value Then
                Me.IsChanged = True
            End If
            mvarQTH = Value
        End Set
    End Property
    Public Property StationPrefix() As String
        Get
            StationPrefix = mvarStationPrefix
        End Get
        Set(ByVal Value As String)
            If mvarStationPrefix <> Value Then
                Me.IsChanged = True
            End If
            mvarStationPrefix = Value
        End Set
    End Property
    ''' <summary>
    ''' When nothing has been stored, the getter returns RSTForMode(Mode), so the default follows
    ''' the current Mode, and setting "" brings the default back.
    ''' </summary>
    Public Property RCV() As String
        Get
            If mvarRCV = "" Then
                RCV = RSTForMode(Me.Mode)
            Else
                RCV = mvarRCV
            End If
        End Get
        Set(ByVal Value As String)
            ' The comparison uses the stored field, not the getter, so assigning the mode default
            ' to an empty field still counts as a change.
            If mvarRCV <> Value Then
                Me.IsChanged = True
            End If
            mvarRCV = Value
        End Set
    End Property
    ''' <summary>
    ''' Same fallback as RCV: an empty stored value reads back as RSTForMode(Mode) for the current
    ''' Mode.
    ''' </summary>
    Public Property SNT() As String
        Get
            If mvarSNT = "" Then
                SNT = RSTForMode(Me.Mode)
            Else
                SNT = mvarSNT
            End If
        End Get
        Set(ByVal Value As String)
            If mvarSNT <> Value Then
                Me.IsChanged = True
            End If

            mvarSNT = Value
        End Set
    End Property
    Public Property ContestName() As String
        Get
            ContestName = mvarContestName
        End Get
        Set(ByVal Value As String)
            If mvarContestName <> Value Then
                Me.IsChanged = True
            End If
            mvarContestName = Value
        End Set
    End Property
    Public Property ContestCabrilloName() As String
        Get
            ContestCabrilloName = mvarContestCabrilloName
        End Get
        Set(ByVal Value As String)
            If mvarContestCabrilloName <> Value Then
                Me.IsChanged = True
            End If
            mvarContestCabrilloName = Value
        End Set
    End Property

    Public Property ContestSubType() As String
        Get
            ContestSubType = mvarContestSubType
        End Get
        Set(ByVal Value As String)
            If mvarContestSubType <> Value Then
                Me.IsChanged = True
            End If
            mvarContestSubType = Value
        End Set
    End Property

    ''' <summary>
    ''' Band has no change check of its own, so this comparison is the only thing that flags a
    ''' frequency edit, and Band is recomputed through BandFor even when the value is the same.
    ''' </summary>
    Public Property Freq() As Double
        Get
            Freq = mvarFreq
        End Get
        Set(ByVal Value As Double)
            If mvarFreq <> Value Then
                Me.IsChanged = True
            End If
            mvarFreq = Value
            Band = BandFor(Value)
        End Set
    End Property
    Public Property XmitFrequency() As Double
        Get
            XmitFrequency = mvarXmitFrequency
        End Get
        Set(ByVal Value As Double)
            If mvarXmitFrequency <> Value Then
                Me.IsChanged = True
            End If
            mvarXmitFrequency = Value
        End Set
    End Property
    ''' <summary>
    ''' The property is Double but the field is Int16, so assignment rounds to the nearest integer
    ''' with ties to even (2.5 stores 2) and overflows outside the Int16 range.
    ''' </summary>
    Public Property RadioNr() As Double
        Get
            RadioNr = mvarRadioNr
        End Get
        Set(ByVal Value As Double)
            ' Because the stored value is rounded, setting 1.4 again compares 1 with 1.4 and flags
            ' a change every time.
            If mvarRadioNr <> Value Then
                Me.IsChanged = True
            End If
            mvarRadioNr = Value
        End Set
    End Property


    ''' <summary>
    ''' The property is Integer but the field is Int16, so a Value above 32767 overflows on
    ''' assignment.
    ''' </summary>
    Public Property ContactNetworkedCompNr() As Integer
        Get
            ContactNetworkedCompNr = mvarNetworkedCompNr
        End Get
        Set(ByVal Value As Integer)
            If mvarNetworkedCompNr <> Value Then
                Me.IsChanged = True
            End If
            mvarNetworkedCompNr = Value
        End Set
    End Property


    ''' <summary>
    ''' Order matters: the new call is stored first, then the existing Country object is searched
    ''' with it and its prefix copied. The event then gets the old call saved in TempString, and the
    ''' WPX prefix is refreshed last. Assigning the same callsign does nothing and raises no event.
    ''' </summary>
    Public Property CallSign() As String
        Get
            CallSign = mvarCallSign
        End Get
        Set(ByVal Value As String)
            If mvarCallSign <> Value Then
                Me.IsChanged = True
                Dim TempString As String = mvarCallSign
                mvarCallSign = Value
                ' Relies on Country being non-Nothing, which the constructor guarantees by
                ' creating a CountryClass before any callsign is set.
                Country.FindCountry(Value)
                CountryPrefix = Country.CountryPrefix
                CallChanged(TempString, Value)
                SetWPXPrefix()
            End If
        End Set

    End Property

    Public Property Timestamp() As System.DateTime
        Get
            Timestamp = mvarTimeStamp
        End Get
        Set(ByVal Value As DateTime)
            ' The field starts as Nothing, which for DateTime is DateTime.MinValue, so the first
            ' real timestamp always counts as a change.
            If mvarTimeStamp <> Value Then
                IsChanged = True
            End If
            mvarTimeStamp = Value
        End Set
    End Property
    Public Property NetBiosName() As String
        Get
            NetBiosName = mvarNetBiosName
        End Get
        Set(ByVal Value As String)
            mvarNetBiosName = Value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to True and never touches IsChanged.
    ''' </summary>
    Public Property IsOriginal() As Boolean
        Get
            IsOriginal = mvarIsOriginal
        End Get
        Set(ByVal Value As Boolean)
            mvarIsOriginal = Value
        End Set
    End Property
    Public Property IsRunQSO() As Int16
        Get
            IsRunQSO = mvarIsRunQSO
        End Get
        Set(ByVal Value As Int16)
            If mvarIsRunQSO <> Value Then
                Me.IsChanged = True
            End If
            mvarIsRunQSO = Value
        End Set
    End Property
    Public Property EnteredSerialNrText() As String
        Get
            Return Me._EnteredSerialNrText
        End Get
        Set(ByVal value As String)
            Me._EnteredSerialNrText = value
        End Set
    End Property
    ' Changed MVARID from string in Hex format to more readable Guid
    Public ReadOnly Property Id() As Guid
        Get
            Return mvarId
        End Get
    End Property
    ' Only way to set the Id is via Contact.FromRow
    Friend Sub SetIdProperty(ByVal _id As System.Guid)
        mvarId = _id
    End Sub
    ''' <summary>
    ''' The field defaults to 0, but the constructor sets 1, so every new contact starts with
    ''' IsClaimedQso = 1; this setter does not flag a change.
    ''' </summary>
    Public Property IsClaimedQso() As Int16
        Get
            IsClaimedQso = mvarIsClaimedQso
        End Get
        Set(ByVal Value As Int16)
            mvarIsClaimedQso = Value
        End Set
    End Property

    ''' <summary>
    ''' Country and CallHist are created before anything else so later setters can rely on them.
    ''' Assigning Freq runs BandFor(0) so Band is set up. Each value assigned here either equals the
    ''' field default or goes through a setter that does not flag, so a new contact starts with
    ''' IsChanged False.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        Country = New CountryClass
        CallHist = New CallHistory
        XmitFrequency() = 0.0#
        Freq = 0.0#
        ' Changed MVARID from string in Hex format to more readable Guid
        mvarId = Guid.NewGuid()
        IsClaimedQso = 1
    End Sub
    ''' <summary>
    ''' Fields that default to "" allow the setters' &lt;&gt; comparisons to work without Nothing
    ''' checks on the first assignment.
    ''' </summary>
    Private mvarTimeStamp As DateTime = Nothing
    Private mvarCallSign As String = ""
    Private mvarFreq As Double = 0.0#
    Private mvarXmitFrequency As Double = 0.0#
    Private mvarMode As String = ""
    Private mvarContestName As String = ""
    Private mvarContestCabrilloName As String = ""
    Private mvarContestSubType As String = ""
    Private mvarSNT As String = ""
    Private mvarRCV As String = ""
    Private mvarCountryPrefix As String = ""
    Private mvarStationPrefix As String = ""
    Private mvarQTH As String = ""
    Private mvarName As String = ""
    Private mvarComment As String = ""
    Private mvarNR As Integer = 0
    Private mvarSect As String = ""
    Private mvarPrec As String = ""
    Private mvarCK As Integer = 0
    Private mvarZN As Integer = 0
    Private mvarSentNR As Integer = 0
    Private mvarPoints As Integer = 0
    Private mvarIsMultiplier1 As Int16 = 0
    Private mvarIsMultiplier2 As Int16 = 0
    Private mvarCountry As CountryClass = Nothing
    Private mvarPower As String = ""
    Private mvarBand As Single = 0.0#
    Private mvarWPXPrefix As String = ""
    Private mvarExchange1 As String = ""
    Private mvarRoverLocation As String = ""
    ''' <summary>
    ''' Left at its default of False, so a freshly built contact is not marked as changed.
    ''' </summary>
    Private mvarIsChanged As Boolean
    Private mvarRadioNr As Int16 = 0
    Private mvarNetworkedCompNr As Int16 = 0
    Private mvarContestNR As Int16 = 0
    Private mvarCallSent As String = ""
    Private mvarOperator As String = ""
    Private mvarGridSquare As String = ""
    Private mvarIsMultiplier3 As Int16 = 0
    Private mvarMiscText As String = ""
    Private mvarContinent As String = ""
    Private mvarCallHist As CallHistory = Nothing
    Private mvarContactType As String = ""
    Private mvarRun1Run2 As Int16 = 0
    Private mvarRadioInterfaced As Int16 = 0

    Private mvarCount As Int16 = 0
    Private mvarSunrise As Double = 0.0#
    Private mvarSunset As Double = 0.0#
    Private mvarRs As SQLite.SQLiteDataReader = Nothing
    ''' <summary>
    ''' Defaults to a single space rather than "".
    ''' </summary>
    Private mvarNetBiosName As String = " "
    Private mvarIsOriginal As Boolean = True
    ' Changed MVARID from string in Hex format to more readable Guid
    Private mvarId As Guid = Guid.Empty
    ' This is to determine if a "run" or "search and pounce" contact has been worked 
    Private mvarIsClaimedQso As Int16 = 0  ' Is this a "Duplicate" contact
    Private mvarIsRunQSO As Int16 = 0 ' Is this a Run or a S&P QSO

    ''' <summary>
    ''' Friend fields that no setter here touches, so assigning them never sets IsChanged.
    ''' </summary>
    Friend DeleteTs As DateTime = #1/1/1900#
    Friend OldCall As String = ""

    Private Const PadQso As Short = 7
    Private Const PadFreq As Short = 6
    Private Const PadMode As Short = 3
    Private Const PadDate As Short = 11
    Private Const PadTime As Short = 5
    Private Const PadCall As Short = 14
    Private Const PadRst As Short = 4
    Private Const PadExch As Short = 12
    Private Const PadExchSS As Short = 14
    Private Const PadStatNr As Short = 2
    Private Const PadSntNr As Short = 6

    Private _EnteredSerialNrText As String = ""

    Public Sub New()
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Public, so code outside the GridSquare setter can also raise GridChanged for this contact.
    ''' </summary>
    Public Sub RaiseGridChanged()
        RaiseEvent GridChanged(Me)
    End Sub
    ''' <summary>
    ''' Public wrapper around the CallsignChanged event; the CallSign setter calls it only after the
    ''' new call and country prefix are stored.
    ''' </summary>
    Public Sub CallChanged(ByVal oldcallsign As String, ByVal newcallsign As String)
        RaiseEvent CallsignChanged(oldcallsign, newcallsign)
    End Sub
    ''' <summary>
    ''' The "N" format gives 32 hex digits with no hyphens, unlike the default format's 36
    ''' characters with hyphens.
    ''' </summary>
    Public Function GUIDString() As String
        Return Id.ToString("N")
    End Function

    ''' <summary>
    ''' Loads the row with the given callsign and timestamp in the current contest into this
    ''' instance. If no row matches, every property keeps its current value.
    ''' </summary>
    Public Sub FromDb(ByVal Callsign As String, ByVal TS As DateTime)
        Dim rs As SQLite.SQLiteDataReader = Nothing
        Dim SearchPhrase As String = "Select * from DXLog where "
        SearchPhrase += Station.CurrentContest.SQLWhereString
        ' Single quotes are doubled so a callsign containing ' stays inside the SQL string
        ' literal, for example O'K becomes O''K.
        SearchPhrase += " and Call='" & Replace(Callsign, "'", "''") & "' and TS='" & uTS(TS) & "'"
        Try
            rs = DXLogDb.ExecuteQuery(SearchPhrase)
            ' Only the first matching row is read, and FromRow is called with True.
            If rs.Read() Then
                Me.FromRow(rs, True)
            End If
        Finally
            ' Runs on success, on no match and when FromRow throws, so the reader is handed to
            ' DBSupport for closing on every path through the Try.
            DBSupport.CloseSQLiteDataReader(rs)
        End Try
    End Sub


    ''' <summary>
    ''' Does the same lookup as FromDb with the arguments in the other order. SQLite table names are
    ''' not case sensitive, so DxLog and DXLog name the same table.
    ''' </summary>
    Public Sub FromTSAndCall(ByVal TS As DateTime, ByVal Callsign As String)
        Dim rs As SQLite.SQLiteDataReader = Nothing
        Try
            rs = DXLogDb.ExecuteQuery("Select * from DxLog where " & Station.CurrentContest.SQLWhereString + " and Call= '" & Replace(Callsign, "'", "''") & "' and TS='" & uTS(TS) & "'")
            ' Checks HasRows before Read, so an empty result leaves the contact unchanged just as
            ' in FromDb.
            If rs.HasRows = True Then
                rs.Read()
                FromRow(rs, True)
            End If
        Finally
            DBSupport.CloseSQLiteDataReader(rs)
        End Try
    End Sub
End Class
End Namespace
