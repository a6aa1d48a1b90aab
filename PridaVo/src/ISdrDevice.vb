' Contract for a radio hardware driver: load a library, open, start at a frequency, stop and close
' the hardware, show or hide its GUI, read LO and sample rate, and deliver complex sample blocks
' through SamplesAvailable.
Imports System.Numerics

Interface ISdrDevice

    Event SamplesAvailable(sender As Object, ByRef data As Complex(), len As Integer, RadioNr As Integer)
    ReadOnly Property IsHardwareOpen As Boolean
    ReadOnly Property IsHardwareStarted As Boolean
    Property IsSamplingSuspended As Boolean

    Sub UseLibrary(fileName As String)
    Function OpenHW() As Integer
    Sub StartHW(freq As Integer)
    Sub StopHW()
    Sub CloseHW()

    Sub HideGUI()
    Sub ShowGUI()
    ReadOnly Property IsGuiModal As Boolean

    Function GetHWLO() As Integer
    Sub SetHWLO(freq As Integer)
    Function GetHWSR() As Integer
End Interface
