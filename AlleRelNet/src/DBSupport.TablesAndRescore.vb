' Loads prefix and country rows from text lines into the admin database, answers lookup-table and
' contest-setting queries, and rescores or rebroadcasts the contacts of a contest log. Rescoring
' is the most involved path: RescoreContest refreshes the shared Calls list, then under
' RescoreLock it starts a worker, refuses because one is running, or cancels an overdue run and
' starts another. The worker reads matching DXLOG rows on its own connection and rescores them in
' memory. It then sends the changed contacts in batches of 20 to the entry window's thread, where
' ProcessRescoreBatch re-reads, rescores and writes each one inside a transaction.
' RescoreRunCount, RescoreRunStopwatch and CurrentRescoreCts are the state shared between these
' steps, and WaitForRescore polls the count.
Option Explicit On
Option Infer Off

Imports AlleRel.AlleRelCommon
Imports System.Data.SQLite
Imports System.Threading
Imports AlleRel.SharedCode
Imports NorveNix
Namespace AlleRel.Net
Partial Module DBSupport

#Region "Load Info Tables"

    ''' <summary>
    ''' Writes one Prefixes row for each comma-separated entry of TextLine, all under CurrentPrefix.
    ''' A leading "*" on CurrentPrefix is stripped and sets IsStarred to 1. Every text value has its
    ''' single quotes doubled because it is pasted into the SQL string.
    ''' </summary>
    Public Sub LoadPrefixes(ByVal TextLine As String, ByVal CurrentPrefix As String)
        Dim NextString As String
        Dim aCall As String = ""
        Dim sqlString As String = ""

        Try
            NextString = TextLine
            ' A line starting with "#" carries a label: everything up to the colon and the
            ' character after it (taken to be a space) is dropped.
            If Mid$(NextString, 1, 1) = "#" Then
                NextString = Mid$(NextString, InStr(NextString, ":") + 2)
            End If
            ' A trailing ";" becomes ",", so the last entry is followed by a comma like the
            ' others, and the advance at the end of the loop consumes it and empties the string.
            If Mid$(NextString, Len(NextString)) = ";" Then
                NextString = Mid$(NextString, 1, Len(NextString) - 1) & ","
            End If
            While Len(NextString) > 0
                sqlString = "Replace into Prefixes (MasterPrefix, IsStarred, IARUZone, CQZone, Prefix, IsCall) Values ("
                If Left$(CurrentPrefix, 1) = "*" Then
                    sqlString = sqlString & "'" & Replace(Mid$(CurrentPrefix, 2), "'", "''") & "', "
                    sqlString = sqlString & 1 & ", "
                Else
                    sqlString = sqlString & "'" & Replace(CurrentPrefix, "'", "''") & "', "
                    sqlString = sqlString & 0 & ", "
                End If
                aCall = Trim$(FirstToken(NextString, ","))      ' Get call

                ' Brackets are handled before parentheses because IARUZone comes before CQZone in
                ' the value list. In "K1ABC[8]" the "[" is at 6, so Mid$ returns "8]" and Val
                ' stops at "]", giving 8. The call is then cut to "K1ABC".
                If InStr(aCall, "[") > 0 Then
                    'get IARU zone number if present
                    sqlString = sqlString & Val(Mid$(aCall, InStr(aCall, "[") + 1, InStr(aCall, "]") - 1)) & ", "
                    aCall = Mid$(aCall, 1, InStr(aCall, "[") - 1)
                Else
                    sqlString = sqlString & "null, "
                End If

                ' Parentheses give the CQ zone the same way: "W1AW(5)" yields 5 and leaves "W1AW".
                ' Without a marker the column gets SQL null.
                If InStr(aCall, "(") > 0 Then
                    'get CQ zone if present
                    sqlString = sqlString & Val(Mid$(aCall, InStr(aCall, "(") + 1, InStr(aCall, ")") - 1)) & ", "
                    aCall = Mid$(aCall, 1, InStr(aCall, "(") - 1)
                Else
                    sqlString = sqlString & "null, "
                End If
                aCall = NormalizeCall(Trim$(FirstToken(aCall, ",")))
                sqlString = sqlString & "'" & Replace(Replace(aCall, "=", ""), "'", "''") & "', "
                ' An "=" in the normalized text marks an exact call: IsCall becomes 1, and the "="
                ' was already removed from the stored Prefix above.
                If InStr(aCall, "=") > 0 Then
                    sqlString = sqlString & 1 & ")"
                Else
                    sqlString = sqlString & 0 & ")"
                End If
                AdminDb.ExecuteNonQuery(sqlString)
                ' Moves past the next comma. One exception ends the whole loop, so the entries
                ' that follow on the same line are not loaded.
                NextString = Mid$(NextString, InStr(NextString, ",") + 1)
            End While
        Catch ex As Exception
            ' Unless Err.Number is 3022, the user sees a status message and a log entry naming the
            ' call being processed. HandleError runs in every case.
            If Err.Number <> 3022 Then
                Dim msg As String
                msg = "Error loading prefix: " & aCall & " - bypassed."
                ShowStatus(msg, True, True, 1, False)
                LogError(msg, "", False)
            End If
            HandleError(ex, "", "", "")
        End Try

    End Sub

    ''' <summary>
    ''' Parses a colon-separated country line in a fixed field order: name, latitude, longitude,
    ''' continent, CQ zone, IARU zone, time offset and primary prefix. It writes one CTYDAT row and
    ''' returns the primary prefix as read, keeping any leading "*". On any error it returns "".
    ''' </summary>
    Friend Function LoadCountry(ByVal TextLine As String) As String

        Dim NextString As String
        Dim sqlString As String = ""

        Dim StarredCall As String
        Dim CountryName As String
        Dim Latitude As String
        Dim Longitude As String
        Dim Continent As String
        Dim CQZone As String
        Dim IARUZone As String
        Dim TimeZone As String
        Dim primaryPrefix As String = ""

        Try
            NextString = TextLine
            CountryName = Trim$(FirstToken(NextString, ":")) ' Get Country name
            NextString = Mid$(NextString, InStr(NextString, ":") + 1)

            Latitude = Trim$(FirstToken(NextString, ":"))       ' Get Latitude
            NextString = Mid$(NextString, InStr(NextString, ":") + 1)

            Longitude = Trim$(FirstToken(NextString, ":"))          ' Get Longitude
            NextString = Mid$(NextString, InStr(NextString, ":") + 1)

            Continent = Trim$(FirstToken(NextString, ":"))          ' Get Continent
            NextString = Mid$(NextString, InStr(NextString, ":") + 1)

            CQZone = Trim$(FirstToken(NextString, ":"))         ' Get CQZone
            NextString = Mid$(NextString, InStr(NextString, ":") + 1)

            IARUZone = Trim$(FirstToken(NextString, ":"))           ' Get IARUZone
            NextString = Mid$(NextString, InStr(NextString, ":") + 1)

            TimeZone = Trim$(FirstToken(NextString, ":"))           ' Get TimeZone
            NextString = Mid$(NextString, InStr(NextString, ":") + 1)

            primaryPrefix = Trim$(FirstToken(NextString, ":"))          ' Get Primary Prefix

            sqlString = "Replace into CTYDAT (MasterPrefix, IsStarred, Name, CQZone, IARUZone, Continent, Latitude, Longitude, GMTCorrection) Values ("
            ' Like LoadPrefixes, a leading "*" is stripped from the stored MasterPrefix and
            ' recorded as IsStarred = 1.
            If Mid$(primaryPrefix, 1, 1) = "*" Then
                sqlString = sqlString & "'" & Replace(Mid$(primaryPrefix, 2), "'", "''") & "', "
                sqlString = sqlString & 1 & ", "
            Else
                sqlString = sqlString & "'" & Replace(primaryPrefix, "'", "''") & "', "
                sqlString = sqlString & 0 & ", "
            End If

            StarredCall = primaryPrefix

            sqlString = sqlString & "'" & Replace(CountryName, "'", "''") & "', "
            ' Val turns a non-numeric zone or coordinate into 0 rather than failing, so a
            ' malformed field still yields a row.
            sqlString = sqlString & Val(CQZone) & ", "
            sqlString = sqlString & Val(IARUZone) & ", "
            sqlString = sqlString & "'" & Replace(Continent, "'", "''") & "', "
            sqlString = sqlString & uNum(Val(Latitude)) & ", "
            sqlString = sqlString & uNum(Val(Longitude)) & ", "
            sqlString = sqlString & uNum(Val(TimeZone)) & ")"
            AdminDb.ExecuteNonQuery(sqlString)

        Catch ex As Exception
            Dim msg As String
            msg = "Err loading country: " & primaryPrefix & " - skipping."
            ShowStatus(msg, True, True, 1, False)
            LogError(msg, "", False)
            StarredCall = ""
        End Try
        Return StarredCall
    End Function

#End Region

#Region "Contest lookup Table Support"

    ''' <summary>
    ''' A SubType that is empty or Nothing (Len returns 0 for both) removes every entry of the type.
    ''' Otherwise only that subtype is removed.
    ''' </summary>
    Public Sub DeleteSection(ByVal Typ As String, ByVal SubType As String)

        If Len(SubType) > 0 Then
            AdminDb.LookupTable.DeleteByTypeAndSubType(Typ, SubType)
        Else
            AdminDb.LookupTable.DeleteByType(Typ)
        End If
    End Sub

    ''' <summary>
    ''' Matching ignores case because type, subtype and abbreviation are all upper-cased. The result
    ''' is the row's Key. With UseAbbrevOnly it is the abbreviation exactly as passed, not
    ''' upper-cased. It is "" when the abbreviation is Nothing, when no row matches, or when an
    ''' error occurs.
    ''' </summary>
    Public Function ValidateInLookup(ByVal Typ As String, ByVal abbreviation As String, Optional ByVal SubType As String = "", Optional ByVal UseAbbrevOnly As Boolean = False) As String
        Dim dr As SQLiteDataReader = Nothing
        Try
            ValidateInLookup = ""
            If abbreviation Is Nothing Then
                Exit Function
            End If
            If Len(SubType) = 0 Then
                dr = AdminDb.LookupTable.SelectByTypeAndAbbreviation(Typ.ToUpperInvariant, abbreviation.ToUpperInvariant, "", "")
            Else
                dr = AdminDb.LookupTable.SelectByTypeAndSubTypeAndAbbreviation(Typ.ToUpperInvariant, SubType.ToUpperInvariant, abbreviation.ToUpperInvariant, "", "")
            End If
            If dr.HasRows = False Then
                Exit Function
            End If
            If UseAbbrevOnly Then
                ValidateInLookup = abbreviation
            Else
                dr.Read()
                ValidateInLookup = CStr(dr("Key"))
            End If
        Catch ex As Exception
            ' The message gives the type names of the arguments, not their values.
            ShowMessage(ex.ToString & "  - ValidateInLookup Error: typ = " & TypeName(Typ) & " abbreviation = " & TypeName(abbreviation) & " subtype = " & TypeName(SubType))
            ValidateInLookup = ""
        Finally
            ' The reader is closed here even when the function leaves early through Exit Function.
            CloseSQLiteDataReader(dr)
        End Try
    End Function

    ''' <summary>
    ''' "QSOPARTY" always gets "3.0". Any other contest takes its CabrilloVersion from the Contest
    ''' table, and a missing row or an empty value falls back to "2.0".
    ''' </summary>
    Public Function CabrilloVersionFor(ContestName As String, SubType As String) As String
        If ContestName = "QSOPARTY" Then
            Return "3.0"
        Else
            Dim sqlstring As String = "Select CabrilloVersion from Contest where Name = '" & Replace(ContestName, "'", "''") & "'"
            Dim ver As String
            Using dr As SQLiteDataReader = DXLogDb.ExecuteQuery(sqlstring)
                If dr.HasRows = False Then
                    Return "2.0"
                End If
                dr.Read()
                ' A database null becomes "" through ToString, so it also ends up as "2.0".
                ver = dr("CabrilloVersion").ToString
            End Using
            If ver.Length = 0 Then
                Return "2.0"
            Else
                Return ver
            End If
        End If
    End Function

#End Region

#Region "FindCalls and related routines"

    ''' <summary>
    ''' Gathers every entry of Calls that contains aCall as quoted literals joined by commas. For
    ''' "K1AB" matching "K1AB" and "K1ABC" the result is "'K1AB','K1ABC'". With no match it is "".
    ''' </summary>
    Public Function FindCalls(ByVal aCall As String) As String

        Dim FindCallsReturn As String

        FindCallsReturn = ""
        For Each s As String In Calls.Where(Function(c As String) c.Contains(aCall))
            FindCallsReturn = FindCallsReturn & ",'" & s & "'"
        Next

        ' Drops the comma that leads the first entry.
        FindCalls = Mid$(FindCallsReturn, 2)

    End Function

    ''' <summary>
    ''' Rebuilds Calls from the distinct calls of the current contest's DXLOG rows. The list is
    ''' cleared first, so an empty log leaves it empty.
    ''' </summary>
    Public Sub RefillCallsHashSetFromLog()

        Dim sqlString As String = "SELECT DISTINCT CALL FROM DXLOG WHERE "

        sqlString &= Station.CurrentContest.SQLWhereString()
        Calls.Clear()

        Using dr As SQLiteDataReader = DXLogDb.ExecuteQuery(sqlString)
            If dr.HasRows = False Then
                Exit Sub
            End If
            Do While dr.Read = True
                Calls.Add(CStr(dr("Call")))
            Loop
        End Using
    End Sub

#End Region

#Region "Table Update Routines"

    Public Sub ResetToDX()

        ' Points the configuration back at the log database with contest number 0 and type "DX".
        WritePrivateProfileString("Configurer", "DXLog Name", strLogDBName, INIFileName)
        WritePrivateProfileString("Configurer", "Contest NR", 0, INIFileName)
        WritePrivateProfileString("Configurer", "Contest Type", "DX", INIFileName)

    End Sub

    ''' <summary>
    ''' Merges two arrays that are expected in ascending order into one ascending array. A bArr
    ''' entry equal to the current aArr entry is dropped. Output stops at CallLimit entries (350 in
    ''' digital mode, otherwise 50), and this also sets the shared CallLimit.
    ''' </summary>
    Public Function MergeCallsA(ByVal aArr As String(), ByVal bArr As String()) As String()

        Dim c As Integer
        Dim d As Integer

        If IsDigital() Then
            CallLimit = 350
        Else
            CallLimit = 50
        End If

        Dim i As Integer = 0
        Dim cArr(CallLimit) As String

        For c = 0 To UBound(aArr)
            If UBound(bArr) >= 0 Then
                ' VB's And evaluates both sides, so Min keeps the index inside bArr after d has
                ' passed its end.
                While (d <= UBound(bArr)) And
                        bArr(Min(d, UBound(bArr))) <= aArr(c)
                    ' Example: aArr {A,C} and bArr {B,C,D}. B is taken before C, the C from bArr
                    ' is skipped as equal, and the tail loop adds D. The result is A,B,C,D with i
                    ' = 4.
                    If aArr(c) <> bArr(d) Then
                        cArr(i) = bArr(d)
                        i += 1
                        If i >= CallLimit Then Exit For
                    End If
                    d += 1
                End While
            End If
            cArr(i) = aArr(c)
            i += 1
            If i >= CallLimit Then Exit For
        Next
        While d <= UBound(bArr)
            cArr(i) = bArr(d)
            i += 1
            If i >= CallLimit Then Exit While
            d += 1
        End While
        ' The array keeps i+1 slots, so the last one is left Nothing. In the example above that is
        ' five slots, the fifth empty.
        ReDim Preserve cArr(i)
        MergeCallsA = cArr
    End Function

#End Region

#Region "Transations"

    ''' <summary>
    ''' Converts a stored Preferred Language default that still has literal double quotes around en
    ''' into bare en. Any other value is left alone.
    ''' </summary>
    Friend Sub TranslationUpatePreferredLanguage()
        Try
            Using dr As SQLiteDataReader = AdminDb.ExecuteQuery("SELECT * FROM Settings WHERE Keyy='Preferred Language'")
                If dr.Read() AndAlso dr("Default") = """en""" Then
                    AdminDb.ExecuteNonQuery("UPDATE Settings SET [Default]='en' WHERE Keyy='Preferred Language'")
                End If
            End Using
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Adds the Sector column to ANTENNAS_NEW. What happens when the column already exists depends
    ''' on AdminDb.Execute.
    ''' </summary>
    Public Sub FixAntTbl()

        Dim sqlstring As String

        sqlstring = "ALTER TABLE ANTENNAS_NEW ADD COLUMN Sector NVARCHAR(255)"
        AdminDb.Execute(sqlstring)

    End Sub

    ''' <summary>
    ''' StartPosition skips that many rows of the TS-ordered log, and only rows later than ts are
    ''' rescored. The 1900 default lets every row qualify.
    ''' </summary>
    Public Sub RescoreContest(aContest As Contest, Optional StartPosition As Long = 0L, Optional ts As Date = #1/1/1900#)

        Dim rescoreAlreadyRunning As Boolean = False
        Dim replacedRunning As Boolean = False
        Dim elapsedSeconds As Long = 0
        ' The dupe check's call list holds every call of the log, imported ones too.
        RefillCallsHashSetFromLog()

        SyncLock RescoreLock

            ' RescoreRunCount, the stopwatch and CurrentRescoreCts are read and changed only while
            ' RescoreLock is held, so two requests cannot both see zero and start two runs.
            If RescoreRunCount = 0 Then
                ' No rescore running - start one
                StartRescoreRun(aContest, StartPosition, ts)

            ElseIf RescoreRunStopwatch.ElapsedMilliseconds < RescoreMaxRunMs Then
                ' Running and within timeout - reject
                rescoreAlreadyRunning = True
                elapsedSeconds = RescoreRunStopwatch.ElapsedMilliseconds \ 1000

            Else
                ' Running but exceeded timeout - cancel previous, start new
                If CurrentRescoreCts IsNot Nothing Then CurrentRescoreCts.Cancel()
                replacedRunning = True
                ' Cancellation is cooperative. The old worker stays counted until it notices its
                ' token and exits, so the count can briefly be 2, and WaitForRescore waits for
                ' both.
                StartRescoreRun(aContest, StartPosition, ts)
            End If

        End SyncLock
        ' Status is shown after the lock is released, so no UI call runs while other requests wait
        ' on RescoreLock.
        If rescoreAlreadyRunning Then
            ShowStatus("Rescore already running (started " & elapsedSeconds & "s ago) - request ignored.", False, False, 1, False)
        ElseIf replacedRunning Then
            ShowStatus("Rescore cancelled - new rescore started.", False, False, 1, False)
        End If

    End Sub

    ''' <summary>
    ''' Returns once no rescore is counted as running, so that a reader that asked for one reads its
    ''' scores. The run writes its batches through the entry window's thread, which answers its
    ''' messages meanwhile.
    ''' </summary>
    Public Sub WaitForRescore()
        ' The 5 ms pause between message pumps keeps the wait from spinning the CPU while the
        ' batches the worker sends through Invoke are handled.
        Do While RescoreRunCount > 0
            System.Windows.Forms.Application.DoEvents()
            sSleep(5)
        Loop
    End Sub

    ''' <summary>
    ''' The worker captures its own cts, not CurrentRescoreCts. A later run that replaces the shared
    ''' field therefore cannot redirect the old worker's token, and Cancel on the old source still
    ''' reaches it.
    ''' </summary>
    Private Sub StartRescoreRun(aContest As Contest, StartPosition As Long, ts As Date)

        ' Must be called inside SyncLock
        Dim cts As New CancellationTokenSource()
        CurrentRescoreCts = cts
        ' The count and the stopwatch change before the thread starts, while the caller holds the
        ' lock, so a request arriving at once already sees this run.
        RescoreRunCount += 1
        RescoreRunStopwatch.Restart()
        Dim rescoreWorker As New Thread(
            Sub()
                Try
                    RescoreThread(aContest, StartPosition, ts, cts.Token)
                Finally
                    ' The run is counted until it ends: a later rescore is then no longer refused.
                    SyncLock RescoreLock
                        RescoreRunCount -= 1
                    End SyncLock
                End Try
            End Sub)
        ' As a background thread it does not keep the process alive when the application exits.
        rescoreWorker.IsBackground = True
        rescoreWorker.Name = "RescoreContest"
        rescoreWorker.Start()

    End Sub

    Private Sub RescoreThread(aContest As Contest, StartPosition As Long, ts As Date, token As CancellationToken)
        Using PerformanceTraceHelper.LogStart("RescoreThread, StartPosition:{0}, ts:{1}", StartPosition, ts)
            Dim sw As Stopwatch = Stopwatch.StartNew
            ' Read phase: connect separately, no transaction
            Dim contactsToRescore As New List(Of Contact)
            Try

                ' The read phase uses its own connection to the log file and opens no transaction,
                ' so it does not hold the shared DXLogDb connection while rows are streamed.
                Using tempDb As New SQLiteConnection("Data Source=" & DXLogDb.DBFileDetails.FilePath, True)
                    tempDb.Open()

                    ' For the NH, NV and 7QP QSO parties, multiplier 1 is cleared before rows are
                    ' read.
                    If Station.CurrentContestInstance.ContestName = "QSOPARTY" Then
                        Dim subtype As String = Station.CurrentContestInstance.SubType
                        If subtype = "NH" OrElse subtype = "NV" OrElse subtype = "7QP" Then
                            ClearMultiplier1(aContest)
                        End If
                    End If

                    ' SQLite accepts OFFSET only inside a LIMIT clause, hence the very large
                    ' limit.
                    Dim sqlString As String =
                            " SELECT * From DXLOG WHERE  " & aContest.SQLWhereString() & " order by TS limit 9999999 Offset " & StartPosition

                    Using command As New SQLiteCommand(sqlString, tempDb)
                        Using dr As SQLiteDataReader = command.ExecuteReader

                            While dr.Read
                                ' Returning here disposes the reader and the connection through
                                ' the Using blocks. It also skips the final cache clear, the
                                ' status lines and the score event.
                                If IsShuttingDown OrElse token.IsCancellationRequested Then Return
                                If dr("ts") > ts Then
                                    Dim c As New Contact
                                    c.FromRow(dr, False)
                                    contactsToRescore.Add(c)
                                End If
                            End While
                        End Using
                    End Using
                End Using
            Catch ex As Exception
                ' A read error is reported and the run goes on with whatever contacts were
                ' collected before it.
                HandleError(ex, "", "", "")
            End Try
            Dim contactCount As Integer = 0
            For Each aContact As Contact In contactsToRescore
                If IsShuttingDown OrElse token.IsCancellationRequested Then Return
                contactCount += 1
                ' This in-memory pass only decides which contacts changed. Those are re-read and
                ' rescored again before anything is written.
                aContact.Rescore()
                If contactCount Mod 1000 = 0 Then
                    ShowStatus("Looking at contact # " & CStr(contactCount), False, False, 1, False)
                End If
            Next
            Dim changedContacts As New List(Of Contact)
            For Each checkedContact As Contact In contactsToRescore
                If checkedContact.IsChanged Then changedContacts.Add(checkedContact)
            Next

            Dim contactsUpdated As Integer = 0

            Dim offset As Integer = 0
            While offset < changedContacts.Count
                If IsShuttingDown OrElse token.IsCancellationRequested Then Return
                ' Contacts go to the entry window's thread in groups of 20, so each Invoke blocks
                ' that thread only briefly. Invoke waits, so contactsUpdated holds the full count
                ' before the next batch.
                Dim batchSize As Integer = Math.Min(20, changedContacts.Count - offset)
                Dim batch As List(Of Contact) = changedContacts.GetRange(offset, batchSize)
                Try
                    MainEntryWindow.Invoke(Sub() contactsUpdated += ProcessRescoreBatch(aContest, batch))
                Catch ex As Exception
                    HandleError(ex, "", "", "")
                End Try

                ' offset grows by 20, and 500 is a multiple of 20, so progress shows at 0, 500,
                ' 1000 and so on, naming the last call of the batch.
                If offset Mod 500 = 0 Then
                    ShowStatus(" Rescoring # " & CStr(offset) & " - " & batch(batchSize - 1).CallSign, False, False, 1, False)
                End If
                sSleep(5)
                offset += batchSize
            End While
            ' Caches are cleared only after every batch is written, so later multiplier and dupe
            ' checks see the new scores.
            ClearAllMultiplierAndDupeCaches()

            ShowStatus("Updating " & contactsUpdated & " contacts", False, False, 1, False)

            ShowStatus("Rescored " & contactCount & " contacts, " & contactsUpdated & " changed. in " & sw.ElapsedMilliseconds & " msec", False, False, 1, False)

            Station.RaiseContestScoreUpdated(New Object())
        End Using
    End Sub


    ''' <summary>
    ''' Runs on the entry window's thread, with one DXLogDb transaction per batch. Each contact is
    ''' fetched again from the database by its id, rescored, and written back only if changed. The
    ''' return value counts the successful writes.
    ''' </summary>
    Private Function ProcessRescoreBatch(aContest As Contest, batch As List(Of Contact)) As Integer
        Dim updated As Integer = 0
        DXLogDb.BeginTransaction()
        Try
            For Each aContact As Contact In batch
                Try
                    Dim luContact As New Contact

                    Dim sqlString As String
                    sqlString = " SELECT * From DXLOG WHERE  id = '" & aContact.Id.ToString("N") & "' "

                    aContest.SQLWhereString()

                    Using dr As SQLiteDataReader = DXLogDb.ExecuteQuery(sqlString)
                        If dr.Read Then
                            luContact.FromRow(dr, False)
                        Else
                            ' A contact whose row has gone since the read phase is skipped.
                            ' Leaving the Using still closes its reader.
                            Continue For
                        End If
                    End Using

                    luContact.Rescore()

                    If luContact.IsChanged Then
                        Try
                            luContact.ToRow(Nothing, False, False, False, DXLogDb, True, False)
                            updated += 1
                        Catch ex As Exception
                            HandleError(ex, "", "", "")
                        End Try
                    End If
                Catch ex As Exception
                    ' An error on one contact is handled here and the loop goes on, so only a
                    ' failure outside the per-contact blocks, such as in the commit, rolls the
                    ' batch back.
                    HandleError(ex, "", "", "")
                End Try
            Next
            DXLogDb.CommitTransaction()
        Catch ex As Exception
            DXLogDb.RollbackTransaction()
            HandleError(ex, "", "", "")
        End Try
        Return updated
    End Function

    ''' <summary>
    ''' Works only when contact broadcasting is on. All rows of the current contest are loaded
    ''' before the first send, so the reader is closed during the slow broadcast loop.
    ''' </summary>
    Public Sub RebroadcastContest()

        If N1MMIF.IsBroadcastContact Then
            Dim contacts As New List(Of Contact)
            Try
                Dim sqlstring As String = " SELECT * From DXLOG WHERE " & Station.CurrentContest.SQLWhereString() & " order by TS limit 9999999 "

                Using dr As SQLiteDataReader = DXLogDb.ExecuteQuery(sqlstring)
                    While dr.Read
                        ' Shutdown is checked only while rows are read, not during the broadcast
                        ' loop.
                        If IsShuttingDown Then
                            Exit Sub
                        End If
                        Dim c As New Contact
                        c.FromRow(dr, False)
                        contacts.Add(c)
                    End While
                End Using
            Catch ex As Exception
                HandleError(ex, "", "", "")
            End Try
            For Each aContact As Contact In contacts
                ' The 25 ms pauses before and after each send add about 50 ms per contact, so
                ' 1,000 contacts take roughly 50 seconds.
                sSleep(25)
                aContact.BroadcastContactIfEnabled(True, aContact.CallSign, aContact.Timestamp)
                sSleep(25)
            Next
        End If

    End Sub

#Region "Shared Database support"

    ''' <summary>
    ''' Gets entry of lookup table based on some criteria
    ''' </summary>
    ''' <param name="Typ">Name of the type to search for</param>
    ''' <param name="str">abbreviation to search for</param>
    ''' <returns>key if found. Empty string on failure.</returns>
    Public Function LookupItem(ByVal Typ As String, ByVal str As String) As String
        ' An empty or Nothing str returns the key of the first row of the type. Otherwise the row
        ' must match the abbreviation, with no upper-casing as ValidateInLookup does.
        Dim dr As SQLiteDataReader = Nothing
        LookupItem = ""
        Try
            If Len(str) = 0 Then
                dr = AdminDb.LookupTable.SelectByType(Typ, "", "")
            Else
                dr = AdminDb.LookupTable.SelectByTypeAndAbbreviation(Typ, str, "", "")
            End If
            If dr.Read() Then
                LookupItem = CStr(dr("key"))
            End If
        Finally
            ' No Catch here: errors reach the caller, and the reader is closed first.
            CloseSQLiteDataReader(dr)
        End Try
    End Function


#End Region

End Module
End Namespace
