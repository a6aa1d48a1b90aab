Imports System.Collections.Concurrent
Imports System.Threading
Imports System.Xml.Linq

Namespace AlleRel.Net
''' <summary>
''' The channel between the logger and the port threads of CWIFMain (CWIFMain.UDPListener): orders
''' posted by CWIFInterfaceClass wait in a queue and one thread carries them out in order, so a
''' port is set, opened and written to in the order the logger asked. It also tells the logger
''' when a port opens or closes and when the CW window opens or closes.
''' </summary>
Public Class UDPClass

    Public Event Reset()
    Public Event IsCWWindowOpen(ByVal aBool As Boolean)
    Public Event PortOpenChanged(ByVal portNumber As Integer, ByVal isOpen As Boolean)

    Private ReadOnly orders As New BlockingCollection(Of XElement)
    Private worker As Thread
    Private ReadOnly openPorts As New ConcurrentDictionary(Of Integer, Boolean)

    Public Sub Start()
        If worker IsNot Nothing Then Return
        worker = New Thread(AddressOf Work) With {.IsBackground = True, .Name = "CWIF orders"}
        worker.Start()
    End Sub

    Public Sub StopThread()
        orders.CompleteAdding()
        If worker IsNot Nothing AndAlso worker IsNot Thread.CurrentThread Then worker.Join(2000)
        worker = Nothing
    End Sub

    Public Sub Post(ByVal order As XElement)
        If Not orders.IsAddingCompleted Then orders.Add(order)
    End Sub

    Private Sub Work()
        For Each order As XElement In orders.GetConsumingEnumerable()
            Try
                Carry(order)
            Catch ex As Exception
                HandleError(ex, "", "CWIF order " & order.ToString(SaveOptions.DisableFormatting), "")
            End Try
        Next
    End Sub

    ''' <summary>
    ''' One order: &lt;Port Number="n"&gt;&lt;Setting Value="..."/&gt;&lt;/Port&gt;, or &lt;Data&gt; with the bytes to write.
    ''' </summary>
    Friend Sub Carry(ByVal order As XElement)
        Dim portNumber As Integer = CInt(order.Attribute("Number").Value)
        For Each e As XElement In order.Elements()
            Dim value As String = If(e.Attribute("Value") Is Nothing, e.Value, e.Attribute("Value").Value)
            Select Case e.Name.LocalName
                Case "CommPortandPortNum", "LptPortandPortNum"
                    ' The logger's port number is bound to the hardware port it names.
                    Dim hardware As Integer = CInt(Val(value))
                    If hardware = 0 Then Continue For
                    Dim mgr As PortManager = PortManager.ForHardware(hardware)
                    If mgr Is Nothing AndAlso hardware < 100 Then
                        CWIFMain.AddAPort(hardware)
                        mgr = PortManager.ForHardware(hardware)
                    End If
                    If mgr IsNot Nothing Then
                        ' A port number moved to another hardware port leaves the one it had.
                        Dim old As PortManager = PortManager.ForPortNum(portNumber)
                        If old IsNot Nothing AndAlso old IsNot mgr Then old.PortNum = 0
                        mgr.PortNum = portNumber
                    End If
                Case "Data"
                    ' Data names its port by the COM number (CYRETECComm.Output's prefix).
                    Dim mgr As PortManager = PortManager.ForHardware(portNumber)
                    If mgr IsNot Nothing Then mgr.Write(Convert.FromBase64String(value))
                Case "Reset"
                    RaiseEvent Reset()
                Case Else
                    Dim mgr As PortManager = PortManager.ForPortNum(portNumber)
                    If mgr IsNot Nothing Then mgr.Apply(e.Name.LocalName, value)
            End Select
        Next
    End Sub

    ''' <summary>Notes that a port opened or closed and tells the logger.</summary>
    Public Sub PortOpenChgd(ByVal portNumber As Integer, ByVal isOpen As Boolean)
        openPorts(portNumber) = isOpen
        RaiseEvent PortOpenChanged(portNumber, isOpen)
    End Sub

    Public Function IsPortOpen(ByVal portNumber As Integer) As Boolean
        Dim isOpen As Boolean
        Return openPorts.TryGetValue(portNumber, isOpen) AndAlso isOpen
    End Function

    Friend Sub RaiseIsCWWindowOpen(ByVal isOpen As Boolean)
        RaiseEvent IsCWWindowOpen(isOpen)
    End Sub

End Class
End Namespace
