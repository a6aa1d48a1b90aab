Imports System.Threading

Namespace AlleRel.Net
''' <summary>
''' dict and lst hold the same spots, and every change to them happens under the write lock.
''' </summary>
Friend Class SpecializedPacketSpotCollection
    Private dict As Dictionary(Of String, PacketSpot) 'here we index by key for faster access
    Private lst As SortedSet(Of PacketSpot) 'this is our list. Maintained to be always be sorted by Frequency
    Private ReadOnly rwl As ReaderWriterLockSlim = New ReaderWriterLockSlim

    Default Public ReadOnly Property Item(key As String) As PacketSpot
        Get
            rwl.TryEnterReadLock(-1)
            Try
                Return dict(key)
            Finally
                rwl.ExitReadLock()
            End Try
        End Get
    End Property

    Public ReadOnly Property ItemByIndex(index As Integer) As PacketSpot
        Get
            rwl.TryEnterReadLock(-1)
            Try
                ' The index is one-based: 1 gives the lowest-frequency spot.
                Return lst.ElementAt(index - 1)
            Finally
                rwl.ExitReadLock()
            End Try
        End Get
    End Property

    Public ReadOnly Property Count As Integer
        Get
            rwl.TryEnterReadLock(-1)
            Try
                Return lst.Count
            Finally
                rwl.ExitReadLock()
            End Try
        End Get
    End Property

    Public Sub New()
        dict = New Dictionary(Of String, PacketSpot)()
        lst = New SortedSet(Of PacketSpot)(New PacketSpotFrequencyAgeAndCallComparer())
    End Sub

    Public Sub AddOrUpdate(item As PacketSpot)
        rwl.TryEnterWriteLock(-1)
        Try
            ' Remove the old entry first. An update that changes frequency or time would otherwise
            ' leave a stale entry in the sorted set, and dict.Add would throw on the duplicate
            ' key.
            InternalRemoveIfExistsByKey(item.Key())
            lst.Add(item)
            dict.Add(item.Key(), item)
        Finally
            rwl.ExitWriteLock()
        End Try
    End Sub

    Public Function ContainsKey(key As String) As Boolean
        rwl.TryEnterReadLock(-1)
        Try
            Return dict.Keys.Contains(key)
        Finally
            rwl.ExitReadLock()
        End Try
    End Function

    Public Sub Clear()
        rwl.TryEnterWriteLock(-1)
        Try
            dict.Clear()
            lst.Clear()
        Finally
            rwl.ExitWriteLock()
        End Try
    End Sub

    Public Function TryRemove(ps As PacketSpot) As Boolean
        rwl.TryEnterUpgradeableReadLock(-1)
        Try
            Dim key As String = ps.Key
            If dict.ContainsKey(key) Then
                ' Only one thread at a time can hold the upgradeable lock, so no other writer can
                ' remove the key between the check and this removal.
                rwl.EnterWriteLock()
                Try
                    InternalRemoveIfExistsByKey(key)
                    Return True
                Finally
                    rwl.ExitWriteLock()
                End Try
            End If
            Return False
        Finally
            rwl.ExitUpgradeableReadLock()
        End Try
    End Function

    Public Sub RemoveMany(spots As IEnumerable(Of PacketSpot))
        rwl.TryEnterWriteLock(-1)
        Try
            For Each ps As PacketSpot In spots
                InternalRemoveIfExistsByKey(ps.Key)
            Next
        Finally
            rwl.ExitWriteLock()
        End Try
    End Sub

    Private Sub InternalRemoveIfExistsByKey(key As String)
        If dict.ContainsKey(key) Then 'remove existing
            Dim old As PacketSpot = dict(key)
            ' Removes the stored instance rather than the caller's, since the set finds it through
            ' its comparer.
            lst.Remove(old)
            dict.Remove(old.Key)
        End If
    End Sub

    Public Sub ForEach(action As Action(Of PacketSpot))
        rwl.TryEnterReadLock(-1)
        Try
            For Each ps In lst
                ' The action runs under the read lock. It must not call a writing method of this
                ' collection: the lock does not allow recursion and would throw.
                action(ps)
            Next
        Finally
            rwl.ExitReadLock()
        End Try
    End Sub

    Public Function FindAll(match As Predicate(Of PacketSpot)) As List(Of PacketSpot)
        Dim ret As New List(Of PacketSpot)
        rwl.TryEnterReadLock(-1)
        Try
            For Each ps In lst
                If match(ps) Then
                    ret.Add(ps)
                End If
            Next
            Return ret
        Finally
            rwl.ExitReadLock()
        End Try
    End Function

    Public Function GetAllSpotsForBand(band As Single, Optional match As Predicate(Of PacketSpot) = Nothing) As List(Of PacketSpot)
        ' Converts the band to kHz, for example 14 becomes 14000.
        Dim iBand As Double = band * 1000 'in kHz
        Return GetAllSpotsForFrequencyRange(BandBottom(iBand, ""), BandTop(iBand, ""), match)
    End Function

    Public Function GetAllSpotsForFrequency(Freq As Double, Optional match As Predicate(Of PacketSpot) = Nothing) As List(Of PacketSpot)
        Return GetAllSpotsForFrequencyRange(Freq, Freq, match)
    End Function

    Public Function GetAllSpotsForFrequencyRange(StartFreq As Double, EndFreq As Double, Optional match As Predicate(Of PacketSpot) = Nothing) As List(Of PacketSpot)
        If (StartFreq > EndFreq) Then
            LogError(String.Format("GetAllSpotsForFrequency was called with wrong parameters: StartFreq: '{0}', EndFreq: '{1}' stack trace: '{2}'", StartFreq, EndFreq, NorveNix.SharedLib.CallStackString()), "", False)
        End If

        'we are looking in dummy spots for interval, with call names being sorted by values 
        'which allow us to choose appropriate range
        Dim lowerBound As New PacketSpot
        lowerBound.CallSign = "0"
        lowerBound.Freq = StartFreq
        lowerBound.Timestamp = Date.MinValue
        Dim upperBound As New PacketSpot
        upperBound.CallSign = "ZZZZ"
        upperBound.Freq = EndFreq
        upperBound.Timestamp = Date.MaxValue

        Dim ret As List(Of PacketSpot) = Nothing
        rwl.TryEnterReadLock(-1)
        Try
            ' ToList copies the view while the read lock is held, so the returned list stays valid
            ' after release, and the filter runs outside the lock.
            ret = lst.GetViewBetween(lowerBound, upperBound).ToList()
        Finally
            rwl.ExitReadLock()
        End Try

        If match IsNot Nothing Then
            Return ret.FindAll(match)
        Else
            Return ret
        End If

    End Function
End Class
End Namespace
