Imports System.Data.SQLite
Imports System.IO
Imports NorveNix
Imports System.Timers
Imports System.ComponentModel

Namespace AlleRel.Net
Public NotInheritable Class DatabaseUpgradeEngine
    Private ReadOnly db As DBInterface

    Public Sub New(db As DBInterface)
        MyBase.New()
        Me.db = db
    End Sub

    Public ReadOnly Property Database As DBInterface
        Get
            Return Me.db
        End Get
    End Property

    Public Function GetCurrentDBVersion() As Integer
        ' SQLite returns 0 here for a database whose user_version was never set, so on a fresh
        ' file every numbered script counts as newer.
        Return CInt(db.ExecuteScalar("pragma user_version", New List(Of SQLiteParameter), True, True))
    End Function

    Public Function TableExists(tableName As String) As Boolean
        Dim params As New List(Of SQLiteParameter)
        Dim sql As String = "SELECT count(name) FROM sqlite_master WHERE type = 'table' AND name = @name;"
        DBSupport.AddSqlParam(params, "@name", DbType.String, tableName)

        ' SQLite's default "=" on text is case-sensitive, so a differently cased table name gives
        ' False.
        Return CInt(db.ExecuteScalar(sql, params, False, True)) = 1
    End Function

    Public Sub BackupDatabaseFile()
        ' The backup sits beside the original as the path plus ".bkup-" and a local timestamp down
        ' to milliseconds; the copy does not overwrite, so an existing name raises an error.
        Dim newFilePathAndName = String.Format("{0}.{1}-{2}", db.DBFileDetails.FilePath, "bkup", DateTime.Now.ToString("yyyy-MM-dd-HH-mmssfff"))
        FileIO.FileSystem.CopyFile(db.DBFileDetails.FilePath, newFilePathAndName)
    End Sub

    ''' <summary>
    ''' Upgrades the database if there any upgrade files. Backup before upgrade is done by default
    ''' </summary>
    ''' <param name="backupBeforeUpgrade">defaults to true to backup before applying new migrations</param>
    Sub UpgradeIfNeeded(Optional backupBeforeUpgrade As Boolean = True)
        Dim upgradeNeeded As Boolean = False
        Dim path = Database.FolderPathUserDatabaseDDL
        Dim info As DirectoryInfo = New DirectoryInfo(path)
        ' The pattern asks for a 0 and three more characters before the underscore; a non-digit
        ' among them makes Integer.Parse below throw.
        Dim outFiles() As FileSystemInfo = info.GetFileSystemInfos("0???_*.sql", SearchOption.TopDirectoryOnly)
        ' Sort the files so we do add in order
        Dim OrderedFiles = outFiles.OrderBy(Function(fi) fi.Name)
        Dim fileList = OrderedFiles.ToArray()

        For Each D In fileList
            ' Remove(4) keeps the first four characters, so "0012_add.sql" gives version 12.
            Dim version As Integer = Integer.Parse(D.Name.Remove(4))
            Dim currentVersion As UInteger = CUInt(GetCurrentDBVersion())

            If version > currentVersion Then
                upgradeNeeded = True
            End If
        Next


        ' The backup is made only when at least one file is newer, and only once for the whole
        ' run.
        If upgradeNeeded Then
            If backupBeforeUpgrade Then
                BackupDatabaseFile()
            End If

            For Each DD In OrderedFiles.ToArray()
                Dim version As Integer = Integer.Parse(DD.Name.Remove(4))
                ' Read again for every file so that a version set by the previous script decides
                ' whether this one still runs.
                Dim currentVersion As UInteger = CUInt(GetCurrentDBVersion())

                If version > currentVersion Then
                    ApplySingleDBFile(DD, CInt(currentVersion), version)
                End If
            Next
        End If
    End Sub

    ''' <param name="sqlFile">to get sql from</param>
    ''' <param name="currentDBVersionFromDB">From PRAGMA user_version. version BEFORE migrations are applied</param>
    ''' <param name="migrationFileVersionNumber">version file is latest migration file version that will be applied</param>
    Private Sub ApplySingleDBFile(sqlFile As FileSystemInfo, currentDBVersionFromDB As Integer, migrationFileVersionNumber As Integer)
        ' Set to empty first so the error report below can show whatever had been built before a
        ' failure.
        Dim rawSql As String = ""
        Dim bindableSql As String = ""
        Dim logString As String = ""

        Try
            ' Create your own handle on the file such that you can open it with "ReadWrite" sharing.
            Using fileStream As New FileStream(sqlFile.FullName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Using sr As New StreamReader(fileStream)
                    rawSql = sr.ReadToEnd()
                End Using
            End Using

            Dim tempStatusMsg = String.Format("'{0}' is being upgraded. Please wait...", db.LogicalDbName)
            ' When the form is visible this becomes now and the wait below keeps the message up at
            ' least one second: a script taking 300 ms leaves a 700 ms sleep. If the form only
            ' appears after the script, the start two seconds back makes that sleep 0.
            Dim earliestEndTime As Date = Date.UtcNow.AddSeconds(-2)
            Dim f As About = Nothing
            If TryGetFormIfVisible(f) Then
                earliestEndTime = Date.UtcNow
                f.SetTemporaryStatusMessage(tempStatusMsg)
            End If


            logString = String.Format("Program version: {0}  Database: {1}  Before version: {2}  After version: {3}  File: {4}.",
                                SharedLib.AppVersion, Database.LogicalDbName, currentDBVersionFromDB, migrationFileVersionNumber, sqlFile.FullName)
            ' Apostrophes are stripped so the log text can sit inside the single-quoted SQL
            ' literal it is placed in next.
            logString = logString.Replace("'", "")
            ' Every "'{0}');" marker in the script gets the log text inside its quotes; a script
            ' without the marker runs unchanged.
            bindableSql = rawSql.Replace("'{0}');", String.Format("'{0}');", logString))

            Database.ExecuteWithoutCatchingErrors(bindableSql, True)

            If TryGetFormIfVisible(f) Then
                CW.sSleep(CLng(Math.Max(0.0, (earliestEndTime.AddMilliseconds(1000) - Date.UtcNow).TotalMilliseconds)))
                f.SetTemporaryStatusMessage("")
            End If

            Application.DoEvents()

        Catch sqlEx As SQLiteException
            ' Index {3} is the newline. A database error is reported and rethrown, so no later
            ' file is applied.
            HandleSqliteException(Nothing, sqlEx, "", String.Format("raw sql: {3}{0}{3}log String: {3}{1}{3} sql string: {3}{2}{3}", rawSql, logString, bindableSql, Environment.NewLine))
            Throw
        Catch ex As Exception
            ' Errors other than SQLiteException are passed to HandleError and not rethrown in this
            ' method, so UpgradeIfNeeded goes on to the next file.
            HandleError(ex, "", "", "")
        End Try
    End Sub
End Class
End Namespace
