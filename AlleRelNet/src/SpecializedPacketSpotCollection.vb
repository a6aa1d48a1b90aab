Namespace AlleRel.Net
''' <summary>
''' Keeps two indexes over the same spots: dict finds a spot by its Key, and lst keeps the spots in
''' the order given by the comparer type T. Every public member takes the shared lock before
''' touching either one, and every change updates both so they hold the same items.
''' </summary>
Class SpecializedPacketSpotCollection(Of T As {IComparer(Of PacketSpot), New})
    ''' <summary>
    ''' Every TryEnter call below passes -1, which waits with no timeout. The else branches return
    ''' -1, Nothing or False only if the call returns false.
    ''' </summary>
    Public ReadOnly [lock] As New System.Threading.ReaderWriterLockSlim
    Dim dict As Dictionary(Of String, PacketSpot)
    Dim lst As SortedSet(Of PacketSpot)
    ''' <summary>
    ''' Each thread gets its own reusable pair of bound spots for range lookups, keyed by managed
    ''' thread id. Concurrent callers never share the bounds they change on each call.
    ''' </summary>
    Dim dictThreadIdAndPairOfPacketSpotForLookup As New System.Collections.Concurrent.ConcurrentDictionary(Of Integer, Tuple(Of PacketSpot, PacketSpot))
    Public ReadOnly Property Count As Integer
        Get
            If [lock].TryEnterReadLock(-1) Then
                Try
                    Return lst.Count
                Finally
                    [lock].ExitReadLock()
                End Try
            Else
                Return -1
            End If
        End Get
    End Property

    Default Public ReadOnly Property Item(key As String) As PacketSpot
        Get
            If [lock].TryEnterReadLock(-1) Then
                Try
                    ' A key that is not present makes the dictionary throw KeyNotFoundException
                    ' rather than return Nothing.
                    Return dict(key)
                Finally
                    [lock].ExitReadLock()
                End Try
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property ItemByIndex(index As Integer) As PacketSpot
        Get
            If [lock].TryEnterReadLock(-1) Then
                Try
                    ' The index is 1-based: index 1 returns the first spot in comparer order.
                    ' ElementAt walks the set from the start, so the cost grows with the index.
                    Return lst.ElementAt(index - 1)
                Finally
                    [lock].ExitReadLock()
                End Try
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public Sub New()
        dict = New Dictionary(Of String, PacketSpot)
        ' New T needs the New constraint on T, and that instance decides the order and equality of
        ' lst.
        lst = New SortedSet(Of PacketSpot)(New T)
    End Sub

    Public Sub AddOrUpdate(item As PacketSpot, ByRef oldItem As PacketSpot)
        Dim result As String = ""
        If [lock].TryEnterWriteLock(-1) Then
            Try
                ' Any existing spot with the same key is removed first and handed back in oldItem,
                ' so an update also moves the spot to its new sorted position. If the write lock
                ' is not taken, oldItem keeps whatever the caller passed in.
                oldItem = Nothing
                result = InternalRemoveIfExistsByKey(item.Key, oldItem)
                If (Not dict.ContainsKey(item.Key)) Then
                    dict.Add(item.Key, item)
                    lst.Add(item)
                End If
            Catch ex As Exception
                ' The status text from the removal step goes into the error report to show how far
                ' the update got.
                HandleError(ex, "", "remove ok = " + item.Key + " " + result, "")
            Finally
                [lock].ExitWriteLock()
            End Try
        End If
    End Sub


    Public Function ContainsKey(key As String) As Boolean
        If [lock].TryEnterReadLock(-1) Then
            Try
                Return dict.Keys.Contains(key)
            Finally
                [lock].ExitReadLock()
            End Try
        Else
            Return False
        End If
    End Function

    Public Sub Clear()
        If [lock].TryEnterWriteLock(-1) Then
            Try
                dict.Clear()
                lst.Clear()
            Finally
                [lock].ExitWriteLock()
            End Try
        End If
    End Sub

    Public Function TryRemove(ps As PacketSpot) As Boolean
        Return TryRemoveByKey(ps.Key)
    End Function

    Public Function TryRemoveByKey(key As String) As Boolean
        ' An upgradeable read lets this thread check for the key and then upgrade to a write lock.
        ' Only one thread can hold upgradeable mode, so no other writer can remove the key between
        ' the check and the removal.
        If [lock].TryEnterUpgradeableReadLock(-1) Then
            Try
                If (dict.ContainsKey(key)) Then
                    [lock].EnterWriteLock()
                    Try
                        Dim oldItem As PacketSpot = Nothing
                        InternalRemoveIfExistsByKey(key, oldItem)
                        Return True
                    Finally
                        [lock].ExitWriteLock()
                    End Try
                Else
                    Return False
                End If
            Finally
                [lock].ExitUpgradeableReadLock()
            End Try
        Else
            Return False
        End If
    End Function

    Public Sub RemoveMany(spots As IEnumerable(Of PacketSpot))
        Dim lstDeletedSpots As New List(Of PacketSpot)
        If [lock].TryEnterWriteLock(-1) Then
            Try
                ' The spots are copied only when broadcasting is on, and every spot passed in is
                ' copied, whether or not it is stored here.
                If AlleRelCommon.N1MMIF IsNot Nothing AndAlso AlleRelCommon.N1MMIF.IsBroadcastSpots Then
                    For Each ps As PacketSpot In spots
                        lstDeletedSpots.Add(ps)
                    Next
                End If

                For Each ps As PacketSpot In spots
                    Dim oldItem As PacketSpot = Nothing
                    InternalRemoveIfExistsByKey(ps.Key, oldItem)
                Next
            Finally
                [lock].ExitWriteLock()
                If lstDeletedSpots.Count > 0 Then
                    ' The notice is sent only after the write lock is released, so the listener
                    ' never runs while this collection is locked.
                    AlleRelCommon.N1MMIF.stn_SpotDeleted(lstDeletedSpots)
                End If
            End Try
        End If
    End Sub

    Public Function GetAndRemoveAll() As IEnumerable(Of PacketSpot)
        ' If the lock is not taken, the caller gets a one-element array holding Nothing, not an
        ' empty one.
        Dim tmpArray(0) As PacketSpot
        If [lock].TryEnterWriteLock(-1) Then
            Try
                ' The snapshot is taken before both indexes are cleared, and it keeps the comparer
                ' order.
                tmpArray = lst.ToArray
                dict.Clear()
                lst.Clear()
                Return tmpArray
            Finally
                [lock].ExitWriteLock()
            End Try
        Else
            Return tmpArray
        End If
    End Function

#Region "Enumeration Methods"
    ''' <summary>
    ''' The caller must already hold the write lock. The return value is an empty string on success,
    ''' otherwise a status text; when both removals fail, the dict message overwrites the lst
    ''' message. Removing from lst depends on the comparer matching the stored spot.
    ''' </summary>
    Private Function InternalRemoveIfExistsByKey(key As String, ByRef oldItem As PacketSpot) As String
        InternalRemoveIfExistsByKey = ""
        oldItem = Nothing
        If dict.ContainsKey(key) Then
            oldItem = dict(key)
            If Not lst.Remove(oldItem) Then
                InternalRemoveIfExistsByKey = "lst Remove failed"
            End If
            If Not dict.Remove(oldItem.Key) Then
                InternalRemoveIfExistsByKey = "dict Remove failed"
            End If
        Else
            InternalRemoveIfExistsByKey = "Dict doesn't contain key"
        End If
    End Function

    Public Sub ForEach(action As Action(Of PacketSpot))
        If [lock].TryEnterReadLock(-1) Then
            Try
                ' The action runs while the read lock is held. Under the lock's default
                ' no-recursion policy, an action that tries to take the write lock on this thread
                ' throws LockRecursionException.
                For Each ps As PacketSpot In lst
                    action(ps)
                Next
            Finally
                [lock].ExitReadLock()
            End Try
        End If
    End Sub

    Public Function FindAll(match As Predicate(Of PacketSpot)) As List(Of PacketSpot)
        Dim tmpList As New List(Of PacketSpot)
        If [lock].TryEnterReadLock(-1) Then
            Try
                For Each ps As PacketSpot In lst
                    If match(ps) Then
                        tmpList.Add(ps)
                    End If
                Next
                Return tmpList
            Finally
                [lock].ExitReadLock()
            End Try
        Else
            Return Nothing
        End If
    End Function

    Public Function GetOldestNSpots(n As Integer) As PacketSpot()
        If [lock].TryEnterReadLock(-1) Then
            Try
                ' Spots are sorted by Timestamp ascending, not in comparer order. When n is larger
                ' than the count, all spots are returned.
                Return lst.OrderBy(Function(ps) ps.Timestamp).Take(n).ToArray
            Finally
                [lock].ExitReadLock()
            End Try
        Else
            Return Nothing
        End If
    End Function

    Public Function GetAllSpotsForBand(band As Single, Optional match As Predicate(Of PacketSpot) = Nothing) As List(Of PacketSpot)
        ' The band value is multiplied by 1000, so a band of 14 is passed as 14000.0 to both band
        ' limit lookups.
        Return GetAllSpotsForFrequencyRange(AlleRelCommon.BandBottom(band * 1000.0, ""), AlleRelCommon.BandTop(band * 1000.0, ""), match)
    End Function

    Public Function GetAllSpotsForFrequency(Freq As Double, Optional match As Predicate(Of PacketSpot) = Nothing) As List(Of PacketSpot)
        ' A range from Freq to Freq returns only the spots whose frequency lies between the two
        ' bounds built below at that same value.
        Return GetAllSpotsForFrequencyRange(Freq, Freq, match)
    End Function

    Public Function GetAllSpotsForFrequencyRange(StartFreq As Double, EndFreq As Double, Optional match As Predicate(Of PacketSpot) = Nothing) As List(Of PacketSpot)
        ' Reversed bounds are only logged and the lookup still goes on. SortedSet.GetViewBetween
        ' throws ArgumentException if the comparer places the lower bound above the upper one.
        If StartFreq > EndFreq Then
            LogError(String.Format("GetAllSpotsForFrequency was called with wrong parameters: StartFreq: '{0}', EndFreq: '{1}' stack trace: '{2}'", StartFreq, EndFreq,
        NorveNix.SharedLib.CallStackString), "", False)
        End If
        'PacketSpot.CallSign is the only string member in PacketSpot and all keys are the spots' frequencies, which are longer than "0"...
        Dim viewPair As Tuple(Of PacketSpot, PacketSpot) = Nothing
        Dim lowerBound As PacketSpot = Nothing
        Dim upperBound As PacketSpot = Nothing
        If dictThreadIdAndPairOfPacketSpotForLookup.TryGetValue(System.Threading.Thread.CurrentThread.ManagedThreadId, viewPair) = False Then
            lowerBound = New PacketSpot
            lowerBound.CallSign = "0"
            lowerBound.Timestamp = DateTime.MinValue
            upperBound = New PacketSpot
            upperBound.CallSign = "ZZZZ"
            upperBound.Timestamp = DateTime.MaxValue
            viewPair = New Tuple(Of PacketSpot, PacketSpot)(lowerBound, upperBound)
            dictThreadIdAndPairOfPacketSpotForLookup.TryAdd(System.Threading.Thread.CurrentThread.ManagedThreadId, viewPair)
        Else
            lowerBound = viewPair.Item1
            upperBound = viewPair.Item2
        End If
        ' The frequencies are set on this thread's own bound pair on every call, so the pair never
        ' needs to be built again.
        lowerBound.Freq = StartFreq
        upperBound.Freq = EndFreq
        Dim retList As List(Of PacketSpot) = Nothing
        If [lock].TryEnterReadLock(-1) Then
            Try
                ' ToList copies the view while the read lock is held, so the returned list does
                ' not change when the set changes later.
                retList = lst.GetViewBetween(lowerBound, upperBound).ToList
            Finally
                [lock].ExitReadLock()
            End Try
        End If
        ' The optional predicate is applied after the lock is released, to the copied list.
        If match IsNot Nothing Then
            Return retList.FindAll(match)
        Else
            Return retList
        End If
    End Function
#End Region

End Class
End Namespace
