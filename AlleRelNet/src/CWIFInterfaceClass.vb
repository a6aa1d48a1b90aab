Imports System.Xml.Linq

Namespace AlleRel.Net
''' <summary>
''' The logger's side of the CW interface (CWIF): the keying events the entry windows handle, and
''' the orders that go to the port threads of CWIFMain. An order names the logger's port (1-8 COM,
''' 9-11 LPT) and one setting, e.g. &lt;Port Number="3"&gt;&lt;PortOpen Value="True"/&gt;&lt;/Port&gt;;
''' UDPClass carries it to the PortManager of that port. Data for a port goes the same way, with
''' the port's COM number as two leading digits ("05FA;" for COM5).
''' </summary>
Public Class CWIFInterfaceClass

    Public Event Pulse()
    Public Event ReceivedCommData(ByVal portNumber As Integer, ByVal data As Byte())
    Public Event CallFinished()
    Public Event PaddleInterrupt()
    Public Event SendWinkeySpeed()
    Public Event WinkeyManualSpeed(ByRef Speed As Short)
    Public Event SentCharacters(ByVal aStr As String)
    Public Event FootswitchChanged(ByVal portnum As Integer, ByVal state As String)
    Public Event StoppedSending()
    Public Event MessageCompleted()
    Public Event WinkeyVersion(ByVal revision As Integer)

    ''' <summary>The program's one sending flag (SharedCode.IsSending), which the sends set.</summary>
    Public Property IsSending As Boolean
        Get
            Return SharedCode.IsSending
        End Get
        Set(value As Boolean)
            SharedCode.IsSending = value
        End Set
    End Property

    ''' <summary>
    ''' Sends one setting of a port to its port thread: up to three attribute/value pairs of the
    ''' element; pairs with an empty attribute name are left out.
    ''' </summary>
    Public Sub SendXMLPortString(ByVal portNumber As Integer, ByVal setting As String, ByVal attr1 As String, ByVal value1 As String,
                                 ByVal attr2 As String, ByVal value2 As String, ByVal attr3 As String, ByVal value3 As String)
        Dim order As New XElement(setting)
        For Each pair In {Tuple.Create(attr1, value1), Tuple.Create(attr2, value2), Tuple.Create(attr3, value3)}
            If Len(pair.Item1) > 0 Then order.SetAttributeValue(pair.Item1, If(pair.Item2, ""))
        Next
        Post(New XElement("Port", New XAttribute("Number", portNumber), order))
    End Sub

    ''' <summary>Sends data to a port; text and bytes start with the two-digit COM number.</summary>
    Public Sub SendRadioData(ByVal aText As String, ByVal data As Byte())
        If data Is Nothing Then data = System.Text.Encoding.ASCII.GetBytes(aText)
        If data.Length < 2 Then Return
        Dim portNumber As Integer = CInt(Val(System.Text.Encoding.ASCII.GetString(data, 0, 2)))
        Post(New XElement("Port", New XAttribute("Number", portNumber), New XElement("Data", Convert.ToBase64String(data, 2, data.Length - 2))))
    End Sub

    Private Shared Sub Post(ByVal order As XElement)
        If CWIFMain.UDPListener IsNot Nothing Then CWIFMain.UDPListener.Post(order)
    End Sub

    Friend Sub RaisePulse()
        RaiseEvent Pulse()
    End Sub

    Friend Sub RaiseReceivedCommData(ByVal portNumber As Integer, ByVal data As Byte())
        RaiseEvent ReceivedCommData(portNumber, data)
    End Sub

    Public Sub RaiseCallFinished()
        RaiseEvent CallFinished()
    End Sub

    Public Sub RaisePaddleInterrupt()
        RaiseEvent PaddleInterrupt()
    End Sub

    Public Sub RaiseSendWinkeySpeed()
        RaiseEvent SendWinkeySpeed()
    End Sub

    Public Sub RaiseWinkeyManualSpeed(ByVal speed As Integer)
        Dim s As Short = CShort(speed)
        RaiseEvent WinkeyManualSpeed(s)
    End Sub

    Public Sub RaiseSentCharacter(ByVal aStr As String)
        RaiseEvent SentCharacters(aStr)
    End Sub

    Public Sub RaiseFootswitchChanged(ByVal portnum As Integer, ByVal state As String)
        RaiseEvent FootswitchChanged(portnum, state)
    End Sub

    Public Sub RaiseStoppedSending()
        IsSending = False
        RaiseEvent StoppedSending()
    End Sub

    Public Sub RaiseMessageCompleted()
        RaiseEvent MessageCompleted()
    End Sub

    Public Sub RaiseWinkeyVersionEvent(ByVal revision As Integer)
        RaiseEvent WinkeyVersion(revision)
    End Sub

End Class
End Namespace
