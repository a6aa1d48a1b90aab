' Provides the application's admin SQLite database as a single shared instance and keeps in-memory
' caches of its Prefixes, CTYDAT and ctyprefix tables plus looked-up setting defaults.
' GetSingletonInstance builds the object once under a lock, and the private constructor repairs a
' pre-versioning file, creates a missing file, runs the schema upgrade, opens the connection and
' then loads the caches. Callers read the caches through the TryGet functions, and
' InitializeCachedData can be called again to reload them from the tables. Close drops the
' lookup-table layer and the shared instance, so the next GetSingletonInstance call repeats the
' whole startup sequence.
Imports System.Collections.Concurrent
Imports System.Data.SQLite

Namespace AlleRel.Net
  Public Class AdminDatabase
    Inherits DBInterface

    ''' <summary>
    ''' Created only after the connection is opened in the constructor and set back to Nothing by
    ''' Close, so LookupTable returns Nothing before construction finishes and after Close.
    ''' </summary>
    Private _lookupTableDAL As LookUpTableDataAccessLayer = Nothing

    Public Overrides ReadOnly Property LogicalDbName As String
      Get
        Return "Admin Db"
      End Get
    End Property

    Public Overrides ReadOnly Property FolderPathUserDatabaseDDL As String
      Get
        Return FilePathMgr.FolderPathUserAdminDatabaseDDL
      End Get
    End Property

    Public ReadOnly Property LookupTable As LookUpTableDataAccessLayer
      Get
        Return _lookupTableDAL
      End Get
    End Property

    Public Overrides ReadOnly Property DBFileDetails As NorveNix.FilePathManagerBase.FileDetails
      Get
        Return FilePathMgr.AdminDb
      End Get
    End Property

    ''' <summary>
    ''' Runs the startup steps in a fixed order: legacy repair, file creation, schema upgrade,
    ''' connection open, then cache load. The caches are filled last because they query tables that
    ''' the upgrade may have just created or changed.
    ''' </summary>
    Private Sub New() ' Ensure DB instance can't be constructed in other way
      Dim useTransactions As Boolean = True
      Try

        OnStartNew()

        ' Create, Upgrade or Verify the Admin Db, as needed
        Dim DbUpgradeEngine As New DatabaseUpgradeEngine(Me)
        ' AndAlso keeps GetCurrentDBVersion from being asked about a file that does not exist. A
        ' version of 0 on an existing file marks a database made before versioning, which is
        ' patched on its own connection before the upgrade engine sees it.
        If DBFileDetails.Exists AndAlso
           DbUpgradeEngine.GetCurrentDBVersion() = 0 Then

          ' Legacy database which doesn't know anything about DB versioning or schema-management
          ModifyLegacySchemaOneLastTime()
        End If


        ' A brand-new empty file is never treated as legacy, because the check above runs before
        ' the file is created here.
        If Not DBFileDetails.Exists Then
          'We don't want to use transactions for CreateFile, as it messes up the current sqLiteTrans, so say so before doing it
          SQLiteConnection.CreateFile(DBFileDetails.FilePath)
          ' The flag is passed to UpgradeIfNeeded below, so a freshly created file is upgraded
          ' without transactions and an existing file is upgraded with them.
          useTransactions = False
        End If

        ' Verify and Upgrade the DB schema, if needed
        DbUpgradeEngine.UpgradeIfNeeded(useTransactions)


        ' A failed open only shows a message box. Construction goes on to build the lookup layer
        ' and load the caches.
        If Not OpenSQLConnection(DBFileDetails.FilePath) Then
          MsgBox("Could not open " & DBFileDetails.FilePath, MsgBoxStyle.Critical, "Can't Open Database")
        End If

        _lookupTableDAL = New LookUpTableDataAccessLayer(Me)
        SetCacheSize(0)

        InitializeCachedData()

        OnEndNew()

      Catch ex As Exception
        ' Exceptions are handed to HandleError rather than rethrown, so the constructor still
        ' returns an object and GetSingletonInstance caches it even when a step failed.
        HandleError(ex)
      End Try
    End Sub

    Public Overrides Sub Close()
      _lookupTableDAL = Nothing
      MyBase.Close()
      ' Clearing the shared field makes the next GetSingletonInstance call construct, upgrade and
      ' load a new instance.
      If Not (_dbInstance Is Nothing) Then
        _dbInstance = Nothing
      End If
    End Sub

    ''' <summary>
    ''' Immutable copy of one Prefixes row. CqZone and IaruZone hold 0 when the column was NULL.
    ''' </summary>
    Public Class DbPrefix
      Public ReadOnly Property Prefix As String
      Public ReadOnly Property MasterPrefix As String
      Public ReadOnly Property CqZone As Byte
      Public ReadOnly Property IaruZone As Byte
      Public ReadOnly Property IsStarred As Byte
      Public ReadOnly Property IsCall As Boolean

      Friend Sub New(prefix As String, masterPrefix As String, cqZone As Byte, iaruZone As Byte, isStarred As Byte, isCall As Boolean)
        Me.Prefix = prefix
        Me.MasterPrefix = masterPrefix
        Me.CqZone = cqZone
        Me.IaruZone = iaruZone
        Me.IsStarred = isStarred
        Me.IsCall = isCall
      End Sub
    End Class

    ''' <summary>
    ''' Keyed by the pair (Prefix, IsStarred), so the same prefix text can be cached once per
    ''' IsStarred value.
    ''' </summary>
    Private DbPrefixDictionary As New Dictionary(Of Tuple(Of String, Byte), DbPrefix)


    ''' <summary>
    ''' Immutable copy of one CTYDAT row, cached by MasterPrefix.
    ''' </summary>
    Public Class DbCtyDat
      Public ReadOnly Property MasterPrefix As String
      Public ReadOnly Property Name As String
      Public ReadOnly Property CqZone As Byte
      Public ReadOnly Property IaruZone As Byte
      Public ReadOnly Property Continent As String
      Public ReadOnly Property Latitude As Double
      Public ReadOnly Property Longitude As Double
      Public ReadOnly Property GMTCorrection As Integer
      Public ReadOnly Property IsStarred As Byte

      Friend Sub New(masterPrefix As String, name As String, cqZone As Byte, iaruZone As Byte, continent As String, latitude As Double, longitude As Double, gmtcorrection As Integer, isStarred As Byte)

        Me.MasterPrefix = masterPrefix
        Me.Name = name
        Me.CqZone = cqZone
        Me.IaruZone = iaruZone
        Me.Continent = continent
        Me.Longitude = longitude
        Me.Latitude = latitude
        Me.GMTCorrection = gmtcorrection
        Me.IsStarred = isStarred
      End Sub
    End Class

    Private DbCtyDatDictionary As New Dictionary(Of String, DbCtyDat)

    ''' <summary>
    ''' Immutable copy of one ctyprefix row. Unlike DbPrefix, NULL zones stay Nothing instead of
    ''' becoming 0.
    ''' </summary>
    Public Class DbCtyPrefix
      Public ReadOnly Property Prefix As String
      Public ReadOnly Property MasterPrefix As String

      Public ReadOnly Property CqZone As Short?
      Public ReadOnly Property IaruZone As Short?

      Friend Sub New(prefix As String, masterPrefix As String, cqZone As Short?, iaruZone As Short?)
        Me.Prefix = prefix
        Me.MasterPrefix = masterPrefix
        Me.CqZone = cqZone
        Me.IaruZone = iaruZone
      End Sub
    End Class

    ''' <summary>
    ''' Two levels: the outer key is the master prefix, and the inner dictionary maps each prefix
    ''' belonging to it to its row.
    ''' </summary>
    Private DbCtyPrefixDictionary As New Dictionary(Of String, Dictionary(Of String, DbCtyPrefix))

    Private Shared _dbInstance As AdminDatabase = Nothing
    Private Shared ReadOnly GetSingletonInstanceSyncObject As New Object
    ''' <summary>
    ''' The lock makes concurrent first calls share one construction, so the constructor runs once
    ''' per instance lifetime.
    ''' </summary>
    Public Shared Function GetSingletonInstance() As AdminDatabase
      SyncLock GetSingletonInstanceSyncObject
        If _dbInstance Is Nothing Then
          _dbInstance = New AdminDatabase()
        End If
        Return _dbInstance
      End SyncLock
    End Function

    ''' <summary>
    ''' Each loader clears and refills its own dictionary under that dictionary's lock. A failure in
    ''' one is handled inside it and does not stop the next from loading.
    ''' </summary>
    Public Sub InitializeCachedData()
      InitializePrefixDictionary()
      InitializeCtyDatDictionary()
      InitializeCtyPrefixDictionary()
    End Sub

    Private Sub InitializePrefixDictionary()

      Dim rdr As SQLiteDataReader = Nothing
      Dim Prefix As String
      Dim MasterPrefix As String
      Dim CqZone As Byte
      Dim IaruZone As Byte
      Dim IsStarred As Byte
      Dim IsCall As Boolean

      Try
        ' Rows are read sorted by prefix. The order among rows with the same prefix is not fixed
        ' by the query.
        rdr = ExecuteQuery("Select * from Prefixes order by prefix")
        SyncLock DbPrefixDictionary
          DbPrefixDictionary.Clear()
          While rdr.Read()
            Prefix = CType(rdr("Prefix"), String)
            MasterPrefix = CType(rdr("MasterPrefix"), String)
            CqZone = 0
            If Not IsDBNull(rdr("CQZone")) Then
              CqZone = CType(rdr("CQZone"), Byte)
            End If
            IaruZone = 0
            If Not IsDBNull(rdr("IARUZone")) Then
              IaruZone = CType(rdr("IARUZone"), Byte)
            End If
            IsStarred = CType(rdr("IsStarred"), Byte)
            IsCall = CType(rdr("IsCall"), Boolean)

            ' Rows whose prefix is EF6 and whose IsCall is set are never cached, so TryGetPrefix
            ' cannot return them.
            If Prefix = "EF6" And IsCall Then
              Continue While
            End If

            ' The first row seen for a (Prefix, IsStarred) pair wins. A later duplicate is only
            ' reported through ShowStatus and is not added.
            If DbPrefixDictionary.ContainsKey(New Tuple(Of String, Byte)(Prefix, IsStarred)) Then
              ShowStatus("Duplicate Prefix found: " & Prefix, False)
            Else
              DbPrefixDictionary.Add(New Tuple(Of String, Byte)(Prefix, IsStarred), New DbPrefix(Prefix, MasterPrefix, CqZone, IaruZone, IsStarred, IsCall))
            End If

          End While
        End SyncLock
      Catch ex As Exception
        HandleError(ex)
      Finally
        DBSupport.CloseSQLiteDataReader(rdr)
      End Try

    End Sub

    Private Sub InitializeCtyDatDictionary()

      Dim rdr As SQLiteDataReader = Nothing

      Dim MasterPrefix As String
      Dim Name As String
      Dim CqZone As Byte
      Dim IaruZone As Byte
      Dim Continent As String
      Dim Latitude As Double
      Dim Longitude As Double
      Dim GMTCorrection As Integer
      Dim IsStarred As Byte

      Try
        rdr = ExecuteQuery("Select * from CTYDAT")
        SyncLock DbCtyDatDictionary
          DbCtyDatDictionary.Clear()
          While rdr.Read()
            MasterPrefix = CType(rdr("MasterPrefix"), String)
            Name = CType(rdr("Name"), String)
            CqZone = CType(rdr("CQZone"), Byte)
            IaruZone = CType(rdr("IARUZone"), Byte)
            Continent = CType(rdr("Continent"), String)
            Longitude = CType(rdr("Longitude"), Double)
            Latitude = CType(rdr("Latitude"), Double)
            GMTCorrection = CType(rdr("GMTCorrection"), Integer)
            IsStarred = CType(rdr("IsStarred"), Byte)

            ' Add throws on a MasterPrefix already present. The exception reaches HandleError, and
            ' the rows after it are not loaded, while those before it stay cached.
            DbCtyDatDictionary.Add(MasterPrefix, New DbCtyDat(MasterPrefix, Name, CqZone, IaruZone, Continent, Latitude, Longitude, GMTCorrection, IsStarred))

          End While
        End SyncLock
      Catch ex As Exception
        HandleError(ex)
      Finally
        DBSupport.CloseSQLiteDataReader(rdr)
      End Try

    End Sub

    Private Sub InitializeCtyPrefixDictionary()

      Dim rdr As SQLiteDataReader = Nothing

      Dim Prefix As String
      Dim MasterPrefix As String
      Dim METcqZone As Short?
      Dim METiaruZone As Short?

      Try
        rdr = ExecuteQuery("Select * from ctyprefix order by prefix")
        SyncLock DbCtyPrefixDictionary
          DbCtyPrefixDictionary.Clear()
          While rdr.Read()
            Prefix = CType(rdr("Prefix"), String)
            MasterPrefix = CType(rdr("MasterPrefix"), String)

            METcqZone = Nothing
            If Not IsDBNull(rdr("CQZone")) Then
              ' The value is kept only when the column is not NULL. Otherwise the field stays
              ' Nothing from the line above.
              METcqZone = DirectCast(rdr("CQZone"), Short?)
            End If
            METiaruZone = Nothing
            If Not IsDBNull(rdr("IARUZone")) Then
              METiaruZone = DirectCast(rdr("IARUZone"), Short?)
            End If

            Dim keyMasterPrefix As String = MasterPrefix

            Dim MasterPrefixtoPrefixDictionary As Dictionary(Of String, DbCtyPrefix) = Nothing
            ' Creates the inner dictionary the first time a master prefix is seen and reuses it
            ' for every later row with that master prefix.
            If DbCtyPrefixDictionary.ContainsKey(keyMasterPrefix) Then
              MasterPrefixtoPrefixDictionary = DbCtyPrefixDictionary(keyMasterPrefix)
            Else
              MasterPrefixtoPrefixDictionary = New Dictionary(Of String, DbCtyPrefix)
              DbCtyPrefixDictionary.Add(keyMasterPrefix, MasterPrefixtoPrefixDictionary)
            End If

            ' A prefix repeated under the same master prefix makes Add throw, ending the load as
            ' described for the CTYDAT cache.
            MasterPrefixtoPrefixDictionary.Add(Prefix, New DbCtyPrefix(Prefix, MasterPrefix, METcqZone, METiaruZone))

          End While
        End SyncLock

      Catch ex As Exception
        HandleError(ex)
      Finally
        DBSupport.CloseSQLiteDataReader(rdr)
      End Try

    End Sub

    ''' <summary>
    ''' Exact match on the full string and IsStarred value. No shortening of the call sign is tried,
    ''' so a miss simply returns False with Value left as Nothing.
    ''' </summary>
    Public Function TryGetPrefix(callSign As String, isStarred As Byte, ByRef Value As DbPrefix) As Boolean
      Return DbPrefixDictionary.TryGetValue(New Tuple(Of String, Byte)(callSign, isStarred), Value)
    End Function

    Public Function TryGetCtyDat(masterPrefix As String, ByRef Value As DbCtyDat) As Boolean
      Return DbCtyDatDictionary.TryGetValue(masterPrefix, Value)
    End Function
    ''' <summary>
    ''' The returned inner dictionary is the cached object itself, keyed by prefix, as built by
    ''' InitializeCtyPrefixDictionary.
    ''' </summary>
    Public Function TryGetMasterPrefixToPrefixDictionary(masterPrefixLookupValue As String, ByRef Value As Dictionary(Of String, DbCtyPrefix)) As Boolean
      Return DbCtyPrefixDictionary.TryGetValue(masterPrefixLookupValue, Value)
    End Function

    ''' <summary>
    ''' This cache is not cleared by InitializeCachedData, so it outlives a reload of the other
    ''' caches; ImportSettings clears it when it replaces the Settings table.
    ''' </summary>
    Friend ReadOnly DefaultSettingsDict As New ConcurrentDictionary(Of String, Tuple(Of String, String))
    ''' <summary>
    ''' The cache key joins key and section with "---". For example, key Font with no section
    ''' becomes "Font---", so the same key with and without a section is cached separately.
    ''' </summary>
    Public Function DefaultForSettingsKey(ByVal key As String, Optional ByVal Section As String = "") As String()

      ' Calling Function needs to pass in the Key, and if desired the optional section.
      ' Function will return the section and default value found for the given settings key and section
      ' If no match found, will return empty strings

      Dim lookupKey As String = String.Format("{0}---{1}", key, Section)
      ' A cached miss also returns here, as two empty strings, so a key with no row is queried
      ' only once.
      If DefaultSettingsDict.ContainsKey(lookupKey) Then
        Dim lookupValue = DefaultSettingsDict(lookupKey)
        Return New String() {lookupValue.Item1, lookupValue.Item2}
      End If

      Dim rdr As SQLiteDataReader = Nothing
      Dim Query As String
      Dim KeyItem As String
      Dim defaultValues(1) As String

      defaultValues(0) = ""
      defaultValues(1) = ""
      ' just in case we get something with a single quote in it
      KeyItem = ReplaceAll(key, "'", "||")
      ' Each single quote ends up doubled so the key can sit inside a SQL string literal. For
      ' example, O'Neil becomes O''Neil.
      KeyItem = ReplaceAll(KeyItem, "||", "''")
      ' prepass has been done to replace single quote with double single quotes

      Query = "Select * from Settings where Keyy = '" & KeyItem & "'"
      If Len(Section) > 0 Then
        Query = Query & " and Section = '" & Replace(Section, "'", "''") & "'"
      End If

      Try
        rdr = ExecuteQuery(Query)
        ' Only the first matching row is used. When no section is given, any section matches, and
        ' the section of that first row is returned.
        rdr.Read()
        If rdr.HasRows = True Then
          defaultValues(0) = CType(rdr("Section"), String)
          defaultValues(1) = CType(rdr("Default"), String)
        End If

        ' The result is cached whether or not a row was found.
        DefaultSettingsDict(lookupKey) = New Tuple(Of String, String)(defaultValues(0), defaultValues(1))

        Return defaultValues

      Finally
        DBSupport.CloseSQLiteDataReader(rdr)
      End Try
    End Function

    ''' <summary>
    ''' Brings a pre-versioning file to a state the upgrade engine can take over. Every statement
    ''' uses IF EXISTS, IF NOT EXISTS or a column check, so running it on an already patched file
    ''' changes nothing.
    ''' </summary>
    Private Sub ModifyLegacySchemaOneLastTime()
      Dim rdr As SQLiteDataReader = Nothing
      Dim conn As SQLiteConnection = Nothing

      Try
        ' A separate connection is used because the class's own connection is not opened until
        ' after the upgrade.
        conn = New SQLiteConnection("Data Source=" & DBFileDetails.FilePath, True)
        conn.Open()

        Using cmd As New SQLiteCommand(conn)
          cmd.CommandText = "DROP TABLE IF EXISTS CallHistFileName;"
          cmd.ExecuteNonQuery()
        End Using

        Using cmd As New SQLiteCommand(conn)
          cmd.CommandText = "DROP TABLE IF EXISTS PacketSpots;"
          cmd.ExecuteNonQuery()
        End Using

        Using cmd As New SQLiteCommand(conn)
          cmd.CommandText = "DROP TABLE IF EXISTS ValidCalls;"
          cmd.ExecuteNonQuery()
        End Using

        Using cmd As New SQLiteCommand(conn)
          cmd.CommandText = "DROP TABLE IF EXISTS SectionsWorked;"
          cmd.ExecuteNonQuery()
        End Using

        Dim Params As New List(Of SQLiteParameter)
        ' Removes the lookup rows of type SRARS here and of type UKDX in the next block, each
        ' through a bound @Type parameter.
        Dim Query As String = "DELETE FROM [lookup] WHERE Type = @Type"
        DBSupport.AddSqlParam(Params, "@Type", DbType.String, "SRARS")
        Using cmd As New SQLiteCommand(Query, conn)
          cmd.Parameters.AddRange(Params.ToArray())
          cmd.ExecuteNonQuery()
        End Using

        Params = New List(Of SQLiteParameter)
        Query = "DELETE FROM [lookup] WHERE Type = @Type"
        DBSupport.AddSqlParam(Params, "@Type", DbType.String, "UKDX")
        Using cmd As New SQLiteCommand(Query, conn)
          cmd.Parameters.AddRange(Params.ToArray())
          cmd.ExecuteNonQuery()
        End Using

        Params = New List(Of SQLiteParameter)
        Query = "CREATE TABLE IF NOT EXISTS FileNames(ContestName VARCHAR(10) not null, SubType VARCHAR(9) not null, MasterDTA VARCHAR(255),  CallHist VARCHAR(255), CWMessages VARCHAR(255), SSBMessages VARCHAR(255), DigiMessages VARCHAR(255), Goals VARCHAR(255), Primary Key  (ContestName, SubType))"
        DBSupport.AddSqlParam(Params, "@Type", DbType.String, "UKDX")
        Using cmd As New SQLiteCommand(Query, conn)
          cmd.Parameters.AddRange(Params.ToArray())
          cmd.ExecuteNonQuery()
        End Using

        Using cmd As New SQLiteCommand(conn)
          cmd.CommandText = "Pragma table_info('Filenames')"
          rdr = cmd.ExecuteReader
          Dim FoundColumn As Boolean = False
          While rdr.Read
            If rdr(1) = "Goals" Then
              FoundColumn = True
            End If
          End While
          ' The reader is closed before the ALTER so that no reader is still open on the same
          ' connection when the table changes.
          rdr.Close()
          If Not FoundColumn Then
            Using cmd2 As New SQLiteCommand(conn)
              cmd2.CommandText = "Alter table FileNames Add Column Goals VARCHAR(255)"
              cmd2.ExecuteNonQuery()
            End Using
          End If
        End Using

        ' Same check-then-add pattern as for Goals, here adding the Power, CqZone and ITUZone
        ' columns to CallHist one at a time.
        Using cmd As New SQLiteCommand(conn)
          cmd.CommandText = "Pragma table_info('CallHist')"
          rdr = cmd.ExecuteReader
          Dim FoundColumn As Boolean = False
          While rdr.Read
            If rdr(1) = "Power" Then
              FoundColumn = True
            End If
          End While
          rdr.Close()
          If Not FoundColumn Then
            Using cmd2 As New SQLiteCommand(conn)
              cmd2.CommandText = "Alter table CallHist Add Column Power VARCHAR(8)"
              cmd2.ExecuteNonQuery()
            End Using
          End If
        End Using

        Using cmd As New SQLiteCommand(conn)
          cmd.CommandText = "Pragma table_info('CallHist')"
          rdr = cmd.ExecuteReader
          Dim FoundColumn As Boolean = False
          While rdr.Read
            If rdr(1) = "CqZone" Then
              FoundColumn = True
            End If
          End While
          rdr.Close()
          If Not FoundColumn Then
            Using cmd2 As New SQLiteCommand(conn)
              cmd2.CommandText = "Alter table CallHist Add Column CqZone INT"
              cmd2.ExecuteNonQuery()
            End Using
          End If
        End Using

        Using cmd As New SQLiteCommand(conn)
          cmd.CommandText = "Pragma table_info('CallHist')"
          rdr = cmd.ExecuteReader
          Dim FoundColumn As Boolean = False
          While rdr.Read
            If rdr(1) = "ITUZone" Then
              FoundColumn = True
            End If
          End While
          rdr.Close()
          If Not FoundColumn Then
            Using cmd2 As New SQLiteCommand(conn)
              cmd2.CommandText = "Alter table CallHist Add Column ITUZone INT"
              cmd2.ExecuteNonQuery()
            End Using
          End If
        End Using
      Catch ex As Exception
        ' Errors are handed to HandleError and not rethrown, so the constructor still goes on to
        ' create or upgrade the file.
        HandleError(ex)

      Finally
        ' Runs on both success and failure, so the separate connection and any open reader are
        ' released before the upgrade engine opens the file.
        DBSupport.CloseSQLiteDataReader(rdr)
        If conn IsNot Nothing Then
          If conn.State <> System.Data.ConnectionState.Closed Then
            conn.Close()
          End If
          conn.Dispose()
          conn = Nothing
        End If

      End Try
    End Sub
  End Class
End Namespace
