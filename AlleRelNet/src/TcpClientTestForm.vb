Namespace AlleRel.Net
''' <summary>
''' The developer's test of AsyncTcpClient (DevTools, "Test for async TCPClient"): connects to a
''' host and port, sends a typed line and shows what comes back.
''' </summary>
Public Class TcpClientTestForm
    Inherits CYRETECBaseForm

    Private ReadOnly HostText As New TextBox With {.Text = "localhost", .Width = 160}
    Private ReadOnly PortText As New TextBox With {.Width = 60}
    Private WithEvents ConnectButton As New Button With {.Text = "Connect"}
    Private ReadOnly SendText As New TextBox With {.Dock = DockStyle.Fill}
    Private WithEvents SendButton As New Button With {.Text = "Send", .Dock = DockStyle.Right}
    Private ReadOnly Received As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Vertical}
    Private client As AsyncTcpClient

    Public Sub New()
        Name = "TcpClientTestForm"
        Text = "AsyncTcpClient test"
        ClientSize = New Size(420, 260)
        Dim top As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
        top.Controls.AddRange(New Control() {HostText, PortText, ConnectButton})
        Dim sendRow As New Panel With {.Dock = DockStyle.Bottom, .Height = 24}
        sendRow.Controls.Add(SendText)
        sendRow.Controls.Add(SendButton)
        Controls.Add(Received)
        Controls.Add(top)
        Controls.Add(sendRow)
        AcceptButton = SendButton
    End Sub

    Private Sub ConnectButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ConnectButton.Click
        If client IsNot Nothing AndAlso client.IsConnected Then
            client.Close()
            ConnectButton.Text = "Connect"
            Exit Sub
        End If
        client = New AsyncTcpClient
        Dim ok As Boolean = client.TryConnect(Trim(HostText.Text), CInt(Val(PortText.Text)), 5, AddressOf DataArrived)
        ConnectButton.Text = If(ok, "Disconnect", "Connect")
        AddText("-- " & If(ok, "connected to ", "no connection to ") & HostText.Text & ":" & PortText.Text & vbCrLf)
    End Sub

    Private Sub SendButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SendButton.Click
        If client Is Nothing OrElse Not client.Senddata(SendText.Text & vbCrLf) Then
            AddText("-- not sent" & vbCrLf)
        Else
            SendText.Clear()
        End If
    End Sub

    Private Sub DataArrived(ByVal data As Byte(), ByVal text As String, ByVal count As Integer)
        AddText(text)
    End Sub

    Private Sub AddText(ByVal text As String)
        If IsDisposed Then Exit Sub
        InvokeIfRequired(Me, Sub() Received.AppendText(text))
    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        If client IsNot Nothing Then client.Close()
        MyBase.OnFormClosed(e)
    End Sub

End Class
End Namespace
