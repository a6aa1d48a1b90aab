Imports System.Threading
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Namespace AlleRel.Net
Class AsyncTcpClient
    ''' <summary>
    ''' Shared, so every AsyncTcpClient instance signals and waits on the same three events.
    ''' </summary>
    Private Shared connectDone As New ManualResetEvent(False)
    Private Shared sendDone As New ManualResetEvent(False)
    Private Shared receiveDone As New ManualResetEvent(False)

    ''' <summary>
    ''' This is set by TryConnect and invoked once for each received chunk.
    ''' </summary>
    Dim appendMethod As Action(Of Byte(), String, Int32)
    Private client As NorveNix.CYRETECSocket

    Dim syncLockObject As New Object

    Dim IsAsyncClientShuttingDown As Boolean = False

    Friend ReadOnly Property IsConnected As Boolean
        Get
            Return NorveNix.SharedLib.IsConnected(client, True)
        End Get
    End Property

    Public Function TryConnect(hostname As String, port As Integer, connectionTimeOutInSeconds As Integer, receiveCallback As Action(Of Byte(), String, Int32)) As Boolean
        appendMethod = receiveCallback

        Try
            Dim hostnameIPaddress As IPAddress = Nothing
            Dim remoteEndpoint As IPEndPoint = Nothing

            If Utility.TryGetIPV4AddressFromAddressList(Dns.GetHostAddresses(hostname), hostnameIPaddress) Then
                remoteEndpoint = New IPEndPoint(hostnameIPaddress, port)
                NorveNix.CYRETECTracer.Information("AsyncTcpClient.Main: Resolved '{0}' to IP address '{1}'.", hostname, remoteEndpoint)
            Else
                NorveNix.CYRETECTracer.Warning("There was an error resolving the host name {0}{1}", hostname, Environment.NewLine)
                Return False
            End If

            connectDone.Reset()
            IsAsyncClientShuttingDown = False

            ' Create a TCP/IP socket.
            client = New NorveNix.CYRETECSocket(remoteEndpoint.AddressFamily, SocketType.Stream, ProtocolType.Tcp, AddressOf SharedCode.IsNetworkTracingEnabledCheck, AddressOf SharedCode.LogTcpNetworkTraceMessageIfEnabled)

            ' Connect to the remote endpoint.
            Dim asyncResult As IAsyncResult = client.BeginConnect(remoteEndpoint, New AsyncCallback(AddressOf ConnectCallback), client)

            ' Wait for the connect to complete or time out.
            If asyncResult.AsyncWaitHandle.WaitOne(connectionTimeOutInSeconds * 1000) Then
                asyncResult.AsyncWaitHandle.Dispose()

                ' Wait for the connect event to complete or timeout.
                connectDone.WaitOne(connectionTimeOutInSeconds * 1000)
            End If

            ' Success is judged by the socket state, not by the waits, so a timeout and a refused
            ' connect both end up here.
            If IsConnected Then
                NorveNix.CYRETECTracer.Information("AsyncTcpClient.Main: Connected to {0}.", client.RemoteEndPoint)
                Receive(client)
                Return True
            Else
                NorveNix.CYRETECTracer.Warning("Connection to {0} failed.", hostname)
                client.Close()
                Return False
            End If
        Catch ex As Exception
            NorveNix.CYRETECTracer.[Error]("There was an error to connect to {0}. {1}", hostname, NorveNix.SharedLib.FlattenExceptionForLogging(ex))
            ' Close also releases a socket that never connected.
            Close()
            Return False
        End Try
    End Function

    Public Sub Close()
        SyncLock syncLockObject
            If Not IsConnected Then
                NorveNix.CYRETECTracer.Information("AsyncTcpClient.Close: Already closed.")
                If client IsNot Nothing Then client.Close()
                client = Nothing
                Return
            End If

            Try
                NorveNix.CYRETECTracer.Information("AsyncTcpClient.Close: Closing connection.")
                ' The flag is set before Shutdown so that a pending ReceiveCallback stops reading
                ' instead of starting another receive.
                IsAsyncClientShuttingDown = True
                client.Shutdown(SocketShutdown.Both)
                ' The lock is held through this 1000 ms pause, so Close always blocks for at least
                ' a second on a live connection.
                CW.sSleep(1000)
                client.Close()
                NorveNix.CYRETECTracer.Information("AsyncTcpClient.Close: Closed connection.")
            Catch ex As Exception
                NorveNix.CYRETECTracer.[Error]("AsyncTcpClient.Close: Closing connection failed with {0}.", ex)
            Finally
                ' The socket is cleared even when shutdown throws, so the next TryConnect builds a
                ' new one.
                client = Nothing
            End Try
        End SyncLock
    End Sub


    Private Sub ConnectCallback(ar As IAsyncResult)
        Try
            ' Complete the connection.
            CType(ar.AsyncState, NorveNix.CYRETECSocket).EndConnect(ar)
            NorveNix.CYRETECTracer.Information("AsyncTcpClient.ConnectCallback: Connected.")
        Catch ex As Exception
            NorveNix.CYRETECTracer.Warning("AsyncTcpClient.ConnectCallback: Connection failed with {0}.", ex)
        Finally
            ' This is set in Finally, so TryConnect's wait ends at once on a failed connect
            ' instead of running to the timeout.
            connectDone.Set()
        End Try
    End Sub

    Private Sub Receive(client As NorveNix.CYRETECSocket)
        Try
            ' Create the state object.
            Dim state = New NorveNix.StateObject()
            state.workSocket = client

            ' Begin receiving the data from the remote device, provided we're connected, and will be receiving more data.
            If IsConnected Then
                NorveNix.CYRETECTracer.Information("AsyncTcpClient.Receive: Starting to receive from {0}.", client.RemoteEndPoint)
                ' Each receive reads at most 10000 bytes into state.buffer.
                client.BeginReceive(state.buffer, 0, 10000, SocketFlags.None, New AsyncCallback(AddressOf ReceiveCallback), state)
            End If
        Catch ex As Exception
            NorveNix.CYRETECTracer.Warning("AsyncTcpClient.ConnectCallback: Connection failed with {0}.", ex)
        End Try
    End Sub

    Private Sub ReceiveCallback(ar As IAsyncResult)
        Dim state = CType(ar.AsyncState, NorveNix.StateObject)
        Dim client = CType(state.workSocket, NorveNix.CYRETECSocket)
        Dim returnString As String
        Dim bytesRead As Int32  'BytesRead is 0 is the POE is pulled.
        ' Static, so it keeps the last buffer between callbacks. Only the first bytesRead bytes
        ' are current.
        Static abytes(-1) As Byte

        Try
            If CWIFMain.IsShuttingDown OrElse IsAsyncClientShuttingDown Then
                ' Shutting down so don't read from the socket at all (could throw an ObjectDisposedException still but that's OK).
                If IsConnected Then
                    NorveNix.CYRETECTracer.Information("AsyncTcpClient.ReceiveCallback: Shutting down connection to {0}.", client.RemoteEndPoint)
                    client.EndReceive(ar)
                    client.Shutdown(SocketShutdown.Both)
                    Return
                End If
            End If

            If IsNotObject(client) Then
                NorveNix.CYRETECTracer.Warning("AsyncTcpClient.ReceiveCallback: Client object is Nothing (1).")
                Return
            Else
                If Not IsConnected Then
                    NorveNix.CYRETECTracer.Warning("AsyncTcpClient.ReceiveCallback: client is not connected (1).")
                    Return
                End If

                ' Read data from the remote device.
                bytesRead = client.EndReceive(ar)

                ' A read of 0 bytes means the remote end closed, so the connection is closed here.
                If bytesRead > 0 Then
                    abytes = state.buffer

                    ' Convert Bytes to String (This is used for displaying the error message)
                    returnString = Encoding.ASCII.GetString(abytes, 0, bytesRead)

                    ' Also convert to a byte array, to be passed to the Radio
                    Dim portArray(bytesRead - 1) As Byte  'redim it to the size of the number of bytes read
                    ' The copy gives the callback an array of exactly bytesRead bytes, apart from
                    ' the reused receive buffer. For example, 7 bytes read gives portArray a
                    ' length of 7.
                    Buffer.BlockCopy(abytes, 0, portArray, 0, bytesRead)

                    ' Call the callback, to put the result in the window
                    appendMethod.Invoke(portArray, returnString, bytesRead)

                    ' Get the rest of the data.
                    Dim asyncResult As IAsyncResult = client.BeginReceive(state.buffer, 0, 10000, SocketFlags.None, New AsyncCallback(AddressOf ReceiveCallback), state)

                    ' Wait for the receive to complete.
                    asyncResult.AsyncWaitHandle.WaitOne()
                    ' This callback blocks until the next chunk arrives, and ReceiveCallback runs
                    ' again for that chunk before this wait returns.
                    asyncResult.AsyncWaitHandle.Dispose()
                Else
                    NorveNix.CYRETECTracer.Information("AsyncTcpClient.ReceiveCallback: bytesRead was '{0}'. Host likely shutdown.", bytesRead)
                    Close()
                End If
            End If
        Catch ex As Exception
            ' Unfortunately, there's no avoiding Exceptions here, as we can't anticipate everything as one thread shuts down its Socket while a read is occurring in the other thread.
            NorveNix.CYRETECTracer.Warning("AsyncTcpClient.ReceiveCallback: Receiving failed with {0}.", ex)
            If Not (CWIFMain.IsShuttingDown OrElse IsAsyncClientShuttingDown) AndAlso client Is Me.client Then Close()
        End Try
    End Sub


    Private Sub SendCallback(ar As IAsyncResult)
        Try
            Dim client As NorveNix.CYRETECSocket = CType(ar.AsyncState, NorveNix.CYRETECSocket)
            If Not IsConnected Then Return

            client.EndSend(ar)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        Finally
            ' Set whether or not the send succeeded, so Senddata's wait without timeout ends.
            sendDone.Set()
        End Try
    End Sub

    Public Function Senddata(aMsg As Object) As Boolean

        If Not IsConnected Then Return False

        Dim byteMsg() As Byte

        Try
            ' Strings are sent as ASCII, so any non-ASCII character becomes "?". Anything else
            ' must already be a Byte array.
            If TypeName(aMsg) = "String" Then  'convert to a byte array if sent as a string
                byteMsg = Encoding.ASCII.GetBytes(aMsg)
            Else
                byteMsg = aMsg
            End If

            If Not IsConnected Then Return False
            sendDone.Reset()
            client.BeginSend(byteMsg, 0, byteMsg.Length, SocketFlags.None, New AsyncCallback(AddressOf SendCallback), client)
        Catch e As SocketException
            LogError("AsyncTcpClient Senddata " & e.Message, "", False)
            Return False
        Catch ex As Exception
            HandleError(ex, "", "", "")
            Return False
        End Try

        sendDone.WaitOne()

        Return True

    End Function
End Class

Public Class TCPRadio

    Dim caller As RadioInterface

    Dim tcp As AsyncTcpClient

    Dim TCPConnection As Boolean
    Dim IPandPort() As String
    ''' <summary>
    ''' Both parts start as "0", so the first real address counts as a change and forces a connect.
    ''' </summary>
    Dim OldIPandPort(2) As String
    Dim tcpconn As Boolean = False
    Dim IsIcom As Boolean = False

    Dim syncLockObject As New Object
    Dim cmdQueueLock As New Object
    Dim cmdQueue As Task = Task.FromResult(True)

    Sub New(ByRef mine As RadioInterface)
        'This sub is executed when the Radio is created.

        'We need to be able to communicate back on the radio that called or Parent.
        'so we pass the name to use in the class variable Caller.
        caller = mine

        tcp = New AsyncTcpClient()

        'Set the OLD TCP Address to nothing as we haven't made a connection yet
        OldIPandPort(0) = "0"
        OldIPandPort(1) = "0"
    End Sub

    Public Sub Close()
        'This sub is executed when PACManager is shutdown.
        If tcp IsNot Nothing Then
            tcp.Close()
        End If

        'After we close the PACManager, we have to clear this, so we can know to re-connect.
        OldIPandPort(0) = "0"
        OldIPandPort(1) = "0"

    End Sub

    Public Function TCPRadioCmd(aRadioCmd As Object) As Boolean
        'This sub takes commands from the Calling Radio. and executes them.
        Static connectionAttemptInProgress As Boolean = False

        ' Commands are ignored until all forms have finished loading.
        If Not IsAllFormsFirstLoadCompleted Then Return False

        Dim RadioCmd As Object = aRadioCmd
        Dim addressText As String

        addressText = caller.Port.TCPAddress
        Dim parts() As String = Split(addressText, ":")

        If parts.Count <> 2 Then Return False
        If Not IsNumeric(parts(1)) Then Return False
        ' The port must be numeric and within 0 to 65535.
        If Val(parts(1)) < 0 Then Return False
        If Val(parts(1)) > 65535 Then Return False

        ' MakeATCP runs on a background task, so tcpconn below still holds the state left by
        ' earlier commands. The first command after an address change returns False even if that
        ' connect later succeeds.
        SyncLock cmdQueueLock
            cmdQueue = cmdQueue.ContinueWith(Sub(t) RunTCPCmd(parts, RadioCmd), TaskScheduler.Default)
        End SyncLock
        If Not tcpconn Then
            Return False
        End If

        Return True

    End Function

    Private Sub RunTCPCmd(parts() As String, cmd As Object)
        ' Commands run one at a time in arrival order, and the address fields change only under the lock.
        SyncLock syncLockObject
            IPandPort = parts
            MakeATCP(cmd)
            'Save the TCP Addres so we know if it changes.
            If tcpconn Then OldIPandPort = IPandPort
        End SyncLock
    End Sub

    Private Sub MakeATCP(cmd As Object)
        'This sub send the command to the device.
        Dim res As Boolean

        Dim ip As System.Net.IPAddress = Nothing

        SyncLock syncLockObject

            ' This is a plain string comparison, so "host:0100" and "host:100" count as different
            ' addresses.
            If IPandPort(0) <> OldIPandPort(0) Or IPandPort(1) <> OldIPandPort(1) Then
                'If IP or Port have changed then the TCP connection needs to be closed and reopened.
                tcp.Close()
                tcpconn = False

                CW.sSleep(1000)
            End If
            Dim hostname As String
            If Not tcpconn Then
                hostname = IPandPort(0)
                'Open the (new) TCP Connection
                If Not System.Net.IPAddress.TryParse(IPandPort(0), ip) Then
                    hostname = Utility.GetIPFromHostName(IPandPort(0))
                End If
                ' TryConnect waits up to 15 seconds for the connect.
                TCPConnection = tcp.TryConnect(hostname, CInt(IPandPort(1)), 15, AddressOf TCPRxData)

                If TCPConnection Then
                    ' IsIcom is captured at connect time. TCPRxData uses it to decide whether raw
                    ' bytes go to the port.
                    If caller.IsIcom = True Then IsIcom = True Else IsIcom = False
                    tcpconn = True   'Set this to true to prevent retry an reconnect.
                    CW.sSleep(1000)
                    ' On a new connection the login string is sent first and cmd is then replaced
                    ' by the init string, so the command passed in is not sent.
                    If caller.name = "TS-890" Then
                        cmd = "##CN;"
                        res = tcp.Senddata(cmd)
                        CW.sSleep(1000)
                        cmd = caller.Port.TCPInitString
                    End If

                    If caller.name = "TS-990" Then
                        cmd = "##CN;"
                        ' TS-990 traffic is UTF-16 little-endian, two bytes per character, so
                        ' "##CN;" becomes 10 bytes. TCPRxData decodes replies the same way.
                        cmd = Text.Encoding.Unicode.GetBytes(cmd)
                        res = tcp.Senddata(cmd)
                        CW.sSleep(1000)
                        cmd = caller.Port.TCPInitString
                        cmd = Text.Encoding.Unicode.GetBytes(cmd)
                    End If

                    If caller.name = "Elecraft K4" Then
                        ' For the K4, cmd is replaced by the init string for this radio number.
                        cmd = RadioCodes.sInitRadio(CType(caller.RadioNr, Integer))
                    End If

                    res = tcp.Senddata(cmd)
                End If

            Else  'Just Write the command as the connection is already open.
                If caller.name = "TS-990" Then
                    cmd = CType(Text.Encoding.Unicode.GetBytes(cmd), Byte())
                End If
                res = tcp.Senddata(cmd)
            End If

            ' A failed send closes the connection, so the next command reconnects.
            If Not res Then
                If tcpconn Then
                    tcp.Close()
                    tcpconn = False
                End If
            End If
        End SyncLock

    End Sub

    Private Sub TCPRxData(arr As Byte(), aStr As String, bytesread As Integer)
        'This is the Callback routine excuted by a succesful recieved of data on the TCP port.

        If caller.name = "TS-990" Then
            aStr = Text.Encoding.Unicode.GetString(arr, 0, bytesread)
        End If

        caller.commstring = aStr

        ' Elecraft and Icom radios get the raw bytes. Other radios only see commstring.
        If Left(caller.Port.RadioName, 8) = "Elecraft" Or IsIcom = True Then
            caller.Port.CYRETECCommPort.InpByte = arr
        ElseIf caller.name = "TS-890" Or caller.name = "TS-990" Then
            ' The match is against the whole received chunk, so the reply must arrive alone to be
            ' recognised.
            If aStr = "##CN0;" Then
                'Connection Failed
                MsgBox("Connection to Kenwood Radio Failed - Received ##CN0;", MsgBoxStyle.Critical, "TCP Connection Failed")
                ' Exiting here skips the entry window notification.
                Exit Sub
            ElseIf aStr = "##ID0;" Then
                'Authentication Failed
                MsgBox("Authentication to Kenwood Radio Failed - Received ##ID0;", MsgBoxStyle.Critical, "TCP Authentication Failed")
                Exit Sub
            End If
        End If

        Station.EntryWindowFor(caller.RadioNr).OnCommInvoker()
        'Call outside the class to tell the Radio we have data for it.

    End Sub

    ''' <summary>
    ''' Only String and Byte() commands are forwarded. Any other type is silently dropped.
    ''' </summary>
    Public Sub TCPOutput(cmd As Object)
        'This is called by the Calling Radio
        Select Case TypeName(cmd)
            Case "String"
                TCPRadioCmd(cmd)
            Case "Byte()"
                TCPRadioCmd(cmd)
        End Select

    End Sub

End Class
End Namespace
