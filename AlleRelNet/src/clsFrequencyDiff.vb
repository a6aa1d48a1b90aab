' Pairs a packet spot with a frequency difference and supplies comparers that sort spots or such
' pairs. Each comparer breaks ties on its first key by a fixed chain of further keys.
Option Explicit On
Namespace AlleRel.Net
Friend Class FrequencyDiffForPacketSpot

    Friend ReadOnly Property FDiff() As Double
        Get
            Return _fDiff
        End Get
    End Property

    Friend ReadOnly Property ps() As PacketSpot
        Get
            Return _ps
        End Get
    End Property

    Friend Sub New(ByVal fDiff As Double, ByVal ps As PacketSpot)
        Me._fDiff = fDiff
        Me._ps = ps
    End Sub

    Private _fDiff As Double
    Private _ps As PacketSpot


End Class

Friend Class FrequencyDiffAndPacketSpotAgeAndCallComparer
    Implements IComparer(Of FrequencyDiffForPacketSpot)

    Public Function Compare(ByVal x As FrequencyDiffForPacketSpot, ByVal y As FrequencyDiffForPacketSpot) As Integer Implements IComparer(Of FrequencyDiffForPacketSpot).Compare
        ' Smallest difference first; for equal differences the newer spot comes first because y
        ' and x are swapped, then callsign by String.CompareTo, which is culture-aware.
        Dim result = x.FDiff.CompareTo(y.FDiff)
        If result = 0 Then
            result = y.ps.Timestamp.CompareTo(x.ps.Timestamp)
            If result = 0 Then
                result = x.ps.CallSign.CompareTo(y.ps.CallSign)
            End If
        End If
        Return result
    End Function

End Class

Friend Class PacketSpotFrequencyAgeAndCallComparer : Implements IComparer(Of PacketSpot)

    Public Function Compare(ByVal x As PacketSpot, ByVal y As PacketSpot) As Integer Implements IComparer(Of PacketSpot).Compare
        ' Ascending frequency, then older spot first, then ordinal callsign, so spots with the
        ' same frequency and time order "AB1" before "ab1".
        Dim result = x.Freq.CompareTo(y.Freq)
        If result = 0 Then
            result = x.Timestamp.CompareTo(y.Timestamp)
            If result = 0 Then
                result = String.CompareOrdinal(x.CallSign, y.CallSign)
            End If
        End If
        Return result
    End Function

End Class

Friend Class PacketSpotAgeComparer : Implements IComparer(Of PacketSpot)

    Public Function Compare(ByVal x As PacketSpot, ByVal y As PacketSpot) As Integer Implements IComparer(Of PacketSpot).Compare
        ' Oldest spot first; spots with equal timestamps compare as equal.
        Return x.Timestamp.CompareTo(y.Timestamp)
    End Function

End Class
End Namespace
