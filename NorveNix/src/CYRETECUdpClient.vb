Imports System.Net
Imports System.Text
Imports System.Net.Sockets
''' <summary>
''' These methods use Overloads, not Overrides. Calls through a variable typed as UdpClient reach
''' the base methods and are not logged.
''' </summary>
Public NotInheritable Class CYRETECUdpClient
    Inherits UdpClient
    ReadOnly _loggingAction As Action(Of String)
    ReadOnly _loggingCheck As Func(Of Boolean)
    Public Sub New(ByVal loggingCheck As Func(Of Boolean), ByVal loggingAction As Action(Of String))
        ' Port 0 lets the system pick a free local port.
        MyBase.New(0)
        _loggingAction = loggingAction
        _loggingCheck = loggingCheck
    End Sub
    Public Sub New(ByVal port As Integer, loggingCheck As Func(Of Boolean), ByVal loggingAction As Action(Of String))
        ' Binds to the given port on every local address.
        MyBase.New(New IPEndPoint(IPAddress.Any, port))
        _loggingAction = loggingAction
        _loggingCheck = loggingCheck
    End Sub
    Public Overloads Function Receive(ByRef remoteEP As IPEndPoint) As Byte()
        Dim result = MyBase.Receive(remoteEP)
        ' The check runs on every call, so logging can be switched on or off while the client is
        ' open. Logging comes after the base call, so a call that throws is never logged.
        If _loggingCheck.Invoke() Then
            Dim sb = New StringBuilder
            AppendDetailsString(sb, "UpdClient.Receive")
            ' The payload is decoded as ASCII only for the log. The returned bytes are left
            ' unchanged.
            sb.Append(Encoding.ASCII.GetString(result))
            _loggingAction.Invoke(sb.ToString())
        End If
        Return result
    End Function
    Public Overloads Function EndReceive(ByVal asyncResult As IAsyncResult, ByRef remoteEP As IPEndPoint) As Byte()
        Dim result = MyBase.EndReceive(asyncResult, remoteEP)
        If _loggingCheck.Invoke() Then
            Dim sb = New StringBuilder
            AppendDetailsString(sb, "UpdClient.EndReceive")
            sb.Append(Encoding.ASCII.GetString(result))
            _loggingAction.Invoke(sb.ToString())
        End If
        Return result
    End Function

    ''' <summary>
    '''     Sends a UDP datagram to a remote host.
    ''' </summary>
    ''' <param name="dgram">The datagram to send.</param>
    ''' <param name="bytes">The number of bytes in the datagram.</param>
    ''' <returns>This method returns the number of bytes sent.</returns>
    Public Overloads Function Send(ByVal dgram As Byte(), ByVal bytes As Integer) As Integer
        Dim result = MyBase.Send(dgram, bytes)
        If _loggingCheck.Invoke() Then
            Dim sb = New StringBuilder
            AppendDetailsString(sb, "UpdClient.Send")
            sb.Append(Encoding.ASCII.GetString(dgram))
            _loggingAction.Invoke(sb.ToString())
        End If
        Return result
    End Function
    ''' <summary>
    '''     Sends a UDP datagram to a remote host. When the Socket is in a connected state,
    '''     the <see cref="M:NorveNix.CYRETECUdpClient.Send(System.Byte[],System.Int32,System.Net.IPEndPoint)" /> method sends data only to the connected host regardless
    '''     of the endPoint value.
    ''' </summary>
    ''' <param name="dgram">The datagram to send.</param>
    ''' <param name="bytes">The number of bytes in the datagram.</param>
    ''' <param name="endPoint">The specific <see cref="T:System.Net.IPEndPoint" />.</param>
    ''' <returns>This method returns the number of bytes sent.</returns>
    Public Overloads Function Send(ByVal dgram As Byte(), ByVal bytes As Integer, ByVal endPoint As IPEndPoint) As Integer
        Dim result = MyBase.Send(dgram, bytes, endPoint)
        If _loggingCheck.Invoke() Then
            Dim sb = New StringBuilder
            ' The suffix tells this overload apart from the other Send in the log.
            AppendDetailsString(sb, "UpdClient.Send2")
            sb.Append(Encoding.ASCII.GetString(dgram))
            _loggingAction.Invoke(sb.ToString())
        End If
        Return result
    End Function

    Public Overloads Function BeginSend(datagram As Byte(), bytes As Integer, hostname As String, port As Integer, requestCallback As AsyncCallback, state As Object) As IAsyncResult
        Dim asyncResuld = MyBase.BeginSend(datagram, bytes, hostname, port, requestCallback, state)
        ' This is logged when the send is started, not when it completes.
        If _loggingCheck.Invoke() Then
            Dim sb = New StringBuilder
            AppendDetailsString(sb, "UpdClient.BeginSend")
            sb.Append(Encoding.ASCII.GetString(datagram))
            _loggingAction.Invoke(sb.ToString())
        End If
        Return asyncResuld
    End Function

    Public Overloads Function BeginSend(datagram As Byte(), bytes As Integer, endPoint As IPEndPoint, requestCallback As AsyncCallback, state As Object) As IAsyncResult
        Dim asyncResuld = MyBase.BeginSend(datagram, bytes, endPoint, requestCallback, state)
        If _loggingCheck.Invoke() Then
            Dim sb = New StringBuilder
            AppendDetailsString(sb, "UpdClient.BeginSend2")
            sb.Append(Encoding.ASCII.GetString(datagram))
            _loggingAction.Invoke(sb.ToString())
        End If
        Return asyncResuld
    End Function

    Public Overloads Function BeginSend(datagram As Byte(), bytes As Integer, requestCallback As AsyncCallback, state As Object) As IAsyncResult
        Dim asyncResuld = MyBase.BeginSend(datagram, bytes, requestCallback, state)
        If _loggingCheck.Invoke() Then
            Dim sb = New StringBuilder
            AppendDetailsString(sb, "UpdClient.BeginSend3")
            sb.Append(Encoding.ASCII.GetString(datagram))
            _loggingAction.Invoke(sb.ToString())
        End If
        Return asyncResuld
    End Function
    ''' <summary>
    ''' Builds the header line "location. LocalEndPoint: x, RemoteEndPoint: y", and the payload
    ''' follows on the next line.
    ''' </summary>
    Private Sub AppendDetailsString(ByVal sb As StringBuilder, ByVal codeLocation As String)
        Dim remoteEndPointString As String = "N/A"
        Dim localEndPointString As String = "N/A"
        ' Any failure leaves "N/A" in place, so a logging problem never breaks the send or receive
        ' itself.
        Try
            ' RemoteEndPoint is only read when connected, because an unconnected UDP socket has
            ' none.
            If Me.Client.Connected Then
                remoteEndPointString = Client.RemoteEndPoint.ToString()
            End If
            localEndPointString = Client.LocalEndPoint.ToString()
        Catch ex As Exception
            ' can happen if no IP address is configured
        End Try
        sb.AppendFormat("{0}. LocalEndPoint: {1}, RemoteEndPoint: {2}", codeLocation, localEndPointString, remoteEndPointString).AppendLine()
    End Sub
End Class
