Imports System.Data.SQLite
Imports System.IO
Imports System.Text
Imports System.Threading
Imports System.Xml

Namespace AlleRel.Net
Partial Module DBSupport
    ''' <summary>
    ''' Settings are imported only when the stored Version is below this value and the defaults
    ''' version is at least this value. For example, a stored version of 340 with defaults at 350
    ''' imports, but defaults at 345 do not.
    ''' </summary>
    Private Const DefaultSettingsVersionNumber As Integer = 348
    Public Calls As HashSet(Of String)
    Private CheckFileNumber As Integer
    Private GetCharFileNumber As Integer
    Public CallLimit As Integer

    Private ReadOnly RescoreLock As New Object
    Private CurrentRescoreCts As CancellationTokenSource
    Private RescoreRunCount As Integer = 0
    Private ReadOnly RescoreRunStopwatch As New Stopwatch
    Private Const RescoreMaxRunMs As Long = 60000

    ''' <summary>
    ''' Returns only the file name held by FilePathMgr.DxLogDb, not its full path, so the messages
    ''' below show just the name.
    ''' </summary>
    Public ReadOnly Property strLogDBName As String
        Get
            Return FilePathMgr.DxLogDb.FileName
        End Get
    End Property

    Public Sub Database_Initialize()
        ' strLogDBNameDefault stays unset until one full initialization succeeds.
        ' strLogDBNameCurrent is updated before any work, so a repeat call with the same path does
        ' nothing, even if the earlier attempt failed.
        Static strLogDBNameDefault As String
        Static strLogDBNameCurrent As String = ""

        If strLogDBNameCurrent <> FilePathMgr.DxLogDb.FilePath Then
            strLogDBNameCurrent = FilePathMgr.DxLogDb.FilePath
            Try
                ' If the path is invalid, ResetToDX runs and End then terminates the whole
                ' application rather than just returning.
                If Not AlleRelCommon.IsFilePathValid(FilePathMgr.DxLogDb.FilePath) Then
                    MsgBox("Reverting to CYRETEC DXLog.s3db because this database can not be found: " & FilePathMgr.DxLogDb.FilePath)
                    ResetToDX()
                    End
                End If

                Try
                    If IsFileReadOnly(strLogDBName) Then
                        MsgBox(strLogDBName & " is read-only. Change its properties to remove this attribute")
                        End
                    End If

                    ' The CYRONEX database object is created only when its file exists in AppPath;
                    ' otherwise CYRONEXDb keeps whatever it held before.
                    If File.Exists(AppPath & "\CYRONEX_Calls.s3db") Then
                        CYRONEXDb = New CYRONEXDatabase
                    End If

                    ' Compares full paths, so the upgrade and station-loading steps below are
                    ' skipped only for the log that was already initialized.
                    If strLogDBNameDefault = FilePathMgr.DxLogDb.FilePath Then
                        Exit Sub
                    End If

                    ' These upgrades run before the Settings lookup and the station load so that
                    ' both read already-upgraded tables.
                    TranslationUpatePreferredLanguage()
                    FixAntTbl()
                    SetupContests.DoContestUpgrades()
                    Call UpgradeSection()

                    ' The presence of the IsBroadcastContact row is the marker that chooses
                    ' between a version-gated import and an unconditional ImportSettings call.
                    Using dReader = AdminDb.ExecuteQuery("Select * from Settings where Keyy = 'IsBroadcastContact'")
                        If dReader.HasRows Then
                            'Datafile has the setting,  only do the actual settings import (on start only) if the database settings has been organiyed prior...
                            If Val(GetCYRETECSetting("Version", "")) < DefaultSettingsVersionNumber Then
                                If AlleRelCommon.GetDefaultsVersionNumber() >= DefaultSettingsVersionNumber Then
                                    AlleRelCommon.ImportSettings()
                                End If
                            End If
                        Else
                            'we never set a default in v1.0.7361
                            AlleRelCommon.ImportSettings()
                        End If
                    End Using

                    ' The station singleton must exist before Station.ToRow and LoadStationInfo
                    ' below use it.
                    Call StationClass.InitializeSingletonStationInstance()

                    ' If the Station table is empty, or its first row has a blank Call, the
                    ' current station data is written as a row before it is loaded back.
                    Using drDBstation = DXLogDb.ExecuteQuery("Select * from Station")
                        If drDBstation.HasRows Then
                            drDBstation.Read()
                            If NullsOk(drDBstation("Call")).Length = 0 Then
                                AlleRelCommon.Station.ToRow()
                            End If
                        Else
                            AlleRelCommon.Station.ToRow()
                        End If
                    End Using
                    Call AlleRelCommon.Station.LoadStationInfo()
                    Call SetupContests.AddNewContests()
                    Call CTYDATVersionPrefix(True)
                    Call UpgradeIndexes()
                Catch ex As Exception
                    ' On failure the sub exits before strLogDBNameDefault is recorded and before
                    ' the version and GUID steps run.
                    HandleError(ex, "", "", "")
                    MsgBox("Error initializing " & strLogDBName, MsgBoxStyle.Critical, "Database Error")
                    LogError("Error initializing " & strLogDBName, MsgBoxStyle.Critical, "Database Error")
                    Exit Sub

                End Try
                ' Recorded only after the whole block succeeded, so a later call for this same
                ' path exits early, right after the CYRONEX check.
                strLogDBNameDefault = FilePathMgr.DxLogDb.FilePath
                ' An empty CtyPrefix table in an existing log means callsign lookups have no data,
                ' so the user is told to run the import handled by LoadCtyData.
                If AdminDb.RowCountForTable("CtyPrefix") = 0 AndAlso (CreateNewDXLogDB = False) Then
                    MsgBox("It is necessary to reload the " & FilePathMgr.Wl_cty_Dat.FileName & " file into the current database." _
                           & vbCrLf & "All callsign & zone determinations will not work properly until this is completed." _
                           & vbCrLf & "To correct select: Tools, Import country list from downloaded file", MsgBoxStyle.Exclamation, "Country file import required")
                End If

                CheckCTYDATVersionExist()
                UpdateDBVersion()
                FixZeroGuid()

            Catch Ex As Exception
                HandleError(Ex, "", "", "")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Any db value other than DXLOG or ADMIN, compared case-insensitively, queries PacketDb. No
    ''' file is written when the query returns no rows, and the reader is closed in the Finally
    ''' either way.
    ''' </summary>
    Public Sub CreateDBXML(sql As String, fname As String, db As String)
        Dim dr As SQLiteDataReader

        Select Case db.ToUpper
            Case "DXLOG"
                dr = DXLogDb.ExecuteQuery(sql)
            Case "ADMIN"
                dr = AdminDb.ExecuteQuery(sql)
            Case Else
                dr = PacketDb.ExecuteQuery(sql)
        End Select

        Try
        If dr.HasRows Then
            Using xtw As XmlTextWriter = New XmlTextWriter(fname, System.Text.Encoding.UTF8)
            'WriteStartDocument writes the xml version statement, encoding="utf-8" is actually the default
            xtw.WriteStartDocument(True)
            xtw.Formatting = Formatting.Indented
            xtw.Indentation = 2
            xtw.WriteStartElement("Table")
            'if the reader has records
            While dr.Read

                ' Each row becomes an element named after the source table of its first column,
                ' holding one child element per column. A DBNull value is written as an empty
                ' string.
                xtw.WriteStartElement(dr.GetTableName(0))

                For Count As Integer = 0 To dr.FieldCount - 1

                    xtw.WriteStartElement(dr.GetName(Count))
                    xtw.WriteString(dr.GetValue(Count).ToString)
                    xtw.WriteEndElement()

                Next

                xtw.WriteEndElement()

            End While

            xtw.WriteEndElement()
            xtw.WriteEndDocument()
            xtw.Close()
            End Using
        End If
        Finally
        dr.Close()
        End Try
    End Sub

    ''' <summary>
    ''' IF NOT EXISTS makes this safe to run on every initialization.
    ''' </summary>
    Private Sub UpgradeIndexes()

        'RCV index needed for DXLOG has up to 500k records
        DXLogDb.ExecuteNonQuery("CREATE INDEX If Not EXISTS [RCV] On [DXLOG]([RCV] ASC);")

    End Sub

    ''' <summary>
    ''' The permission prompt must run first, because it reads the stored DBVersion that the update
    ''' below then overwrites with the current application version.
    ''' </summary>
    Private Sub UpdateDBVersion()

        TryGetDataCollectionPermission()
        AdminDb.ExecuteNonQuery("update lookup  Set Abbreviation = '" & NorveNix.SharedLib.AppVersion() & "' where type = 'DBVersion' and key = 'DBVersion'")
    End Sub

    Private Sub TryGetDataCollectionPermission()
        Try
            Dim strDBVersion As String = ""
            Using dr = AdminDb.ExecuteQuery("Select abbreviation from lookup where type='DBVersion' and key='DBVersion'")
                If dr.HasRows Then
                    dr.Read()
                    strDBVersion = dr("abbreviation")
                Else
                    ' Without a DBVersion row no prompt is shown.
                    Exit Sub
                End If
            End Using
            ' The user is asked only when the stored version sorts before "1.0.10000" in a string
            ' comparison. The answer is kept in IsAllowUserDataCollection and written to the INI
            ' file.
            If strDBVersion < "1.0.10000" Then
                IsAllowUserDataCollection = (MessageBox.Show("As of release 1.0.8231, the program includes features by which anonymous configuration information from your station is forwarded to the CYRETEC website. This information will only be used for specific program optimization, such as the Live Cluster Rating system. Press <OK> to opt-in to the anonymous data collection.",
                                                     "Anonymous User Data Collection", MessageBoxButtons.OKCancel) = DialogResult.OK)
                WritePrivateProfileString("Configurer", "AllowUserDataCollection", IsAllowUserDataCollection, INIFileName)
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    ''' <summary>
    ''' Builds "Update &lt;table&gt; Set col=value,..." from the row at RowNumber, with no WHERE
    ''' clause. String and DateTime values are quoted, with apostrophes doubled; numeric values are
    ''' written bare or as Null. For example, Call "O'X" and a null Int32 Zone give "Update T Set
    ''' Call='O''X',Zone=Null".
    ''' </summary>
    Public Function SetQueryFromDataTable(ByVal dt As DataTable, ByVal RowNumber As Integer) As String
        Dim strQuery As New StringBuilder
        strQuery.Append("Update ")
        strQuery.Append(dt.TableName)
        strQuery.Append(" Set ")
        For Each doColumn In dt.Columns
            Dim strColumnType As String
            strQuery.Append(doColumn.ColumnName)
            strQuery.Append("=")
            strColumnType = doColumn.DataType.ToString
            Select Case strColumnType
                Case "System.String", "System.DateTime"
                    ' Concatenating with "" turns DBNull into an empty string, so null text
                    ' columns are written as ''.
                    strQuery.Append("'" & Replace("" & dt.Rows(RowNumber).Item(doColumn.ColumnName), "'", "''") & "',")
                Case "System.Int32", "System.Double", "System.Byte", "System.Int64"
                    If IsDBNull(dt.Rows(RowNumber).Item(doColumn.ColumnName)) Then
                        strQuery.Append("Null,")
                    Else
                        strQuery.Append(dt.Rows(RowNumber).Item(doColumn.ColumnName) & ",")
                    End If
            End Select
        Next doColumn
        ' Drops the final character, which is the trailing comma left by the last column.
        Return Mid(strQuery.ToString, 1, strQuery.ToString.Length - 1)
    End Function

    ''' <summary>
    ''' Gives the same output as SetQueryFromDataTable but reads from a DataRow passed by the caller
    ''' instead of a row index. Nulls are detected through TypeName, and ToString turns a null text
    ''' value into ''.
    ''' </summary>
    Public Function SetQueryFromDataTableAndRow(ByVal dt As DataTable, ByVal row As DataRow) As String
        Dim strQuery As New StringBuilder
        strQuery.Append("Update ")
        strQuery.Append(dt.TableName)
        strQuery.Append(" Set ")
        For Each doColumn In dt.Columns
            Dim strColumnType As String
            strQuery.Append(doColumn.ColumnName)
            strQuery.Append("=")
            strColumnType = doColumn.DataType.ToString
            Select Case strColumnType
                Case "System.String", "System.DateTime"
                    strQuery.Append("'" & row.Item(doColumn.ColumnName).ToString.Replace("'", "''") & "',")
                Case "System.Int32", "System.Double", "System.Byte", "System.Int64"
                    If TypeName(row.Item(doColumn.ColumnName())) = "DBNull" Then
                        strQuery.Append("Null,")
                    Else
                        strQuery.Append(row.Item(doColumn.ColumnName()).ToString & ",")
                    End If
            End Select
        Next doColumn
        Return Mid(strQuery.ToString, 1, strQuery.ToString.Length - 1)
    End Function

    ''' <summary>
    ''' Runs the current contest's exchange lookup query on AdminDb and returns its distinct,
    ''' trimmed, non-empty Key values. It returns Nothing when the contest has no query or no key
    ''' qualifies.
    ''' </summary>
    Public Function SCP_GetExchanges() As String()
        Dim result As String() = Nothing
        Dim dr As SQLiteDataReader = Nothing
        Dim keys As New HashSet(Of String)()
        Try
            Dim q As String = AlleRelCommon.Station.CurrentContest.ExchLookupQuery()
            If q = "" Then Exit Function

            dr = AdminDb.ExecuteQuery(q)

            While dr.Read()
                Dim key As String = Trim(dr("Key"))
                If key.Length > 0 Then
                    keys.Add(key)
                End If
            End While
        Finally
            CloseSQLiteDataReader(dr)
        End Try
        If (keys.Count > 0) Then result = keys.ToArray()
        Return result
    End Function

    ''' <summary>
    ''' With ForceReload the configured cty file path is used without asking; otherwise the user
    ''' picks a file, and cancelling or choosing a file that does not exist ends the sub before any
    ''' table is touched.
    ''' </summary>
    Public Sub LoadCtyData(Optional ByVal ForceReload As Boolean = False)
        Dim TextLine As String
        Dim Country As String = ""
        Dim CtyFile As String
        Dim FileNumber As Integer
        Try
            FileNumber = FreeFile()
            If Not ForceReload Then
                CtyFile = AlleRelCommon.ChooseFilteredFile(
                    "Country Files (*.dat)|*.dat|All files (*.*)|*.*",
                    FilePathMgr.Wl_cty_Dat.FileName,
                    False,
                    FilePathMgr.FolderPathUserSupportFiles,
                    "Choose a File", True, False, False)
                If Len(CtyFile) = 0 Then Exit Sub

                If Len(Dir(CtyFile, FileAttribute.Normal)) = 0 Then
                    MsgBox("Invalid filename: " & CtyFile, MsgBoxStyle.Critical, "File open error")
                    Exit Sub
                End If
            Else
                CtyFile = FilePathMgr.Wl_cty_Dat.FilePath
            End If

            FileOpen(FileNumber, CtyFile, OpenMode.Input, OpenAccess.Default, OpenShare.Shared)

            ' This first pass stops at the first line starting with '#'. A file without such a
            ' line is rejected before any delete runs.
            Dim ISCTYHEADERPRESENT As Boolean = False
            While Not EOF(FileNumber) And Not ISCTYHEADERPRESENT
                TextLine = LineInput(FileNumber)
                TextLine = Trim(TextLine).ToUpperInvariant
                If Left(TextLine, 1) = "#" Then
                    ISCTYHEADERPRESENT = True
                End If
            End While
            FileClose(FileNumber)
            If Not ISCTYHEADERPRESENT Then
                MsgBox("Invalid " & CtyFile & " file")
                Exit Sub
            End If


            FileOpen(FileNumber, CtyFile, OpenMode.Input, OpenAccess.Default, OpenShare.Shared)
            ' The three deletes and every insert share one transaction, so any exception,
            ' including a malformed zone number, rolls all of them back.
            AdminDb.BeginTransaction()
            AdminDb.ExecuteNonQuery("Delete from ctydat")
            AdminDb.ExecuteNonQuery("Delete from prefixes")
            AdminDb.ExecuteNonQuery("Delete from CtyPrefix")
            Do While Not EOF(FileNumber)
                TextLine = LineInput(FileNumber)
                TextLine = Trim(TextLine).ToUpperInvariant
                TextLine = ReplaceAll(TextLine, vbTab, " ")
                TextLine = Replace(TextLine, "'", "''")

                ' A '#' line starts a multi-line prefix record; LoadCtyPrefix reads its remaining
                ' lines from the same file number, so the main loop never sees them.
                If Left(TextLine, 1) = "#" Then
                    Call LoadCtyPrefix(TextLine, FileNumber)
                End If

                If Len(TextLine) > 0 Then
                    ' A line ending in ':' is a country header, and the returned country applies
                    ' to the following prefix lines until the next header.
                    If Mid(TextLine, Len(TextLine)) = ":" Then
                        Country = LoadCountry(TextLine)
                    Else
                        LoadPrefixes(TextLine, Country)
                    End If
                End If
            Loop

            ' CTYDATVersionPrefix below reads the cached data, so the cache is refreshed before it
            ' runs and again after the commit or rollback.
            AdminDb.InitializeCachedData() ' Since the following code needs to see the writes we made, need to initialize early first

            MsgBox("Reload of " & CtyFile & " complete. ")
            AdminDb.LookupTable.DeleteByType("CTYDAT")
            ' The single CTYDAT lookup row stores the current UTC time and the file's timestamp,
            ' both passed through uTS.
            AdminDb.LookupTable.InsertInto("CTYDAT", uTS(GMTNow), uTS(CDate(FileDateTime(CtyFile))))
            CTYDATVersionPrefix(True)
            AdminDb.CommitTransaction()

        Catch Ex As Exception
            HandleError(Ex, "", "", "")
            ' The tables cleared above get their earlier rows back.
            AdminDb.RollbackTransaction()
        End Try

        ' Runs after either success or rollback: it refreshes the caches and the station country,
        ' closes the file and returns the working directory to AppPath. The vacuum runs even if
        ' those steps fail.
        Try
            AdminDb.InitializeCachedData()
            Station.InitCountry()
            FileClose(FileNumber)
            ChDir(AppPath)
        Catch Ex As Exception
            HandleError(Ex, "", "", "")
        Finally
            AdminDb.VacuumDatabaseNow()
        End Try

    End Sub

    ''' <summary>
    ''' The master prefix is the text before ':' with '#' and spaces removed. Lines are appended
    ''' until one contains ';'. Each comma-separated entry becomes a CTYPrefix row, with the CQ zone
    ''' taken from ( ) and the IARU zone from [ ]. For example, "#K: W1(5)[8],AA;" gives rows
    ''' (K,W1,5,8) and (K,AA,null,null), and Replace into overwrites an existing matching row.
    ''' </summary>
    Private Sub LoadCtyPrefix(ByVal TextLine As String, ByVal FileNumber As Integer)
        Dim strCountryMasterPrefix As String
        Dim arrSplit() As String

        Dim strTotalLine As String
        Dim strAdd As String
        Dim cnt As Integer
        Dim strPrefixes() As String
        Dim strQuery As String = ""
        arrSplit = Split(TextLine, ":")
        strCountryMasterPrefix = arrSplit(0)
        strCountryMasterPrefix = RemoveChars(strCountryMasterPrefix, "#")
        strCountryMasterPrefix = RemoveChars(strCountryMasterPrefix, " ")
        strTotalLine = arrSplit(1)

        ' Up to 1000 continuation lines are read in search of the ';' that ends the record.
        For cnt = 1 To 1000
            If InStr(strTotalLine, ";") > 0 Then
                Exit For
            End If
            strAdd = LineInput(FileNumber)
            strTotalLine = strTotalLine & Replace(strAdd, "'", "''")
        Next
        strTotalLine = RemoveChars(strTotalLine, " ")
        strTotalLine = RemoveChars(strTotalLine, vbCr)
        strTotalLine = RemoveChars(strTotalLine, vbLf)
        strTotalLine = RemoveChars(strTotalLine, vbTab)
        strTotalLine = RemoveChars(strTotalLine, ";")

        strPrefixes = Split(strTotalLine, ",")

        For cnt = 0 To UBound(strPrefixes)
            strQuery = "Replace into CTYPrefix (MasterPrefix, Prefix, CQZone, IARUZone) Values ('"
            strQuery = strQuery & Trim(strCountryMasterPrefix) & "', '"
            arrSplit = Split(strPrefixes(cnt), "(")
            ' Handles entries that have a bracket but no parenthesis, so "W1[8]" yields the prefix
            ' W1.
            If InStr(arrSplit(0), "[") > 0 Then
                arrSplit(0) = Left(arrSplit(0), InStr(arrSplit(0), "[") - 1)
            End If

            strQuery = strQuery & Trim(arrSplit(0)) & "', "
            If UBound(arrSplit) > 0 Then
                ' The digits up to ')' are converted with CInt. Non-numeric text throws, which
                ' reaches LoadCtyData's catch and rolls back the whole reload.
                strQuery = strQuery & CInt(Left(arrSplit(1), InStr(arrSplit(1), ")") - 1)) & ", "
            Else
                strQuery = strQuery & "null, "
            End If
            arrSplit = Split(strPrefixes(cnt), "[")
            If UBound(arrSplit) > 0 Then
                strQuery = strQuery & CInt(Left(arrSplit(1), InStr(arrSplit(1), "]") - 1)) & ")"
            Else
                strQuery = strQuery & "null)"
            End If
            AdminDb.ExecuteNonQuery(strQuery)
        Next cnt

        TextLine = ""
        Exit Sub
    End Sub

End Module

End Namespace
