Imports System.Data.SQLite

Namespace AlleRel.Net
''' <summary>
''' The SQLite query profiler (Tools, Enable SQLite DB profiling): every query the databases run
''' is counted, with its total and longest time, in a profiling database of its own, one row per
''' database and query text.
''' </summary>
Public Class SqliteDbProfiler

    Private Shared instance As SqliteDbProfiler
    Private Shared ReadOnly syncObject As New Object
    Private ReadOnly cnn As SQLiteConnection

    Private Sub New(ByVal filePath As String)
        cnn = New SQLiteConnection("Data Source=" & filePath, True)
        cnn.Open()
        Using cmd As New SQLiteCommand("CREATE TABLE IF NOT EXISTS QueryProfile (DatabaseName TEXT NOT NULL, Query TEXT NOT NULL, " &
                                       "Executions INTEGER NOT NULL DEFAULT 0, TotalMicroSeconds INTEGER NOT NULL DEFAULT 0, " &
                                       "MaxMicroSeconds INTEGER NOT NULL DEFAULT 0, LastRun TEXT, PRIMARY KEY (DatabaseName, Query))", cnn)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' The profiler writing into the file at filePath, opened (and its table made) on first use.
    ''' </summary>
    Public Shared Function GetInstance(ByVal filePath As String) As SqliteDbProfiler
        SyncLock syncObject
            If instance Is Nothing Then
                IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(filePath))
                instance = New SqliteDbProfiler(filePath)
            End If
            Return instance
        End SyncLock
    End Function

    ''' <summary>
    ''' Adds one run of sql on connection, which took elapsedMicroSeconds.
    ''' </summary>
    Public Sub ProfileQuery(ByVal connection As SQLiteConnection, ByVal sql As String, ByVal elapsedMicroSeconds As Long)
        Dim dbName As String = If(connection Is Nothing, "", IO.Path.GetFileName(connection.FileName))
        SyncLock syncObject
            Try
                Using cmd As New SQLiteCommand("INSERT OR IGNORE INTO QueryProfile (DatabaseName, Query) VALUES (@db, @sql)", cnn)
                    cmd.Parameters.AddWithValue("@db", dbName)
                    cmd.Parameters.AddWithValue("@sql", sql)
                    cmd.ExecuteNonQuery()
                End Using
                Using cmd As New SQLiteCommand("UPDATE QueryProfile SET Executions = Executions + 1, TotalMicroSeconds = TotalMicroSeconds + @us, " &
                                               "MaxMicroSeconds = MAX(MaxMicroSeconds, @us), LastRun = @ts WHERE DatabaseName = @db AND Query = @sql", cnn)
                    cmd.Parameters.AddWithValue("@us", elapsedMicroSeconds)
                    cmd.Parameters.AddWithValue("@ts", uTS(GMTNow()))
                    cmd.Parameters.AddWithValue("@db", dbName)
                    cmd.Parameters.AddWithValue("@sql", sql)
                    cmd.ExecuteNonQuery()
                End Using
            Catch ex As Exception
                ' Profiling must never stop the query it measures.
                LogError("SqliteDbProfiler.ProfileQuery: " & ex.Message, "", False)
            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' Closes the profiling database; the next query profiled opens it again.
    ''' </summary>
    Public Shared Sub Close()
        SyncLock syncObject
            If instance IsNot Nothing Then
                instance.cnn.Close()
                instance.cnn.Dispose()
                instance = Nothing
            End If
        End SyncLock
    End Sub

End Class
End Namespace
