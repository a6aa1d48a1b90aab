Namespace AlleRel.Net
''' <summary>
''' One call found by a check-partial search: the call, its distance from what was typed (0 is
''' exact, lower is closer; see SuperCheckPartialManager) and, where the search worked it out, a
''' mark per character of the call (0 = matching) for highlighting. Immutable but for
''' DisplayAsDupe, which the check window sets for calls already worked.
''' </summary>
Public Class CallResult

    Public ReadOnly Property CallSign As String
    Public ReadOnly Property DistanceValue As Byte
    Public ReadOnly Property Similarity As Byte()
    Public Property DisplayAsDupe As Boolean

    Public Sub New(ByVal callSign As String, ByVal distanceValue As Byte, Optional ByVal similarity As Byte() = Nothing)
        Me.CallSign = callSign
        Me.DistanceValue = distanceValue
        Me.Similarity = similarity
    End Sub

End Class
End Namespace
