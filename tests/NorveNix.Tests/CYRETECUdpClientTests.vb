Imports System.Net

Public Class CYRETECUdpClientTests
    <Fact>
    Public Sub DatagramSentOnLoopbackIsReceivedAndLogged()
        Dim logged As New List(Of String)
        Using receiver As New CYRETECUdpClient(0, Function() True, AddressOf logged.Add),
              sender As New CYRETECUdpClient(Function() False, AddressOf logged.Add)
            receiver.Client.ReceiveTimeout = 5000
            Dim port As Integer = CType(receiver.Client.LocalEndPoint, IPEndPoint).Port
            Dim data As Byte() = Text.Encoding.ASCII.GetBytes("<Rotor/>")
            Assert.Equal(data.Length, sender.Send(data, data.Length, New IPEndPoint(IPAddress.Loopback, port)))
            Dim remote As IPEndPoint = Nothing
            Assert.Equal(data, receiver.Receive(remote))
            Assert.Equal(CType(sender.Client.LocalEndPoint, IPEndPoint).Port, remote.Port)
            Assert.Single(logged)
            Assert.StartsWith("UpdClient.Receive. LocalEndPoint:", logged(0))
            Assert.EndsWith("<Rotor/>", logged(0))
        End Using
    End Sub
End Class
