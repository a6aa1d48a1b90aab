Imports System.Data.Common
Imports System.Data.SQLite
Imports System.IO
Imports NorveNix

Namespace AlleRel.Net
''' <summary>
''' Derived classes supply the three abstract properties and drive setup through OpenSQLConnection
''' and OnEndNew.
''' </summary>
Public MustInherit Class DBInterface
    Implements IDisposable

    ''' <summary>
    ''' Set by BeginTransaction and cleared by CommitTransaction, by RollbackTransaction, or by a
    ''' BeginTransaction whose catch runs. There is one flag per instance, so nested
    ''' BeginTransaction calls are not counted.
    ''' </summary>
    Private IsTransactionInProgress As Boolean = False 'flag to keep atomic the "transaction in progress" concept

    ''' <summary>
    ''' Recorded by OpenSQLConnection before the open is attempted, so it holds the requested path
    ''' even when opening fails. ExecuteNonQueryNewConnection reopens this path, and error reports
    ''' quote it.
    ''' </summary>
    Private _fileName As String = Nothing

    ''' <summary>
    ''' powers the cnn property below
    ''' </summary>
    Private _cnn As SQLiteConnection = Nothing

    ''' <summary>
    ''' Guards reads of the connection reference through cnn, and VacuumDatabaseNow holds it for its
    ''' whole run. Because the lock is reentrant, helpers that VacuumDatabaseNow calls on the same
    ''' thread still get through cnn.
    ''' </summary>
    Protected ReadOnly GetSqlConnectionSyncObject As Object = New Object

    ''' <summary>
    ''' Display name used in the defragment and optimize status and log messages.
    ''' </summary>
    Public MustOverride ReadOnly Property LogicalDbName As String

    Public MustOverride ReadOnly Property FolderPathUserDatabaseDDL As String

    ''' <summary>
    ''' ExecuteScalar and ExecuteWithoutCatchingErrors open its FilePath when asked for a separate
    ''' connection.
    ''' </summary>
    Public MustOverride ReadOnly Property DBFileDetails As FilePathManagerBase.FileDetails

    ''' <summary>
    ''' Protects cnn property through GetSqlConnectionSyncObject
    ''' </summary>
    Protected ReadOnly Property cnn As SQLiteConnection
        Get
            ' Only fetching the reference is locked; the statement then runs on the connection
            ' outside the lock.
            SyncLock GetSqlConnectionSyncObject
                Return _cnn
            End SyncLock

        End Get
    End Property

    Public ReadOnly Property FileName As String
        Get
            Return _fileName
        End Get
    End Property

    Public ReadOnly Property IsReady As Boolean
        Get
            Return _isReadyForUse
        End Get
    End Property

    ''' <summary>
    ''' Becomes True at the end of OnEndNew and False at the start of Close. LastInsertRowId and
    ''' AreAllDatabasesReady rely on it.
    ''' </summary>
    Protected _isReadyForUse As Boolean = False

    Protected Overridable Sub OnEndNew()
        EnsureSynchronousMode("Normal")
        EnsureCorrectJournalMode(Me)

        _isReadyForUse = True
    End Sub

    Protected Sub OnStartNew()
    End Sub

    Protected Function OpenSQLConnection(FileName As String) As Boolean
        _fileName = FileName
        ' Any failure while constructing or opening the connection is swallowed and shows up only
        ' as a False result, leaving the caller to decide what to do.
        Try
            _cnn = New SQLiteConnection("Data Source=" + FileName, True)
            _cnn.Open()
            Return True
        Catch ex As Exception

        End Try
        Return False
    End Function

    ''' <summary>
    ''' Run the given SQL string and follow it up with the parameter bindings to get a datatable. Catches "contraint exceptions", too.
    ''' </summary>
    ''' <param name="sqlString">String to run</param>
    ''' <param name="parameters">Parameters to bind in the string</param>
    ''' <returns></returns>
    Public Function GetDataTable(SQLString As String, parameters As List(Of SQLiteParameter)) As DataTable
        ' Runs a parameterized query and loads its rows into a new DataTable through the shared
        ' GetDataTable overload. The command and reader are released in Finally whether or not the
        ' load succeeds. On error, the returned table holds whatever was loaded before the
        ' failure, which may be nothing.
        Dim dt = New DataTable
        Dim cmd As SQLiteCommand = Nothing
        Dim rdr As SQLiteDataReader = Nothing
        Try
            Dim elapsedMicroSeconds As Long = 0
            Using trace = SqlitePerformanceTraceHelper.LogStart("GetDataTable: {0}", SQLString)
                cmd = New SQLiteCommand(SQLString, cnn)
                ' The list itself is required; passing Nothing fails at ToArray and is reported by
                ' the general catch.
                cmd.Parameters.AddRange(parameters.ToArray)
                rdr = cmd.ExecuteReader
                dt = GetDataTable(dt, rdr)
                ' Elapsed time is read inside the trace scope. It is handed to the profiler only
                ' after the scope closes, and only when the query completed.
                elapsedMicroSeconds = trace.ElapsedMicroSeconds
            End Using
            ProfileQueryIfEnabled(cnn, SQLString, elapsedMicroSeconds)
        Catch ex As ConstraintException
            ' Builds a diagnostic with the SQL and, for each row flagged with an error, its error
            ' text followed by every column as ['name': 'value'], for example ['Key':
            ' 'LastVacuumDateTime']['Value': '1'].
            Dim sb As New Text.StringBuilder
            sb.AppendLine("SQLString = " + SQLString)
            If dt IsNot Nothing AndAlso dt.HasErrors Then
                For Each row As DataRow In dt.GetErrors()
                    sb.AppendLine(row.RowError)
                    For Each col As DataColumn In dt.Columns
                        sb.AppendFormat("['{0}': '{1}']", col.ColumnName, row.ItemArray(dt.Columns(col.ColumnName).Ordinal))
                    Next
                Next
            End If
            SharedCode.HandleError(ex, "", sb.ToString, "")
        Catch ex2 As SQLiteException
            ' SQLite errors are reported with the SQL plus the numbered parameter list from
            ' SqlParamsToStringForTracing.
            SharedCode.HandleSqliteException(cnn, ex2, SqlParamsToStringForTracing(SQLString, parameters), "")
        Catch ex As Exception
            SharedCode.HandleError(ex, "", "SQLString = " + SqlParamsToStringForTracing(SQLString, parameters) + vbCrLf + "From: " + _fileName, "")
        Finally
            DBSupport.CloseSQLiteDataReader(rdr)
            DBSupport.DisposeSqliteCommand(cmd)
        End Try
        Return dt
    End Function

    Public Function GetDataTable(SQLString As String, Optional aDT As DataTable = Nothing) As DataTable
        ' Same flow as the parameterized overload, but with no bindings and an optional target
        ' table. When aDT is given, rows are loaded into it alongside whatever it already holds,
        ' and that same object is returned.
        Dim dt = New DataTable
        Dim cmd As SQLiteCommand = Nothing
        Dim rdr As SQLiteDataReader = Nothing
        If Not IsNothing(aDT) Then
            dt = aDT
        End If
        Try
            Dim elapsedMicroSeconds As Long = 0
            Using trace = SqlitePerformanceTraceHelper.LogStart("GetDataTable: {0}", SQLString)
                cmd = New SQLiteCommand(cnn)
                cmd.CommandText = SQLString
                rdr = cmd.ExecuteReader
                dt = GetDataTable(dt, rdr)
                elapsedMicroSeconds = trace.ElapsedMicroSeconds
            End Using
            ProfileQueryIfEnabled(cnn, SQLString, elapsedMicroSeconds)
        Catch ex As ConstraintException
            Dim sb As New Text.StringBuilder
            sb.AppendLine("SQLString = " + SQLString)
            If dt IsNot Nothing AndAlso dt.HasErrors Then
                For Each row As DataRow In dt.GetErrors()
                    sb.AppendLine(row.RowError)
                    For Each col As DataColumn In dt.Columns
                        sb.AppendFormat("['{0}': '{1}']", col.ColumnName, row.ItemArray(dt.Columns(col.ColumnName).Ordinal))
                    Next
                Next
            End If
            SharedCode.HandleError(ex, "", sb.ToString, "")
        Catch ex2 As SQLiteException
            ' Unlike the parameterized overload, error reports here carry only the SQL text, and
            ' the general catch does not add the file name.
            SharedCode.HandleSqliteException(cnn, ex2, SQLString, "")
        Catch ex As Exception
            SharedCode.HandleError(ex, "", "SQLString = " + SQLString, "")
        Finally
            DBSupport.CloseSQLiteDataReader(rdr)
            DBSupport.DisposeSqliteCommand(cmd)
        End Try
        Return dt
    End Function


    ''' <summary>
    ''' Workhorse method to fill data from a reader into a data table.
    ''' .Net drops columns not accepted by constraints as computed columns or indices
    ''' This causes columns to go missing from some datatables, looks like a Bug.
    ''' The best work-around is to explicitly add the desired columns to the datatable
    ''' before reading the datareader.
    ''' </summary>
    ''' <param name="dt"></param>
    ''' <param name="reader"></param>
    ''' <param name="explicitColumnsToAdd"></param>
    ''' <returns></returns>
    Public Shared Function GetDataTable(dt As DataTable, reader As SQLiteDataReader, Optional explicitColumnsToAdd As List(Of DataColumn) = Nothing) As DataTable
        ' A Nothing table is replaced by a new one, so the result is never Nothing.
        If dt Is Nothing Then
            dt = New DataTable
        End If
        ' Caller-supplied columns are added before loading only when no column of that name
        ' exists. For example, with an existing Id column and explicit columns Id and Name, only
        ' Name is added, and Load then fills both from reader columns of the same names.
        If Not IsNothing(explicitColumnsToAdd) Then
            For Each c As DataColumn In explicitColumnsToAdd
                If Not dt.Columns.Contains(c.ColumnName) Then
                    dt.Columns.Add(c)
                End If
            Next
        End If

        Try
            ' Load reads the reader to its end. A constraint failure raises ConstraintException,
            ' which is reported here with the rows marked in error, so the caller gets back the
            ' table as filled instead of the exception.
            dt.Load(reader)
        Catch ex As ConstraintException
            Dim sb As New Text.StringBuilder
            If dt IsNot Nothing AndAlso dt.HasErrors Then
                For Each row As DataRow In dt.GetErrors()
                    sb.AppendLine(row.RowError)
                    For Each col As DataColumn In dt.Columns
                        sb.AppendFormat("['{0}': '{1}']", col.ColumnName, row.ItemArray(dt.Columns(col.ColumnName).Ordinal))
                    Next
                Next
            End If
            SharedCode.HandleError(ex, "", sb.ToString, "")
        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        End Try
        Return dt
    End Function


    ''' <summary>
    ''' Marks a transaction as started and issues BEGIN on the shared connection. If the flag is
    ''' already set, it logs, then polls up to 20 times with 10 ms sleeps (about 200 ms) for another
    ''' caller to clear it. It logs again if the flag is still set, and proceeds either way.
    ''' </summary>
    Public Sub BeginTransaction()
        Try
            If IsTransactionInProgress Then
                SharedCode.LogError("Begin Transaction(): Transaction in progress", "", False)
                For i = 1 To 20
                    If Not IsTransactionInProgress Then
                        Exit For
                    End If
                    sSleep(10)
                Next
                If IsTransactionInProgress Then
                    SharedCode.LogError("Begin Transaction(): Previous transaction did not complete in 200 msec", "", False)
                End If
            End If
            ' The flag is raised before BEGIN is issued; the catch below lowers it again only when
            ' an exception escapes.
            IsTransactionInProgress = True
            ExecuteNonQuery("Begin Transaction")
        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
            IsTransactionInProgress = False
        End Try
    End Sub

    Public Sub CommitTransaction()
        ' The flag is cleared once the COMMIT call returns, whether or not the statement itself
        ' succeeded, because ExecuteNonQuery handles its own errors.
        ExecuteNonQuery("Commit Transaction")
        IsTransactionInProgress = False
    End Sub

    Public Sub RollbackTransaction()
        ' As with commit, the flag is cleared as soon as the ROLLBACK call returns.
        ExecuteNonQuery("Rollback Transaction")
        IsTransactionInProgress = False
    End Sub

    Friend Sub SetCacheSize(MinimumPages As Integer)
        ' Reads the database page count and sets the page cache to hold that many pages, with
        ' MinimumPages as the floor. On error it reports, and the cache stays as it was. The
        ' reader is closed in Finally.
        Dim reader As SQLiteDataReader = Nothing
        Dim Npages = 0
        Try
            'read the database for the current number of pages
            reader = ExecuteQuery("Pragma Page_Count")
            reader.Read()
            ' The cache is sized to the page count, but never below MinimumPages. For example, with
            ' MinimumPages 5000, 1200 pages gives 5000, and 8000 pages gives 8000.
            Npages = Max(CInt(Val(reader.Item("Page_Count"))), MinimumPages)
            ExecuteNonQuery("Pragma Cache_Size=" & Npages)
        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        Finally
            DBSupport.CloseSQLiteDataReader(reader)
        End Try
    End Sub

    ''' <summary>Very important method. Not only CLOSES the cnn object, but sets it to NOTHING. Another method will
    ''' reopen the database and properly setup a connection object.
    ''' </summary>
    Public Overridable Sub Close()
        ' The instance is marked not ready before anything else, so IsReady and LastInsertRowId
        ' reflect the close even if the rest fails or returns early.
        _isReadyForUse = False
        Try
            ' A second Close does nothing; isClosed is set only after the connection has been
            ' released.
            If isClosed Then
                Exit Sub
            End If
            If Not _cnn Is Nothing Then
                If Not _cnn.State = ConnectionState.Closed Then
                    OptimizeDatabaseNowAsNeeded()
                    _cnn.Close()
                End If
                _cnn.Dispose()
                ' With the field cleared, cnn returns Nothing from here on, so later helper calls
                ' fail inside their own Try until a new connection is opened.
                _cnn = Nothing
            End If
            isClosed = True
        Catch ex As Exception
            ' Failures are only logged, with the flattened exception. isClosed then stays False,
            ' so a later Close or Dispose tries again.
            LogError(String.Format("Close DB exception. FileName: {0}{1}Exception:{1}{2}", FileName, Environment.NewLine, SharedLib.FlattenExceptionForLogging(ex)), "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Run the SQLString file and expect no data back
    ''' </summary>
    ''' <param name="SQLString">String to execute</param>
    ''' <returns>return code from SQLIte subsystem</returns>
    Public Function ExecuteNonQuery(SQLString As String) As Integer
        ' Runs a statement with no bindings and returns the count of rows changed. On a reported
        ' error the result keeps its default of 0, whereas the parameterized overload returns -1.
        Dim cmd As SQLiteCommand = Nothing

        Try
            Dim elapsedMicroSeconds As Long = 0
            Using trace = SqlitePerformanceTraceHelper.LogStart("ExecuteNonQuery: {0}", SQLString)
                cmd = New SQLiteCommand(cnn)
                cmd.CommandText = SQLString
                ExecuteNonQuery = cmd.ExecuteNonQuery()
                elapsedMicroSeconds = trace.ElapsedMicroSeconds
            End Using
            ProfileQueryIfEnabled(cnn, SQLString, elapsedMicroSeconds)
        Catch ex2 As SQLiteException
            SharedCode.HandleSqliteException(cnn, ex2, SQLString, "")
        Catch ex As Exception
            SharedCode.HandleError(ex, "", "SQLString = " + SQLString + vbCrLf + "From: " + _fileName, "")
        Finally
            DBSupport.DisposeSqliteCommand(cmd)
        End Try
    End Function

    ''' <summary>
    ''' Delegates to ExecuteNonQueryWithoutCatchingErrors and turns any failure into a report plus
    ''' -1, so callers can tell a failure from a statement that changed 0 rows.
    ''' </summary>
    Public Function ExecuteNonQuery(SQLString As String, parameters As List(Of SQLiteParameter)) As Integer
        Try
            ExecuteNonQuery = ExecuteNonQueryWithoutCatchingErrors(SQLString, parameters)
        Catch ex As SQLiteException
            SharedCode.HandleSqliteException(cnn, ex, SqlParamsToStringForTracing(SQLString, parameters), "")
            Return -1
        Catch ex As Exception
            SharedCode.HandleError(ex, "", "SQLString = " + SqlParamsToStringForTracing(SQLString, parameters) + vbCrLf + "From: " + _fileName, "")
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' run the given SQL String and report the number of rows affected
    ''' </summary>
    ''' <param name="SQLString">String to execute</param>
    ''' <param name="parameters">parameter bind list</param>
    ''' <returns>return code from SQLite subsystem</returns>
    Public Function ExecuteNonQueryWithoutCatchingErrors(SQLString As String, parameters As List(Of SQLiteParameter)) As Integer
        ' Has no catch: exceptions from binding or executing reach the caller, while Finally still
        ' disposes the command. Only statements that completed are profiled.
        Dim cmd As SQLiteCommand = Nothing
        Try
            Dim elapsedMicroSeconds As Long = 0
            Using trace = SqlitePerformanceTraceHelper.LogStart("ExecuteNonQueryWithoutCatchingErrors: {0}", SQLString)
                cmd = New SQLiteCommand(SQLString, cnn)
                cmd.Parameters.AddRange(parameters.ToArray)
                ExecuteNonQueryWithoutCatchingErrors = cmd.ExecuteNonQuery()
                elapsedMicroSeconds = trace.ElapsedMicroSeconds
            End Using
            ProfileQueryIfEnabled(cnn, SQLString, elapsedMicroSeconds)
        Finally
            DBSupport.DisposeSqliteCommand(cmd)
        End Try
    End Function

    ''' <summary>
    ''' Run the given SQL String with the given parameters
    ''' If the SQL returns a scalar object, return it's value (such as a count, average or max) as integer
    ''' </summary>
    ''' <param name="SQLString"></param>
    ''' <param name="parameters"></param>
    ''' <returns></returns>
    Public Function ExecuteScalar(SQLString As String, parameters As List(Of SQLiteParameter), Optional catchAnyErrors As Boolean = True, Optional useNewSqlConnection As Boolean = False) As Object
        ' Runs a parameterized scalar query and converts the result with CInt, so whenever it
        ' returns, the Object holds an Integer, 0 after a reported error. With
        ' useNewSqlConnection, a private connection is opened on DBFileDetails.FilePath and closed
        ' in Finally. Otherwise the shared connection is borrowed and left open.
        Dim result As Integer
        Dim newConnection As SQLiteConnection = Nothing
        Dim cmd As SQLiteCommand = Nothing
        Try
            Dim elapsedMicroSeconds As Long = 0
            Using trace = SqlitePerformanceTraceHelper.LogStart("ExecuteNonQuery: {0}", SQLString)
                If useNewSqlConnection Then
                    newConnection = New SQLiteConnection("Data Source=" + DBFileDetails.FilePath, True)
                    newConnection.Open()
                Else
                    newConnection = cnn
                End If
                cmd = New SQLiteCommand(SQLString, newConnection)
                cmd.Parameters.AddRange(parameters.ToArray)
                result = CInt(cmd.ExecuteScalar)
                elapsedMicroSeconds = trace.ElapsedMicroSeconds
            End Using
            ProfileQueryIfEnabled(newConnection, SQLString, elapsedMicroSeconds)
        Catch ex As SQLiteException
            SharedCode.HandleSqliteException(newConnection, ex, SqlParamsToStringForTracing(SQLString, parameters), "")
        Catch ex As Exception
            If catchAnyErrors Then
                SharedCode.HandleError(ex, "", "SQLString = " + SqlParamsToStringForTracing(SQLString, parameters) + vbCrLf + "From: " + _fileName, "")
            Else
                ' With catchAnyErrors False, other exceptions, such as a value CInt cannot
                ' convert, go to the caller after Finally has cleaned up.
                Throw
            End If
        Finally
            DBSupport.DisposeSqliteCommand(cmd)

            ' Only a connection this call opened is closed and disposed.
            If useNewSqlConnection AndAlso newConnection IsNot Nothing Then
                If Not newConnection.State = ConnectionState.Closed Then
                    newConnection.Close()
                End If
                newConnection.Dispose()

                newConnection = Nothing
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Transform a given query string and list of parameters into a string
    ''' suitable for tracing or debugging
    ''' </summary>
    ''' <param name="SQLString">Query String</param>
    ''' <param name="parameters">Parameter collection</param>
    ''' <returns>String suitable for tracing or debugging queires</returns>
    Private Function SqlParamsToStringForTracing(SQLString As String, parameters As SQLiteParameterCollection) As String
        ' Formats the SQL followed by one line per parameter: index, name, DbType in parentheses,
        ' then value. For example, the lookup in TableExists gives its query, then a line starting
        ' '0: @tableName (' and ending with the upper-cased table name.
        Dim sb As New Text.StringBuilder
        For i As Integer = 0 To parameters.Count - 1
            Dim parm As SQLiteParameter = parameters.Item(i)
            sb.AppendFormat("{0}: {1} ({2}) = {3}{4}", i, parm.ParameterName, parm.DbType, parm.Value, Environment.NewLine)
        Next
        Return String.Format("{0}{1}{2}", SQLString, Environment.NewLine, sb.ToString)
    End Function
    ''' <summary>
    ''' Transform a given query string and list of parameters into a string
    ''' suitable for tracing or debugging
    ''' </summary>
    ''' <param name="SQLString"></param>
    ''' <param name="parameters"></param>
    ''' <returns></returns>
    Private Function SqlParamsToStringForTracing(SQLString As String, parameters As List(Of SQLiteParameter)) As String
        ' Same format for a List of parameters, as used by the helpers that take their bindings
        ' that way.
        Dim sb As New Text.StringBuilder
        For i As Integer = 0 To parameters.Count - 1
            Dim parm As SQLiteParameter = parameters.Item(i)
            sb.AppendFormat("{0}: {1} ({2}) = {3}{4}", i, parm.ParameterName, parm.DbType, parm.Value, Environment.NewLine)
        Next
        Return String.Format("{0}{1}{2}", SQLString, Environment.NewLine, sb.ToString)
    End Function

    ''' <summary>
    ''' Executes a non query SQL statement, igoring all errors
    ''' </summary>
    ''' <param name="SQLString"></param>
    ''' <returns></returns>
    Public Function ExecuteNonQueryIgnoringErrors(SQLString As String) As Integer
        ' Runs a statement and drops any failure without reporting it, returning 0 in that case.
        ' The command is still disposed, and a successful run is still profiled.
        Dim cmd As SQLiteCommand = Nothing
        Try
            Dim elapsedMicroSeconds As Long = 0
            Using trace = SqlitePerformanceTraceHelper.LogStart("ExecuteNonQueryIgnoringErrors: {0}", SQLString)
                cmd = New SQLiteCommand(cnn)
                cmd.CommandText = SQLString
                ExecuteNonQueryIgnoringErrors = cmd.ExecuteNonQuery()
                elapsedMicroSeconds = trace.ElapsedMicroSeconds
            End Using
            ProfileQueryIfEnabled(cnn, SQLString, elapsedMicroSeconds)
        Catch ex As Exception
            'Don't log errors
        Finally
            DBSupport.DisposeSqliteCommand(cmd)
        End Try
    End Function

    ''' <summary>
    ''' Run a given query and hand back the reader. 
    ''' </summary>
    ''' <param name="SQLString">Query to run</param>
    ''' <returns>Resultant reader status</returns>
    Public Function ExecuteQuery(SQLString As String) As SQLiteDataReader
        ' Returns an open reader positioned before the first row. The caller owns it and must
        ' close it, as the methods here do with DBSupport.CloseSQLiteDataReader in Finally. After
        ' a reported error it returns Nothing; callers in this class use the reader inside their
        ' own Try, so that case lands in their catch.
        Dim cmd As SQLiteCommand = Nothing
        Dim retval As SQLiteDataReader = Nothing

        Try
            Dim elapsedMicroSeconds As Long = 0
            Using trace = SqlitePerformanceTraceHelper.LogStart("ExecuteQuery: {0}", SQLString)
                cmd = New SQLiteCommand(cnn)
                cmd.CommandText = SQLString
                retval = cmd.ExecuteReader
                elapsedMicroSeconds = trace.ElapsedMicroSeconds
            End Using
            ProfileQueryIfEnabled(cnn, SQLString, elapsedMicroSeconds)
            Return retval
        Catch ex As Exception
            SharedCode.HandleError(ex, "", "SQLString = " + SQLString + vbCrLf + "From: " + _fileName, "")
        Finally
            DBSupport.DisposeSqliteCommand(cmd)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' run a given string with list of parameters and hand back the ready reader
    ''' </summary>
    ''' <param name="SQLString">String to run</param>
    ''' <param name="parameters">List of parameter bindings</param>
    ''' <returns>Resultant reader status</returns>
    Public Function ExecuteQuery(SQLString As String, parameters As List(Of SQLiteParameter)) As SQLiteDataReader
        ' Parameterized version with the same ownership rules; SQLite errors are reported with the
        ' bound values included.
        Dim cmd As SQLiteCommand = Nothing
        Dim retval As SQLiteDataReader = Nothing
        Try
            Dim elapsedMicroSeconds As Long = 0
            Using trace = SqlitePerformanceTraceHelper.LogStart("ExecuteQuery: {0}", SQLString)
                cmd = New SQLiteCommand(SQLString, cnn)
                cmd.Parameters.AddRange(parameters.ToArray)
                retval = cmd.ExecuteReader
                elapsedMicroSeconds = trace.ElapsedMicroSeconds
            End Using
            ProfileQueryIfEnabled(cnn, SQLString, elapsedMicroSeconds)
            Return retval
        Catch ex2 As SQLiteException
            SharedCode.HandleSqliteException(cnn, ex2, SqlParamsToStringForTracing(SQLString, parameters), "")
        Catch ex As Exception
            SharedCode.HandleError(ex, "", "SQLString = " + SqlParamsToStringForTracing(SQLString, parameters) + vbCrLf + "From: " + _fileName, "")
        Finally
            DBSupport.DisposeSqliteCommand(cmd)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Execute a given string and get a single scalar value (count, max, sum, avg, etc) back as string. Catches errors.
    ''' </summary>
    ''' <param name="SQLString">String to run with optional scalar value to return</param>
    ''' <returns>Scalar results of string, if any</returns>
    Public Function Execute(SQLString As String) As String
        ' Runs a statement and returns the scalar result as text. It returns an empty string when
        ' the scalar is Nothing or an error was handled, and a NULL value also comes back empty
        ' because DBNull converts to an empty string.
        Dim o As Object
        Dim cmd As SQLiteCommand = Nothing

        Try
            Dim elapsedMicroSeconds As Long = 0
            Using trace = SqlitePerformanceTraceHelper.LogStart("Execute: {0}", SQLString)
                cmd = New SQLiteCommand(cnn)
                cmd.CommandText = SQLString
                o = cmd.ExecuteScalar
                elapsedMicroSeconds = trace.ElapsedMicroSeconds
            End Using
            ProfileQueryIfEnabled(cnn, SQLString, elapsedMicroSeconds)
            If Not IsNothing(o) Then
                Return o.ToString
            End If
            Return ""
        Catch ex As Exception
            ' An error saying the file is not a database or is malformed shows a blocking critical
            ' dialog naming the file and sets the application-wide shutdown flag. A duplicate
            ' column error for Sector is dropped silently, so re-adding that column just returns
            ' an empty string. Everything else is reported.
            If ex.Message.Contains("not a database") Or ex.Message.Contains("malformed") Then
                MsgBox(_fileName + " has a problem! " & vbCrLf & vbCrLf & ex.Message & vbCrLf & vbCrLf + "Rename the file above before restarting CYRETEC Logger+", MsgBoxStyle.Critical, "Bad database - " & _fileName)
                CWIFMain.IsShuttingDown = True
            ElseIf ex.Message.Contains("duplicate column name: Sector") Then
                'Do nothing
            Else
                SharedCode.HandleError(ex, "", "SQLString = " + SQLString + vbCrLf + "From: " + _fileName, "")
            End If
        Finally
            DBSupport.DisposeSqliteCommand(cmd)
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Execute a given string and get a single scalar value (count, max, sum, avg, etc) back as string. Propagates exceptions to the caller.
    ''' </summary>
    ''' <param name="SQLString">String to run with optional scalar value to return</param>
    ''' <returns>Scalar results of string, if any</returns>
    Public Function ExecuteWithoutCatchingErrors(SQLString As String, Optional useNewSqlConnection As Boolean = False) As String
        ' Like Execute but with no catch: every exception reaches the caller after Finally
        ' disposes the command. When useNewSqlConnection is set, Finally also closes and disposes
        ' the private connection opened on DBFileDetails.FilePath. A Nothing scalar gives an empty
        ' string.
        Dim o As Object
        Dim newConnection As SQLiteConnection = Nothing
        Dim cmd As SQLiteCommand = Nothing
        Try
            Dim elapsedMicroSeconds As Long = 0
            Using trace = SqlitePerformanceTraceHelper.LogStart("Execute: {0}", SQLString)
                If useNewSqlConnection Then
                    newConnection = New SQLiteConnection("Data Source=" + DBFileDetails.FilePath, True)
                    newConnection.Open()
                Else
                    newConnection = cnn
                End If
                cmd = New SQLiteCommand(newConnection)
                cmd.CommandText = SQLString
                o = cmd.ExecuteScalar
                elapsedMicroSeconds = trace.ElapsedMicroSeconds
            End Using
            ProfileQueryIfEnabled(newConnection, SQLString, elapsedMicroSeconds)
            If Not IsNothing(o) Then
                Return o.ToString
            End If
        Finally
            DBSupport.DisposeSqliteCommand(cmd)

            If useNewSqlConnection AndAlso newConnection IsNot Nothing Then
                If Not newConnection.State = ConnectionState.Closed Then
                    newConnection.Close()
                End If
                newConnection.Dispose()

                newConnection = Nothing
            End If
        End Try
        Return ""
    End Function

    Public Function CommaDelimitedColumnNames(tablename As String) As String
        Dim rdr As SQLiteDataReader = Nothing
        Dim sb As New Text.StringBuilder
        Dim sqlStr As String = "" _
                + "Select m.name As table_name, " _
                + " p.cid As col_id, " _
                + " p.name As col_name, p.[notnull] As col_is_not_null From sqlite_master m" _
                + " Left OUTER JOIN pragma_table_info((m.name)) p" _
                + " On m.name <> p.name " _
                + " WHERE m.type = 'table' and m.name = @tableName" _
                + " ORDER BY table_name, col_id"
        ' The result is the column names in column order, joined by a comma and a line break: for
        ' a table with Key and Value it is 'Key,' followed by 'Value' on the next line. An unknown
        ' table gives an empty string because the WHERE clause leaves no rows.
        CommaDelimitedColumnNames = ""
        Try
            rdr = ExecuteQuery(sqlStr, New List(Of SQLiteParameter) From {New SQLiteParameter("@tableName", tablename)})
            ' If ExecuteQuery reported an error and returned Nothing, Read throws and the catch
            ' returns an empty string.
            While rdr.Read
                If sb.Length > 0 Then
                    sb.Append(",")
                    sb.Append(vbCrLf)
                End If
                sb.Append(rdr("col_name"))
            End While
            CommaDelimitedColumnNames = sb.ToString
        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
            CommaDelimitedColumnNames = ""
        Finally
            DBSupport.CloseSQLiteDataReader(rdr)
        End Try
    End Function

    ''' <summary>
    ''' run a query against the SQLString and get a DataSet back.
    ''' </summary>
    ''' <param name="SQLString">SQL Query to run</param>
    ''' <param name="TableName">name of table for the query (???why????)</param>
    ''' <returns>Resulting DataSet</returns>
    Public Function DataSetFor(SQLString As String, TableName As String) As DataSet
        ' Fills a DataSet from the query under the given table name; AddWithKey also brings
        ' primary key information into the schema. The DataSet is returned from inside the Using,
        ' and Finally disposes only the adapter. Nothing is returned after a reported error.
        Dim rdr As SQLiteDataAdapter = Nothing
        Try
            Dim elapsedMicroSeconds As Long = 0
            Using trace = SqlitePerformanceTraceHelper.LogStart("DataSetFor: {0}", SQLString)

                rdr = New SQLiteDataAdapter(SQLString, cnn)
                rdr.MissingSchemaAction = MissingSchemaAction.AddWithKey
                Dim DS As New DataSet
                rdr.Fill(DS, TableName)
                Return DS
            End Using
        Catch ex As SQLiteException
            SharedCode.HandleSqliteException(cnn, ex, SQLString, "")
        Catch ex As Exception
            SharedCode.HandleError(ex, "", "SQLString = " + SQLString + vbCrLf + "From: " + _fileName, "")
        Finally
            DBSupport.DisposeSqliteAdapter(rdr)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Inject changed rows in the given source datatable into the given SQLString
    ''' </summary>
    ''' <param name="SQLString">String to process - generally an UPDATE command</param>
    ''' <param name="dt">Datatable with values to inject</param>
    Public Sub UpdateFromDataTable(SQLString As String, ByRef dt As DataTable)
        ' Writes the added, changed and deleted rows of dt back in one transaction. The command
        ' builder derives the insert, update and delete statements from the schema of SQLString's
        ' result, so SQLString has to select from a single table with a primary key for updates
        ' and deletes to be generated.
        Dim rdr As SQLiteDataAdapter = Nothing
        Dim builder As SQLiteCommandBuilder = Nothing
        Try
            BeginTransaction()
            Using trace = SqlitePerformanceTraceHelper.LogStart("UpdateFromDataTable: {0}", SQLString)

                rdr = New SQLiteDataAdapter(SQLString, cnn)
                builder = New SQLiteCommandBuilder(rdr)
                ' On success the adapter accepts the changes in dt, so its rows become Unchanged.
                rdr.Update(dt)
            End Using
            CommitTransaction()
        Catch ex As SQLiteException
            RollbackTransaction()
            SharedCode.HandleSqliteException(cnn, ex, SQLString, "")
        Finally
            DBSupport.DisposeSqliteCommandBuilder(builder)
            DBSupport.DisposeSqliteAdapter(rdr)
        End Try
    End Sub

    ''' <summary>
    ''' get a row count for a given table
    ''' </summary>
    ''' <param name="aTableName">Table name to get count of</param>
    ''' <returns>count of rows</returns>
    Public Function RowCountForTable(aTableName As String) As Long
        Dim rdr As SQLiteDataReader = Nothing
        Try
            ' The name is spliced into the SQL as given, so it must be a valid table name.
            ' count(*) always yields one row; the method returns 0 when the query fails.
            rdr = ExecuteQuery("Select count(*) from " + aTableName)
            rdr.Read()
            If rdr.HasRows Then
                Return CLng(Val(rdr.Item(0)))
            End If
        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        Finally
            DBSupport.CloseSQLiteDataReader(rdr)
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Uses DELETE journaling when the user folder lies inside a cloud-synced folder and WAL
    ''' otherwise, changing the mode only when the current one differs. The comparison ignores case.
    ''' WAL keeps separate -wal and -shm files beside the database, while DELETE keeps committed
    ''' data in the single file.
    ''' </summary>
    Private Shared Sub EnsureCorrectJournalMode(db As DBInterface)
        If SharedLib.IsLocationInCloudFolder(FilePathMgr.FolderPathUser) Then
            If String.Compare(db.Execute("PRAGMA journal_mode"), "delete", True) <> 0 Then
                db.Execute("Pragma Journal_Mode=DELETE")
            End If
        Else
            If String.Compare(db.Execute("PRAGMA journal_mode"), "wal", True) <> 0 Then
                db.Execute("Pragma Journal_Mode=WAL")
            End If
        End If
    End Sub

    Public Sub VacuumMeOnNextStart()
        ' Flags the database in DBInfo for a VACUUM at a later start. It writes key
        ' VacuumMeOnNextStart, whose interpolated {1} inserts the literal 1, and the request time
        ' in UTC, formatted by the current culture. Both rows are replaced in one transaction,
        ' which rolls back and reports on an exception.
        Try
            BeginTransaction()
            ExecuteNonQuery($"REPLACE INTO DBInfo (Key, Value) VALUES ('VacuumMeOnNextStart', '{1}')")
            ExecuteNonQuery($"REPLACE INTO DBInfo (Key, Value) VALUES ('VacuumMeOnNextStartRequestDateTime', '{DateTime.UtcNow}')")
            CommitTransaction()
        Catch ex As Exception
            RollbackTransaction()
            HandleError(ex, "", "Could not update the DBInfo table. Rolled back transaction.", "")
        End Try
    End Sub

    ''' <summary>
    ''' Defragment the database immediately
    ''' </summary>
    Public Sub VacuumDatabaseNow()
        ' Holds the connection lock for the whole run, so other threads reading cnn wait until the
        ' VACUUM, the timestamp write and ANALYZE are done. This thread's own helper calls
        ' re-enter the lock.
        SyncLock GetSqlConnectionSyncObject
            If OpOrStationCall(False) = "N1MMTEST" Then
                Throw New Exception
            End If
            ' The elapsed time is logged in Finally even when a step throws.
            Dim stopWatch As Stopwatch = Stopwatch.StartNew
            Dim msg As String
            Try
                Using trace = PerformanceTraceHelper.LogStart("VacuumDatabase() for {0}", _fileName)

                    msg = $"'{LogicalDbName}' is being defragmented. Please wait..."
                    Dim mainForm As About = Nothing
                    If TryGetFormIfVisible(mainForm) Then
                        mainForm.SetTemporaryStatusMessage(msg)
                    End If
                    ShowStatusBoth(msg, False, False)

                    CYRETECTracer.Warning("A Vacuum of db {0} is requested. Running it now.", _fileName)
                    ' VACUUM runs before BeginTransaction because SQLite refuses to VACUUM inside
                    ' an open transaction. The timestamp row is written afterwards in its own
                    ' transaction.
                    ExecuteNonQuery("VACUUM")
                    Try
                        BeginTransaction()
                        ExecuteNonQuery($"REPLACE INTO DBInfo (Key, Value) VALUES ('LastVacuumDateTime', '{DateTime.UtcNow}')")
                        CommitTransaction()

                        ' The form's temporary message is cleared only on this success path;
                        ' ShowStatusBoth below resets the shared status either way.
                        If TryGetFormIfVisible(mainForm) Then
                            mainForm.SetTemporaryStatusMessage("")
                        End If
                    Catch ex As Exception
                        RollbackTransaction()
                        HandleError(ex, "", "Could not update the DBInfo table. Rolled back transaction.", "")
                    End Try

                    OptimizeDatabaseNow()

                    ShowStatusBoth("", False, False)
                End Using
            Finally
                LogError($"Database VACUUM for {LogicalDbName} ({stopWatch.ElapsedMilliseconds}ms).", "", False)
            End Try
        End SyncLock
    End Sub

    Private Sub OptimizeDatabaseNow()
        ' Refreshes planner statistics with ANALYZE, then runs ANALYZE sqlite_master, then records
        ' LastANALYZEDateTime in DBInfo in its own transaction. Both ANALYZE statements go through
        ' ExecuteNonQuery, so a failure there is reported and the timestamp is still written.
        Using trace = PerformanceTraceHelper.LogStart("OptimizeDatabaseNow() for {0}", _fileName)

            Dim msg = $"'{LogicalDbName}' is being optimized. Please wait..."
            Dim mainForm As About = Nothing
            If TryGetFormIfVisible(mainForm) Then
                mainForm.SetTemporaryStatusMessage(msg)
            End If
            ShowStatusBoth(msg, False, False)

            CYRETECTracer.Warning("A ANALYZE of db {0} is requested. Running it now.", _fileName)
            ExecuteNonQuery($"ANALYZE")
            ExecuteNonQuery($"ANALYZE sqlite_master")
            Try
                BeginTransaction()
                ExecuteNonQuery($"REPLACE INTO DBInfo (Key, Value) VALUES ('LastANALYZEDateTime', '{DateTime.UtcNow}')")
                CommitTransaction()

                If TryGetFormIfVisible(mainForm) Then
                    mainForm.SetTemporaryStatusMessage("")
                End If
            Catch ex As Exception
                RollbackTransaction()
                HandleError(ex, "", "Could not update the DBInfo table. Rolled back transaction.", "")
            End Try
        End Using
    End Sub

    Protected Sub OptimizeDatabaseNowAsNeeded()
        Dim stopwatch As Stopwatch = Stopwatch.StartNew
        Try
            Using trace = PerformanceTraceHelper.LogStart("OptimizeDatabaseNowAsNeeded() for {0}", _fileName)
                CYRETECTracer.Warning("A PRAGMA optimize of db {0} is requested. Running it now.", _fileName)
                ExecuteNonQuery("PRAGMA optimize")
                Try
                    BeginTransaction()
                    ExecuteNonQuery($"REPLACE INTO DBInfo (Key, Value) VALUES ('LastPRAGMA_optimizeDateTime', '{DateTime.UtcNow}')")
                    CommitTransaction()

                Catch ex As Exception
                    RollbackTransaction()
                    HandleError(ex, "", "Could not update the DBInfo table. Rolled back transaction.", "")
                End Try
            End Using
        Finally
            If stopwatch.ElapsedMilliseconds >= 50 Then
                Dim msg = $"'{LogicalDbName}' has been optimized ({stopwatch.ElapsedMilliseconds}ms)."
                LogError(msg, "", False)
                ShowStatusBoth(msg, False, False)
            End If
        End Try
    End Sub

    Protected Sub EnsureSynchronousMode(mode As String)
        Execute("PRAGMA synchronous = " + mode)
    End Sub

    ''' <summary>
    ''' see if a given column name exists in a given table
    ''' </summary>
    ''' <param name="aTableName">Table to check</param>
    ''' <param name="aColumnName">Column name to search for</param>
    ''' <returns></returns>
    Friend Function ColumnExists(aTableName As String, aColumnName As String)
        ' Declared without a return type, so callers receive the Boolean boxed as Object. It
        ' returns False without reading columns when TableExists finds no such table, and False
        ' after a reported error.
        Dim rdr As SQLiteDataReader = Nothing
        Dim sql As String
        ColumnExists = False
        Try
            If Not TableExists(aTableName) Then
                'Table does not exist so we can't have this column
                Return False
            End If
            sql = $"Pragma table_info({aTableName})"
            rdr = ExecuteQuery(sql)
            While rdr.Read
                ' Field 1 of each table_info row is the column name, compared case-insensitively,
                ' so 'sector' matches a column declared as Sector.
                If rdr(1).ToUpperInvariant = aColumnName.ToUpperInvariant Then
                    ColumnExists = True
                    Exit While
                End If
            End While
        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        Finally
            DBSupport.CloseSQLiteDataReader(rdr)
        End Try
    End Function

    Friend Function TableExists(aTableName As String) As Boolean
        Dim rdr As SQLiteDataReader = Nothing
        Dim sql As String
        Try
            ' Matches names case-insensitively by upper-casing both sides, so 'dbinfo' finds
            ' DBInfo. Only the presence of a row matters, and a reported error gives False.
            sql = "SELECT name FROM sqlite_master WHERE upper(name) = @tableName and type = 'table'"
            rdr = ExecuteQuery(sql, New List(Of SQLiteParameter) From {New SQLiteParameter("@tableName", aTableName.ToUpperInvariant)})
            Return rdr.HasRows
        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        Finally
            DBSupport.CloseSQLiteDataReader(rdr)
        End Try
        Return False
    End Function


    ''' <summary>
    ''' Execute the given sql outside the scope of an existing connection by creating a new one.
    ''' Used for executing VACUUM or other operations requiring a lock on the database 
    ''' </summary>
    ''' <param name="SQLString">The string to execute, generally VACUUM</param>
    ''' <returns>Integer representing SQLite return status</returns>
    Public Function ExecuteNonQueryNewConnection(SQLString As String) As Integer
        ' Opens a private connection on the path stored by OpenSQLConnection, runs one statement
        ' and lets Using close the connection. It returns the changed-row count, or -1 after a
        ' reported error. Because the connection is separate, the statement runs outside any
        ' transaction open on cnn.
        Using newConnection As New SQLiteConnection("Data Source=" + _fileName, True)
            Try
                newConnection.Open()
                Dim elapsedMicroSeconds As Long = 0
                Using trace = SqlitePerformanceTraceHelper.LogStart(SQLString)
                    Using cmd As New SQLiteCommand(newConnection)
                        cmd.CommandText = SQLString
                        ExecuteNonQueryNewConnection = cmd.ExecuteNonQuery()
                    End Using
                End Using
                'Note: No need to query the status as we will not get the
                'progress ticks on this thread while we are busy in VACUUM
            Catch ex As SQLiteException
                SharedCode.HandleSqliteException(newConnection, ex, SQLString, "")
                Return -1
            Catch ex As Exception
                SharedCode.HandleError(ex, "", "SQLString = " + SQLString, "")
                Return -1
            End Try
        End Using
    End Function

    Private Sub ProfileQueryIfEnabled(connection As SQLiteConnection, sql As String, elapsedMicroSeconds As Long)
        ' Profiling is opt-in; when the global switch is off, this check is the only cost per
        ' query.
        If Not IsSqliteDbProfilingEnabled Then
            Exit Sub
        End If
        SqliteDbProfilerInstance.ProfileQuery(connection, sql, elapsedMicroSeconds)
    End Sub

    ''' <summary>
    ''' Computed once per instance at construction: a file named DBAccessProfiling-&lt;application
    ''' version&gt;.s3db in the user diagnostics folder, so each application version profiles into
    ''' its own file.
    ''' </summary>
    Dim defaultProfilingDatabaseFilePath As String = Path.Combine(FilePathMgr.FolderPathUserDiagnostics, String.Format("{0}-{1}.{2}", "DBAccessProfiling", SharedLib.AppVersion(), "s3db"))
    Protected ReadOnly Property SqliteDbProfilerInstance As SqliteDbProfiler
        Get
            ' Each access asks SqliteDbProfiler.GetInstance for the profiler bound to that path.
            Return SqliteDbProfiler.GetInstance(defaultProfilingDatabaseFilePath)
        End Get
    End Property

    ''' <summary>
    ''' Set only by Close after the connection is released; Dispose and LastInsertRowId check it.
    ''' </summary>
    Private isClosed As Boolean = False
    ''' <summary>
    ''' Dispose of this database object, call Close
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Dispose skips Close once isClosed is set. A Close that failed part way leaves it False,
        ' so Dispose tries again.
        If Not isClosed Then
            Me.Close()
        End If
        GC.SuppressFinalize(Me)
    End Sub

    Public Shared Function AreAllDatabasesReady() As Boolean
        ' True only when all three global databases exist and are marked ready; a missing or
        ' closed one makes it False.
        Return (DXLogDb IsNot Nothing AndAlso DXLogDb.IsReady _
            AndAlso AdminDb IsNot Nothing AndAlso AdminDb.IsReady _
            AndAlso PacketDb IsNot Nothing AndAlso PacketDb.IsReady _
            )
    End Function

    Public Function LastInsertRowId() As Long
        ' Returns the rowid of the latest insert on the shared connection, or -1 when the
        ' connection is gone, closed or not yet ready. Inserts made through a separate connection
        ' do not show here.
        If cnn IsNot Nothing AndAlso Not isClosed AndAlso IsReady Then
            Return cnn.LastInsertRowId
        End If
        Return -1
    End Function


    Public Function BuildPreparedSQLiteCommand(sql As String, parameters As List(Of SQLiteParameter)) As SQLiteCommand
        ' The command is bound to the current shared connection and returned undisposed. The
        ' caller owns it and can run it repeatedly through ExecuteNonQueryPreparedSQLiteCommand,
        ' changing parameter values between runs. A Nothing parameter list throws here, since
        ' there is no catch.
        Dim command As New SQLiteCommand(sql, cnn)
        command.Parameters.AddRange(parameters.ToArray)
        Return command
    End Function

    Public Function ExecuteNonQueryPreparedSQLiteCommand(command As SQLiteCommand) As Integer
        ' Wraps the throwing variant, reporting failures with the command text and bound values
        ' and returning -1; the command is not disposed here.
        Try
            ExecuteNonQueryPreparedSQLiteCommand = ExecuteNonQueryPreparedSQLiteCommandWithoutCatchingErrors(command)
        Catch ex As SQLiteException
            SharedCode.HandleSqliteException(cnn, ex, SqlParamsToStringForTracing(command.CommandText, command.Parameters), "")
            Return -1
        Catch ex As Exception
            SharedCode.HandleError(ex, "", "SQLString = " + SqlParamsToStringForTracing(command.CommandText, command.Parameters) + vbCrLf + "From: " + _fileName, "")
            Return -1
        End Try
    End Function

    Public Function ExecuteNonQueryPreparedSQLiteCommandWithoutCatchingErrors(command As SQLiteCommand) As Integer

        ' Runs the caller's command as is, with no catch and no disposal; after a successful run,
        ' the timing is profiled against the shared connection.
        Dim elapsedMicroSeconds As Long = 0
        Using trace = SqlitePerformanceTraceHelper.LogStart("ExecuteNonQueryPreparedSQLiteCommandWithoutCatchingErrors: {0}", command.CommandText)

            ExecuteNonQueryPreparedSQLiteCommandWithoutCatchingErrors = command.ExecuteNonQuery()
            elapsedMicroSeconds = trace.ElapsedMicroSeconds
        End Using
        ProfileQueryIfEnabled(cnn, command.CommandText, elapsedMicroSeconds)
    End Function
End Class
End Namespace
