' Accepts TCP connections on a local endpoint resolved from a host name and forwards each received
' chunk, decoded as ASCII, to a caller-supplied callback. StartListening binds and listens; the
' accept callback then stores the incoming socket in handler, starts receiving on it and re-arms
' the accept for the next client. Each completed receive hands its text to the callback and starts
' the next receive, until the peer sends zero bytes or an error occurs. Senddata writes back on
' the same handler socket, and Close, guarded by a shared flag and lock, shuts everything down.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Text
Imports NorveNix

Namespace AlleRel.Net
    Friend Class AsyncTcpListener
        ' ManualResetEvent instances signal completion.  
        Private Shared connectDone As New ManualResetEvent(False)
        Private Shared sendDone As New ManualResetEvent(False)
        Private Shared receiveDone As New ManualResetEvent(False)
        ' The callback to invoke when a chat client has sent data to connected endpoints
        Private appendMethod As Action(Of String)
        ''' <summary>
        ''' The listening socket, which only accepts connections.
        ''' </summary>
        Private client As Socket
        ''' <summary>
        ''' The accepted connection used for receiving and sending; a newer accepted connection
        ''' replaces it.
        ''' </summary>
        Private handler As Socket
        ' The IP address that the client will connect to
        Private ipAddress As IPAddress = Nothing
        ' The endpoint that the client will attempt to connect to
        Private remoteEP As IPEndPoint = Nothing
        ''' <summary>
        ''' Serializes ReceiveCallback with Close so that a socket isn't closed while a received
        ''' chunk is being processed.
        ''' </summary>
        Private syncLockObject As New Object()
        ''' <summary>
        ''' The host name is resolved to an IPv4 address that becomes the local bind address. If no
        ''' IPv4 address is found, remoteEP stays Nothing, the socket creation below throws, and the
        ''' catch closes the listener.
        ''' </summary>
        Public Sub StartListening(ByVal hostname As String, ByVal port As Integer, ByVal connectionTimeOutInSeconds As Integer, ByVal receiveCallback As Action(Of String))
            appendMethod = receiveCallback
            Try
                ' Check for a match for IP address and start connect
                If Utility.TryGetIPV4AddressFromAddressList(Dns.GetHostAddresses(hostname), ipAddress) Then
                    remoteEP = New IPEndPoint(ipAddress, port)
                    CYRETECTracer.Information("AsyncTcpListener.Main: Resolved '{0}' to IP address '{1}'.", hostname, remoteEP)
                Else
                    CYRETECTracer.Warning("There was an error resolving the host name {0}{1}", hostname, Environment.NewLine)
                End If
                connectDone.Reset()
                ' This first handler socket is never connected; ConnectCallback replaces it with
                ' the accepted socket.
                handler = New Socket(remoteEP.AddressFamily, SocketType.Stream, ProtocolType.Tcp)
                client = New Socket(remoteEP.AddressFamily, SocketType.Stream, ProtocolType.Tcp)
                ' ReuseAddress has to be set before Bind to take effect; it lets the port be bound
                ' again while an earlier socket on it is still lingering.
                client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
                If client IsNot Nothing Then
                    client.Bind(remoteEP)
                    ' Up to 100 pending connections may queue before they are accepted.
                    client.Listen(100)
                End If

                client.BeginAccept(New AsyncCallback(AddressOf ConnectCallback), client)

            Catch ex As System.Exception
                HandleError(ex, "", "", "")
                CYRETECTracer.[Error]("There was an error to connect to {0}. {1}", hostname, SharedLib.FlattenExceptionForLogging(ex))
                Close()
            End Try
        End Sub

        ''' <summary>
        ''' Close sets this flag, and each callback checks it first, so callbacks that complete
        ''' after shutdown return instead of using closed sockets.
        ''' </summary>
        Private IsAsyncClientShuttingDown As Boolean = False
        Public Sub Close()
            IsAsyncClientShuttingDown = True
            ' In case Close() is called unexpectedly make sure we cancel any pending send calls and close the socket connection
            Try
                ' Shutdown ends pending traffic before Close; a SocketException here only means
                ' the link is already gone.
                If handler IsNot Nothing AndAlso handler.Connected Then
                    handler.Shutdown(SocketShutdown.Both)
                End If
            Catch ex As SocketException
            End Try
            SyncLock syncLockObject
                Try
                    If handler IsNot Nothing Then
                        handler.Close()
                        handler = Nothing
                    End If
                    If client IsNot Nothing Then
                        client.Close()
                        client = Nothing
                    End If
                Catch ex As System.Exception
                    CYRETECTracer.Error("AsyncTcpClient.Close: Resource cleanup failed with {0}.", ex)
                End Try
            End SyncLock
        End Sub

        ''' <summary>
        ''' Runs when a client connects. EndAccept yields the connected socket, a receive of up to
        ''' 10000 bytes is started on it with a fresh StateObject, and BeginAccept is called again
        ''' so further clients can connect.
        ''' </summary>
        Private Sub ConnectCallback(ByVal ar As IAsyncResult)
            Try
                If IsAsyncClientShuttingDown Then
                    connectDone.Set()
                    Return
                End If
                client = CType(ar.AsyncState, Socket)

                handler = client.EndAccept(ar)
                connectDone.Set()
                ' Close may have run between the accept and this point; in that case the new
                ' socket is closed at once instead of being read.
                If IsAsyncClientShuttingDown Then
                    If handler IsNot Nothing Then
                        handler.Close()
                    End If
                    Return
                End If
                Dim so As StateObject = New StateObject()
                so.workSocket = handler
                handler.BeginReceive(so.buffer, 0, 10000, SocketFlags.None, New AsyncCallback(AddressOf ReceiveCallback), so)
                client.BeginAccept(New AsyncCallback(AddressOf ConnectCallback), client)

                CYRETECTracer.Information("AsyncTcpListener.ConnectCallback: Main Client passed off to handler.")
            Catch ex As System.Exception
                HandleError(ex, "", "", "")
                CYRETECTracer.Warning("AsyncTcpListener.ConnectCallback: Connection failed with {0}.", ex)
            Finally
                connectDone.Set()
            End Try
        End Sub
        ''' <summary>
        ''' Runs when a receive completes, under the lock shared with Close.
        ''' </summary>
        Private Sub ReceiveCallback(ByVal ar As IAsyncResult)
            SyncLock syncLockObject
                Dim so As StateObject = CType(ar.AsyncState, StateObject)
                handler = so.workSocket
                ' Check for protection against exceptions thrown when connection is forcibly closed.
                If IsAsyncClientShuttingDown Then
                    Return
                End If
                Static sbytes As Byte() = New Byte() {}
                receiveDone.Set()
                Try
                    If IsNotObject(handler) Then
                        CYRETECTracer.Warning("AsyncTcpListener.ReceiveCallback: Client object is Nothing (1).")
                        Return
                    End If
                    ' A positive count means data arrived; zero means the peer closed its side in
                    ' an orderly way.
                    Dim bytesRead As Integer = handler.EndReceive(ar)
                    If bytesRead > 0 Then
                        sbytes = so.buffer
                        ' Only the first bytesRead bytes of the reused buffer are valid, and each
                        ' byte is decoded as one ASCII character.
                        Dim appendString As String = Encoding.ASCII.GetString(sbytes, 0, bytesRead)
                        If appendMethod IsNot Nothing Then
                            appendMethod(appendString)
                        End If
                        ' Re-arming the receive with the same state object keeps reading for as
                        ' long as the connection stays open.
                        handler.BeginReceive(so.buffer, 0, 10000, SocketFlags.None, New AsyncCallback(AddressOf ReceiveCallback), so)
                    Else
                        CYRETECTracer.Information("AsyncTcpListener.ReceiveCallback: bytesRead was '{0}'. Host likely shutdown.", bytesRead)
                        handler.Shutdown(SocketShutdown.Both)
                        handler.Close()
                        handler = Nothing
                        CW.sSleep(100)
                    End If
                Catch ex As System.ObjectDisposedException
                    CYRETECTracer.Warning("AsyncTcpListener.ReceiveCallback() Exception" & ex.Message)
                Catch ex As System.Net.Sockets.SocketException
                    ' Winsock error 10054 is a connection reset by the peer; the socket is dropped
                    ' and the user is told to restart the other program.
                    If ex.ErrorCode = 10054 Then
                        handler.Close()
                        handler = Nothing
                        MsgBox("Something caused WSJT to close the Radio TCP port unexpectedly." & vbCr &
                               "Please try starting WSJT again. If that does not work restart CYRETEC.",
                               MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Radio TCP error")
                        CYRETECTracer.Warning("AsyncTcpListener.ReceiveCallback() Exception" & ex.Message)
                    Else
                        HandleError(ex, "", "", "")
                        CYRETECTracer.Warning("AsyncTcpListener.ReceiveCallback() Exception" & ex.Message)
                    End If
                End Try
            End SyncLock
        End Sub

        ''' <summary>
        ''' Completes a send started by Senddata; if the socket is no longer connected, the send is
        ''' not completed.
        ''' </summary>
        Private Sub SendCallback(ByVal ar As IAsyncResult)
            Try
                handler = CType(ar.AsyncState, Socket)
                ' Check for protection against exceptions thrown when connection is forcibly closed.
                If IsAsyncClientShuttingDown Then
                    Return
                End If
                If Not handler.Connected() Then
                    Return
                End If

                handler.EndSend(ar)
                sendDone.Set()
            Catch ex As System.Exception
                HandleError(ex, "", "", "")
            End Try
        End Sub

        ''' <summary>
        ''' Encodes the message as ASCII and starts an asynchronous send on the current accepted
        ''' connection. Nothing is sent after Close, and a socket error is shown to the user in a
        ''' message box.
        ''' </summary>
        Public Sub Senddata(ByVal aMsg As String)

            Try
                If IsAsyncClientShuttingDown Then
                    Return
                End If
                Dim byteData As Byte() = Encoding.ASCII.GetBytes(aMsg)
                sendDone.Set()
                handler.BeginSend(byteData, 0, byteData.Length, SocketFlags.None, New AsyncCallback(AddressOf SendCallback), handler)

            Catch e As System.Net.Sockets.SocketException
                MsgBox(e.Message, MsgBoxStyle.Exclamation, "AsyncTCPListener Connection Closed")
                Return
            Catch ex As System.Exception
                HandleError(ex, "", "", "")
            End Try
            sendDone.Set()
        End Sub

        ''' <summary>
        ''' Reflects the state of the current accepted connection, not of the listening socket.
        ''' </summary>
        Friend ReadOnly Property IsConnected() As Boolean
            Get
                Return SharedLib.IsConnected(handler, True)
            End Get
        End Property

    End Class
End Namespace
