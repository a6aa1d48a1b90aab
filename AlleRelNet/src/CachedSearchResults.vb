Namespace AlleRel.Net
''' <summary>
''' The calls found so far for one typed call in one list, closest first, gathered from the passes
''' of a search. Each call is kept once, with its smallest distance.
''' </summary>
Public Class CachedSearchResults

    Public ReadOnly Property TypedCall As String
    Private ReadOnly best As New Dictionary(Of String, CallResult)

    Public Sub New(ByVal typedCall As String)
        Me.TypedCall = typedCall
    End Sub

    Public Sub Add(ByVal result As SuperCheckPartialSearchResult)
        If result Is Nothing OrElse result.IsCancelled Then Return
        SyncLock best
            For Each r As CallResult In result.UnsortedResults
                Dim known As CallResult = Nothing
                If Not best.TryGetValue(r.CallSign, known) OrElse r.DistanceValue < known.DistanceValue Then best(r.CallSign) = r
            Next
        End SyncLock
    End Sub

    Public ReadOnly Property SearchResults As CallResult()
        Get
            SyncLock best
                Return best.Values.OrderBy(Function(r) r.DistanceValue).ThenBy(Function(r) r.CallSign).ToArray()
            End SyncLock
        End Get
    End Property

End Class
End Namespace
