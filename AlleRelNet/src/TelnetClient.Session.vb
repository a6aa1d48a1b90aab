Imports System.Collections.Concurrent
Imports System.Threading

Namespace AlleRel.Net
''' <summary>
''' The cluster session of the telnet window: connecting (AsynchronousClient on its own thread),
''' the queue of received lines, which a background thread hands to Packet.PacketArrived (spot
''' lines become bandmap spots there), and the display of the lines in TelnetText, coloured by
''' their kind. Commands go out through Output; a station of a network that is not the master
''' passes them to the master instead.
''' </summary>
Partial Class TelnetClient

    Private connectThread As Thread

    ''' <summary>
    ''' Connects to the cluster TelnetHostSelection names (host or host:port), closing any earlier
    ''' connection first.
    ''' </summary>
    Friend Sub ConnectTelnet()
        Try
            If Len(Trim(TelnetHostSelection)) = 0 Then
                TheNewMessage(0, "No cluster selected. Choose one on the Clusters tab." & vbCrLf, PacketMessageExtraInfo.LocalTraceMessage)
                Exit Sub
            End If
            StopTelnet()
            SaidBye = False
            IsAlreadySent = False
            AsyncTelnetClient = New AsynchronousClient
            AsyncTelnetClient.CallingForm = Me
            AsyncTelnetClient.TabNumber = 0
            Dim client As AsynchronousClient = AsyncTelnetClient
            connectThread = New Thread(AddressOf client.Main)
            connectThread.IsBackground = True
            connectThread.Name = "Telnet connect"
            connectThread.Start()
            ReConnectTimer.Interval = reconnectTimerIntervalWhenRetryingInMs
            ReConnectTimer.Enabled = True
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Closes the cluster connection; the reconnect timer stays off until the next connect.
    ''' </summary>
    Friend Sub StopTelnet()
        Try
            SaidBye = True
            ReConnectTimer.Enabled = False
            If AsyncTelnetClient IsNot Nothing AndAlso AsyncTelnetClient.IsConnected() Then
                AsyncTelnetClient.Close()
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Friend Function IsTelnetConnected() As Boolean
        Return AsyncTelnetClient IsNot Nothing AndAlso AsyncTelnetClient.IsConnected()
    End Function

    ''' <summary>
    ''' Sends a command line to the cluster. IsEcho also shows it in the telnet text. A station of
    ''' a network that has no connection of its own passes the command to the master.
    ''' </summary>
    Friend Sub Output(ByVal aStr As String, Optional ByVal IsEcho As Boolean = False)
        Try
            If aStr Is Nothing Then Exit Sub
            If IsTelnetConnected() Then
                AsyncTelnetClient.Senddata(aStr & vbCrLf)
            ElseIf IsMultiUser AndAlso MultiOpMgr IsNot Nothing AndAlso Not MultiOpMgr.IsMaster Then
                MultiOpMgr.SendPacketMessage(aStr)
            Else
                TheNewMessage(0, "Not connected to a cluster: " & aStr & vbCrLf, PacketMessageExtraInfo.LocalTraceMessage)
                Exit Sub
            End If
            If IsEcho Then TheNewMessage(0, aStr & vbCrLf, PacketMessageExtraInfo.LocalTraceMessage)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Friend Sub ShowAwaitingMessage(ByVal TabNumber As Integer)
        TheNewMessage(TabNumber, "Spots come from the network master station." & vbCrLf, PacketMessageExtraInfo.LocalTraceMessage)
    End Sub

#Region "Received lines"

    ''' <summary>
    ''' Queues one line from the cluster (or from the spot generator) for the processing thread,
    ''' which is started on the first line.
    ''' </summary>
    Friend Sub EnqueueReceivedPacketMessage(ByVal aString As String)
        If IsClosing OrElse aString Is Nothing Then Exit Sub
        receivedMessageQueue.Enqueue(aString)
        Dim t As Thread = lazyDataProcessingThread.Value
    End Sub

    Friend Function IsReceivedMessageQueueEmpty() As Boolean
        Return receivedMessageQueue.IsEmpty
    End Function

    Private Function CreateDataProcessingThread() As Thread
        Dim t As New Thread(AddressOf ProcessReceivedMessages)
        t.IsBackground = True
        t.Name = "Telnet spots"
        t.Start()
        Return t
    End Function

    Private Sub ProcessReceivedMessages()
        Dim line As String = Nothing
        Do While Not IsClosing AndAlso Not IsShuttingDown
            If receivedMessageQueue.TryDequeue(line) Then
                ProcessReceivedLine(line)
            Else
                Thread.Sleep(50)
            End If
        Loop
    End Sub

    ''' <summary>
    ''' One cluster line: the master of a network passes it on to the other stations, the packet
    ''' code turns a spot line into a spot, and the window shows the line.
    ''' </summary>
    Friend Sub ProcessReceivedLine(ByVal line As String)
        Try
            MessageBytesReceived += line.Length
            LastTelnetMessage = Now
            If IsMultiUser AndAlso MultiOpMgr IsNot Nothing AndAlso MultiOpMgr.IsMaster Then
                MultiOpMgr.SendPacketString(line)
            End If
            Dim info As PacketMessageExtraInfo = Packet.PacketArrived(line)
            TheNewMessage(0, line, info)
        Catch ex As Exception
            HandleError(ex, "", "ProcessReceivedLine " & line, "")
        End Try
    End Sub

#End Region

#Region "Display"

    ''' <summary>
    ''' Shows a line in the telnet text (from any thread). Lines of one kind are gathered and
    ''' written together by FlushTelnetMessagesTimer; a login prompt starts the automatic logon.
    ''' </summary>
    Friend Sub TheNewMessage(ByVal TabNumber As Integer, ByVal aMsg As String, ByVal packetMessageInfo As PacketMessageExtraInfo)
        Try
            If IsClosing OrElse IsDisposed Then Exit Sub
            If InvokeRequired Then
                BeginInvoke(New SetTextCallback(AddressOf AccumulateMessage), aMsg, packetMessageInfo)
            Else
                AccumulateMessage(aMsg, packetMessageInfo)
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub AccumulateMessage(ByVal aMsg As String, ByVal packetMessageInfo As PacketMessageExtraInfo)
        If IsLoginPrompt(aMsg) AndAlso IsTelnetAutoLogon AndAlso Not IsAlreadySent Then
            AutoLogonTimer.Enabled = True
        End If
        SyncLock syncLockObjectAppendText
            If MessagesToDisplay.Length > 0 AndAlso packetMessageInfo IsNot lastAccumulatedMessagesPacketMessageExtraInfo Then
                FlushMessages()
            End If
            lastAccumulatedMessagesPacketMessageExtraInfo = packetMessageInfo
            Dim text As String = aMsg.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf)
            If Not text.EndsWith(vbLf) Then text &= vbLf
            MessagesToDisplay.Append(text)
        End SyncLock
        If Not FlushTelnetMessagesTimer.Enabled Then FlushTelnetMessagesTimer.Enabled = True
    End Sub

    Friend Shared Function IsLoginPrompt(ByVal aMsg As String) As Boolean
        Dim s As String = LCase(Trim(aMsg.Replace(vbCr, "").Replace(vbLf, "")))
        For Each prompt As String In {"login:", "login :", "callsign:", "callsign :", "call:", "your call", "enter your call", "user:", "name:"}
            If s.EndsWith(prompt) OrElse s.StartsWith(prompt) OrElse (s.Contains(prompt) AndAlso s.Length < 60) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Writes the gathered lines into TelnetText unless scrolling is paused (mouse over the text),
    ''' keeping the text below BufferSize characters.
    ''' </summary>
    Private Sub FlushMessages()
        If IsDisposed OrElse ScrollingStatus.Visible Then Exit Sub
        Dim chunk As String
        SyncLock syncLockObjectAppendText
            If MessagesToDisplay.Length = 0 Then Exit Sub
            chunk = MessagesToDisplay.ToString
            MessagesToDisplay.Clear()
        End SyncLock
        Dim info As PacketMessageExtraInfo = lastAccumulatedMessagesPacketMessageExtraInfo
        With TelnetText
            If .TextLength + chunk.Length > BufferSize Then
                .Select(0, Math.Min(.TextLength, .TextLength + chunk.Length - BufferSize \ 2))
                .ReadOnly = False
                .SelectedText = ""
                .ReadOnly = True
            End If
            .SelectionStart = .TextLength
            .SelectionLength = 0
            .SelectionColor = ColorFor(info)
            If info IsNot Nothing AndAlso info.SpottedByPreferredSpotter Then
                .SelectionFont = New Font(.Font, FontStyle.Bold)
            Else
                .SelectionFont = .Font
            End If
            .AppendText(chunk)
            .SelectionStart = .TextLength
            .ScrollToCaret()
        End With
        LastDisplayedMessageTime = Environment.TickCount
    End Sub

    ''' <summary>The text colour of a kind of line.</summary>
    Private Function ColorFor(ByVal info As PacketMessageExtraInfo) As Color
        If info Is Nothing OrElse AppStyles Is Nothing Then Return TelnetText.ForeColor
        Select Case info.MessageType
            Case AlleRelCommon.PacketMessageType.CWSpot : Return AppStyles.CWColor
            Case AlleRelCommon.PacketMessageType.SSBSpot : Return AppStyles.SSBColor
            Case AlleRelCommon.PacketMessageType.DigiSpot : Return AppStyles.DigiColor
            Case AlleRelCommon.PacketMessageType.PacketMyCallSpotted : Return AppStyles.MyCallSignColor
            Case AlleRelCommon.PacketMessageType.PacketWWV, AlleRelCommon.PacketMessageType.PacketAnnouncement : Return AppStyles.InfoColor
            Case AlleRelCommon.PacketMessageType.LocalTraceMessage : Return AppStyles.MultColor
            Case AlleRelCommon.PacketMessageType.PacketFilteredSpot, AlleRelCommon.PacketMessageType.PacketOldSpot : Return Color.Gray
            Case Else : Return TelnetText.ForeColor
        End Select
    End Function

#End Region

End Class
End Namespace
