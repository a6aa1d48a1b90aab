' Holds plain data about signals seen in a spectrum. SpectrumSignal carries one signal's
' frequency, mode, levels and width, and can tell whether that signal counts as transmitting.
' SpotData keeps current, minimum, maximum and average values for a spot's center, low edge, high
' edge and bandwidth, along with its timestamps, slot index and count.
Namespace AlleRel.Net
Public Class SpectrumSignal
    Public Property Frequency As Double = 0
    Public Property Mode As String = "CW"
    Public Property InstantValue As Integer = 0
    Public Property SignalPower As Single = Single.PositiveInfinity
    ' infinity means not set
    ' in A/DXXX technology what comes from DX is the noise power Pn
    ' so the magnitude SignalPower = Pn
    Public Property AverageValue As Single = 0
    Public Property Width As Double = 0

    Friend Function IsTransmitting() As Boolean
        ' SignalPower defaults to positive infinity, so while it is unset this is true for any
        ' InstantValue. With SignalPower 40 and InstantValue 55 it is false.
        Return SignalPower >= InstantValue
    End Function

End Class

Public Class SpotData
    Public Property centerFreqCurrent As Double
    Public Property centerFreqMin As Double
    Public Property centerFreqMax As Double
    Public Property centerFreqAvg As Double

    Public Property lowFreqCurrent As Double
    Public Property lowFreqMin As Double
    Public Property lowFreqMax As Double
    Public Property lowFreqAvg As Double

    Public Property highFreqCurrent As Double
    Public Property highFreqMin As Double
    Public Property highFreqMax As Double
    Public Property highFreqAvg As Double

    Public Property bandwidthCurrent As Double
    Public Property bandwidthMin As Double
    Public Property bandwidthMax As Double
    Public Property bandwidthAvg As Double

    Public Property lastUpdated As Date
    Public Property lastEmitted As Date

    Public Property slotIndex As Integer

    Public Property count As Integer = 1

End Class

End Namespace
