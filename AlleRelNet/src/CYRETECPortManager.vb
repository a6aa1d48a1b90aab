Namespace AlleRel.Net
''' <summary>
''' The logger's ports (the global CYRETECPorts): COM ports 1-8 and LPT ports 9-11, each a
''' CYRETECPort with its saved settings and its comm object. Finds the port that serves a radio
''' for CAT, CW, PTT, DVK, digital modes or the two-radio controller, and passes the station's
''' switching (transmit, active radio, stereo, antennas) to the ports that do it. The configuration
''' dialog edits a copy (CopyFrom) and checks it before it is taken; its rows are the list's
''' positions and port numbers, so the list starts with an unused port 0.
''' </summary>
Friend Class CYRETECPortManager

    Public Const NumberOfComPorts As Short = 8
    Public ReadOnly Property Ports As New ArrayList

    Private Shared _instance As CYRETECPortManager
    Private Shared ReadOnly instanceLock As New Object

    Public Shared Function GetInstance() As CYRETECPortManager
        SyncLock instanceLock
            If _instance Is Nothing Then
                _instance = New CYRETECPortManager
                For n As Short = 0 To NumberOfComPorts + 3
                    _instance.Ports.Add(NewPort(n))
                Next
            End If
            Return _instance
        End SyncLock
    End Function

    Private Shared Function NewPort(ByVal portNumber As Short) As CYRETECPort
        Return New CYRETECPort With {.PortNumber = portNumber, .CYRETECCommPort = New CYRETECComm With {.PortNumber = portNumber}}
    End Function

    ''' <summary>A copy of another manager's ports, for the configuration dialog to edit.</summary>
    Public Function CopyFrom(ByVal source As CYRETECPortManager) As CYRETECPortManager
        Dim copy As New CYRETECPortManager
        SyncLock source.Ports.SyncRoot
            For Each p As CYRETECPort In source.Ports
                copy.Ports.Add(p.copy())
            Next
        End SyncLock
        Return copy
    End Function

    Private Function Find(ByVal match As Func(Of CYRETECPort, Boolean)) As CYRETECPort
        SyncLock Ports.SyncRoot
            For Each p As CYRETECPort In Ports
                If match(p) Then Return p
            Next
        End SyncLock
        Return Nothing
    End Function

    Private Function Count(ByVal match As Func(Of CYRETECPort, Boolean)) As Integer
        Dim n As Integer = 0
        SyncLock Ports.SyncRoot
            For Each p As CYRETECPort In Ports
                If match(p) Then n += 1
            Next
        End SyncLock
        Return n
    End Function

    Private Sub ForEachPort(ByVal action As Action(Of CYRETECPort))
        Dim list As CYRETECPort()
        SyncLock Ports.SyncRoot
            list = Ports.Cast(Of CYRETECPort).ToArray()
        End SyncLock
        For Each p As CYRETECPort In list
            action(p)
        Next
    End Sub

    ''' <summary>True when the port belongs to the radio (0 means both radios).</summary>
    Private Shared Function IsFor(ByVal p As CYRETECPort, ByVal radioNr As Integer) As Boolean
        Return p.AssociatedRadioNr = radioNr OrElse p.AssociatedRadioNr = 0
    End Function

    Default Public ReadOnly Property Item(ByVal portNumber As Integer) As CYRETECPort
        Get
            Return Find(Function(p) p.PortNumber = portNumber)
        End Get
    End Property

    Public Function CYRETECPortForPortNum(ByVal portNumber As Integer) As CYRETECPort
        Return Item(portNumber)
    End Function

#Region "Settings"
    Public Sub GetSettings()
        ForEachPort(Sub(p)
                        If p.CYRETECCommPort Is Nothing Then p.CYRETECCommPort = New CYRETECComm With {.PortNumber = p.PortNumber}
                        p.GetSettings()
                    End Sub)
    End Sub

    ''' <summary>
    ''' Sets up the line functions of every port (which opens the CW and footswitch ports) and opens
    ''' the ports of a two-radio controller.
    ''' </summary>
    Public Sub SetRTSDTR()
        ForEachPort(Sub(p)
                        p.SetRTSDTR()
                        If p.IsComport() AndAlso p.IsOtherPort AndAlso (p.IsMK2RPort OrElse p.TwoRadioProtocol = "OTRSP") Then p.OpenPort()
                    End Sub)
    End Sub

    ''' <summary>
    ''' After the port dialog: a port that does nothing drops its functions, and an Other port on
    ''' the parallel port takes the CW and PTT pins.
    ''' </summary>
    Public Sub CleanUp(ByVal port As CYRETECPort)
        If port Is Nothing Then Return
        If Not port.IsActivePort() Then
            port.DTRFunction = "Always Off"
            port.RTSFunction = "Always Off"
            port.FSFunction = "None"
            port.IsWinKey = False
            port.IsDVK = False
            port.TwoRadioProtocol = "None"
        ElseIf port.IsOtherPort Then
            port.SetOtherDefaults()
        End If
    End Sub

    ''' <summary>False, after telling the user, when two radio ports serve the same radio.</summary>
    Public Function CheckForDuplicateRadioNr() As Boolean
        For radioNr As Integer = 1 To 2
            Dim nr As Integer = radioNr
            If Count(Function(p) p.IsRadioPort() AndAlso p.AssociatedRadioNr = nr) > 1 Then
                MsgBox("More than one radio port is set for radio " & radioNr & ".", MsgBoxStyle.Critical, "Configuration Error")
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' False, after telling the user, when a port keys CW or runs a Winkey without being a radio
    ''' port or an Other port.
    ''' </summary>
    Public Function CheckForValidCW_OtherPort() As Boolean
        Dim bad As CYRETECPort = Find(Function(p) (p.DTRFunction = "CW" OrElse p.RTSFunction = "CW" OrElse p.IsWinKey) AndAlso
                                                  Not p.IsOtherPort AndAlso Not p.IsRadioPort())
        If bad Is Nothing Then Return True
        MsgBox("Port " & bad.PortNumber & " keys CW but is not set as an Other port.", MsgBoxStyle.Critical, "Configuration Error")
        Return False
    End Function
#End Region

#Region "Finding ports"
    Public ReadOnly Property RadioCount As Integer
        Get
            Return Count(Function(p) p.IsRadioPort())
        End Get
    End Property

    Public ReadOnly Property DigitalCount As Integer
        Get
            Return Count(Function(p) p.IsDigitalPort)
        End Get
    End Property

    ''' <summary>1 or 2: how many radios the radio ports serve.</summary>
    Public ReadOnly Property NumRadios As Integer
        Get
            Return If(Count(Function(p) p.IsRadioPort() AndAlso p.AssociatedRadioNr = 2) > 0, 2, 1)
        End Get
    End Property

    Public Function RadioPortFor(ByVal radioNr As Integer) As CYRETECPort
        Return Find(Function(p) p.IsRadioPort() AndAlso p.AssociatedRadioNr = radioNr)
    End Function

    ''' <summary>The n-th radio port in the list (1 the first), whichever radio it serves.</summary>
    Public Function RadioPortNumber(ByVal n As Integer) As CYRETECPort
        SyncLock Ports.SyncRoot
            Return Ports.Cast(Of CYRETECPort).Where(Function(p) p.IsRadioPort()).ElementAtOrDefault(n - 1)
        End SyncLock
    End Function

    ''' <summary>The COM port set for a radio, whether or not a radio type is chosen for it.</summary>
    Public Function BaseRadioPortFor(ByVal radioNr As Integer) As CYRETECPort
        Dim p As CYRETECPort = RadioPortFor(radioNr)
        If p IsNot Nothing Then Return p
        Return Find(Function(x) x.IsComport() AndAlso x.ComPortNum > 0 AndAlso x.RadioType <> 0 AndAlso x.AssociatedRadioNr = radioNr)
    End Function

    Public Function IsComPortExistForRadioNr(ByVal radioNr As Integer) As Boolean
        Dim p As CYRETECPort = BaseRadioPortFor(radioNr)
        Return p IsNot Nothing AndAlso p.ComPortNum > 0
    End Function

    Public Function CWPortFor(ByVal radioNr As Integer) As CYRETECPort
        Return Find(Function(p) p.IsCWPort() AndAlso IsFor(p, radioNr))
    End Function

    ''' <summary>The address the CW port of the radio keys at (0 without one).</summary>
    Public Function CWAdjPortAddress(ByVal radioNr As Integer) As UShort
        Dim p As CYRETECPort = CWPortFor(radioNr)
        Return If(p Is Nothing, 0US, p.AdjPortAddress())
    End Function

    Public Function OtherPort(ByVal radioNr As Integer) As CYRETECPort
        Return Find(Function(p) p.IsOtherPort AndAlso IsFor(p, radioNr))
    End Function

    Public Function LPTPortFor(ByVal radioNr As Integer) As CYRETECPort
        Return Find(Function(p) Not p.IsComport() AndAlso p.IsOtherPort AndAlso IsFor(p, radioNr))
    End Function

    Public Function DigitalPortFor(ByVal radioNr As Integer) As CYRETECPort
        Return Find(Function(p) p.IsDigitalPort AndAlso IsFor(p, radioNr))
    End Function

    Public Function DigitalPortForDigitalInterface(ByVal digitalWindowNr As Integer) As CYRETECPort
        Return Find(Function(p) p.IsDigitalPort AndAlso p.AssociatedDigWndNr = digitalWindowNr)
    End Function

    ''' <summary>The LPT port of radio 2's antennas when it has one of its own, else 0.</summary>
    Public ReadOnly Property SeparateAntennaPort As Integer
        Get
            Dim p As CYRETECPort = Find(Function(x) Not x.IsComport() AndAlso x.IsOtherPort AndAlso x.AssociatedRadioNr = 2)
            Return If(p Is Nothing, 0, p.PortNumber)
        End Get
    End Property

    ''' <summary>The entry window a port belongs to when only one radio is set up.</summary>
    Public Function WindowNumberForPort(ByVal port As CYRETECPort) As Short
        Return If(port.AssociatedRadioNr = 2, 2S, 1S)
    End Function
#End Region

#Region "Switching"
    Private Function IsTwoRadioController(ByVal p As CYRETECPort) As Boolean
        Return p.IsOtherPort AndAlso (p.IsMK2RPort OrElse p.TwoRadioProtocol = "OTRSP")
    End Function

    Public Sub SetActiveRadio(ByVal radioNr As Short)
        ForEachPort(Sub(p)
                        If IsTwoRadioController(p) Then p.SetActiveRadio(radioNr)
                    End Sub)
    End Sub

    Public Sub SetStereo(ByVal radioNr As Short, ByVal isStereo As Boolean)
        ForEachPort(Sub(p)
                        If IsTwoRadioController(p) Then p.SetStereo(radioNr, isStereo)
                    End Sub)
    End Sub

    Public Sub SetAntenna(ByVal radioNr As Short, ByVal antennaCode As Short)
        ForEachPort(Sub(p)
                        If IsTwoRadioController(p) Then p.SetAntenna(radioNr, antennaCode)
                    End Sub)
    End Sub

    Public Sub SetOtrsp(ByVal command As String, ByVal radioNr As Short)
        ForEachPort(Sub(p)
                        If p.IsOtherPort AndAlso p.TwoRadioProtocol = "OTRSP" Then p.SetOtrsp(command, radioNr)
                    End Sub)
    End Sub

    ''' <summary>Plays DVK message messageNumber of the radio; False when no port has a DVK.</summary>
    Public Function SetDVK(ByVal radioNr As Short, ByVal messageNumber As Short) As Boolean
        Dim isDone As Boolean = False
        ForEachPort(Sub(p)
                        If p.IsDVK AndAlso IsFor(p, radioNr) AndAlso p.SetDVK(radioNr, messageNumber) Then isDone = True
                    End Sub)
        Return isDone
    End Function

    ''' <summary>Keys or unkeys the radio's transmitter on its PTT ports and on a two-radio controller.</summary>
    Public Sub SetXmit(ByVal isXmit As Boolean, ByVal radioNr As Short, ByVal RadioControlPort As PrinterPort)
        Dim isSSB As Boolean = False
        If Station IsNot Nothing AndAlso Station.RadioFor(radioNr) IsNot Nothing Then isSSB = Station.RadioFor(radioNr).IsSSBMode()
        ForEachPort(Sub(p)
                        If Not IsFor(p, radioNr) Then Return
                        If p.IsPTTPort() OrElse (p.IsOtherPort AndAlso Not p.IsComport()) Then p.SetXmit(isXmit, RadioControlPort, isSSB)
                        If p.IsOtherPort AndAlso p.IsMK2RPort Then p.SetMK2RPTT(radioNr, isXmit)
                    End Sub)
    End Sub
#End Region

End Class
End Namespace
