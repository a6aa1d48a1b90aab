' Counts how often each call appears in telnet spots and keeps the set of calls whose count has
' reached the check-partial threshold. Spot events from the station object go through
' StoreCallsignForSCP into AdjustSpotCnt, which weights each spot by its quality tag, and readers
' take the active set through Array or ArrayReload. One reader-writer lock guards both the count
' dictionary and the active set, which are updated together. Counts are stored in and reloaded
' from the SpotCount table, and TruncateDictionary drops entries unseen for 50 hours.
Imports System.Threading
Imports AlleRel.Net.NorveNix
Imports System.Data.SQLite


Namespace AlleRel.Net
Public Class TelnetCallsArray
    Friend WithEvents stn As StationClass

    ''' <summary>
    ''' Calls whose count is at or above ScpTelnetCallThreshold; a subset of the dictionary keys,
    ''' kept in step on adds, removals and loads.
    ''' </summary>
    Private _currentlyActiveCalls As HashSet(Of String)
    'This dictionary will keep track how many distinct reporters the spotted call had
    'we might want to turn it into RxCall's if there are two different operators spotting the call
    Private _dictionary As New Dictionary(Of String, SpotCountValues)()
    ''' <summary>
    ''' Guards both collections; TryEnter with -1 waits without a timeout, and each entered lock is
    ''' released in a Finally.
    ''' </summary>
    Private ReadOnly [lock] As New ReaderWriterLockSlim()


    Public Function CallsCount() As String
        Return _dictionary.Count.ToString()
    End Function

    ''' <summary>
    ''' Returns a copy of the active set taken under the read lock, so callers can iterate it while
    ''' spots keep arriving.
    ''' </summary>
    Public ReadOnly Property Array() As String()
        Get
            If [lock].TryEnterReadLock(-1) Then
                Try
                    Return _currentlyActiveCalls.ToArray()
                Finally
                    [lock].ExitReadLock()
                End Try
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' The Static local builds the single instance on the first call and returns the same one
    ''' afterwards; the constructor is private.
    ''' </summary>
    Public Shared Function GetInstance() As TelnetCallsArray
        Static instance As New TelnetCallsArray()
        Return instance
    End Function

    Private Sub New()
        stn = AlleRelCommon.Station

        _currentlyActiveCalls = New HashSet(Of String)()
        ' The dictionary is still empty at this point, so the active set stays empty until
        ' LoadSpotCalls or incoming spots fill it.
        LoadCurrentData()

    End Sub

    Private Sub LoadCurrentData()

        ' Rebuilds the active set from the counts, so calls zeroed or below the threshold drop
        ' out.
        If [lock].TryEnterWriteLock(-1) Then
            Try
                Dim calls As New List(Of String)(_dictionary.Keys)
                _currentlyActiveCalls.Clear()
                For Each call1 In calls
                    Dim cnt As New SpotCountValues
                    cnt = _dictionary(call1)
                    If cnt.Count >= AlleRelCommon.ScpTelnetCallThreshold Then _currentlyActiveCalls.Add(call1)
                Next


            Finally
                [lock].ExitWriteLock()
            End Try
        End If

    End Sub

    Public Function GetCallsignCount(ByVal Callsign As String) As Integer
        'This function is used to find out how many times a certain
        'callsign has been in the spots or been spotted
        'Mostly called from RBNDialog

        Dim val As Integer = 0

        If [lock].TryEnterWriteLock(-1) Then
            Try
                Dim cnt As SpotCountValues = Nothing
                If _dictionary.TryGetValue(Callsign, cnt) Then val = _dictionary(Callsign).Count
            Finally
                [lock].ExitWriteLock()
            End Try
        End If
        Return val
    End Function

    ''' <summary>
    ''' Returns True only for a known call. The call stays in the active set until LoadCurrentData
    ''' rebuilds it, as ArrayReload does.
    ''' </summary>
    Public Function ZeroCallsignCount(ByVal Callsign As String) As Boolean
        'This function is used to reset the count to 0 after
        'calling. This will stop CQing after a call (or calls)
        Dim val As Boolean = False
        If [lock].TryEnterWriteLock(-1) Then
            Try
                Dim cnt As SpotCountValues = Nothing
                If _dictionary.TryGetValue(Callsign, cnt) Then
                    _dictionary(Callsign).Count = 0
                    val = True
                End If
            Finally
                [lock].ExitWriteLock()
            End Try
        End If
        Return val
    End Function

    Public Sub SaveSpotCalls()

        If PacketDB Is Nothing Then Exit Sub

        If [lock].TryEnterReadLock(-1) Then
            Try
                ' The table is wiped and rewritten inside one transaction, so if any insert fails
                ' the rollback keeps the previous rows.
                PacketDB.BeginTransaction()
                PacketDB.ExecuteNonQuery("Delete from SpotCount")
                For Each item In _dictionary
                    Dim MylsSqlParameters3 As New List(Of SQLiteParameter)
                    Dim mysSql3 As String = "INSERT INTO SpotCount (Call, TS, Count) VALUES (@Call, @TS, @Count)"
                    AddSqlParam(MylsSqlParameters3, "@Call", DbType.String, item.Key)
                    AddSqlParam(MylsSqlParameters3, "@TS", DbType.DateTime, item.Value.TS)
                    AddSqlParam(MylsSqlParameters3, "@Count", DbType.Int32, item.Value.Count)
                    PacketDB.ExecuteNonQuery(mysSql3, MylsSqlParameters3)
                Next
            Catch ex As Exception
                PacketDB.RollbackTransaction()
                HandleError(ex, "", "Could not update the DBSpotCount table. Rolled back transaction.", "")
                Exit Sub
            Finally
                [lock].ExitReadLock()
            End Try
            ' Commit runs after the read lock is released; after a rollback the Exit Sub in the
            ' Catch skips it, while the Finally still releases the lock.
            Try
                PacketDB.CommitTransaction()
            Catch ex As Exception
                HandleError(ex, "", "", "")
            End Try

        End If


    End Sub

    Public Sub LoadSpotCalls()
        Dim rdr As SQLiteDataReader = Nothing
        Dim counters As SpotCountValues = Nothing
        Dim SQLstring As String

        ' Only rows spotted within the last 60 hours are loaded; e.g. at noon, rows from midnight
        ' two days earlier onward.
        Dim ts As DateTime = DateAdd(DateInterval.Hour, -60, GMTNow)

        Try
            SQLstring = String.Format("Select Call, Count, TS from SpotCount where (TS >= '{0}')", uTS(ts))

            rdr = PacketDB.ExecuteQuery(SQLstring)

            If [lock].TryEnterWriteLock(-1) Then
                Try
                    ' Clearing first makes the load replace the in-memory counts rather than merge
                    ' with them; the active set is rebuilt row by row against the threshold.
                    _currentlyActiveCalls.Clear()
                    _dictionary.Clear()
                    While rdr.Read
                        Dim LocalCall As String = rdr.Item("Call")
                        counters = New SpotCountValues
                        counters.Count = rdr.Item("Count")
                        counters.TS = CType(rdr.Item("TS"), DateTime)
                        _dictionary.Add(LocalCall, counters)
                        If counters.Count >= AlleRelCommon.ScpTelnetCallThreshold Then _currentlyActiveCalls.Add(LocalCall)


                    End While
                Finally
                    [lock].ExitWriteLock()
                End Try
            End If

        Finally
            CloseSQLiteDataReader(rdr)
        End Try

    End Sub

    Public ReadOnly Property ArrayReload() As String()
        Get
            LoadCurrentData()
            Return Array
        End Get
    End Property


    Public Sub TruncateDictionary()
        Dim DictionaryEntries As Integer = _dictionary.Count
        If [lock].TryEnterWriteLock(-1) Then
            Try
                Dim calls As New List(Of String)(_dictionary.Keys)
                Dim ts As DateTime
                Dim cnt As SpotCountValues
                ' Entries whose last spot is over 50 hours old leave both collections; the keys
                ' are copied to a list first because the dictionary cannot change while being
                ' enumerated.
                ts = DateAdd(DateInterval.Hour, -50, GMTNow)
                For Each call1 In calls
                    cnt = New SpotCountValues
                    cnt = _dictionary(call1)
                    If cnt.TS < ts Then
                        _dictionary.Remove(call1)
                        _currentlyActiveCalls.Remove(call1)
                    End If
                Next

            Finally
                [lock].ExitWriteLock()
            End Try
        End If
    End Sub

    Private Sub StoreCallsignForSCP(ByVal Callsign As String, ByVal Comment As String) Handles stn.StoreCallsignForSCP

        'Data from Telnet spot. Callsign of Spotee (or spotter if callsign is to long) and the comment from the spot. Frequency is already updated.
        'all processing will be done here so the main stream will not be affected
        Dim BaseCallSign As String = BaseCall(Callsign.Trim())

        ' Empty calls and calls ending in /B are ignored; otherwise the base form is counted and,
        ' when it differs, the full call too, so each gains a count from one spot.
        Callsign = Callsign.Trim()
        If Callsign.Length = 0 Then Exit Sub
        If Right(Callsign, 2) = "/B" Then Exit Sub
        'Keep track of how many times a callsign got spotted 
        'we can use this later to make archive an RxCalls
        'or when two different operators spots a signal it might be worth checking
        ' for a new mult.
        AdjustSpotCnt(BaseCallSign, Comment)
        If BaseCallSign <> Callsign Then
            AdjustSpotCnt(Callsign, Comment)
        End If
    End Sub

    ''' <summary>
    ''' Weights one spot by its quality tag: untagged or Q adds 1, V adds 2, and B or ? (also BUST
    ''' in the call or comment) removes a known call or leaves an unknown one out. E.g. a call at 1
    ''' spotted with V goes to 3; counts stop at 100.
    ''' </summary>
    Private Sub AdjustSpotCnt(ByVal CallsignStr As String, ByVal CommentStr As String)
        If [lock].TryEnterWriteLock(-1) Then
            Try
                Dim counters As SpotCountValues = Nothing
                Dim KeyFound As Boolean = _dictionary.TryGetValue(CallsignStr, counters)
                ' SpotCountValues is a class, so on a hit counters is the stored entry and is
                ' changed in place; its timestamp is refreshed before the tag is looked at.
                If Not KeyFound Then counters = New SpotCountValues
                counters.TS = GMTNow()
                Dim GotQtag As String = GetQualityTag(CommentStr)
                If CallsignStr.Contains("BUST") OrElse CommentStr.Contains("BUST") Then GotQtag = "B"
                If Not KeyFound Then
                    Select Case GotQtag
                        Case "", "Q"
                            counters.Count = 1
                        Case "V"
                            counters.Count = 2
                        Case "B", "?"
                            ' Exit Sub inside the Try still runs the Finally, so the lock is
                            ' released.
                            Exit Sub
                    End Select
                    _dictionary.Add(CallsignStr, counters)
                    If counters.Count >= AlleRelCommon.ScpTelnetCallThreshold Then _currentlyActiveCalls.Add(CallsignStr)
                    Exit Sub
                Else
                    Select Case GotQtag
                        Case "", "Q"
                            counters.Count += 1
                        Case "V"
                            counters.Count += 2
                        Case "B", "?"
                            _dictionary.Remove(CallsignStr)
                            _currentlyActiveCalls.Remove(CallsignStr)
                            Exit Sub
                    End Select
                End If
                If counters.Count > 100 Then counters.Count = 100
                _dictionary(CallsignStr) = counters
                If counters.Count >= AlleRelCommon.ScpTelnetCallThreshold Then _currentlyActiveCalls.Add(CallsignStr)
            Finally
                [lock].ExitWriteLock()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' A tag counts only in a comment of exactly 31 characters whose last two characters, trimmed,
    ''' are Q, ? or V, or B when characters 28 to 31 read ") B "; any other comment gives an empty
    ''' tag, which the caller treats as a plain spot.
    ''' </summary>
    Private Function GetQualityTag(CommentStr As String) As String
        If CommentStr.Trim().Length = 0 Then
            Return ""
        End If

        ' it is ok if trimmed length is less then 2
        Dim qtag As String = Right(CommentStr, 2).Trim()


        If CommentStr.Length = 31 _
            AndAlso (qtag = "Q" _
            OrElse qtag = "?" _
            OrElse qtag = "V" _
            OrElse (qtag = "B" AndAlso Mid(CommentStr, 28, 4) = ") B ")) Then

            Return qtag
        End If
        Return ""


    End Function


End Class

''' <summary>
''' Mutable per-call record: Count is the weighted spot total and TS the time of the latest spot,
''' used when truncating and loading.
''' </summary>
Public Class SpotCountValues
    Friend Count As Integer
    Friend TS As DateTime
End Class
End Namespace
