' Connects a TCP client to a telnet host given as "host" or "host:port", keeps a chain of
' asynchronous reads running, and turns the incoming bytes into CR-terminated lines queued on the
' owning TelnetClient form. Main resolves the host to an endpoint and waits on BeginConnect and
' connectDone, then Receive posts the first read. Each ReceiveCallback joins bytes held back from
' earlier calls with the new ones, hands them to OnComm, and posts the next read on the same state
' object. OnComm filters the bytes into text, queues one line per call and recurses for the rest.
' Senddata waits on sendDone for each outgoing message, and Close waits for the form's received
' queue to empty before shutting the socket down.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports NorveNix

Namespace AlleRel.Net
Class AsynchronousClient

    Public Event NewMessage(ByVal aMsg As String)

    ''' <summary>
    ''' Defaults to the telnet port 23; Main overwrites it on each connect attempt that passes
    ''' IsMaster, either from the text after ':' or back to 23.
    ''' </summary>
    Private _port As Integer = 23
    Public Property port() As Integer
        Get
            Return _port
        End Get
        Set(value As Integer)
            _port = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing until Main creates it, and set back to Nothing by Close or by a failed connect;
    ''' IsConnected treats Nothing as disconnected, so callers test IsConnected rather than the
    ''' field.
    ''' </summary>
    Private client As CYRETECSocket

    ''' <summary>
    ''' Passed as the first argument to each CallingForm message call.
    ''' </summary>
    Private mTabNumber As Integer

    Public Property TabNumber() As Integer
        Get
            Return mTabNumber
        End Get
        Set(ByVal value As Integer)
            mTabNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Must be set before Main runs: Main, IsMaster, Close and ReceiveCallback all call into it
    ''' without checking for Nothing.
    ''' </summary>
    Private mCallingForm As TelnetClient

    Public Property CallingForm() As TelnetClient
        Get
            Return mCallingForm
        End Get
        Set(ByVal value As TelnetClient)
            mCallingForm = value
        End Set
    End Property

    ' ManualResetEvent instances signal completion.
    Private Shared connectDone As New ManualResetEvent(False)
    ''' <summary>
    ''' Shared, so every instance uses the same events; sendDone pairs the Reset in Senddata with
    ''' the Set in SendCallback or in Send's error handlers.
    ''' </summary>
    Private Shared sendDone As New ManualResetEvent(False)
    Private Shared receiveDone As New ManualResetEvent(False)

    ' Store NumberOfProcessors
    Public NumProcessors As Long
    ''' <summary>
    ''' Shared, so the overrun warning is written to entry window 1 only once per process, while
    ''' each overrun still goes to the message display and the error log.
    ''' </summary>
    Private Shared WarnedUserOfBufferOverrunBefore As Boolean = False

    Private MultiopSyncLock As New Object

    ''' <summary>
    ''' Runs synchronously on the caller's thread and returns only after the first read completes;
    ''' any exception ends in Close, which does not touch a socket that is not connected.
    ''' </summary>
    Public Sub Main()
        Try
            ' In multi-operator setups only the master station opens the telnet link; other
            ' stations get an awaiting message and no socket is created.
            If Not IsMaster() Then Exit Sub

            'Get the requested parse of hostname, and port (optional)
            Dim telnetHoseSpecified As String() = Split(TelnetHostSelection, ":")

            'If a port was specified then convert it to the global _port variable
            If telnetHoseSpecified.Count > 1 Then
                ' Val reads the leading number, so "host:7300" gives 7300 and non-numeric text
                ' gives 0; any part after a second ':' is ignored.
                port = Val(telnetHoseSpecified(1))
            Else
                port = 23
            End If

            ' An empty selection or one starting with ':' leaves an empty host name, which ends
            ' here without connecting.
            If telnetHoseSpecified(0).Length = 0 Then Exit Sub
            ' Resolve host to determine which addresses are valid. (Addresses can change.)
            Dim ipAddresses As System.Net.IPAddress() = System.Net.Dns.GetHostAddresses(telnetHoseSpecified(0))
            Dim ipAddress As System.Net.IPAddress = Nothing
            Dim remoteEP As System.Net.IPEndPoint = Nothing
            ' The endpoint is built only when the helper returns True with an address; otherwise
            ' the error is shown on the tab and Main stops before creating a socket.
            If Utility.TryGetIPV4AddressFromAddressList(ipAddresses, ipAddress) Then
                remoteEP = New System.Net.IPEndPoint(ipAddress, port)
                CYRETECTracer.Information("AsynchronousClient.Main: Resolved '{0}' to IP address '{1}'.", TelnetHostSelection, remoteEP)
            Else
                Dim errorMsg As String = String.Format("There was an error resolving the host name {0}{1}", TelnetHostSelection, Environment.NewLine)
                LogError(errorMsg)
                CallingForm.TheNewMessage(TabNumber, errorMsg, PacketMessageExtraInfo.LocalTraceMessage)
                Exit Sub
            End If

            CallingForm.TheNewMessage(TabNumber, "Connecting to: " & TelnetHostSelection & " --> " & remoteEP.ToString & vbCrLf, PacketMessageExtraInfo.CWSpot)

            ' Reset before BeginConnect so a Set left over from an earlier connection cannot
            ' satisfy the wait below.
            connectDone.Reset()

            client = New CYRETECSocket(remoteEP.AddressFamily, SocketType.Stream, ProtocolType.Tcp, AddressOf IsNetworkTracingEnabledCheck, AddressOf LogTcpNetworkTraceMessageIfEnabled)

            ' The socket itself is passed as the async state so ConnectCallback can call
            ' EndConnect on it.
            Dim ar As IAsyncResult = client.BeginConnect(remoteEP, New AsyncCallback(AddressOf ConnectCallback), client)
            ' The connection might not have succeeded yet, but BeginConnect returned. This can happen if
            ' a call to EndConnect is not issued soon (within a couple of SHORT exchanges).
            ar.AsyncWaitHandle.WaitOne()
            ar.AsyncWaitHandle.Dispose()
            ' ConnectCallback sets connectDone in its Finally, so this wait ends on success and
            ' failure alike; the 60000 ms limit only matters if the callback does not run, and
            ' success is judged afterwards by IsConnected.
            connectDone.WaitOne(60000)  ' Wait up to 60 seconds for completion.

            If Not IsConnected() Then
                Dim errorMsg As String = String.Format("Connection to {0} failed.", TelnetHostSelection)
                LogError(errorMsg)
                CallingForm.TheNewMessage(TabNumber, errorMsg, PacketMessageExtraInfo.PacketNewSpot)
                ' Closing and dropping the failed socket makes IsConnected report False to later
                ' Close and Senddata calls.
                client.Close()
                client = Nothing
                Exit Sub
            End If
            CYRETECTracer.Information("AsynchronousClient.Main: Connected to {0}.", client.RemoteEndPoint)
            ' Posts the first read; from then on each ReceiveCallback posts the next one itself.
            Receive(client)

            ShowStatusBoth("", False, False)
        Catch ex As Exception
            Dim errorMsg As String = String.Format("There was an error to connect to {0}. {1}", TelnetHostSelection, NorveNix.SharedLib.FlattenExceptionForLogging(ex))
            LogError(errorMsg)
            CallingForm.TheNewMessage(TabNumber, $"Telnet connection error occurred.{Environment.NewLine}Fix the internet connection problem and reconnect.", PacketMessageExtraInfo.LocalTraceMessage)
            ShowMessage("Telnet Connection Error. Check Telnet window.", AppStyles.MultColor)
            ' Close's Finally clears the client field even when it returns early because the
            ' socket never connected.
            Close()
        End Try
    End Sub

    ''' <summary>
    ''' In multi-user mode it needs a MultiOpMgr, then either direct telnet allowed or the manager
    ''' reporting master. In every other case, including a multi-user manager that reports master,
    ''' it reads the stored settings: with "MultiOp Mode" TRUE it also requires "IsNetworkMaster"
    ''' TRUE, and with MultiOp Mode off it returns True.
    ''' </summary>
    Private Function IsMaster() As Boolean
        If IsMultiUser AndAlso MultiOpMgr Is Nothing Then
            ShowAwaitingMessage()
            Return False
        ElseIf IsMultiUser AndAlso IsTelnetDirectAllowed = True Then
            Return True
        ElseIf IsMultiUser AndAlso MultiOpMgr.IsMaster = False Then
            ShowAwaitingMessage()
            Return False
        Else
            Dim IsNetworkMaster As Boolean
            Dim Value = GetCYRETECSetting("IsNetworkMaster", "False")
            ' UCase$ makes the test case-insensitive, so "true" and "True" both count; any other
            ' text, including the "False" default, counts as not master.
            IsNetworkMaster = (UCase$(Value) = "TRUE")

            Value = GetCYRETECSetting("MultiOp Mode", "False")
            If UCase$(Value) = "TRUE" Then
                If IsNetworkMaster = True Then
                    'continue do it
                Else
                    ShowAwaitingMessage()
                    Return False
                End If
            End If
        End If

        Return True
    End Function

    Private Sub ShowAwaitingMessage()
        CallingForm.ShowAwaitingMessage(TabNumber)
    End Sub

    Private syncLockObject As New Object
    Private IsAsyncClientShuttingDown As Boolean = False
    ''' <summary>
    ''' Serialised on syncLockObject so a Close from ReceiveCallback and one from the form cannot
    ''' shut the same socket at the same time.
    ''' </summary>
    Public Sub Close()
        SyncLock syncLockObject
            Try
                If Not IsConnected() Then
                    CYRETECTracer.Information("AsynchronousClient.Close: Already closed.")
                    Exit Sub
                End If

                CYRETECTracer.Information("AsynchronousClient.Close: Closing connection.")

                ' Gives the form's received-message queue a chance to empty, bounded by the
                ' ten-second timeout argument, so lines already queued are handled before the
                ' socket goes away.
                NorveNix.SharedLib.RetryUntilSuccessOrTimeout(Function() CallingForm.IsReceivedMessageQueueEmpty, 100, TimeSpan.FromSeconds(10))

                ' Set before Shutdown so a pending ReceiveCallback and OnComm see it and stop
                ' instead of processing data or posting another read.
                IsAsyncClientShuttingDown = True

                client.Shutdown(SocketShutdown.Both)

                sSleep(1000)
                client.Close()
                CYRETECTracer.Information("AsynchronousClient.Close: Closed connection.")
            Catch ex As Exception
                CYRETECTracer.Error("AsynchronousClient.Close: Closing connection failed with {0}.", ex)
                MsgBox(ex.Message, MsgBoxStyle.Critical, "An error occurred while closing the connection.")
            Finally
                ' Runs on every path, including the early exit when not connected, so after Close
                ' the client field is Nothing.
                client = Nothing
            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' Only traces a failure; Main learns the outcome from IsConnected once connectDone is set
    ''' here.
    ''' </summary>
    Private Sub ConnectCallback(ByVal ar As IAsyncResult)
        Try
            ' This local shadows the client field and comes from the async state set in Main.
            Dim client As CYRETECSocket = DirectCast(ar.AsyncState, CYRETECSocket)
            ' Complete the connection.
            client.EndConnect(ar)
            CYRETECTracer.Information("AsynchronousClient.ConnectCallback: Connected.")
        Catch ex As Exception
            CYRETECTracer.Warning("AsynchronousClient.ConnectCallback: Connection failed with {0}.", ex)
        Finally
            ' Signal that the connection has been made.
            connectDone.Set()
        End Try
    End Sub 'ConnectCallback

    ''' <summary>
    ''' Each call makes a new StateObject holding the socket and its buffer, and ReceiveCallback
    ''' reuses that state for every later read. Reads ask for up to 10000 bytes, so state.buffer
    ''' must hold at least that many. The wait blocks the caller until this first read completes.
    ''' </summary>
    Private Sub Receive(ByVal client As CYRETECSocket)
        Try
            ' Create the state object.
            Dim state As New StateObject
            state.workSocket = client

            ' Begin receiving the data from the remote device.
            If IsConnected() Then
                CYRETECTracer.Information("AsynchronousClient.Receive: Starting to receive from {0}.", client.RemoteEndPoint)
                Dim ar As IAsyncResult = client.BeginReceive(state.buffer, 0, 10000, 0, New AsyncCallback(AddressOf ReceiveCallback), state)
                ar.AsyncWaitHandle.WaitOne()
                ar.AsyncWaitHandle.Dispose()
            End If
        Catch ex As Exception
            HandleError(ex, "")
        End Try
    End Sub 'Receive

    ''' <summary>
    ''' Handles one completed read and, unless it stops, posts the next read on the same state, so
    ''' there is one read outstanding at a time. Bytes not yet delivered are carried between calls
    ''' in the Static buff, whatsleft and ExtraBufLen, which persist for this instance.
    ''' </summary>
    Private Sub ReceiveCallback(ByVal ar As IAsyncResult)
        ' Retrieve the state object and the client socket 
        ' from the asynchronous state object.
        Dim state As StateObject = CType(ar.AsyncState, StateObject)
        Dim client As CYRETECSocket = DirectCast(state.workSocket, CYRETECSocket)

        ' Read data from the remote device.
        Static buff() As Byte = {}

        Dim msg As String 'for sending bytes to OnComm AS A single msg.
        Dim Bytesread As Integer

        Dim leftWasSaved As Byte() = {}
        Static ExtraBufLen As Integer = 0
        Static whatsleft As String
        Try
            ' During a shutdown the pending read is still ended with EndReceive before both
            ' directions are shut, and no new read is posted, which ends the chain.
            If (IsShuttingDown OrElse IsAsyncClientShuttingDown) AndAlso IsConnected() Then
                CYRETECTracer.Information("AsynchronousClient.ReceiveCallback: Shutting down connection to {0}.", client.RemoteEndPoint)
                client.EndReceive(ar)
                client.Shutdown(SocketShutdown.Both)
                Exit Sub
            ElseIf IsNotObject(client) Then
                CYRETECTracer.Warning("AsynchronousClient.ReceiveCallback: Client object is Nothing (1).")
                Exit Sub
            ElseIf Not IsConnected() Then
                CYRETECTracer.Warning("AsynchronousClient.ReceiveCallback: client is not connected (1).")
                Exit Sub
            End If
            '
            Bytesread = client.EndReceive(ar)
            '
            If Bytesread > 0 Then

                'build the input data stream from  the previous msg
                If buff.Length > 0 Then
                    ' Keeps the bytes held back by an earlier call so they go in front of this
                    ' read.
                    leftWasSaved = buff
                Else
                    leftWasSaved = New Byte() {}
                End If

                'bring in the new data
                buff = state.buffer.Take(Bytesread).ToArray

                'convert the byte stream to a string and add the previous fragment of string if any
                msg = whatsleft & System.Text.ASCIIEncoding.ASCII.GetString(buff, 0, Bytesread)
                ' Carried bytes go first; e.g. 300 held-back bytes and a 200-byte read give a
                ' 500-byte buff, and adding ExtraBufLen (300) to Bytesread (200) below gives the
                ' 500 that OnComm is told to read.
                buff = leftWasSaved.Concat(buff).ToArray

                'build the data sent to onComm
                Bytesread += ExtraBufLen

                ' More than 100000 pending bytes drops everything carried, reports the loss, and
                ' keeps reading with an empty carry.
                If Bytesread > 100000 Then
                    whatsleft = ""
                    buff = New Byte() {}
                    ExtraBufLen = 0
                    Dim displayError As String = $"Received telnet string was {Bytesread} bytes (larger than {100000}). Some spots may have been lost."
                    Station.RaiseMessageArrived(displayError, AppStyles.InfoColor)
                    LogError(displayError)
                    If Not WarnedUserOfBufferOverrunBefore Then
                        displayError += " Additional messages will be displayed in the Info Window only."
                        Station.EntryWindowFor(1).NIMBAppendTextInvoke(displayError, ForeColorFor(AppStyles.GridAlternateColor), True)
                        WarnedUserOfBufferOverrunBefore = True
                    End If

                    Dim overrunReceive As IAsyncResult = client.BeginReceive(state.buffer, 0, 10000, 0,
                        New AsyncCallback(AddressOf ReceiveCallback), state)
                    overrunReceive.AsyncWaitHandle.WaitOne()
                    overrunReceive.AsyncWaitHandle.Dispose()
                Else
                    ' On a single-processor machine while the CW port is sending, the data is held
                    ' back: ExtraBufLen and whatsleft keep the totals, buff keeps the joined
                    ' bytes, and the next read is posted. The Do While body runs at most once
                    ' because of its Exit Sub.
                    If Not IsWinKey Then
                        If NumProcessors = 1 Then
                            If IsSending Then
                                Do While CWPort.IsSending
                                    ExtraBufLen = Bytesread
                                    whatsleft = msg  'next time around whatsleft is tacked on the front end and  processd
                                    Dim sendingReceive As IAsyncResult = client.BeginReceive(state.buffer, 0, 10000, 0,
                                        New AsyncCallback(AddressOf ReceiveCallback), state)
                                    sendingReceive.AsyncWaitHandle.WaitOne()
                                    sendingReceive.AsyncWaitHandle.Dispose()
                                    Exit Sub
                                Loop
                            End If
                        ElseIf NumProcessors <= 1 Then
                            If NumProcessors = 0 Then
                                NumProcessors = NumberOfProcessors()
                            End If
                        End If
                    End If

                    If CallingForm.IsClosing Then
                        'Don't want to check out of range index, which can happen if reloading port info. Just bail without processing the message. 
                        CYRETECTracer.Warning("AsynchronousClient.ReceiveCallback: TelnetClient is closing.")
                        Exit Sub
                    End If
                    ' Passes the whole joined byte array and its total length; OnComm filters the
                    ' bytes and queues at most one line, keeping the remaining text in its own
                    ' static rcvdata.
                    OnComm(Bytesread,, buff)
                    'once everything went ok whatsleft is made empty (no need to adress purge)
                    whatsleft = ""
                    ' The carry is cleared only after OnComm returns, so held-back bytes are
                    ' delivered once.
                    buff = New Byte() {}
                    ExtraBufLen = 0

                    ' Checked again because a shutdown or Close can happen while OnComm runs; any
                    ' of these stops the chain without a new read.
                    If IsShuttingDown Then
                        CYRETECTracer.Warning("AsynchronousClient.ReceiveCallback: IsShuttingDown is true")
                        Exit Sub
                    End If
                    If IsNotObject(client) Then
                        CYRETECTracer.Warning("AsynchronousClient.ReceiveCallback: Client object is Nothing (2).")
                        Exit Sub
                    End If
                    If Not IsConnected() Then
                        CYRETECTracer.Warning("AsynchronousClient.ReceiveCallback: client is not connected (2).")
                        Exit Sub
                    End If
                    Dim nextReceive As IAsyncResult = client.BeginReceive(state.buffer, 0, 10000, 0,
                        New AsyncCallback(AddressOf ReceiveCallback), state)
                    nextReceive.AsyncWaitHandle.WaitOne()
                    nextReceive.AsyncWaitHandle.Dispose()
                End If

            Else
                ' If Bytesread = 0, there is no more data to be fetched. 
                CYRETECTracer.Information("AsynchronousClient.ReceiveCallback: bytesRead was '{0}'. Host likely shutdown.", Bytesread)
                ' A zero-byte read means the host closed its side; Close's lock and IsConnected
                ' check keep a second close from shutting the socket again.
                Close()
            End If
        Catch ex As Exception
            LogError("ReceiveCallback() Exception" & ex.Message)
            ' Any failure while reading ends the connection rather than leaving the read chain
            ' stopped with the socket open.
            Close()
        End Try

    End Sub 'ReceiveCallback

    ''' <summary>
    ''' Only writes the text to the debug output; nothing is sent on the socket.
    ''' </summary>
    Public Sub SendResponse(aStr As String)
        Debug.Print(aStr)

    End Sub

    ''' <summary>
    ''' ASCII encoding turns each character outside 0–127 into '?'. The socket goes into the async
    ''' state so SendCallback can call EndSend on it.
    ''' </summary>
    Private Sub Send(ByVal client As CYRETECSocket, ByVal data As String)
        Try

            ' Convert the string data to byte data using ASCII encoding.
            Dim byteData As Byte() = System.Text.ASCIIEncoding.ASCII.GetBytes(data)

            If Not IsConnected() Then
                ShowTopmostMessageBox("Not connected to cluster.", "Not Connected")
            End If
            ' Begin sending the data to the remote device.
            client.BeginSend(byteData, 0, byteData.Length, 0, New AsyncCallback(AddressOf SendCallback), client)

        Catch exa As SocketException
            ' No callback follows a failed start, so the waiting Senddata is released here.
            sendDone.Set()
            ShowTopmostMessageBox(exa.Message, "Telnet Connection Closed")

        Catch ex As Exception
            sendDone.Set()
            HandleError(ex, "")
        End Try
    End Sub 'Send

    ''' <summary>
    ''' When the socket is no longer connected EndSend is skipped, but the Finally still sets
    ''' sendDone so Senddata does not wait for ever.
    ''' </summary>
    Private Sub SendCallback(ByVal ar As IAsyncResult)
        Try
            ' Retrieve the socket from the state object.
            Dim client As CYRETECSocket = CType(ar.AsyncState, CYRETECSocket)

            If Not IsConnected() Then Exit Sub

            ' Complete sending the data to the remote device.
            client.EndSend(ar)
        Catch ex As Exception
            HandleError(ex, "")
        Finally
            ' Signal that the send has finished, whether or not it succeeded.
            sendDone.Set()
        End Try
    End Sub 'SendCallback

    ''' <summary>
    ''' Sends one message and blocks until the send ends: sendDone is reset, Send starts the write,
    ''' and SendCallback or a Send error handler sets it again. Does nothing when not connected.
    ''' </summary>
    Public Sub Senddata(ByVal aMsg As String)
        Try

            If Not IsConnected() Then Return
            sendDone.Reset()
            Send(client, aMsg)
            sendDone.WaitOne()


        Catch ex As Exception
            HandleError(ex, "")
        End Try
    End Sub

    Function OnComm(bytesTotal As Integer, Optional msg As String = "", Optional ByRef bytes As Object = Nothing) As Integer
        'Purpose: Handle Comm event as string or byte array.
        Dim returnValue As Integer
        ' Static, so the builder and rcvdata persist across calls, including the recursive ones;
        ' rcvdata holds the text after the last queued line.
        Static sanitizedData As New System.Text.StringBuilder
        Static rcvdata As String
        Dim data As String
        Dim holdPlace As Integer
        Dim leng As Integer

        data = ""
        returnValue = 0
        If IsShuttingDown Or IsAsyncClientShuttingDown Then
            Return returnValue
        End If

        Try

            ' Len of Nothing is 0, so the first call works before rcvdata has ever been assigned.
            leng = Len(rcvdata)
            'Input from TelnetClient.
            If bytesTotal > 0 Then
                'Get data as a string.
                Dim localBytes As Byte()
                localBytes = Nothing
                If Not IsNothing(bytes) Then
                    localBytes = CType(bytes, Byte())
                End If
                ReleaseControl("NotCW")
                Dim localBuilder As System.Text.StringBuilder = sanitizedData
                localBuilder.Clear()
                ' Bytes 40–250 keep their character and space stays a space. LF becomes CR unless
                ' it follows a CR, so CR LF yields one CR and a lone LF yields CR. Bytes 0–7, 251,
                ' 252 and 255 are dropped, apostrophe 39 becomes '-', and other bytes such as CR
                ' 13 or TAB 9 pass through.
                For byteLoop As Integer = 0 To bytesTotal - 1
                    If localBytes(byteLoop) > 39 And localBytes(byteLoop) < 251 Then
                        localBuilder.Append(Chr(localBytes(byteLoop)))
                    ElseIf localBytes(byteLoop) = 32 Then
                        localBuilder.Append(" ")
                    Else
                        Select Case localBytes(byteLoop)
                            Case 10
                                If byteLoop = 0 Then
                                    localBuilder.Append(vbCr)
                                Else
                                    If localBytes(byteLoop - 1) <> 13 Then localBuilder.Append(vbCr)
                                End If
                            Case 0 To 7, 251 To 252, 255
                                'do nothing for these chars
                            Case 39
                                'no ' characters in this data.
                                localBuilder.Append("-")
                            Case Else
                                localBuilder.Append(Chr(localBytes(byteLoop)))
                        End Select
                    End If
                Next byteLoop
                rcvdata = rcvdata & localBuilder.ToString
                localBuilder = Nothing
            Else
                ' No new bytes, no msg and nothing buffered means no work, which also ends the
                ' recursion.
                If leng = 0 AndAlso msg.Length = 0 Then
                    returnValue = 0
                    Exit Function
                End If
            End If

            ' A non-zero length converts to True here.
            If msg.Length Then
                rcvdata = rcvdata & msg
            End If

            'Processing
            holdPlace = InStr(1, rcvdata, vbCr)
            'have vbcr at the beginning remove all the time.

            Do While holdPlace = 1
                ' Leading CRs are stripped one at a time; a buffer holding a single CR is left as
                ' it is and the call ends.
                If rcvdata.Length > 1 Then

                    rcvdata = Mid(rcvdata, 2)
                    holdPlace = InStr(1, rcvdata, vbCr)
                Else
                    returnValue = 0
                    Exit Function
                End If
            Loop

            ' Text longer than four characters with no CR that contains a prompt such as "login:"
            ' or "callsign :" in any case gets a CR appended, so the prompt is queued as a line
            ' even though the server sent no line end.
            If holdPlace = 0 And Len(rcvdata) > 4 Then
                If InStr(1, rcvdata, ":") > 0 Then
                    If InStr(1, rcvdata, "password:", vbTextCompare) > 0 Or InStr(1, rcvdata, "login:", vbTextCompare) > 0 Or InStr(1, rcvdata, "callsign:", vbTextCompare) > 0 Or InStr(1, rcvdata, "user:", vbTextCompare) > 0 Or InStr(1, rcvdata, "name:", vbTextCompare) > 0 Then

                        rcvdata = rcvdata + vbCr
                    ElseIf InStr(1, rcvdata, "password :", vbTextCompare) > 0 Or InStr(1, rcvdata, "login :", vbTextCompare) > 0 Or InStr(1, rcvdata, "callsign :", vbTextCompare) > 0 Or InStr(1, rcvdata, "user :", vbTextCompare) > 0 Or InStr(1, rcvdata, "name :", vbTextCompare) > 0 Then

                        rcvdata = rcvdata + vbCr
                    End If
                End If
                holdPlace = InStr(1, rcvdata, vbCr)
            End If

            If holdPlace > 1 Then
                ' Takes the line through its CR and adds LF; e.g. "AB" CR "CD" has its CR at 3,
                ' data is "AB" CR LF of length 4, and Mid from 4 leaves "CD", since Len(data) is
                ' one past the CR.
                data = Left$(rcvdata, holdPlace) & vbLf
                rcvdata = Mid(rcvdata, Len(data))

                ' Hands the line to the form's queue, the same queue Close waits on to empty.
                PacketArrivedQueing(data)
                ReleaseControl("NotCW")
            End If

            ' Stops before recursing once Close has begun.
            If IsAsyncClientShuttingDown Then
                returnValue = 0
                Exit Function
            End If
            leng = rcvdata.Length

            ' Each call queues at most one line. Any further complete lines, or a login prompt
            ' that came after a line, are handled by recursing with no new bytes, one level per
            ' line, and other text after the last CR waits for the next call.
            If rcvdata.Contains(vbCr) OrElse (holdPlace > 1 AndAlso Len(rcvdata) > 4) Then
                OnComm(0, "")
            End If


        Catch ex As Exception
            HandleError(ex, "")
        End Try
        returnValue = 0
    End Function

    ''' <summary>
    ''' Has no return type, so it returns an Object holding the Boolean; callers use it directly in
    ''' If tests.
    ''' </summary>
    Friend Function IsConnected()
        If client Is Nothing Then
            Return False
        End If
        Return client.Connected
    End Function

    Private Sub PacketArrivedQueing(aString As String)
        CallingForm.EnqueueReceivedPacketMessage(aString)
    End Sub

    Private previousTotalSpotCount As Integer = -1  ' Initialize to a negative value to differentiate from 0
    Private currentTotalSpotCount As Integer = -1
    Private spotCountLastCheckTime As DateTime = DateTime.MinValue

End Class
End Namespace
