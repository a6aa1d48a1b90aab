Namespace AlleRel.Net
Partial Public Class AvailableMultsAndQs

    ''' <summary>
    ''' The bit of a band (in MHz, as the log stores it) in the band masks MultBandDisplay holds:
    ''' bit n+1 for band row n, so 160 m is 4 and the six HF contest bands make 2732; 0 for no band.
    ''' </summary>
    Friend Shared Function BandToMBD(ByVal band As Single) As Integer
        ' By the band names first: 1.8!, 10, 18 and 24 times 1000 lie outside their bands' edges.
        Dim entry As Integer = BandButtonSelectionDialog.BandIndexOf(band)
        Dim row As Integer = If(entry >= 0, entry + 1, BandIndexFor(band * 1000.0))
        If row <= 0 OrElse row > 29 Then Return 0
        Return 1 << (row + 1)
    End Function
End Class
End Namespace
