' Adapts an ExtIO object to ISdrDevice by forwarding each member but IsGuiModal to one wrapped
' instance, created in the constructor. The wrapped object's SamplesAvailable event is raised
' again here with the same arguments. Open, start and suspend state live only in the wrapped
' object, so this class keeps none of its own.
Imports System.Numerics

Friend Class ExtioSdrDevice
    Implements ISdrDevice

    ''' <summary>
    ''' WithEvents is what lets the Handles clause below receive the wrapped object's sample event.
    ''' Assigning a new object to this field moves that subscription to the new object.
    ''' </summary>
    Private WithEvents anExtIOReal As CYRETECExtIOInterface.ExtIO

    Public Sub New()
        anExtIOReal = New CYRETECExtIOInterface.ExtIO()
    End Sub

    Public ReadOnly Property IsHardwareOpen As Boolean Implements ISdrDevice.IsHardwareOpen
        Get
            Return anExtIOReal.IsHardwareOpen
        End Get
    End Property

    Public ReadOnly Property IsHardwareStarted As Boolean Implements ISdrDevice.IsHardwareStarted
        Get
            Return anExtIOReal.IsHardwareStarted
        End Get
    End Property

    Public Property IsSamplingSuspended As Boolean Implements ISdrDevice.IsSamplingSuspended
        Get
            Return anExtIOReal.IsSamplingSuspended
        End Get
        Set(value As Boolean)
            anExtIOReal.IsSamplingSuspended = value
        End Set
    End Property

    Public Sub UseLibrary(fileName As String) Implements ISdrDevice.UseLibrary
        anExtIOReal.UseLibrary(fileName)
    End Sub

    Public Function OpenHW() As Integer Implements ISdrDevice.OpenHW
        Return anExtIOReal.OpenHW()
    End Function

    Public Sub StartHW(freq As Integer) Implements ISdrDevice.StartHW
        anExtIOReal.StartHW(freq)
    End Sub

    Public Sub StopHW() Implements ISdrDevice.StopHW
        anExtIOReal.StopHW()
    End Sub

    Public Sub CloseHW() Implements ISdrDevice.CloseHW
        anExtIOReal.CloseHW()
    End Sub

    Public Sub HideGUI() Implements ISdrDevice.HideGUI
        anExtIOReal.HideGUI()
    End Sub

    Public Sub ShowGUI() Implements ISdrDevice.ShowGUI
        anExtIOReal.ShowGUI()
    End Sub

    ''' <summary>
    ''' Fixed at False here rather than read from the wrapped object.
    ''' </summary>
    Public ReadOnly Property IsGuiModal As Boolean Implements ISdrDevice.IsGuiModal
        Get
            Return False
        End Get
    End Property

    Public Function GetHWLO() As Integer Implements ISdrDevice.GetHWLO
        Return anExtIOReal.GetHWLO()
    End Function

    Public Sub SetHWLO(freq As Integer) Implements ISdrDevice.SetHWLO
        anExtIOReal.SetHWLO(freq)
    End Sub

    Public Function GetHWSR() As Integer Implements ISdrDevice.GetHWSR
        Return anExtIOReal.GetHWSR()
    End Function

    Public Event SamplesAvailable(sender As Object, ByRef data As Complex(), len As Integer, RadioNr As Integer) _
            Implements ISdrDevice.SamplesAvailable

    ''' <summary>
    ''' The sender is passed through unchanged, so handlers see the wrapped ExtIO object as the
    ''' sender, not this adapter. data is ByRef in both events, so a handler that replaces the array
    ''' also changes the reference held by whoever raised the wrapped event.
    ''' </summary>
    Private Sub anExtIOReal_SamplesAvailable(sender As Object, ByRef data() As Complex, len As Integer, RadioNr As Integer) Handles anExtIOReal.SamplesAvailable
        RaiseEvent SamplesAvailable(sender, data, len, RadioNr)
    End Sub
End Class
