' Copies the QSOs of every contest in the open log database (DXLogDb) into another SQLite database
' the user picks, in one of two modes chosen from a three-button dialog. In the separate mode,
' each source contest that has QSOs gets a new ContestInstance row in the target, numbered one
' past the target's current maxima, except that a contest named DX reuses the target's DX contest
' when one exists. Every QSO is then inserted row by row, with its contest number remapped through
' a dictionary, inside one transaction on a second connection. In the DX mode, the target is
' attached to the source connection as db2 and a single INSERT ... SELECT adds the QSOs the target
' lacks to its DX contest. The db2 flag tells the Finally block whether that attachment still has
' to be detached.
Imports System.Data.SQLite
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Window
Imports System.Text.RegularExpressions
Imports System.Net.Sockets
Imports AlleRel.Net.SharedCode
Imports System.Text
Imports AlleRelLibrary

Namespace AlleRel.Net
Partial Public Class EntryWindow
    Inherits CYRETECBaseForm


    ''' <summary>
    ''' Click handler that runs on the UI thread, so the status text, cursor and progress bar are
    ''' updated directly while the copy runs.
    ''' </summary>
    Private Sub mnu_CopyAllContestsToAnotherDatabase_Click(sender As System.Object, e As System.EventArgs) Handles mnu_CopyAllContestsToAnotherDatabase.Click

        Dim conn As SQLiteConnection

        Dim reader As SQLiteDataReader

        Dim insertCommand As SQLiteCommand
        Dim contestsToCopy As New Dictionary(Of Integer, String)
        ' Maps a source ContestNr to the target ContestNr its QSOs are written under; it is filled
        ' while contests are created and read again for every QSO row.
        Dim contestNumbertoNewContestNumber As New Dictionary(Of Integer, Integer)

        Dim dbName, sqlstatement, msg As String
        Dim columnNames, dxlogColumnNames, copySql As String
        Dim DXMsg As String = ""
        ' True while the target is attached to DXLogDb as db2, so the Finally block knows it must
        ' detach it.
        Dim db2 As Boolean = False

        Dim result As Short
        Dim previousContestNumber As Integer
        Dim contestCount As Integer
        ' Set True only when the copy is abandoned, and then it selects rollback instead of
        ' commit.
        Dim insertOK As Boolean
        Dim newContestNumber As Integer
        Dim newContestInstanceID As Integer
        Dim ContestsCopied As Integer
        Dim contestNumberForDXLog As Integer
        Dim allContestReader As SQLiteDataReader

        ' Quotes a value for use inside a SQL string literal
        Dim sqlText As Func(Of Object, String) = Function(value As Object) CStr(value & "").Replace("'", "''")

        Try

            IsResetRadios = True
            LogCommonDialogOpen.Title = Me("CPYALLEXIST")
            dbName = ChooseFilteredFile("Database Files (*.S3DB)|*.S3DB", "", False, FilePathMgr.FolderPathUserDatabases, Me("CHOOSETGTDB"), False, False, False)

            Dim rslt As CustomMessageBox
            ' Refuses the log that is currently open as the copy target; the empty-path and path
            ' checks come after this test.
            If strLogDBName = FileName(dbName) Then
                result = MsgBox(Me("TGTDBCANTBEOPENDB"), 16 + 0, "Database Selection Error")
                ShowStatus(Me("NOCONTACTSEXP"), False, False, 1, False)
                Exit Sub
            End If

            If Len(dbName) = 0 Then Exit Sub

            If Not IsFilePathValid(dbName) Then
                MsgBox(Me("EXPABOTEDNOSB") & dbName & "  ", MsgBoxStyle.Critical, "Export Into An Existing Database")
                Exit Sub
            End If

            rslt = New CustomMessageBox(Me("CPYALLTODB1"), Me("CPYALLTODB2"), "DX", Me("SEPARATE"), Me("CANCEL"), Nothing)
            result = rslt.ShowDialog
            Select Case result
                Case DialogResult.Cancel
                    Exit Sub
                Case DialogResult.No ' Copy each contest as a separate contest

                    Dim contactscopied As Integer = 0
                    Dim contestexpok As String = Me("CONTACTSEXPOK")

                    Cursor.Current = Cursors.WaitCursor

                    ShowStatus(Me("CPYWORKING"), False, False, 1, False)
                    ' Only contests that have QSOs and also a ContestInstance row are collected,
                    ' and -1 rows are left out; a blank name is stored as UNKNOWN.
                    reader = DXLogDb.ExecuteQuery("select distinct dx.contestnr, ci.contestname from dxlog dx inner join contestinstance ci on dx.contestnr=ci.contestnr where dx.contestnr<>-1")

                    While reader.Read
                        Try
                            If reader("ContestName") Is Nothing Or reader("ContestName") = "" Then
                                DXMsg = "UNKNOWN"
                            Else
                                DXMsg = reader("ContestName")
                            End If
                            contestsToCopy.Add(CInt(reader("ContestNr")), DXMsg)
                        Catch ex As Exception
                            ' this is for when we try to add a contest that already exists in the dictionary. Should not happen.
                        End Try
                    End While
                    reader.Close()

                    ' open target database and prepare for copy
                    conn = New SQLiteConnection("Data Source=" & dbName, True)
                    conn.Open()
                    insertCommand = New SQLiteCommand(conn)
                    ' The returned transaction object is not kept; the transaction is ended later
                    ' by raw COMMIT or ROLLBACK on this connection, so contest rows and QSO rows
                    ' are kept or discarded together.
                    conn.BeginTransaction()


                    ' Loop through each contest in the source database
                    For Each kvp As KeyValuePair(Of Integer, String) In contestsToCopy
                        Dim addContest As Boolean

                        ' get new contestID
                        insertCommand.CommandText = "SELECT MAX(ContestID) AS CID FROM ContestInstance"
                        reader = insertCommand.ExecuteReader
                        reader.Read()
                        newContestInstanceID = reader("CID") + 1
                        reader.Close()

                        ' get new contestnr
                        insertCommand.CommandText = "SELECT MAX(ContestNr) AS CNR FROM ContestInstance"
                        reader = insertCommand.ExecuteReader
                        reader.Read()
                        newContestNumber = reader("CNR") + 1
                        reader.Close()

                        ' Counts every distinct ContestNr in the source DXLOG; it serves as the
                        ' progress bar maximum and the "of N" in the progress text, and each pass
                        ' gets the same value.
                        reader = DXLogDb.ExecuteQuery("SELECT COUNT(DISTINCT ContestNr) AS ContestCount FROM DXLOG")
                        reader.Read()

                        contestCount = CInt(reader("ContestCount"))

                        reader.Close()


                        reader = DXLogDb.ExecuteQuery("Select * from contestinstance where ContestNr=" & kvp.Key)

                        ' get column names of ContestInstance and careful build insert column list
                        If reader.HasRows Then
                            reader.Read()
                            ' The values list is built by replacing each column name in the column
                            ' list with a quoted literal, so positions stay aligned with
                            ' columnNames in the INSERT: "ContestID, ContestNR, ContestName" with
                            ' ID 8 and number 12 becomes "8, 12, 'name'".
                            sqlstatement = DXLogDb.CommaDelimitedColumnNames("ContestInstance")
                            columnNames = sqlstatement
                            'Replace specific values with new ones for the target database
                            sqlstatement = Regex.Replace(sqlstatement, "ContestNR", CStr(newContestNumber))
                            sqlstatement = Regex.Replace(sqlstatement, "ContestID", CStr(newContestInstanceID))
                            sqlstatement = Regex.Replace(sqlstatement, "ContestName", "'" & sqlText(kvp.Value) & "'")
                            sqlstatement = Regex.Replace(sqlstatement, "StartDate", "'" & uTS(reader("StartDate")) & "'")

                            sqlstatement = Regex.Replace(sqlstatement, "OperatorCategory", "'" & sqlText(reader("OperatorCategory")) & "'")
                            sqlstatement = Regex.Replace(sqlstatement, "BandCategory", "'" & sqlText(reader("BandCategory")) & "'")
                            sqlstatement = Regex.Replace(sqlstatement, "OverlayCategory", "'" & sqlText(reader("OverlayCategory")) & "'")
                            sqlstatement = Regex.Replace(sqlstatement, "PowerCategory", "'" & sqlText(reader("PowerCategory")) & "'")
                            sqlstatement = Regex.Replace(sqlstatement, "ModeCategory", "'" & sqlText(reader("ModeCategory")) & "'")
                            sqlstatement = Regex.Replace(sqlstatement, "ClaimedScore", "'" & sqlText(reader("ClaimedScore")) & "'")
                            sqlstatement = Regex.Replace(sqlstatement, "Operators", "'" & sqlText(reader("Operators")) & "'")
                            ' Soapbox goes through NullsOk and its own quote doubling, not through
                            ' sqlText.
                            msg = NullsOk(reader("Soapbox"))
                            msg = Regex.Replace(msg, "'", "''")
                            sqlstatement = Regex.Replace(sqlstatement, "Soapbox", "'" & msg & "'")


                            sqlstatement = Regex.Replace(sqlstatement, "SentExchange", "'" & sqlText(reader("SentExchange")) & "'")
                            sqlstatement = Regex.Replace(sqlstatement, "SubType", "'" & sqlText(reader("SubType")) & "'")
                            sqlstatement = Regex.Replace(sqlstatement, "StationCategory", "'" & sqlText(reader("StationCategory")) & "'")
                            sqlstatement = Regex.Replace(sqlstatement, "AssistedCategory", "'" & sqlText(reader("AssistedCategory")) & "'")
                            sqlstatement = Regex.Replace(sqlstatement, "TransmitterCategory", "'" & sqlText(reader("TransmitterCategory")) & "'")
                            sqlstatement = Regex.Replace(sqlstatement, "TimeCategory", "'" & sqlText(reader("TimeCategory")) & "'")

                            ShowStatus(Me("CPYCREATECONTESTS"), False, False, 1, False)

                            addContest = True

                            ' if the contest in the source database is a DX contest then
                            ' try to find a matching contest in the target database
                            If kvp.Value = "DX" Then
                                contestNumberForDXLog = GetDXContestNr(dbName)
                                If contestNumberForDXLog <> -1 Then
                                    addContest = False ' found a matching contest in target database
                                    contestNumbertoNewContestNumber.Add(kvp.Key, contestNumberForDXLog)
                                End If
                            End If

                            If addContest Then ' not a DX contest or no match in the target database: add the contest to the target database
                                insertCommand.CommandText = "INSERT INTO ContestInstance(" & columnNames & ") VALUES(" & sqlstatement & ");"

                                insertCommand.ExecuteNonQuery()
                                ' Every inserted or merged contest gets an entry here, which the
                                ' QSO loop below depends on.
                                contestNumbertoNewContestNumber.Add(kvp.Key, newContestNumber)
                            End If
                        End If
                    Next

                    reader.Close()


                    ' Start copying DXLOG
                    Dim cntStart As New StringBuilder()


                    ' The QSO values below are built by position, so their hard-coded order must
                    ' match this source column list column for column.
                    dxlogColumnNames = DXLogDb.CommaDelimitedColumnNames("DXLOG")


                    ' ORDER BY keeps each contest's rows together, so the progress text changes
                    ' once per contest; rowid is selected but not inserted, and the filter matches
                    ' the earlier join, so every row has a mapping.
                    reader = DXLogDb.ExecuteQuery("Select rowid,* FROM DXLOG WHERE ContestNR<> -1 AND ContestNR IN (SELECT DISTINCT ContestNR FROM ContestInstance) ORDER BY ContestNR")

                    ' The progress bar is laid over the status strip and counts contests, not
                    ' QSOs.
                    With ProgressBar1
                        .BringToFront()
                        .Top = StatusStrip1.Top
                        .Height = StatusStrip1.Height
                        .Width = StatusStrip1.Width
                        .Left = StatusStrip1.Left
                        .Minimum = 0
                        .Maximum = contestCount
                        .Visible = True
                        .Value = ContestsCopied
                    End With

                    While reader.Read

                        contactscopied += 1
                        ' The mapped number is turned into text and then converted back into the
                        ' Integer variable.
                        newContestNumber = contestNumbertoNewContestNumber(reader("ContestNR")).ToString()


                        ' previousContestNumber starts at 0, so the first row always updates the
                        ' progress display.
                        If previousContestNumber <> newContestNumber Then ' new contest, write start date to progress bar
                            ' Reads StartDate back from the target row (inserted or reused) for
                            ' the progress text.
                            insertCommand.CommandText = "SELECT StartDate FROM ContestInstance WHERE ContestNR=" & newContestNumber

                            allContestReader = insertCommand.ExecuteReader
                            allContestReader.Read()

                            ContestsCopied += 1
                            msg = "Copying " & ContestsCopied & " of " & contestCount & "  " & contestsToCopy(reader("ContestNR")).ToString() & " " & allContestReader("StartDate")

                            ProgressBar1.Value = ContestsCopied
                            Using g = ProgressBar1.CreateGraphics()
                                ' Centres the text on the bar: with a bar 400 wide and text 200
                                ' wide, the x position is 200 - 100 = 100.
                                Dim halfWidth As Integer = CInt(g.MeasureString(msg, AppStyler.MediumFont).Width / 2)
                                Dim halfHeight As Integer = CInt(g.MeasureString(msg, AppStyler.MediumFont).Height / 2)
                                g.DrawString(msg, AppStyler.MediumFont, Brushes.Black, New PointF(CSng(ProgressBar1.Width / 2 - halfWidth), CSng(ProgressBar1.Height / 2 - halfHeight)))
                            End Using
                            allContestReader.Close()

                        End If
                        previousContestNumber = newContestNumber
                        msg = NullsOk(reader("Comment"))
                        msg = Regex.Replace(msg, "'", "''")
                        ' Every value, including numbers and the new contest number, is written as
                        ' a quoted literal, and SQLite's column affinity turns quoted numbers into
                        ' numbers for numeric columns.
                        cntStart = New StringBuilder("'" & uTS(reader("TS")) & "', '" & sqlText(reader("Call")))

                        cntStart.Append("', '" & sqlText(reader("Freq")) & "', '" & sqlText(reader("QSXFreq")) & "', '" & sqlText(reader("Mode")) & "', '")

                        cntStart.Append(sqlText(reader("ContestName")) & "', '" & sqlText(reader("SNT")) & "', '" & sqlText(reader("RCV")) & "', '")

                        cntStart.Append(sqlText(reader("CountryPrefix")) & "', '" & sqlText(reader("StationPrefix")) & "', '" & sqlText(NullsOk(reader("QTH"))) & "', '" & sqlText(NullsOk(reader("Name"))) & "', '" & msg & "', '")

                        cntStart.Append(sqlText(reader("NR")) & "', '" & sqlText(NullsOk(reader("Sect"))) & "', '" & sqlText(NullsOk(reader("Prec"))) & "', '" & sqlText(reader("CK")) & "', '")

                        cntStart.Append(sqlText(reader("ZN")) & "', '" & sqlText(reader("SentNr")) & "', '" & sqlText(reader("Points")) & "', '" & sqlText(reader("IsMultiplier1")) & "', '")

                        cntStart.Append(sqlText(reader("IsMultiplier2")) & "', '" & sqlText(NullsOk(reader("Power"))) & "', '" & sqlText(reader("Band")) & "', '" & sqlText(reader("WPXPrefix")) & "', '")

                        cntStart.Append(sqlText(reader("Exchange1")) & "', '" & sqlText(reader("RadioNR")) & "', '" & newContestNumber & "', '" & sqlText(reader("isMultiplier3")) & "', '")

                        cntStart.Append(sqlText(reader("MiscText")) & "', '" & sqlText(reader("IsRunQSO")) & "', '" & sqlText(reader("ContactType")) & "', '" & sqlText(reader("Run1Run2")) & "', '")

                        cntStart.Append(sqlText(NullsOk(reader("GridSquare"))) & "', '" & sqlText(reader("Operator")) & "', '" & sqlText(reader("Continent")) & "', '" & sqlText(NullsOk(reader("RoverLocation"))) & "', '")

                        cntStart.Append(sqlText(reader("RadioInterfaced")) & "', '" & sqlText(NullsOk(reader("NetworkedCompNr"))) & "', '" & sqlText(reader("NetBiosName")) & "', '" & sqlText(reader("IsOriginal")) & "', '")

                        ' Each copied row gets a fresh 32-hex-digit GUID in place of the source
                        ' value for that column.
                        cntStart.Append(Guid.NewGuid.ToString("N") & "', '" & sqlText(reader("CLAIMEDQSO")) & "'")

                        sqlstatement = cntStart.ToString

                        insertOK = False

                        ' A failing row does not end the loop unless the user answers No.
                        Try
                            insertCommand.CommandText = "INSERT INTO DXLOG (" & dxlogColumnNames & ") VALUES (" & sqlstatement & ");"
                            insertCommand.ExecuteNonQuery()
                        Catch ex As Exception
                            result = MsgBox(Me("CPYINSERTFAIL") & sqlstatement & vbCrLf & ex.Message & vbCrLf + vbCrLf + "Continue?", MsgBoxStyle.YesNo)
                            ' Takes back the count for the row that failed; Yes skips that row and
                            ' goes on, while No abandons the whole copy and reports zero QSOs.
                            contactscopied = contactscopied - 1
                            Select Case result
                                Case MsgBoxResult.Yes
                                    insertOK = False
                                Case MsgBoxResult.No
                                    insertOK = True
                                    contestexpok = Me("CONTACTSEXPNOK")
                                    contactscopied = 0
                                    Exit While
                                Case Else
                                    ' shouldn't happen - inserting into dxlog
                            End Select

                        End Try
                    End While

                    ProgressBar1.Visible = False

                    ' insertOK is reset before each insert, so it is True here only after a No
                    ' answer, and the rollback also discards the contests created above; otherwise
                    ' the commit keeps every row that succeeded, even if some were skipped.
                    If insertOK = True Then
                        insertCommand.CommandText = "ROLLBACK TRANSACTION;"
                        insertCommand.ExecuteNonQuery()
                    Else
                        insertCommand.CommandText = "COMMIT TRANSACTION;"
                        insertCommand.ExecuteNonQuery()
                    End If

                    reader.Close()
                    conn.Close()
                    ProgressBar1.Visible = False

                    ShowStatus(contestexpok & ". " & contactscopied & " QSOs copied.", False, False, 1, False)

                Case DialogResult.Yes  ' Copy all QSOs into the DX contest of the target database

                    insertOK = False
                    ShowStatus(Me("CPYWORKING"), False, False, 1, False)
                    ' This mode needs an existing DX contest in the target, and -1 means none was
                    ' found.
                    contestNumberForDXLog = GetDXContestNr(dbName)

                    If contestNumberForDXLog = -1 Then
                        MsgBox(Me("NODXCONTEST"), 48, Me("NODXCONTEST"))
                        Exit Sub
                    End If

                    Dim contestNr As String
                    Dim columnList As String
                    Dim dataColumnList As String

                    Cursor.Current = Cursors.WaitCursor
                    ' Attaching the target to the source connection lets one SQL statement read
                    ' and write both files; single quotes in the path are doubled, and db2 is set
                    ' so that Finally detaches even after an error.
                    DXLogDb.ExecuteQuery("Attach Database '" & sqlText(dbName) & "' as db2;")
                    db2 = True

                    contestNr = contestNumberForDXLog
                    columnList = DXLogDb.CommaDelimitedColumnNames("DXLOG")
                    ' Swaps the ContestNR column for the target's DX contest number, so every
                    ' copied row takes that number while other columns copy unchanged: "TS, Call,
                    ' ContestNR" with contest 5 becomes "TS, Call, 5".
                    dataColumnList = Regex.Replace(columnList, "ContestNR", contestNr)
                    DXLogDb.BeginTransaction()

                    ' A QSO is treated as already present when the target has one with the same TS
                    ' epoch seconds and call in any contest: second 1000 with call K1ABC gives the
                    ' key "1000K1ABC". The filter matches the copy below, so the count equals the
                    ' rows the INSERT adds.
                    sqlstatement = "SELECT Count(*) as CNT FROM dxlog WHERE strftime('%s',TS) || call NOT IN "
                    sqlstatement = sqlstatement & "(select strftime('%s',TS) || call from db2.dxlog) AND ContestNR <> -1 AND ContestNR IN (SELECT DISTINCT ContestNR FROM ContestInstance);"
                    reader = DXLogDb.ExecuteQuery(sqlstatement)
                    reader.Read()

                    contestCount = CInt(reader("CNT"))

                    If contestCount = 0 Then
                        MsgBox(Me("CPYDXFAILED"), 64, "No QSOs to copy")
                        ShowStatus("Copy complete, " & contestCount & " QSOs copied.", False, False, 1, False)
                        reader.Close()
                        ' db2 stays True so the Finally block detaches the target.
                        DXLogDb.RollbackTransaction()
                        db2 = True
                    Else

                        reader.Close()
                        copySql = String.Format("INSERT INTO db2.DXLOG ({0})" & vbCrLf, columnList)

                        copySql = copySql & String.Format("SELECT {0} FROM dxlog WHERE strftime('%s',TS) || call NOT IN ", dataColumnList)
                        copySql = copySql & "(select strftime('%s',TS) || call from db2.dxlog) AND ContestNR <> -1 AND ContestNR IN (SELECT DISTINCT ContestNR FROM ContestInstance);" & vbCrLf

                        Try
                            ' If the INSERT fails, it is rolled back here and insertOK becomes
                            ' True, so the commit below is skipped.
                            DXLogDb.ExecuteQuery(copySql) ' copy records
                        Catch ex As Exception
                            MsgBox(ex.Message)
                            insertOK = True
                            DXLogDb.RollbackTransaction()
                        End Try
                        If insertOK = False Then
                            DXLogDb.CommitTransaction()  ' => normal exit
                        End If
                        ' Detached here after the commit, and db2 is cleared so the Finally block
                        ' does not detach it a second time.
                        DXLogDb.ExecuteNonQuery("detach db2;")
                        db2 = False
                        ShowStatus(Me("CONTACTSEXPOK") & contestCount & " QSOs copied.", False, False, 1, False)
                    End If

            End Select
            Exit Sub
        Catch ex As Exception
            MsgBox(Me("CPYANOTHERDBFAILED") & ex.Message, MsgBoxStyle.Exclamation, Me("CPYOPFAILED"))
            Try
                ' Any error from this rollback is swallowed, so the message shown is the one for
                ' the original failure.
                If insertOK Then DXLogDb.RollbackTransaction()
            Catch exc As Exception

                'just ignore
            End Try
        Finally
            Cursor.Current = Cursors.Default
            ' Runs on every exit path, including errors, so the source connection is never left
            ' with db2 attached.
            If db2 Then
                DXLogDb.ExecuteNonQuery("Detach Database db2;")
            End If
        End Try

    End Sub

End Class
End Namespace
