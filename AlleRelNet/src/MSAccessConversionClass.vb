' Copies the contents of a Jet (.mdb) database into the DXLogDb, AdminDb and CYRONEXDb databases,
' one table at a time. TryMigrateAllTablesFromMdbFile is the entry point: it stores the file path,
' runs TryDBVersionCheck, then the table groups, and each group calls MigrateTable once per table.
' MigrateTable reads the whole source table over OLE DB, patches DXLog rows and drops rows with
' repeated keys through RemoveDuplicateRows, then empties the target table and inserts the rows.
' Problems are collected in two ConversionLog instances, one for errors and one for warnings;
' these are cleared at the start and end of every conversion, and they decide the result and the
' message shown.
Imports System.Data.OleDb
Imports System.IO
Imports System.Text
Imports AlleRel
Imports AlleRel.lookupstuff
Imports AlleRel.SharedCode
Imports AlleRel.AlleRelCommon

Namespace AlleRel.Net
Public Class MSAccessConversionClass

    ''' <summary>
    ''' Set by TryMigrateAllTablesFromMdbFile before any connection is made, and read by
    ''' TryDBVersionCheck and MigrateTable to build their connection strings.
    ''' </summary>
    Private _mdbFilePath As String
    Private Property mdbFilePath() As String
        Get
            Return Me._mdbFilePath
        End Get
        Set(value As String)
            Me._mdbFilePath = value
        End Set
    End Property
    ''' <summary>
    ''' Replaces the contents of the target table in DB with every row of the same-named source
    ''' table. primaryKeyColumnNames is used to find DXLOG duplicates and to label rows in error
    ''' reports. Any failure is logged to errorConversionLog and rethrown, so the caller's remaining
    ''' tables are skipped.
    ''' </summary>
    Private Sub MigrateTable(TableName As String,
                             DB As DBInterface,
                             primaryKeyColumnNames As String())

        Dim mdbConnection = New OleDbConnection()
        Dim connString As String = ""

        ShowStatus(String.Format("Migrating table '{0}'...", TableName), False, False, 1, False)

        ' Lets the UI repaint the status text between tables, because the migration runs on the
        ' calling thread.
        Application.DoEvents()

        ' The path is wrapped in quotes so that a path containing spaces or semicolons stays one
        ' Data Source value.
        connString = String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=""{0}"";User ID=Admin;Password=;",
                                   mdbFilePath)

        Dim OldTableAdapter As OleDbDataAdapter = Nothing
        Try
            mdbConnection.ConnectionString = connString
            mdbConnection.Open()

            Dim TableData = New DataTable(TableName)

            Try
                Dim sql As String = "Select * from " & TableName
                OldTableAdapter = New OleDbDataAdapter(sql, mdbConnection)
                ' Without this, Fill would mark each row Unchanged. Keeping the rows Added leaves
                ' them as pending inserts when the table is handed to UpdateFromDataTable.
                OldTableAdapter.AcceptChangesDuringFill = False
                OldTableAdapter.Fill(TableData)

                ' The comparison is upper-cased, so the caller's "DXLog" matches "DXLOG".
                Select Case TableName.ToUpperInvariant()

                    Case "DXLOG"

                        ' The DXLOG table on CYRETEC Logger Classic does not have an AutoID.

                        TableData.Columns.Add("NetBiosName")
                        ' New columns default to String and start empty for every row. IsOriginal
                        ' and NetBiosName are filled later by MigrateDXLogTables with one UPDATE.
                        TableData.Columns.Add("IsOriginal")
                        TableData.Columns.Add("ID")
                        TableData.Columns.Add("CLAIMEDQSO")

                        ' Give each row a new GUID ID
                        For Each existingrow As DataRow In TableData.Rows
                            ' The column was added as "ID". DataColumnCollection falls back to a
                            ' case-insensitive name match, so "Id" finds it.
                            existingrow("Id") = Guid.NewGuid().ToString("N")
                            existingrow("CLAIMEDQSO") = 1
                        Next

                        ' We need to remove any duplicate rows that would collide due
                        ' to the primary key(s) for the table.
                        RemoveDuplicateRows(TableData, primaryKeyColumnNames)

                    ' All other tables are copied as read. No duplicate check runs for them, so
                    ' their key names only feed the row-error report below.
                    Case Else

                End Select

                ' Remove any pre-existing data (to prevent any primary key collisions)
                DB.ExecuteNonQuery("Delete From " & TableName)

                ' Finally insert the existing data into the new table
                DB.UpdateFromDataTable("SELECT * FROM " & TableName, TableData)

            Catch ex As OleDbException
                ' Provider errors carry no row detail, so only the message is logged. The rethrow
                ' lets TryMigrateAllTablesFromMdbFile show the accumulated log text.
                errorConversionLog.AppendToStatusStrings($"{ex.Message}{Environment.NewLine}")
                Throw
            Catch ex As Exception

                ' Row errors are reported twice in different forms: the display text gets only the
                ' key columns of each failed row, and the log text gets every column value.
                If TableData.HasErrors Then
                    Dim sbError As StringBuilder = New StringBuilder
                    Dim sbRowValues As StringBuilder = New StringBuilder

                    For Each row As DataRow In TableData.GetErrors()
                        sbError.Clear()
                        sbRowValues.Clear()
                        For Each PrimaryKeyColumnName As String In primaryKeyColumnNames
                            ' Key names not present in the table are skipped, so a missing key
                            ' column does not throw while the report is being built.
                            If (TableData.Columns.Item(PrimaryKeyColumnName) IsNot Nothing) Then
                                sbError.AppendFormat("['{0}': '{1}']",
                                                     PrimaryKeyColumnName,
                                                     row.ItemArray(TableData.Columns.Item(PrimaryKeyColumnName).Ordinal))
                            End If
                        Next
                        For Each column As DataColumn In TableData.Columns
                            sbRowValues.AppendFormat("['{0}': '{1}']",
                                                     column.ColumnName,
                                                     row.ItemArray(TableData.Columns.Item(column.ColumnName).Ordinal))
                        Next

                        errorConversionLog.AppendToStatusStrings($"Row error: '{row.RowError}'{Environment.NewLine}{sbError}{Environment.NewLine}",
                                                                 $"Row error: '{row.RowError}'{Environment.NewLine}{sbRowValues}{Environment.NewLine}")
                    Next
                End If

                Throw
            End Try
        Finally
            ' Each table opens and closes its own connection, so nothing is held open between
            ' MigrateTable calls.
            If OldTableAdapter IsNot Nothing Then
                OldTableAdapter.Dispose()
                OldTableAdapter = Nothing
            End If

            mdbConnection.Close()
            mdbConnection.Dispose()
            mdbConnection = Nothing
        End Try

    End Sub
    ''' <summary>
    ''' Returns False, after writing the reason to errorConversionLog, when the platform is wrong,
    ''' the file cannot be read, or the stored DBVersion is too low. A missing DBVersion row passes
    ''' the check. Because the reason is logged, the caller's HasErrors is then True.
    ''' </summary>
    Private Function TryDBVersionCheck() As Boolean
        ' Jet's OLE DB provider is a part of Windows: elsewhere a connection can't even be made (and
        ' the runtime's half-made one ends the program when it is collected), so nothing is converted.
        If Environment.OSVersion.Platform <> PlatformID.Win32NT Then
            errorConversionLog.AppendToStatusStrings($"OLE DB (Microsoft Access) is not available on this system.{Environment.NewLine}")
            Return False
        End If
        Dim mdbConnection = New OleDbConnection()
        Dim connString As String = ""
        Dim cmd As New OleDbCommand

        connString = String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=""{0}"";User ID=Admin;Password=;", mdbFilePath)
        Dim sr As OleDbDataReader
        Dim OldTableAdapter As OleDbDataAdapter = Nothing
        Try
            mdbConnection.ConnectionString = connString
            mdbConnection.Open()

            cmd.Connection = mdbConnection
            cmd.CommandText = "Select * from Lookup where Key='DBVersion'"

            sr = cmd.ExecuteReader
            If sr.Read Then
                ' For example, a stored 13990000 is rejected and 14000000 passes. The value is
                ' converted with CInt, so a non-numeric entry throws and ends up in the general
                ' Catch below.
                If CInt(sr.Item("Abbreviation")) < 14000000 Then
                    errorConversionLog.AppendToStatusStrings($"Cannot migrate database.  You must first upgrade it by opening it with version 14.00.00 or newer of CYRETEC Logger Classic {Environment.NewLine}")
                    Return False
                End If
            End If

        Catch ex As OleDbException
            errorConversionLog.AppendToStatusStrings($"{ex.Message}{Environment.NewLine}")
            Return False
        Catch ex As Exception
            ' Unexpected errors are also passed to HandleError; the message is still logged here
            ' so the conversion reports failure.
            HandleError(ex, "", "", "")
            errorConversionLog.AppendToStatusStrings($"{ex.Message}{Environment.NewLine}")
            Return False
        Finally
            If OldTableAdapter IsNot Nothing Then
                OldTableAdapter.Dispose()
                OldTableAdapter = Nothing
            End If

            mdbConnection.Close()
            mdbConnection.Dispose()
            mdbConnection = Nothing
        End Try

        Return True

    End Function
    ''' <summary>
    ''' Returns True when no error text was logged, even if warnings were shown. IsSkipAdmin leaves
    ''' the admin tables untouched and migrates only the DXLog group.
    ''' </summary>
    Public Function TryMigrateAllTablesFromMdbFile(mdbFilePath As String,
                                                   Optional ByVal IsSkipAdmin As Boolean = False) As Boolean

        ' Both logs are emptied first, so the text shown belongs to this file only. The Finally
        ' block empties them again.
        Me.errorConversionLog.ClearConversionStatus()
        Me.warningConversionLog.ClearConversionStatus()

        Try
            ' Me is needed because the parameter has the same name and would otherwise shadow the
            ' property.
            Me.mdbFilePath = mdbFilePath

            If TryDBVersionCheck() Then
                MigrateDXLogTables()
                If Not IsSkipAdmin Then MigrateAdminTables()
            End If

            ShowStatus(String.Empty, False, False, 1, False)
            Application.DoEvents()

            ' Errors take precedence: when both logs hold text, only the error log is shown and
            ' the method returns False.
            If Me.HasErrors Then
                MsgBox($"{Environment.NewLine}{errorConversionLog.DisplayText}")
                LogError($"MDB file import failed: {Environment.NewLine}{errorConversionLog.LogText}", "", False)
                Return False
            ElseIf Me.HasWarnings Then
                MsgBox($"{Environment.NewLine}{warningConversionLog.DisplayText}")
                LogError($"MDB file import succeeded with warnings: {Environment.NewLine}{warningConversionLog.LogText}", "", False)
            End If

            ' Consider the conversion successful if no error conversion log  exists.
            Return True

        Catch ex As Exception
            ' An exception thrown by MigrateTable already left its detail in the error log. That
            ' text is preferred, and the exception message is used only when the log is empty.
            Dim exceptionText = Me.errorConversionLog.DisplayText

            If String.IsNullOrWhiteSpace(exceptionText) Then
                exceptionText = ex.Message
            End If

            MsgBox($"{Environment.NewLine}{exceptionText}")
            LogError($"MDB file import failed {ex.ToString()}{Environment.NewLine}{errorConversionLog.LogText}", "", False)
            Return False
        Finally
            ' Clean up any transient resources created by the Conversion functions.
            Me.errorConversionLog.ClearConversionStatus()
            Me.warningConversionLog.ClearConversionStatus()
        End Try

    End Function

    Private Sub MigrateDXLogTables()

        ' DXLog rows are de-duplicated on the pair TS and Call before the insert.
        MigrateTable("DXLog", DXLogDb, New String() {"TS", "Call"})
        ' Single quotes in the host name are doubled so that the name stays a valid SQL string
        ' literal. The UPDATE stamps every DXLog row, including those just copied.
        DXLogDb.ExecuteNonQuery($"Update dxlog set NetbiosName='{Utility.LocalHostName().Replace("'", "''")}', IsOriginal=1 ")

        MigrateTable("Contest", DXLogDb, New String() {"Name"})

        ' After Contest is copied, its table is rebuilt inside one transaction: rows are saved to
        ' a temporary table, the table is recreated with the schema below, and the rows are copied
        ' back. Only the eleven listed columns survive the rebuild.
        DXLogDb.ExecuteNonQuery("BEGIN TRANSACTION;")

        DXLogDb.ExecuteNonQuery("CREATE TEMPORARY TABLE Tbackup(Name, DisplayName, CabrilloName, Mode, DupeType,Multiplier1Name,Multiplier2Name,Multiplier3Name,Period,PointsPerContact, CabrilloVersion);")
        DXLogDb.ExecuteNonQuery("INSERT INTO Tbackup SELECT Name, DisplayName, CabrilloName, Mode, DupeType,Multiplier1Name,Multiplier2Name,Multiplier3Name,Period,PointsPerContact, CabrilloVersion FROM Contest;")
        DXLogDb.ExecuteNonQuery("DROP TABLE Contest;")
        Dim MySQL As String = "CREATE TABLE Contest (Name NVARCHAR(10)  NOT NULL PRIMARY KEY,DisplayName NVARCHAR(50)  NULL,CabrilloName NVARCHAR(15)  NOT NULL,Mode NVARCHAR(6)  NOT NULL,DupeType SMALLINT DEFAULT '''''''0''''''' NULL,Multiplier1Name NVARCHAR(15) DEFAULT '''''''''''''''N/A''''''''''''''' NULL,Multiplier2Name NVARCHAR(15) DEFAULT '''''''''''''''N/A''''''''''''''' NULL,Period INT DEFAULT '''''''2''''''' NOT NULL,PointsPerContact INT DEFAULT '''''''0''''''' NULL,Multiplier3Name NVARCHAR(15)  NULL,CabrilloVersion NVARCHAR(20)  NULL);"
        DXLogDb.ExecuteNonQuery(MySQL)
        DXLogDb.ExecuteNonQuery("INSERT INTO Contest (Name, DisplayName, CabrilloName, Mode, DupeType,Multiplier1Name,Multiplier2Name,Multiplier3Name,Period,PointsPerContact, CabrilloVersion) SELECT Name, DisplayName, CabrilloName, Mode, DupeType,Multiplier1Name,Multiplier2Name,Multiplier3Name,Period,PointsPerContact, CabrilloVersion FROM Tbackup;")
        DXLogDb.ExecuteNonQuery("DROP TABLE Tbackup;")

        DXLogDb.ExecuteNonQuery("COMMIT;")
        ' ContestInstance and Station are migrated after the rebuild, so they are copied into
        ' their tables as they already exist.
        MigrateTable("ContestInstance", DXLogDb, New String() {"ContestID"})
        MigrateTable("Station", DXLogDb, New String() {"Call"})

    End Sub

    ''' <summary>
    ''' Each admin table is cleared and reloaded. A failure in one table stops the rest, because
    ''' MigrateTable rethrows.
    ''' </summary>
    Private Sub MigrateAdminTables()

        MigrateTable("Antennas", AdminDb, New String() {"Code"})
        MigrateTable("BandModeFrequency", AdminDb, New String() {"RadioNr", "Mode", "Frequency"})
        MigrateTable("CTYDAT", AdminDb, New String() {"MasterPrefix"})
        MigrateTable("CtyPrefix", AdminDb, New String() {"MasterPrefix"})
        MigrateTable("Lookup", AdminDb, New String() {"AutoNR"})
        MigrateTable("Prefixes", AdminDb, New String() {"Prefix", "MasterPrefix"})
        MigrateTable("Settings", AdminDb, New String() {"Keyy"})

    End Sub

    Private Sub MigrateCYRONEX_CallsTable()

        MigrateTable("Callsign", CYRONEXDb, New String() {""})

    End Sub

    ''' <summary>
    ''' A row's key is built by joining its key values, each followed by "--". For example, TS=A and
    ''' Call=K1 give "A--K1--". The first row with a key is kept and each later row with the same
    ''' key is removed. Returns how many rows were removed.
    ''' </summary>
    Private Function RemoveDuplicateRows(ByVal dt As DataTable,
                                         ByVal primaryKeyColumnNames As String()) As Integer 'Returns number of duplicate rows removed

        Dim duplicates As New List(Of DataRow) ' Duplicate rows to remove
        Dim duplicateValueHash As New HashSet(Of String) ' Prevent duplicate matches
        Dim duplicateValueBuilder As New StringBuilder ' String builder for coparison string

        For Each row As DataRow In dt.Rows
            duplicateValueBuilder.Clear()

            For Each PrimaryKeyColumnName As String In primaryKeyColumnNames
                Dim theColumn = dt.Columns(PrimaryKeyColumnName)
                duplicateValueBuilder.Append(row.ItemArray(dt.Columns.Item(PrimaryKeyColumnName).Ordinal))
                duplicateValueBuilder.Append("--")
            Next

            Dim duplicateValue As String = duplicateValueBuilder.ToString()

            If duplicateValueHash.Contains(duplicateValue) Then
                duplicates.Add(row)
            Else
                duplicateValueHash.Add(duplicateValue)
            End If
        Next row

        Dim conversionStatus = $"As part of the conversion, we found and removed {duplicates.Count} duplicate row(s) in table '{dt.TableName}'.{Environment.NewLine}"

        Dim messageStringBuilder As StringBuilder = New StringBuilder()

        messageStringBuilder.Append(conversionStatus)

        ' Rows are removed only after the scan ends, because removing from dt.Rows during its For
        ' Each would invalidate the enumerator.
        For Each duplicateRow As DataRow In duplicates
            For Each column As DataColumn In dt.Columns
                messageStringBuilder.AppendFormat("['{0}': '{1}']", column.ColumnName, duplicateRow.ItemArray(dt.Columns(column.ColumnName).Ordinal))
            Next
            messageStringBuilder.Append(Environment.NewLine)

            dt.Rows.Remove(duplicateRow)
        Next duplicateRow

        ' A warning is logged only when rows were removed. The display gets the count, and the log
        ' gets the count plus every column of each removed row.
        If duplicates.Count > 0 Then
            warningConversionLog.AppendToStatusStrings(conversionStatus, messageStringBuilder.ToString())
        End If

        Return duplicates.Count
    End Function

    Private errorConversionLog As ConversionLog = Nothing
    Private warningConversionLog As ConversionLog = Nothing

    Public Sub New()
        errorConversionLog = New ConversionLog()
        warningConversionLog = New ConversionLog()
    End Sub

    ''' <summary>
    ''' Holds two parallel texts: a short one for the message box and a fuller one for LogError.
    ''' Whether a conversion failed or warned is judged on the display text alone.
    ''' </summary>
    Private Class ConversionLog

        Friend ReadOnly Property DisplayText As String
            Get
                Return stringBuilderForDisplay.ToString()
            End Get
        End Property

        Friend ReadOnly Property LogText As String
            Get
                Return stringBuilderForLog.ToString()
            End Get
        End Property

        Friend Sub New()
            stringBuilderForDisplay = New StringBuilder()
            stringBuilderForLog = New StringBuilder()
        End Sub

        Friend Sub ClearConversionStatus()
            stringBuilderForDisplay.Clear()
            stringBuilderForLog.Clear()
        End Sub

        ''' <summary>
        ''' Writes the same text to both outputs. The two-argument overload lets the UI and the log
        ''' differ.
        ''' </summary>
        Friend Sub AppendToStatusStrings(statusForBoth As String)
            stringBuilderForDisplay.Append(statusForBoth)
            stringBuilderForLog.Append(statusForBoth)
        End Sub

        Friend Sub AppendToStatusStrings(statusForUI As String, statusForLog As String)
            stringBuilderForDisplay.Append(statusForUI)
            stringBuilderForLog.Append(statusForLog)
        End Sub

        Private stringBuilderForDisplay As StringBuilder = Nothing
        Private stringBuilderForLog As StringBuilder = Nothing

    End Class

    ''' <summary>
    ''' Text that is empty or whitespace-only counts as no errors, so only visible display text
    ''' makes the conversion fail.
    ''' </summary>
    Private ReadOnly Property HasErrors As Boolean
        Get
            Return (Me.errorConversionLog IsNot Nothing) AndAlso (Not String.IsNullOrWhiteSpace(Me.errorConversionLog.DisplayText))
        End Get
    End Property

    Private ReadOnly Property HasWarnings As Boolean
        Get
            Return (Me.warningConversionLog IsNot Nothing) AndAlso (Not String.IsNullOrWhiteSpace(Me.warningConversionLog.DisplayText))
        End Get
    End Property
End Class

End Namespace
