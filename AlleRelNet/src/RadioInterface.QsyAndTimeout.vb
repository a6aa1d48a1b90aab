Namespace AlleRel.Net
Partial Public Class RadioInterface

    ''' <summary>Maker of the radio; None when no radio is set.</summary>
    Public Enum ManufacturerType
        None = 0
    End Enum

    ''' <summary>The frequency as the entry window shows it.</summary>
    Public Property FrequencyText As String = ""

    ''' <summary>Communication timeout in seconds: 0 switches it off, otherwise 5 to 200,000.</summary>
    Public Function RadioTimeoutValidate(ByVal seconds As Double) As Integer
        If seconds <= 0 Then Return 0
        Return CInt(Math.Max(5, Math.Min(200000, seconds)))
    End Function

    ''' <summary>Tunes this radio to the spot (mode, split and frequency).</summary>
    Public Sub QsyToSpot(ByVal ps As PacketSpot, ByVal SO2VMakeActive As Boolean)
        Call New SpotQsyClosure With {.Spot = ps, .UseActiveRadio = SO2VMakeActive, .Radio = Me}.QsyToSpot()
    End Sub

End Class
End Namespace
