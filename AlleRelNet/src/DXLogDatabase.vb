' DXLogDatabase is a process-wide singleton over the DXLog SQLite file whose location comes from
' FilePathMgr. Building the instance starts an hourly maintenance timer and patches a legacy
' schema when an existing file reports version 0. It then creates the file if it is missing, runs
' the upgrade engine and finally opens the main connection. A lock-guarded shared flag records
' whether an instance is active: GetSingletonInstance sets it and Close clears it.
' CloseOldAndOpenOrCreateNewDb relies on Close having cleared the cached instance so that it can
' swap to a different file.
Imports System.Data.SQLite
Imports System.Threading
Imports NorveNix

Namespace AlleRel.Net

    Partial Public Class DXLogDatabase
        Inherits DBInterface

        ''' <summary>
        ''' Created in the constructor and disposed in Close, which stops the hourly callbacks.
        ''' </summary>
        Private _timer As Timer = Nothing


        Public Overrides ReadOnly Property LogicalDbName As String
            Get
                Return "DXLog Db"
            End Get
        End Property

        Public Overrides ReadOnly Property FolderPathUserDatabaseDDL As String
            Get
                Return FilePathMgr.FolderPathUserDXLogDatabaseDDL
            End Get
        End Property

        Public Overrides ReadOnly Property DBFileDetails As FilePathManagerBase.FileDetails
            Get
                Return FilePathMgr.DxLogDb
            End Get
        End Property


        ''' <summary>
        ''' Close resets this to Nothing, so the next GetSingletonInstance call builds a fresh
        ''' instance, possibly for a different file path.
        ''' </summary>
        Private Shared _dbInstance As DXLogDatabase = Nothing
        Private Shared ReadOnly GetSingletonInstanceSyncObject As New Object
        ''' <summary>
        ''' The lock lets only one thread run the constructor. The active flag is set only when a
        ''' new instance is created, not on later calls that return the cached one.
        ''' </summary>
        Shared Function GetSingletonInstance() As DXLogDatabase
            SyncLock GetSingletonInstanceSyncObject
                If _dbInstance Is Nothing Then
                    _dbInstance = New DXLogDatabase
                    SetIsDxLogDatabaseActive(True)
                End If
                Return _dbInstance
            End SyncLock
        End Function

        Private Sub New()
            Dim tcb As New TimerCallback(AddressOf Timer_OptimizeDatabaseNowAsNeeded)
            ' The value is 1000 × 60 × 60 = 3,600,000 ms. It is used as both due time and period,
            ' so the first run comes one hour after construction and later runs follow every hour.
            Const dueIn1Hour As Integer = 1000 * 60 * 60
            _timer = New Timer(tcb, Nothing, dueIn1Hour, dueIn1Hour)

            ' Tells UpgradeIfNeeded whether the file was just created (False) or was already there
            ' (True).
            Dim dbExisted As Boolean = True
            Try
                OnStartNew()
                Dim databaseUpgradeEngine As New DatabaseUpgradeEngine(Me)
                ' The legacy patch runs only for a file that already exists and reports version 0,
                ' and it runs before the upgrade engine sees the file. A file missing at this
                ' point skips the patch.
                If (DBFileDetails.Exists AndAlso (databaseUpgradeEngine.GetCurrentDBVersion() = 0)) Then
                    ModifyLegacySchemaOneLastTime()
                End If
                If (DBFileDetails.Exists = False) Then
                    ' Creates an empty file so that the upgrade engine and OpenSQLConnection have
                    ' something to work on.
                    SQLiteConnection.CreateFile(DBFileDetails.FilePath)
                    dbExisted = False
                End If
                databaseUpgradeEngine.UpgradeIfNeeded(dbExisted)
                ' A failed open only shows a message box; SetCacheSize and OnEndNew still run
                ' afterwards.
                If OpenSQLConnection(DBFileDetails.FilePath) = False Then
                    MsgBox("Could not open " & DBFileDetails.FilePath, MsgBoxStyle.Critical, "Can't Open Database")
                End If

                SetCacheSize(5000)
                OnEndNew()
            Catch ex As Exception
                HandleError(ex)
            End Try

        End Sub

        ''' <summary>
        ''' Called on a thread-pool thread by System.Threading.Timer once per hour. It runs the
        ''' database optimisation first and then truncates the telnet calls dictionary.
        ''' </summary>
        Private Sub Timer_OptimizeDatabaseNowAsNeeded()

            OptimizeDatabaseNowAsNeeded()
            TelnetCallsArray.GetInstance.TruncateDictionary()

        End Sub

        ''' <summary>
        ''' Clears the cached instance and the active flag first, pauses, and disposes the timer so
        ''' no new hourly callback is scheduled. Only after that does it close the base connection.
        ''' </summary>
        Public Overrides Sub Close()

            _dbInstance = Nothing
            SetIsDxLogDatabaseActive(False)
            sSleep(500)
            If _timer IsNot Nothing Then
                _timer.Dispose()
                _timer = Nothing
            End If

            MyBase.Close()

        End Sub

        Friend Function LogDataReader() As SQLiteDataReader
            ' Rows are filtered by the current contest's SQL where text, inserted verbatim through
            ' String.Format, and ordered by TS. The caller receives an open reader and is
            ' responsible for closing it.
            Return ExecuteQuery(String.Format("Select * from DxLog where {0} order by TS", Station.CurrentContestInstance.SQLWhereString))
        End Function

        Friend Sub CreateAndCopyStationRow()
            ' Acts only when this database lacks a Station table. It runs a Station query on
            ' AdminDb, closes that reader immediately, then calls Station.ToRow.
            If TableExists("Station") = False Then
                AdminDb.ExecuteQuery("Select * from Station").Close()
                Station.ToRow()
            End If
        End Sub

        Private Shared _isDxLogDatabaseActiveLockObject As New Object
        ''' <summary>
        ''' Read and written only under _isDxLogDatabaseActiveLockObject, so a reader on one thread
        ''' sees a complete update from another.
        ''' </summary>
        Private Shared _isDxLogDatabaseActive As Boolean = False
        Public Shared ReadOnly Property IsDxLogDatabaseActive() As Boolean
            Get
                SyncLock _isDxLogDatabaseActiveLockObject
                    Return _isDxLogDatabaseActive
                End SyncLock
            End Get
        End Property
        Private Shared Sub SetIsDxLogDatabaseActive(ByVal value As Boolean)
            SyncLock _isDxLogDatabaseActiveLockObject
                ' Traces both the new value and the old one before the old value is overwritten.
                CYRETECTracer.Information("DXLogDatabase.SetIsDxLogDatabaseActive: new value: {0}, old value {1}",
                                       value, _isDxLogDatabaseActive)
                _isDxLogDatabaseActive = value
            End SyncLock
        End Sub

        ''' <summary>
        ''' Closes and disposes the current global DXLogDb, if there is one, before repointing
        ''' FilePathMgr. Because Close has cleared _dbInstance, GetSingletonInstance then constructs
        ''' a new instance that opens, or creates, the new file.
        ''' </summary>
        Public Shared Sub CloseOldAndOpenOrCreateNewDb(filePath As String)
            If (DXLogDb IsNot Nothing) Then
                DXLogDb.Close()
                DXLogDb.Dispose()
                DXLogDb = Nothing
            End If
            FilePathMgr.ChangeDxLogDbName(filePath)
            DXLogDb = DXLogDatabase.GetSingletonInstance
            sSleep(200)
            GC.Collect()
        End Sub

        Private Sub ModifyLegacySchemaOneLastTime()
            ' The whole patch is skipped unless LegacySchemaOneLastTimeModificationIsNeeded is
            ' True.
            If LegacySchemaOneLastTimeModificationIsNeeded = False Then Exit Sub

            Dim reader As SQLiteDataReader = Nothing
            Dim dxDataConnection As SQLiteConnection = Nothing
            Try

                ' Uses its own connection because the instance's main connection is not open yet
                ' when the constructor calls this method.
                dxDataConnection = New SQLiteConnection("Data Source=" & DBFileDetails.FilePath, True)
                dxDataConnection.Open()

                Using command As New SQLiteCommand(dxDataConnection)
                    ' Both spellings of the contest name are deleted, in two separate statements.
                    command.CommandText = "delete from contest where name='DXSATELLIT'"
                    command.ExecuteNonQuery()
                End Using

                Using command As New SQLiteCommand(dxDataConnection)
                    command.CommandText = "delete from contest where name='DXSATELLITE'"
                    command.ExecuteNonQuery()
                End Using

                Using command As New SQLiteCommand(dxDataConnection)
                    ' IF NOT EXISTS turns this into a no-op when a Station table is already
                    ' present.
                    command.CommandText = _
                        "CREATE TABLE IF NOT EXISTS [Station] " + _
                        "([Call] NVARCHAR(20) NOT NULL, [Name] NVARCHAR(50), [Street1] NVARCHAR(50), " + _
                        "[Street2] NVARCHAR(50), [City] NVARCHAR(30), [State] NVARCHAR(8), " + _
                        "  [Zip] NVARCHAR(25), " + _
                        "  [Country] NVARCHAR(30), " + _
                        "  [GridSquare] NVARCHAR(8) DEFAULT 'Unknown', " + _
                        "  [LicenseClass] NVARCHAR(10) DEFAULT 'Unknown', [Latitude] FLOAT DEFAULT 0, " + _
                        "  [Longitude] FLOAT DEFAULT 0, " + _
                        "  [PacketNode] NVARCHAR(10) DEFAULT 'N/A', " + _
                        "  [ARRLSection] NVARCHAR(4), " + _
                        "  [Club] NVARCHAR(50), [IARUZone] SMALLINT DEFAULT 0, " + _
                        "  [CQZone] SMALLINT NOT NULL, " + _
                        "  [STXeq] NVARCHAR(50), " + _
                        "  [SPowe] NVARCHAR(20), " + _
                        "  [SAnte] NVARCHAR(30), " + _
                        "  [SAntH1] NVARCHAR(15), " + _
                        "  [SAntH2] NVARCHAR(15), " + _
                        "  [RoverQTH] NVARCHAR(10), " + _
                        "        PRIMARY KEY([Call]))"
                    command.ExecuteNonQuery()
                End Using

                Dim gotNewInSchema As Boolean
                Using command As New SQLiteCommand(dxDataConnection)
                    ' table_info returns one row per column, with the column name at index 1. The
                    ' column is added only when no row matches, so a repeated run does not hit a
                    ' duplicate-column error.
                    command.CommandText = "Pragma table_info('DXLog')"
                    reader = command.ExecuteReader
                    gotNewInSchema = False
                    Do While reader.Read
                        If reader.Item(1) = "NetBiosName" Then gotNewInSchema = True
                    Loop
                    reader.Close()
                    If gotNewInSchema = False Then
                        Using command2 As New SQLiteCommand(dxDataConnection)
                            command2.CommandText = "ALTER TABLE DXLog ADD COLUMN NetBiosName varchar (255)"
                            command2.ExecuteNonQuery()
                        End Using
                    End If
                End Using

                Using command As New SQLiteCommand(dxDataConnection)
                    command.CommandText = "Pragma table_info('DXLog')"
                    reader = command.ExecuteReader
                    gotNewInSchema = False
                    Do While reader.Read
                        If reader.Item(1) = "IsOriginal" Then gotNewInSchema = True
                    Loop
                    reader.Close()
                    If gotNewInSchema = False Then
                        Using command2 As New SQLiteCommand(dxDataConnection)
                            command2.CommandText = "ALTER TABLE DXLog ADD COLUMN IsOriginal Boolean"
                            command2.ExecuteNonQuery()
                        End Using
                    End If
                End Using


            Catch ex As Exception
                ' There is no explicit transaction, so statements that already ran stay applied
                ' when a later one throws. The remaining steps are skipped.
                HandleError(ex)
            Finally
                ' Runs on both success and failure: it closes the last reader, then closes and
                ' disposes the private connection.
                DBSupport.CloseSQLiteDataReader(reader)
                If dxDataConnection IsNot Nothing Then
                    If dxDataConnection.State <> ConnectionState.Closed Then
                        dxDataConnection.Close()
                    End If
                    dxDataConnection.Dispose()
                    dxDataConnection = Nothing
                End If

            End Try
        End Sub

    End Class

End Namespace
