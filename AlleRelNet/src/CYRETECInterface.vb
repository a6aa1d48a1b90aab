' Sends the logger's radio, application, contact, score, spot, external-lookup and rotor messages
' as UDP datagrams to configured host and port lists. It also listens on UDP port 13064 for XML
' that changes frequency, runs radio commands or feeds spectrum windows. Initialize must run
' first: it loads the flags and address arrays, creates the shared sending socket and starts the
' receive chain, which HandleUDPMessage re-arms after each datagram. Outgoing traffic goes through
' ConnectAndSendData, which locks while it connects the one shared socket, and SendData, which
' replaces that socket after any failed send. Spots pass through a de-duplicating queue drained by
' one background thread; most other kinds go to a task, and a separate discovery path announces
' this station with broadcast datagrams over VPN, Tailscale or ordinary adapters.
Imports System.Collections.Concurrent
Imports System.ComponentModel
Imports System.IO
Imports System.IO.Ports
Imports System.Net
Imports System.Net.NetworkInformation
Imports System.Net.Sockets
Imports System.Runtime.Caching
Imports System.Runtime.CompilerServices
Imports System.Text
Imports System.Threading
Imports NorveNix
Imports System.Xml

Namespace AlleRel.Net
    Friend Class CYRETECInterface

        ''' <summary>
        ''' Bound WithEvents so that the station's spot-added and spot-deleted events reach
        ''' stn_StationSpotted and stn_SpotDeleted; Initialize assigns it, so no spot events arrive
        ''' before that call.
        ''' </summary>
        Friend WithEvents stn As StationClass
        Friend WithEvents AppStyler As ApplicationStyles
        Public Shared MessageList As New Queue
        Friend QSOData As New StringBuilder
        Friend PendingQSOData As New StringBuilder
        Friend QSOUploadInProgress As Boolean = False
        Public Shared WSJTWorkProcessing As Boolean = False
        Private mvarUDPSocket As CYRETECUdpClient

        ''' <summary>
        ''' Space-separated hosts taken from the DestinationIPs setting, used with DestinationPort
        ''' whenever a message kind's own address list starts with "Use_Default". The rotor senders
        ''' split each entry at ":" and keep only the host part.
        ''' </summary>
        Friend DestinationIPs() As String
        ''' <summary>
        ''' Score messages sent under "Use_Default" go to these hosts and
        ''' ScoreReportingDestinationPort, which come from the score-reporting settings rather than
        ''' the general destination list.
        ''' </summary>
        Dim ScoreReportingDestinationIPs() As String
        Friend DestinationPort As Integer
        Dim ScoreReportingDestinationPort As Integer
        ''' <summary>
        ''' Each Broadcast*Addrs array holds either "Use_Default" as its first entry, which sends to
        ''' DestinationIPs instead, or entries written as host:port. An entry that does not split
        ''' into exactly two parts at ":" is rejected when a message is sent, not when it is loaded.
        ''' </summary>
        Friend BroadcastRadioAddrs() As String
        Friend BroadcastAppAddrs() As String
        Friend BroadcastContactAddrs() As String
        Friend BroadcastExternalLookupAddrs() As String
        Friend BroadcastScoreAddrs() As String
        Friend BroadcastRotorAddrs() As String
        Friend BroadcastSpotsAddrs() As String
        ''' <summary>
        ''' Guards the connect-then-send pair in ConnectAndSendData, because UDPSocket is one client
        ''' shared by every sending thread and its connected remote end changes with each call.
        ''' </summary>
        Dim CYRETECInterfaceLock As New Object
        Public Property IsBroadcastRadio As Boolean = False
        Public Property IsBroadcastAppInfo As Boolean = False
        Public Property IsBroadcastContactNonRealtime As Boolean = False
        Public Property IsBroadcastExternalLookup As Boolean = False
        Public Property IsBroadcastScore As Boolean = False
        Public Property IsRealTimeScoring As Boolean = False
        Public Property IsBroadcastScoreUDP As Boolean = False
        Public Property IsBroadcastAllQsosNonRealtime As Boolean = False
        Public Property IsBroadcastSpots As Boolean = False
        Public Property IsBroadcastRotorCommands As Boolean = False
        Public Property IsStartRotorProgram As Boolean = False
        Public Property IsFixedDirectionalAutoSelect As Boolean = False


        Public Property RotorStartPort As Integer = 0
        Public Property MultiBroadcastPort As Integer = 0
        ''' <summary>
        ''' Shared sending client. SendData closes it and assigns a new unconnected instance after a
        ''' failed send, so a caller must never keep its own reference across calls.
        ''' </summary>
        Public Property UDPSocket As CYRETECUdpClient = Nothing
        ''' <summary>
        ''' Names of every spectrum source heard in HandleUDPMessage; names are added and never
        ''' removed.
        ''' </summary>
        Public Property SourceHashset() As HashSet(Of String) = New HashSet(Of String)

        ''' <summary>
        ''' Set to the VPN address whose discovery broadcast last succeeded in
        ''' ThreadedBroadcastNetBiosName, and cleared when a send over a VPN adapter fails.
        ''' </summary>
        Public Property VPNIP As System.Net.IPAddress = Nothing

        ''' <summary>
        ''' Listener on port 13064, created once in Initialize; each HandleUDPMessage call ends by
        ''' calling BeginReceive on it again, which keeps the receive chain going.
        ''' </summary>
        Dim ReceivingUdpClient As CYRETECUdpClient = Nothing

        ''' <summary>
        ''' Shared by the radio, app, contact, external-lookup and spot senders. It caps their
        ''' bad-address dialogs at three until Initialize resets it; later bad entries are still
        ''' counted but shown no more.
        ''' </summary>
        Private ErrorCount As Integer = 0

        Public Shared listener As TcpListener

        ' The queue used to send spot info to a thread which uses that info to 
        ' trickle data to the connected clients with low CPU overhead.
        Private queueSpotsForBroadcast As ConcurrentQueue(Of String) = New ConcurrentQueue(Of String)   ' to add to this, use EnqueueSpotForBroadcast() below

        Private Delegate Sub HandleSerial(arr As Byte())

        ''' <summary>
        ''' Reads every setting into fields, so it must run before any broadcast method or the
        ''' address arrays are Nothing. It also sets up the score timer and the rotor program, then
        ''' opens the receiving socket last.
        ''' </summary>
        Public Sub Initialize()

            Dim temp As String
            Dim i As Integer
            Dim SetDefault As Boolean = False

            ' The two delegates let the client check whether network tracing is on and log trace
            ' messages; the same pair is passed again when SendData or Initialize makes a new
            ' client.
            UDPSocket = New CYRETECUdpClient(AddressOf IsNetworkTracingEnabledCheck, AddressOf LogUdpNetworkTraceMessageIfEnabled)

            stn = Station

            ErrorCount = 0

            ' Each flag comes from the settings store with "False" as its default, and CBool turns
            ' the stored text into the Boolean.
            IsBroadcastRadio = CBool(CommonWithPost.GetCYRETECSetting("IsBroadcastRadio", "False"))
            IsBroadcastAppInfo = CBool(CommonWithPost.GetCYRETECSetting("IsBroadcastAppInfo", "False"))
            IsBroadcastContactNonRealtime = CBool(CommonWithPost.GetCYRETECSetting("IsBroadcastContact", "False"))
            IsBroadcastExternalLookup = CBool(CommonWithPost.GetCYRETECSetting("IsBroadcastExternalLookup", "False"))
            IsBroadcastScore = CBool(CommonWithPost.GetCYRETECSetting("IsBroadcastScore", "False"))
            IsBroadcastScoreUDP = CBool(CommonWithPost.GetCYRETECSetting("IsBroadcastScoreUDP", "False"))
            IsBroadcastSpots = CBool(CommonWithPost.GetCYRETECSetting("IsBroadcastSpots", "False"))
            IsBroadcastAllQsosNonRealtime = CBool(CommonWithPost.GetCYRETECSetting("IsBroadcastAllQsos", "False"))
            IsBroadcastRotorCommands = CBool(CommonWithPost.GetCYRETECSetting("IsBroadcastRotorCommands", "False"))
            IsStartRotorProgram = CBool(CommonWithPost.GetCYRETECSetting("IsStartRotorProgram", "False"))
            ' Real-time scoring is read from the INI file's RTC section rather than from the same
            ' settings source as the other flags.
            IsRealTimeScoring = CBool(DigitalMMTYIo.ReadINI(CommonWithPost.INIFileName, "RTC", "RTCEnable", "FALSE"))
            ' Real-time scoring needs score messages, so it forces IsBroadcastScore on whatever
            ' that setting said.
            If IsRealTimeScoring Then
                IsBroadcastScore = True
            End If
            ' IsBroadcastScore was already forced on above, so it stays on even when the build-age
            ' check turns real-time scoring off here.
            If IsRealTimeScoring And DaysOld() > 30 Then
                IsRealTimeScoring = False
                MsgBox("Real Time Contesting requires an CYRETEC+ version < 30 days old.", MsgBoxStyle.OkOnly, "RTC is disabled")
            End If
            IsFixedDirectionalAutoSelect = CBool(CommonWithPost.GetCYRETECSetting("IsFixedDirectionalAutoSelect", "False"))
            If IsBroadcastScore Then
                MainEntryWindow.ScoreReportingTimer.Enabled = True
                ' The report interval is multiplied by 1000 × 60 to give the timer's milliseconds;
                ' an interval of 5 gives 300,000 ms.
                MainEntryWindow.ScoreReportingTimer.Interval = ScoreReportInterval * 1000 * 60
            Else
                MainEntryWindow.ScoreReportingTimer.Enabled = False
            End If
            StartAHK()

            ' Split on a single space: "a b" gives two entries, and a double space leaves an empty
            ' entry between them.
            temp = CommonWithPost.GetCYRETECSetting("DestinationIPs", "127.0.0.1")
            DestinationIPs = Split(temp, " ")
            temp = CommonWithPost.GetCYRETECSetting("BroadcastRadioAddr", "Use_Default")
            BroadcastRadioAddrs = Split(temp, " ")
            temp = CommonWithPost.GetCYRETECSetting("BroadcastAppAddr", "Use_Default")
            BroadcastAppAddrs = Split(temp, " ")
            temp = CommonWithPost.GetCYRETECSetting("BroadcastContactAddr", "Use_Default")
            BroadcastContactAddrs = Split(temp, " ")
            temp = CommonWithPost.GetCYRETECSetting("BroadcastExternalLookupAddr", "Use_Default")
            BroadcastExternalLookupAddrs = Split(temp, " ")
            temp = CommonWithPost.GetCYRETECSetting("BroadcastScoreAddr", "Use_Default")
            BroadcastScoreAddrs = Split(temp, " ")
            temp = CommonWithPost.GetCYRETECSetting("BroadcastSpotsAddr", "Use_Default")
            BroadcastSpotsAddrs = Split(temp, " ")
            temp = CommonWithPost.GetScoreReportingSetting("DestinationIPs", "127.0.0.1")
            ScoreReportingDestinationIPs = Split(temp, " ")
            ScoreReportingDestinationPort = CInt(CommonWithPost.GetScoreReportingSetting("DestinationPort", "12050"))
            temp = CommonWithPost.GetCYRETECSetting("BroadcastRotorAddr", "Use_Default")
            BroadcastRotorAddrs = Split(temp, " ")
            ' The rotor list must always reach the local rotor program. If neither the default
            ' local entry nor "Use_Default" is present, the local entry is appended.
            For i = 0 To UBound(BroadcastRotorAddrs)
                If BroadcastRotorAddrs(i) = "127.0.0.1:12040" Or BroadcastRotorAddrs(i) = "Use_Default" Then
                    SetDefault = True
                    Exit For
                End If
            Next
            If Not SetDefault Then
                ReDim Preserve BroadcastRotorAddrs(UBound(BroadcastRotorAddrs) + 1)
                BroadcastRotorAddrs(UBound(BroadcastRotorAddrs)) = "127.0.0.1:12040"
            End If
            ' Val reads only a leading number, so "12060x" gives 12060 and text with no leading
            ' digits gives 0.
            DestinationPort = CInt(Val(CommonWithPost.GetCYRETECSetting("DestinationPort", "12060")))
            RotorStartPort = CInt(Val(CommonWithPost.GetCYRETECSetting("RotorStartPort", "12040")))
            MultiBroadcastPort = 12099
            ' Started once the rotor addresses are known: it sends the rotor program the colours.
            If IsStartRotorProgram Then
                StartRotorProgram()
            End If
            AppStyler = AppStyles

            Try
                ' The receiving client is created only once, so calling Initialize again reuses
                ' the bound socket instead of binding port 13064 a second time.
                If ReceivingUdpClient Is Nothing Then
                    ReceivingUdpClient = New CYRETECUdpClient(13064, AddressOf IsNetworkTracingEnabledCheck, AddressOf LogUdpNetworkTraceMessageIfEnabled)
                End If
                ' Starts the asynchronous receive chain; HandleUDPMessage runs on a pool thread
                ' for each datagram and calls BeginReceive again itself.
                ReceivingUdpClient.BeginReceive(New AsyncCallback(AddressOf HandleUDPMessage), ReceivingUdpClient)
            Catch ex As SocketException
                ' The code treats this error code as the port already being taken, as its message
                ' says. It tells the user and returns, so no receive is pending and no incoming
                ' messages are handled.
                If ex.ErrorCode = 10048 Then
                    MsgBox("Receiving UDP CYRETECSocket 13064 is already in use", MsgBoxStyle.Exclamation, "CYRETECSocket error")
                    Return
                End If
                HandleError(ex)
            Catch ex As Exception
                HandleError(ex)
            End Try

        End Sub

        ''' <summary>
        ''' Contacts are broadcast when the non-realtime setting is on or real-time scoring is on;
        ''' either one alone is enough.
        ''' </summary>
        Public Function IsBroadcastContact() As Boolean

            If IsBroadcastContactNonRealtime Then
                Return True
            End If

            If IsRealTimeScoring Then
                Return True
            End If

            Return False

        End Function

        ''' <summary>
        ''' Same rule as IsBroadcastContact, applied to the all-QSOs setting: either that setting or
        ''' real-time scoring makes it true.
        ''' </summary>
        Public Function IsBroadcastAllQsos() As Boolean

            If IsBroadcastAllQsosNonRealtime Then
                Return True

            End If
            If IsRealTimeScoring Then
                Return True
            End If

            Return False

        End Function

        ''' <summary>
        ''' The port arrives as text and callers often pass an Integer that converts on the way in.
        ''' CInt on non-numeric text raises an exception that reaches the general handler, and a
        ''' port outside the socket's range shows a dialog. Failures inside SendData are handled
        ''' there and do not reach these catches.
        ''' </summary>
        Private Sub ConnectAndSendData(ip As String, port As String, data As String)

            ' UDP hack. To use a connected socket we need to ensure that
            ' there are no multiple calls to connect/send for the same
            ' UDP client TX.
            SyncLock CYRETECInterfaceLock

                ' Connect the UDP socket. Once connected we can issue multiple
                ' calls to send on the socket.
                Try

                    ' Connecting a UDP client only sets its default remote end point; no packet is
                    ' exchanged, so a SocketException here usually comes from resolving or using a
                    ' bad host.
                    UDPSocket.Connect(ip, CInt(port))

                    ' Send the data
                    SendData(data)
                Catch ex As SocketException
                    ' No point sending if we couldn't connect.
                    ShowMessage(String.Format("SocketException connecting to: {0}:{1}", ip, port))
                Catch o As System.ArgumentOutOfRangeException
                    MsgBox("Broadcast data IP:port out of range exception: " & ip & ":" & port, MsgBoxStyle.Exclamation, "IP:Port Error")
                Catch ex As Exception
                    HandleError(ex)
                End Try

            End SyncLock

        End Sub

        ''' <summary>
        ''' Connects the shared socket without taking CYRETECInterfaceLock and returns False on any
        ''' exception, after showing a message or handing the exception to HandleError.
        ''' </summary>
        Private Function UDPSocketConnect(ByVal astring As String, ByVal bstring As String) As Boolean

            Try
                UDPSocket.Connect(astring, CInt(bstring))
            Catch ex As SocketException
                ' No point sending if we couldn't connect.
                ShowMessage(String.Format("SocketException connecting to: {0}:{1}", astring, bstring))
                Return False
            Catch ex As Exception
                HandleError(ex)
                Return False
            End Try

            Return True

        End Function

        ''' <summary>
        ''' Each spot in the event becomes one queued message with action "add"; an empty sequence
        ''' queues nothing.
        ''' </summary>
        Public Sub stn_StationSpotted(spots As IEnumerable(Of PacketSpot)) Handles stn.StationSpotted
            ForEach(spots, Sub(ps)
                               QueueSpotForBroadcastIfEnabled(ps, "add")
                           End Sub)
        End Sub

        ''' <summary>
        ''' Deleted spots are queued with action "delete", so their XML carries no comment, status
        ''' or statuslist.
        ''' </summary>
        Public Sub stn_SpotDeleted(spots As IEnumerable(Of PacketSpot)) Handles stn.SpotDeleted
            ForEach(spots, Sub(ps)
                               QueueSpotForBroadcastIfEnabled(ps, "delete")
                           End Sub)
        End Sub

        ''' <summary>
        ''' Builds one spot XML document and queues it for the trickle thread. The flag is read from
        ''' the shared interface instance rather than Me.
        ''' </summary>
        Private Sub QueueSpotForBroadcastIfEnabled(ps As PacketSpot, action As String)

            If (Not AlleRelCommon.N1MMIF.IsBroadcastSpots) Then Return

            Using ms As MemoryStream = New MemoryStream
                Dim spotXml As String
                Dim xmlWriter As XmlWriter = NewWriter(ms)
                With xmlWriter
                    ' If isenabled delete and action is delete, send a spot with action=delete
                    .WriteStartElement("spot")
                    WriteXMLElement(xmlWriter, "app", "CYRETEC")
                    WriteXMLElement(xmlWriter, "StationName", WebUtility.HtmlEncode(Utility.LocalHostName))
                    WriteXMLElement(xmlWriter, "dxcall", ps.CallSign)
                    WriteXMLElement(xmlWriter, "frequency", ps.Freq)
                    WriteXMLElement(xmlWriter, "spottercall", ps.Spotter)
                    WriteXMLElement(xmlWriter, "timestamp", uTS(ps.Timestamp))
                    WriteXMLElement(xmlWriter, "action", action)
                    WriteXMLElement(xmlWriter, "mode", ps.CachedMode)
                    ' Only added spots carry the comment, status and statuslist; receivers of a
                    ' delete get just the identifying fields.
                    If action = "add" Then
                        Try
                            ' A comment holding characters that XML forbids is logged and left
                            ' out, and the rest of the spot is still written.
                            XmlConvert.VerifyXmlChars(ps.Comment)
                            WriteXMLElement(xmlWriter, "comment", ps.Comment)
                        Catch ex As XmlException
                            LogError("stn_StationSpotted ps.Comment = " & ps.Comment)
                        End Try
                        ' SetCallStatus may also update the spot's QTC state in contests whose
                        ' name begins with "WAE".
                        Dim status = SetCallStatus(ps)
                        WriteXMLElement(xmlWriter, "status", status)
                        Dim statuslist As String = status
                        ' Example: a new single multiplier reported by a preferred spotter gives
                        ' statuslist "single mult,preferred_spotter", while a dupe never gets the
                        ' extra tag.
                        If status <> "dupe" AndAlso ps.SpottedByPreferredSpotter Then
                            statuslist = String.Format("{0},{1}", statuslist, "preferred_spotter")
                        End If
                        WriteXMLElement(xmlWriter, "statuslist", statuslist)
                    End If
                    .WriteEndElement()
                    .Close()
                End With

                ' The writer's bytes are decoded as UTF-8 to give the exact text that is queued
                ' and compared for duplicates.
                spotXml = System.Text.Encoding.UTF8.GetString(ms.ToArray())

                ' If the spot is already queued for broadcast, don't add it again
                If queueSpotsForBroadcast.Any(Function(x) x = spotXml) Then
                    Return
                End If

                queueSpotsForBroadcast.Enqueue(spotXml)
                Me.TryStartTrickleBroadcastSpotsThread()
            End Using

        End Sub

        ''' <summary>
        ''' Starts the single spot-draining thread on first use and returns True on every call,
        ''' because the flag is either already True or set to True before the thread starts.
        ''' </summary>
        Private Function TryStartTrickleBroadcastSpotsThread() As Boolean
            ' Make sure only one instance of this thread function can execute at the
            ' same time.
            Static TrickleBroadcastThreadIsRunning As Boolean = False

            ' The Static flag is set once and never cleared; the thread loops for the life of the
            ' process and, as a background thread, does not keep the process alive.
            If Not TrickleBroadcastThreadIsRunning Then

                TrickleBroadcastThreadIsRunning = True

                ' Start a thread listen for new packets and broadcast them.
                Dim threadTrickleBroadcastSpots = New Thread(
                    Sub()
                        Do While True
                            If AlleRelCommon.N1MMIF.IsBroadcastSpots Then

                                ' Process a spot in the queue.
                                Dim msgCount = queueSpotsForBroadcast.Count
                                Dim msg As String = Nothing
                                ' Checking the count first lets an empty queue skip straight to
                                ' the longer sleep instead of attempting a dequeue.
                                If (msgCount > 0 AndAlso queueSpotsForBroadcast.TryDequeue(msg)) Then
                                    ' Broadcast the msg.

                                    ' Broadcast to all addresses if "use default"
                                    If BroadcastSpotsAddrs(0) = "Use_Default" Then
                                        Dim i As Short
                                        For i = 0 To UBound(DestinationIPs)
                                            ConnectAndSendData(DestinationIPs(i), CStr(DestinationPort), msg)
                                        Next
                                    Else ' otherwise broadcast to specified IP addresses
                                        Dim i As Short
                                        For i = 0 To UBound(BroadcastSpotsAddrs)
                                            Dim ipaddrstring() As String
                                            ipaddrstring = Split(BroadcastSpotsAddrs(i), ":")
                                            ' Unlike the radio and app senders, a malformed spot
                                            ' entry is skipped with Continue For and the remaining
                                            ' addresses still get the spot.
                                            If UBound(ipaddrstring) <> 1 Then
                                                If ErrorCount < 3 Then
                                                    MsgBox("BroadcastSpotsAddr must be in the format IP_Address:PortNumber, such as 192.168.1.2:12040", MsgBoxStyle.Critical, "FilePathMgr.Logger_Ini.FileName Error")
                                                End If
                                                ErrorCount += 1
                                                Continue For
                                            Else
                                                ' The 10 ms pause after each sent spot caps output
                                                ' at roughly 100 spots a second, while an empty
                                                ' queue is polled every 250 ms and a disabled
                                                ' setting every second.
                                                ConnectAndSendData(ipaddrstring(0), CInt(ipaddrstring(1)), msg)
                                            End If
                                        Next
                                    End If
                                    ' Only throttle when sending data out. Otherwise if we just pulled something off the queue
                                    ' Save the sleep and just go back and see if there is another message in the queue.
                                    CW.sSleep(10)
                                Else
                                    ' Throttle the checks when no data is queued.
                                    CW.sSleep(250)
                                End If

                            Else    ' IsBroadcastSpots = False
                                ' Throttle checks when function is not enabled.
                                CW.sSleep(1000)
                            End If

                        Loop

                    End Sub) With {.IsBackground = True, .Priority = ThreadPriority.Normal, .Name = "ThreadedBroadcastSpots"}
                ' The thread captures Me, so it reads the current address arrays and the shared
                ' UDPSocket each time a spot goes out.
                threadTrickleBroadcastSpots.Start()

            End If

            Return TrickleBroadcastThreadIsRunning

        End Function


        ''' <summary>
        ''' Task.Run schedules the work at once, so this Try only catches scheduling failures;
        ''' errors inside the send are handled in ThreadedBroadcastScope.
        ''' </summary>
        Public Sub BroadcastScope(ByVal spectrum As AbstractSpectrumProcessing)
            Try
                Task.Run(Sub() ThreadedBroadcastScope(spectrum))
            Catch ex As Exception
                HandleError(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Sends one spectrum data string to every host:port listed in the IPList text.
        ''' </summary>
        Public Sub ThreadedBroadcastScope(ByVal Spectrum As AbstractSpectrumProcessing)

            ' theSpectrum is the same object as Spectrum, so the IP and Port assigned in the loop
            ' overwrite the caller's values and end up holding the last entry tried.
            Dim theSpectrum = Spectrum

            ' The object's current IP and Port must both be set before the list is tried at all,
            ' even though each list entry supplies its own.
            If theSpectrum.IP.Length = 0 Then Return
            If theSpectrum.Port = 0 Then Return

            Try
                ' IPList is comma-separated; an empty entry ends the loop, so "a:1,,b:2" sends
                ' only to a.
                For Each ip In Spectrum.IPList.Split(","c)
                    If ip.Length = 0 Then Exit For
                    theSpectrum.IP = ip.Split(":"c).First()
                    theSpectrum.IP = ForceToIP(theSpectrum.IP)
                    Dim parts As String() = Split(ip, ":")
                    ' An entry without ":" uses port 13064, and Val turns the text after the colon
                    ' into the port, with text lacking a leading number giving 0.
                    If parts.Count = 1 Then
                        theSpectrum.Port = 13064
                    Else
                        theSpectrum.Port = Val(parts(1))
                    End If
                    Dim ThrowAway As IPAddress = Nothing
                    ' Only text that parses as an IP address after ForceToIP is sent to; anything
                    ' else is reported in the status line and skipped.
                    If IPAddress.TryParse(theSpectrum.IP, ThrowAway) Then
                        ConnectAndSendData(theSpectrum.IP, theSpectrum.Port, theSpectrum.GetBroadcastDataString())
                    Else
                        ShowStatus("Invalid ip addr: " + theSpectrum.IP, False, False, 1, False)
                    End If
                Next
            Catch ex As Exception
                ShowMessage("Error in IPList: " & theSpectrum.IPList)
            End Try

        End Sub

        ''' <summary>
        ''' Returns the status text placed in a spot's XML. The checks run in a fixed order, so a
        ''' call that is both busy and a dupe reports "busy".
        ''' </summary>
        Private Function SetCallStatus(ByRef ps As PacketSpot) As String

            Dim i As Short

            ' Only the first four characters are compared, upper-cased, so a call starting with
            ' "busy" in any case matches.
            If UCase(Mid(ps.CallSign, 1, 4)) = "BUSY" Then Return "busy"
            If InStr(ps.CallSign, "BUST") > 0 Then Return "bust"
            If ps.CallSign = "CQ-Frequency" Then Return "cq"

            ' In contests whose name starts with "WAE", a dupe is reported as "dupe" when
            ' SetIsQTCSR marks the spot as a QTC case and as "qtc" otherwise.
            If ps.IsDupe Then
                SetCallStatus = "dupe"
                If Left(Station.CurrentContest.Name, 3) = "WAE" Then
                    ps.SetIsQTCSR()
                    If ps.IsQTCSR Then Return SetCallStatus
                    Return "qtc"
                End If
                Return SetCallStatus
            End If

            ' A spot that is not workable is reported as a dupe even though IsDupe was false.
            If Not ps.IsWorkable() Then Return "dupe"
            ' The cached multiplier count decides the mult labels: 1 gives "single mult", 2 or
            ' more gives "double mult", and 0 falls through.
            i = ps.CachedMultCount()

            If i = 1 Then Return "single mult"
            If i > 1 Then Return "double mult"

            ' With the contest hiding the operator's own country, a non-mult spot from that
            ' country is reported as "dupe".
            If Not Station.CurrentContest.IsShowMyCountryStations And ps.CountryPrefix = Station.MyCountry.CountryPrefix Then
                Return "dupe"
            End If

            ' Both branches return "new qso"; in "WAE" contests SetIsQTCSR is still called for its
            ' effect on the spot.
            SetCallStatus = "new qso"
            If Left(Station.CurrentContest.Name, 3) = "WAE" Then
                ps.SetIsQTCSR()
                If ps.IsQTCSR Then Return SetCallStatus
                Return "new qso"
            End If

            Return SetCallStatus
        End Function

        ''' <summary>
        ''' Returns at once when radio broadcasting is off; otherwise the send runs on a pool task
        ''' so the caller never waits on the network.
        ''' </summary>
        Public Sub BroadcastRadioIfEnabled(ByVal aStr As String)
            If (Not AlleRelCommon.N1MMIF.IsBroadcastRadio) Then Return
            Task.Run(Sub() ThreadedBroadcastRadio(aStr))
        End Sub

        ''' <summary>
        ''' The Object parameter lets it be started from a task; the value is used as a string.
        ''' </summary>
        Public Sub ThreadedBroadcastRadio(obj As Object)

            Dim XmlBuf(0) As Byte
            Dim astring As String = obj
            Dim ipaddrstring() As String
            Dim i As Short

            'Send the message
            If BroadcastRadioAddrs(0) = "Use_Default" Then
                For i = 0 To UBound(DestinationIPs)
                    ConnectAndSendData(DestinationIPs(i), CStr(DestinationPort), astring)
                Next
            Else
                ' A malformed entry shows a dialog, while ErrorCount stays under three, and then
                ' abandons the remaining entries; earlier entries have already been sent.
                For i = 0 To UBound(BroadcastRadioAddrs)
                    ipaddrstring = Split(BroadcastRadioAddrs(i), ":")
                    If UBound(ipaddrstring) <> 1 Then
                        If ErrorCount < 3 Then
                            MsgBox("BroadcastRadioAddr must be in the format IP_Address:PortNumber, such as 192.168.1.2:12040", MsgBoxStyle.Critical, "FilePathMgr.Logger_Ini.FileName Error")
                        End If
                        ErrorCount += 1
                        Return
                    End If
                    ConnectAndSendData(ipaddrstring(0), CInt(ipaddrstring(1)), astring)
                Next
            End If

        End Sub

        ''' <summary>
        ''' True for any adapter that VpnAdapterName classifies, so an excluded overlay adapter
        ''' counts as not a VPN.
        ''' </summary>
        Public Function IsVpnAdapter(ni As NetworkInterface) As Boolean
            Return VpnAdapterName(ni).Length > 0
        End Function

        ''' <summary>
        ''' Returns the first matching keyword in lower case, "ppp" for point-to-point adapters, or
        ''' an empty string for no match, a Nothing adapter or an error.
        ''' </summary>
        Public Function VpnAdapterName(ni As NetworkInterface) As String
            Try
                If ni Is Nothing Then Return ""
                If ni.NetworkInterfaceType = NetworkInterfaceType.Ppp Then Return "ppp"

                Dim nm As String = ni.Description
                Dim nameAndDescription As String = (ni.Name & " " & nm).ToLowerInvariant()

                ' 1) Filter out known overlay meshes you dont want
                Dim excluded As String() = {"wireguard", "tailscale"}
                ' The patterns are tried in order against the lower-cased name and description, so
                ' an adapter described as "tun vpn" returns "vpn" because "vpn" comes before
                ' "tun".
                Dim patterns As String() = {
            "vpn", "tap-windows", "tun",     ' generic
            "hamachi", "zerotier",           ' other mesh/overlay
            "anyconnect", "cisco",           ' Cisco AnyConnect
            "openvpn", "forticlient", "checkpoint"
    }

                ' Exclusions are checked first, so an adapter whose text contains "tailscale"
                ' returns an empty string even if it also contains "vpn" or "tun".
                For Each ex In excluded
                    If nameAndDescription.Contains(ex.ToLowerInvariant()) Then Return ""
                Next

                For Each p In patterns
                    If nameAndDescription.Contains(p.ToLowerInvariant()) Then Return p.ToLowerInvariant()
                Next
            Catch ex As Exception
                HandleError(ex)
            End Try
            Return ""
        End Function

        ''' <summary>
        ''' The Integer arguments are narrowed into bytes, so any value outside 0 to 255 raises an
        ''' exception instead of wrapping.
        ''' </summary>
        Private Function BroadcastAddress(ByVal Octet1 As Integer, ByVal octet2 As Integer, ByVal octet3 As Integer, ByVal octet4 As Integer) As IPAddress
            Dim broadcastBytes() As Byte = New Byte(3) {}
            broadcastBytes(0) = Octet1
            broadcastBytes(1) = octet2
            broadcastBytes(2) = octet3
            broadcastBytes(3) = octet4
            Return New IPAddress(broadcastBytes)
        End Function

        ''' <summary>
        ''' Discovery runs on a pool task because it lists every adapter and may start an external
        ''' process for Tailscale.
        ''' </summary>
        Public Sub BroadcastNetBiosName()
            Task.Run(Sub() ThreadedBroadcastNetBiosName())
        End Sub

        ''' <summary>
        ''' Announces this station on port 12070. It tries a Tailscale adapter first, then VPN
        ''' adapters, and only when neither returns early does it broadcast from every ordinary
        ''' adapter.
        ''' </summary>
        Public Sub ThreadedBroadcastNetBiosName()
            Dim port As Integer = 12070

            Dim sw As Stopwatch = Stopwatch.StartNew()

            Dim maskBytes As Byte() = New Byte(3) {}
            ' Remembers the last VPN announced between calls, so the "detected" and "no longer
            ' available" messages appear only when the state changes. It starts as "None", which
            ' suppresses the "no longer available" message on the first call.
            Static LastVpnName As String = "None"
            Dim vpnname As String = ""

            Try
                Dim station As MultiStation = MultiOpMgr.MyStation
                If station Is Nothing Then Return
                If Utility Is Nothing Then Return

                Dim message As String = ""

                ' Get a list of all network interfaces (usually one per network card, dialup, and VPN  connection)
                Dim networkInterfaces() As NetworkInterface = NetworkInterface.GetAllNetworkInterfaces()
                Dim fallbackBroadcastIP As System.Net.IPAddress = BroadcastAddress(255, 255, 255, 255)

                'Look for VPN addresses for discovery
                For Each netInterface As NetworkInterface In networkInterfaces
                    ' Read network interface information
                    If (netInterface.OperationalStatus = OperationalStatus.Up) AndAlso (netInterface.NetworkInterfaceType <> NetworkInterfaceType.Loopback) Then
                        Dim ipProperties As IPInterfaceProperties = netInterface.GetIPProperties()
                        ' A successful Tailscale send ends the whole routine, so VPN and ordinary
                        ' adapters are then not announced to.
                        If netInterface.Name.ToLower().Contains("tailscale") Then
                            If TailScaleBroadcast(netInterface, station) Then Return
                        End If
                        If IsVpnAdapter(netInterface) Then
                            For Each addr As UnicastIPAddressInformation In ipProperties.UnicastAddresses
                                If addr.Address.AddressFamily = AddressFamily.InterNetwork Then
                                    ' The fields are host name, station IP, station port, software
                                    ' version, operator and VPN kind, each followed by "%";
                                    ' ordinary adapters leave the VPN field empty.
                                    message = $"{Utility.LocalHostName}%{station.IPAddress}%{station.Port}%{station.SoftwareVersion}%{station.Operator_Renamed}%{VpnAdapterName(netInterface)}%"
                                    vpnname = netInterface.Name & " - " & netInterface.Description
                                    If CurrentOperator = "TEST" Then
                                        ShowMessage(vpnname)
                                    End If
                                    ' The VPN-detected message waits until all forms have loaded
                                    ' and only appears when the adapter text differs from the last
                                    ' one announced.
                                    If LastVpnName <> vpnname AndAlso IsAllFormsFirstLoadCompleted Then
                                        ShowMessage($"VPN {vpnname} detected and discovery packets sending")
                                        LastVpnName = vpnname
                                    End If
                                    ' On success the VPN address is recorded and a second datagram
                                    ' is sent to the subnet's own broadcast address before
                                    ' returning, so only the first working VPN address is used.
                                    If SendNetBiosBroadcast(addr.Address, fallbackBroadcastIP, port, message) Then
                                        VPNIP = addr.Address
                                        Dim localBytes As Byte() = addr.Address.GetAddressBytes()
                                        ' Without an IPv4 mask only the limited broadcast has gone
                                        ' out, and Exit For moves on to the next adapter while
                                        ' VPNIP keeps this address.
                                        If addr.IPv4Mask Is Nothing Then Exit For

                                        Dim maskBytes2 As Byte() = addr.IPv4Mask.GetAddressBytes()


                                        ' Calculate the broadcast address for each network mask / subnet
                                        For b As Integer = 0 To 3
                                            maskBytes(b) = CByte(localBytes(b) Or Not maskBytes2(b))
                                        Next
                                        fallbackBroadcastIP = New System.Net.IPAddress(maskBytes)
                                        SendNetBiosBroadcast(addr.Address, fallbackBroadcastIP, port, message)
                                        Return
                                    Else
                                        ' A failed bind or send on a VPN address clears VPNIP, and
                                        ' the loop goes on to the adapter's next address.
                                        VPNIP = Nothing
                                        If CurrentOperator = "TEST" Then
                                            ShowMessage("Sending via " & VpnAdapterName(netInterface) & " failed. Check vpn. Addr: " & addr.Address.ToString, Drawing.Color.Red)
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next

                ' No VPN?

                fallbackBroadcastIP = BroadcastAddress(255, 255, 255, 255)

                ' Broadcast on all addresses not flagged as VPN until we find the main network
                For Each netInterface As NetworkInterface In networkInterfaces
                    ' Reached only when no VPN send succeeded. The message shows once, then
                    ' LastVpnName becomes empty, so later iterations and calls stay quiet until a
                    ' VPN is seen again.
                    If LastVpnName <> "" AndAlso LastVpnName <> "None" Then
                        ShowMessage($"VPN {LastVpnName} no longer available")
                    End If
                    LastVpnName = ""
                    ' Every IPv4 address on each up, non-loopback, non-VPN adapter sends the
                    ' limited broadcast; unlike the VPN path, this loop does not stop after the
                    ' first success.
                    If (netInterface.OperationalStatus = OperationalStatus.Up) AndAlso (netInterface.NetworkInterfaceType <> NetworkInterfaceType.Loopback) AndAlso Not IsVpnAdapter(netInterface) Then
                        Dim ipProperties As IPInterfaceProperties = netInterface.GetIPProperties()
                        If CurrentOperator = "TEST" Then
                            ShowMessage(netInterface.Name)
                        End If
                        For Each addr As UnicastIPAddressInformation In ipProperties.UnicastAddresses
                            If addr.Address.AddressFamily = AddressFamily.InterNetwork Then
                                message = $"{Utility.LocalHostName}%{station.IPAddress}%{station.Port}%{station.SoftwareVersion}%{station.Operator_Renamed}%%"
                                SendNetBiosBroadcast(addr.Address, fallbackBroadcastIP, port, message)
                            End If
                        Next
                    End If

                Next
            Catch ex As Exception
                HandleError(ex)
            Finally
                If CurrentOperator = "TEST" Then
                    ShowMessage("t = " & ElapsedMicroSeconds(sw))
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Sends the discovery message from each local IPv4 address on the Tailscale adapter
        ''' directly to each Tailscale peer address on the station's port, not on port 12070. It
        ''' returns True when at least one send worked.
        ''' </summary>
        Public Function TailScaleBroadcast(netInterface As System.Net.NetworkInformation.NetworkInterface, stn As MultiStation) As Boolean
            ' Broadcast to every unicast IPv4 on this adapter
            Dim message = $"{Utility.LocalHostName}%{stn.IPAddress}%{stn.Port}%{stn.SoftwareVersion}%{stn.Operator_Renamed}%%"
            Dim ipAddress As IPAddress = Nothing
            Dim ipProperties As IPInterfaceProperties = netInterface.GetIPProperties()
            Dim noTailScale As Boolean = False
            Dim tsCount As Integer = 0      ' Keep track of how many tailscale nodes were found

            ' Kept between calls so the node-count message only appears when the count changes,
            ' and the "none found" message only after nodes had been seen.
            Static lastTSCount As Integer = 0

            For Each addr As UnicastIPAddressInformation In ipProperties.UnicastAddresses
                If addr.Address.AddressFamily = AddressFamily.InterNetwork Then
                    ' The peer list is rebuilt on every call by running the Tailscale command and
                    ' scanning its output.
                    For Each adr In GetTailscaleIPv4List()
                        IPAddress.TryParse(adr, ipAddress)
                        ' The first failed send ends the method with False, so
                        ' ThreadedBroadcastNetBiosName carries on with its VPN and
                        ' ordinary-adapter paths.
                        If Not SendNetBiosBroadcast(addr.Address, ipAddress, stn.Port, message) Then
                            ShowMessage("TailScale node(s) found, but not reachable.")
                            Return False
                        End If

                        ' Else we found one. Keep track of it.
                        tsCount = tsCount + 1
                        ' The counter grows once per successful send, so two local IPv4 addresses
                        ' reaching three peers report six.
                        noTailScale = True
                    Next
                End If
            Next

            If noTailScale Then
                If lastTSCount <> tsCount Then
                    ShowMessage($"{tsCount} TailScale nodes detected.")
                End If
            Else
                If lastTSCount > 0 Then
                    ShowMessage("No TailScale nodes found")
                End If
            End If
            lastTSCount = tsCount

            Return noTailScale

        End Function

        ''' <summary>
        ''' Sends one UDP datagram from a chosen local address and reports only whether the bind and
        ''' send raised an exception; no reply is awaited.
        ''' </summary>
        Public Function SendNetBiosBroadcast(localAddr As IPAddress, broadcastAddr As IPAddress, port As Integer, message As String) As Boolean

            Try
                If CurrentOperator = "TEST" Then
                    ShowMessage(localAddr.ToString & " - " & broadcastAddr.ToString)
                End If
                ' Using a straight socket instead of UDPclient because that way, I can bind on
                ' a given address, instead of a port.
                Using clientSocket As New Socket(AddressFamily.InterNetwork, SocketType.Dgram, ProtocolType.Udp)
                    ' Binding to the local address with port 0 picks a free port and makes the
                    ' datagram leave through that address's adapter, which UdpClient bound by port
                    ' alone cannot choose.
                    clientSocket.Bind(New IPEndPoint(localAddr, 0))
                    ' Sending to a broadcast address fails unless this option is set on the
                    ' socket.
                    clientSocket.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.Broadcast, True)
                    ' Recorded before the send, so it holds the last target tried even when SendTo
                    ' then fails.
                    MultiOpMgr.BroadcastIP = broadcastAddr.ToString()
                    Dim data As Byte() = System.Text.Encoding.UTF8.GetBytes(message)
                    Dim remoteEndPoint As New System.Net.IPEndPoint(broadcastAddr, port)
                    clientSocket.SendTo(data, remoteEndPoint)
                End Using
            Catch ex As SocketException
                ' bind to given address didn't work. It may be a VPN mismatch.
                ShowMessage("SocketException on " & localAddr.ToString())
                Return False
            Catch ex As Exception
                HandleError(ex)
                Return False
            End Try
            Return True
        End Function

        ''' <summary>
        ''' Sends on the connected shared socket. Any failure closes it and installs a fresh
        ''' unconnected client, so the next ConnectAndSendData starts clean.
        ''' </summary>
        Public Sub SendData(ByVal aStr As String)
            'Send the XML string
            Dim tryNewSocket As Boolean = False
            Try
                ' The byte count passed is Len(aStr), the string's character count.
                UDPSocket.Send(SharedLib.StrToByteArray(aStr), Len(aStr))
            Catch ex As SocketException
                tryNewSocket = True
                ShowMessage("CYRETECSocket Exception sending: " + aStr & ". Check your network connection.")
                UDPSocket.Close()
            Catch ex As InvalidOperationException
                tryNewSocket = True
                ShowMessage("Invalid Operation Exception sending: " + aStr & ". Check your network connection.")
                UDPSocket.Close()
            Catch ex As Exception
                tryNewSocket = True
                HandleError(ex)
                UDPSocket.Close()
            Finally
                ' The replacement runs in Finally, after the failing client is closed, so
                ' UDPSocket is never left closed once a send has failed.
                If tryNewSocket Then
                    UDPSocket = New CYRETECUdpClient(AddressOf IsNetworkTracingEnabledCheck, AddressOf LogUdpNetworkTraceMessageIfEnabled)
                End If
            End Try

        End Sub

        ''' <summary>
        ''' Private entry used by BroadcastAppInfoIfEnabled; it checks the setting on the shared
        ''' interface instance again before starting the send task.
        ''' </summary>
        Private Sub BroadcastAppIfEnabled(ByVal aStr As String)
            If (Not AlleRelCommon.N1MMIF.IsBroadcastAppInfo) Then Return
            Task.Run(Sub() ThreadedBroadcastApp(aStr))
        End Sub

        ''' <summary>
        ''' Same routing as ThreadedBroadcastRadio, using the application-info address list.
        ''' </summary>
        Public Sub ThreadedBroadcastApp(obj As Object)

            Dim XmlBuf(0) As Byte
            Dim astring As String = obj
            Dim ipaddrstring() As String
            Dim i As Short

            'Send the message
            If BroadcastAppAddrs(0) = "Use_Default" Then
                For i = 0 To UBound(DestinationIPs)
                    ConnectAndSendData(DestinationIPs(i), CStr(DestinationPort), astring)
                Next
            Else
                For i = 0 To UBound(BroadcastAppAddrs)
                    ipaddrstring = Split(BroadcastAppAddrs(i), ":")
                    If UBound(ipaddrstring) <> 1 Then
                        If ErrorCount < 3 Then
                            MsgBox("BroadcastAppAddr must be in the format IP_Address:PortNumber, such as 192.168.1.2:12040", MsgBoxStyle.Critical, "FilePathMgr.Logger_Ini.FileName Error")
                        End If
                        ErrorCount += 1
                        Return
                    End If
                    ConnectAndSendData(ipaddrstring(0), CInt(ipaddrstring(1)), astring)
                Next
            End If

        End Sub

        ''' <summary>
        ''' Returns at once when external-lookup broadcasting is off; otherwise the lookup XML is
        ''' sent on a pool task.
        ''' </summary>
        Public Sub BroadcastExternalLookupIfEnabled(xml As String)
            If (Not AlleRelCommon.N1MMIF.IsBroadcastExternalLookup) Then Return
            Task.Run(Sub() ThreadedBroadcastExternalLookup(xml))
        End Sub

        ''' <summary>
        ''' The two checks are independent: a contact can be broadcast over UDP and also added to
        ''' the real-time score data, or only one of them.
        ''' </summary>
        Public Sub BroadcastContactIfEnabled(ByVal aStr As String)
            If (AlleRelCommon.N1MMIF.IsBroadcastContactNonRealtime) Then
                Task.Run(Sub() ThreadedBroadcastContact(aStr))
            End If
            ' Real-time scoring receives every contact passed here, whether or not the UDP
            ' broadcast setting is on.
            If IsRealTimeScoring Then
                AlleRelCommon.Score.AddQSOData(aStr)
            End If
        End Sub

        ''' <summary>
        ''' Same routing as the other senders, using the external-lookup address list.
        ''' </summary>
        Public Sub ThreadedBroadcastExternalLookup(obj As Object)

            Dim XmlBuf(0) As Byte
            Dim astring As String = obj
            Dim ipaddrstring() As String
            Dim i As Short

            'Send the message
            If BroadcastExternalLookupAddrs(0) = "Use_Default" Then
                For i = 0 To UBound(DestinationIPs)
                    ConnectAndSendData(DestinationIPs(i), CStr(DestinationPort), astring)
                Next
            Else
                For i = 0 To UBound(BroadcastExternalLookupAddrs)
                    ipaddrstring = Split(BroadcastExternalLookupAddrs(i), ":")
                    If UBound(ipaddrstring) <> 1 Then
                        If ErrorCount < 3 Then
                            MsgBox("BroadcastExternalLookupAddr must be in the format IP_Address:PortNumber, such as 192.168.1.2:12040", MsgBoxStyle.Critical, "FilePathMgr.Logger_Ini.FileName Error")
                        End If
                        ErrorCount += 1
                        Return
                    End If
                    ' Only in the explicit-address branch is a message whose call element is empty
                    ' held back; the "Use_Default" branch sends it anyway.
                    If InStr(astring, "<call></call>") = 0 Then
                        ConnectAndSendData(ipaddrstring(0), CInt(ipaddrstring(1)), astring)
                    End If
                Next
            End If

        End Sub

        ''' <summary>
        ''' Same routing as ThreadedBroadcastRadio, using the contact address list.
        ''' </summary>
        Public Sub ThreadedBroadcastContact(obj As Object)

            Dim XmlBuf(0) As Byte
            Dim astring As String = obj
            Dim ipaddrstring() As String
            Dim i As Short

            'Send the message
            If BroadcastContactAddrs(0) = "Use_Default" Then
                For i = 0 To UBound(DestinationIPs)
                    ConnectAndSendData(DestinationIPs(i), CStr(DestinationPort), astring)
                Next
            Else
                For i = 0 To UBound(BroadcastContactAddrs)
                    ipaddrstring = Split(BroadcastContactAddrs(i), ":")
                    If UBound(ipaddrstring) <> 1 Then
                        If ErrorCount < 3 Then
                            MsgBox("BroadcastContactAddr must be in the format IP_Address:PortNumber, such as 192.168.1.2:12040", MsgBoxStyle.Critical, "FilePathMgr.Logger_Ini.FileName Error")
                        End If
                        ErrorCount += 1
                        Return
                    End If
                    ConnectAndSendData(ipaddrstring(0), CInt(ipaddrstring(1)), astring)
                Next
            End If

        End Sub

        ''' <summary>
        ''' Gated by the UDP score setting, not by IsBroadcastScore, which only controls the score
        ''' timer in Initialize.
        ''' </summary>
        Public Sub BroadcastScoreIfEnabled(ByVal aStr As String)
            If (Not AlleRelCommon.N1MMIF.IsBroadcastScoreUDP) Then Return
            Task.Run(Sub() ThreadedBroadcastScore(aStr))
        End Sub

        ''' <summary>
        ''' "Use_Default" sends to the score-reporting hosts and port instead of the general
        ''' destinations.
        ''' </summary>
        Public Sub ThreadedBroadcastScore(obj As Object)

            Dim XmlBuf(0) As Byte
            Dim astring As String = obj
            Dim ipaddrstring() As String
            Dim i As Short

            'Send the message
            If BroadcastScoreAddrs(0) = "Use_Default" Then
                For i = 0 To UBound(ScoreReportingDestinationIPs)
                    ConnectAndSendData(ScoreReportingDestinationIPs(i), CStr(ScoreReportingDestinationPort), astring)
                Next
            Else
                For i = 0 To UBound(BroadcastScoreAddrs)
                    ipaddrstring = Split(BroadcastScoreAddrs(i), ":")
                    If UBound(ipaddrstring) <> 1 Then
                        ' Unlike the radio, app, contact and spot senders, this dialog is not
                        ' limited by ErrorCount and appears for every malformed entry.
                        MsgBox("BroadcastScoreAddr must be in the format IP_Address:PortNumber, such as 192.168.1.2:12040", MsgBoxStyle.Critical, "FilePathMgr.Logger_Ini.FileName Error")
                        Exit Sub
                    End If
                    ConnectAndSendData(ipaddrstring(0), CInt(ipaddrstring(1)), astring)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Sends a turn-to-bearing order to every rotor target. The ByRef parameters are only read
        ''' here.
        ''' </summary>
        Public Sub NewGoAzi(ByRef Bearing As Double, ByRef RotorName As String, ByRef offset As Double, ByRef Bidirectional As Boolean, ByRef Band As Double)
            'Send out GoAzimuth Message to all rotor controllers
            Try
                Dim i As Int16
                Dim ipaddrstring() As String
                Dim azi As Int16
                azi = 0
                ' The bidirectional flag goes out as 1 or 0.
                If Bidirectional Then azi = 1
                Dim theMessage As String

                ' With "Use_Default", each destination host is used with RotorStartPort; any port
                ' written in a DestinationIPs entry is dropped by taking only the text before ":".
                If BroadcastRotorAddrs(0) = "Use_Default" Then
                    For i = 0 To UBound(DestinationIPs)
                        ipaddrstring = Split(DestinationIPs(i), ":")
                        ' Numbers are formatted to one decimal, so a bearing of 123.46 is sent as
                        ' 123.5 inside the rotor, goazi, offset, bidirectional and freqband
                        ' elements.
                        theMessage = XMLWrap("MelviLor", XMLWrap("rotor", RotorName) &
                        XMLWrap("goazi", Format(Bearing, "0.0")) &
                        XMLWrap("offset", Format(offset, "0.0")) &
                        XMLWrap("bidirectional", CStr(azi)) & XMLWrap("freqband", Format(Band, "0.0")))
                        ConnectAndSendData(ipaddrstring(0), CStr(RotorStartPort), theMessage)
                    Next
                Else
                    For i = 0 To UBound(BroadcastRotorAddrs)
                        ' Nothing entries are skipped; a malformed entry ends the whole send with
                        ' a dialog, leaving later entries unsent.
                        If Not BroadcastRotorAddrs(i) Is Nothing Then
                            ipaddrstring = Split(BroadcastRotorAddrs(i), ":")
                            If UBound(ipaddrstring) <> 1 Then
                                MsgBox("BroadcastRotorAddr must be in the format IP_Address:PortNumber, such as 192.168.1.2:12040", MsgBoxStyle.Critical, "FilePathMgr.Logger_Ini.FileName Error")
                                Exit Sub
                            End If
                            theMessage = XMLWrap("MelviLor", XMLWrap("rotor", RotorName) &
                            XMLWrap("goazi", Format(Bearing, "0.0")) &
                            XMLWrap("offset", Format(offset, "0.0")) &
                            XMLWrap("bidirectional", CStr(azi)) & XMLWrap("freqband", Format(Band, "0.0")))
                            ConnectAndSendData(ipaddrstring(0), CInt(ipaddrstring(1)), theMessage)
                        End If
                    Next
                End If
            Catch ex As Exception
                HandleError(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Sends a stop order for one rotor and band to the same targets NewGoAzi uses, with the
        ''' stop element wrapping the rotor name and band.
        ''' </summary>
        Public Sub NewStopRotor(ByRef RotorName As String, ByRef Band As Double)
            'Send out stop Message to all rotor controllers
            Dim i As Int16
            Dim ipaddrstring() As String
            If BroadcastRotorAddrs(0) = "Use_Default" Then
                For i = 0 To UBound(DestinationIPs)
                    ConnectAndSendData(DestinationIPs(i), CStr(RotorStartPort), "<MelviLor><stop>" & XMLWrap("rotor", RotorName) & XMLWrap("freqband", Format(Band, "0.0")) & "</stop></MelviLor>")
                Next
            Else
                For i = 0 To UBound(BroadcastRotorAddrs)
                    If Not BroadcastRotorAddrs(i) Is Nothing Then
                        ipaddrstring = Split(BroadcastRotorAddrs(i), ":")
                        If UBound(ipaddrstring) <> 1 Then
                            MsgBox("BroadcastRotorAddr must be in the format IP_Address:PortNumber, such as 192.168.1.2:12040", MsgBoxStyle.Critical, "FilePathMgr.Logger_Ini.FileName Error")
                            Exit Sub
                        End If
                        ConnectAndSendData(ipaddrstring(0), CInt(ipaddrstring(1)), "<MelviLor><stop>" & XMLWrap("rotor", RotorName) & XMLWrap("freqband", Format(Band, "0.0")) & "</stop></MelviLor>")
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Sends the whole style list XML to every rotor target, routed the same way as the rotor
        ''' orders.
        ''' </summary>
        Public Sub SendRotorColors()
            ' Send Rotor Colors to the rotor controller using the XMLlistOfStyles
            ' Issued 1:  on startup of the rotor controller.
            ' Issued 2:  If a style is changed while rotor is running, any new colors are sent
            Try
                Dim i As Int16
                Dim ipaddrstring() As String
                If BroadcastRotorAddrs(0) = "Use_Default" Then
                    For i = 0 To UBound(DestinationIPs)
                        ConnectAndSendData(DestinationIPs(i), CStr(RotorStartPort), AppStyles.XMLListOfStyles)
                    Next
                Else
                    For i = 0 To UBound(BroadcastRotorAddrs)
                        If Not BroadcastRotorAddrs(i) Is Nothing Then
                            ipaddrstring = Split(BroadcastRotorAddrs(i), ":")
                            If UBound(ipaddrstring) <> 1 Then
                                MsgBox("BroadcastRotorAddr must be in the format IP_Address:PortNumber, such as 192.168.1.2:12040", MsgBoxStyle.Critical, "FilePathMgr.Logger_Ini.FileName Error")
                                Exit Sub
                            End If
                            ConnectAndSendData(ipaddrstring(0), CInt(ipaddrstring(1)), AppStyles.XMLListOfStyles)
                        End If
                    Next
                End If
            Catch ex As Exception
                HandleError(ex)
            End Try

        End Sub

        ' A changed look goes to the running rotor program.
        Private Sub AppStyler_ColorsChanged() Handles AppStyler.ColorsChanged
            If IsRotorExeOpen() Then SendRotorColors()
        End Sub

        ''' <summary>
        ''' If the rotor program is not running it is launched without focus, then the code waits
        ''' for it to open its UDP port before sending colours and the entry window handle.
        ''' </summary>
        Public Sub StartRotorProgram()
            'Use this routine in case Cyretec is launched after melvilor.net
            Try
                If IsRotorExeOpen() = False Then
                    Shell(Chr(34) & IO.Path.Combine(FilePathMgr.FolderPathApplication, "MelviLor.Net.exe") & Chr(34), AppWinStyle.NormalNoFocus)
                    ' The colours and the window handle go once the new rotor program listens for orders.
                    Dim until As Date = Now.AddSeconds(10)
                    ' Polls the active UDP listeners every 100 ms until one uses RotorStartPort,
                    ' giving up after 10 seconds and sending anyway.
                    Do Until IPGlobalProperties.GetIPGlobalProperties.GetActiveUdpListeners.Any(Function(ep) ep.Port = RotorStartPort) OrElse Now > until
                        Thread.Sleep(100)
                    Loop
                End If
                ' Runs whether the program was launched here or already running, so an already
                ' running rotor program also gets the current colours and window handle.
                SendRotorColors()
                RegisterEntryWindow(1)
                SetFocusMain(True)
            Catch ex As Exception
                HandleError(ex)
            End Try
        End Sub

        ''' <summary>
        ''' The attribute keeps the JIT from inlining or optimising this method; the launch itself
        ''' relies on a relative path, so it depends on the current directory.
        ''' </summary>
        <MethodImpl(MethodImplOptions.NoInlining Or MethodImplOptions.NoOptimization)>
        Public Sub StartReportingProgram()
            'Use this routine to determine of reporting program is running
            Dim AppName As String
            Try
                If IsReportingExeOpen() Then
                    Return
                Else
                    AppName = FilePathMgr.ScoreReporting_Ini.FilePath
                    ' The executable is looked up in the current directory, and the
                    ' score-reporting INI path is passed to it in quotes.
                    If Len(Dir(".\realtimescorereporting.exe")) > 0 Then
                        Shell(".\realtimescorereporting.exe " & Chr(34) & AppName & Chr(34), AppWinStyle.NormalFocus)

                    Else
                        MsgBox("Realtime score reporting program is not installed", MsgBoxStyle.Information, "CYRETEC Logger")
                        Return
                    End If

                End If

            Catch ex As Exception
                HandleError(ex)
            End Try
        End Sub


        ''' <summary>
        ''' Sends the window handle of the entry window for RadioNr to the local rotor program only,
        ''' and only while that program is running.
        ''' </summary>
        Public Sub RegisterEntryWindow(ByRef RadioNr As Short)
            'Pass the handle number of the main entry window so that RoverWindow W4 rotor contollers can use RS232 port for CW keying
            If IsRotorExeOpen() Then
                Dim ptr As System.IntPtr = Station.EntryWindowFor(RadioNr).Handle
                ' The handle is narrowed to Integer and converted so that a negative value is read
                ' as unsigned.
                Dim hwnd As Decimal = ULongToCurrency(ptr)
                ' Val of the text form writes the handle as plain digits, such as 4294967295,
                ' inside the hwnd element.
                ConnectAndSendData("127.0.0.1", CStr(RotorStartPort), "<MelviLor><hwnd>" & Val(CStr(hwnd)) & "</hwnd></MelviLor>")
            End If
        End Sub

        ''' <summary>
        ''' Sent only to the local host on RotorStartPort; the RadioNr argument does not affect the
        ''' message.
        ''' </summary>
        Public Sub StopRotorProgram(ByRef RadioNr As Short)
            'Send a message to MelviLor.Net to shut down all rotor controllers
            ConnectAndSendData("127.0.0.1", CStr(RotorStartPort), "<MelviLor><stopprogram></stopprogram></MelviLor>")
        End Sub

        ''' <summary>
        ''' Reinterprets a signed 32-bit value as unsigned: negatives add 2^31 to their low 31 bits,
        ''' so -1 gives 2147483647 + 2147483648 = 4294967295, and non-negative values pass through
        ''' unchanged.
        ''' </summary>
        Private Function ULongToCurrency(ByVal value As Integer) As Decimal
            If value < 0 Then
                Return CType((value And &H7FFFFFFF), Decimal) + CType((&H7FFFFFFFL + 1), Double)
            Else
                Return CType(value, Decimal)
            End If
        End Function

        ''' <summary>
        ''' Builds the application-info XML with the database, contest and station details and
        ''' passes it to BroadcastAppIfEnabled, which sends it on a task.
        ''' </summary>
        Public Sub BroadcastAppInfoIfEnabled()

            If AlleRelCommon.N1MMIF.IsBroadcastAppInfo Then
                Using ms As MemoryStream = New MemoryStream
                    Dim xmlWriter As XmlWriter = NewWriter(ms)
                    ' Without a current contest instance nothing is sent; the Using block still
                    ' disposes the stream on this early return.
                    If Station.CurrentContestInstance Is Nothing Then Return
                    xmlWriter.WriteStartElement("AppInfo")
                    With xmlWriter
                        WriteXMLElement(xmlWriter, "app", "CYRETEC")
                        WriteXMLElement(xmlWriter, "dbname", strLogDBName)
                        WriteXMLElement(xmlWriter, "contestnr", CStr(Station.CurrentContestInstance.ContestNR))
                        WriteXMLElement(xmlWriter, "contestname", Station.CurrentContestInstance.ContestName)
                        WriteXMLElement(xmlWriter, "StationName", WebUtility.HtmlEncode(Utility.LocalHostName))
                        WriteXMLElement(xmlWriter, "mycall", Station.MyCall)
                        .WriteEndElement()
                        .Close()
                    End With
                    AlleRelCommon.N1MMIF.BroadcastAppIfEnabled(System.Text.Encoding.UTF8.GetString(ms.ToArray()))
                End Using
            End If
        End Sub

        ''' <summary>
        ''' Handles one datagram, chooses a branch by the first XML element and re-arms the receive.
        ''' A disposed socket or a missing Client returns without re-arming, which ends the chain.
        ''' </summary>
        Private Sub HandleUDPMessage(ByVal state As IAsyncResult)

            Dim receiveBytes() As Byte = {}
            Dim receivedIpEndPoint As New IPEndPoint(IPAddress.Any, 0)
            Dim ElementName As String = ""

            Dim RadioNr As Integer = 0
            Dim temp As String = ""
            Dim Command As String = ""
            Dim f As Double = 0.0
            Dim newSource As String = ""
            Dim l As Double = 0
            Dim h As Double = 0
            Dim newData As String = ""
            Dim numberOfDataPoints As Integer = -1
            Dim scalingValue As Double = 1.0

            Dim LeftRight As String = "Left"
            Dim focus As Boolean = True

            Dim msg As String = ""

            ' Every path that gets past the EndReceive call ends in BeginReceive, either in the
            ' RadioCmd or Spectrum branches or at the bottom, so bad or unknown messages do not
            ' stop listening.
            If Not ReceivingUdpClient Is Nothing Then
                If ReceivingUdpClient.Client Is Nothing Then
                    Return
                End If

                Try
                    receiveBytes = ReceivingUdpClient.EndReceive(state, receivedIpEndPoint)
                Catch ex As ObjectDisposedException
                    Return
                End Try
                ' Decoded as ASCII, so any byte above 127 becomes "?" before parsing.
                msg = System.Text.Encoding.ASCII.GetString(receiveBytes)

                Dim stringReader As New StringReader(msg)
                Dim rs As New XmlReaderSettings()
                ' Turning off character checking lets the reader accept characters that strict XML
                ' would reject; values are still passed through CleanInvalidXmlChars.
                rs.CheckCharacters = False

                Using reader As XmlReader = XmlReader.Create(stringReader, rs)
                    Try
                        ' Reads only up to the first element, whose name selects the branch; its
                        ' children are read inside each branch.
                        Do While reader.Read()
                            Select Case reader.NodeType
                                Case XmlNodeType.Element
                                    ElementName = reader.Name
                            End Select
                            If ElementName <> "" Then Exit Do
                        Loop

                        Select Case ElementName
                            ' The text of the root element becomes the rover location, and the
                            ' rest of the message is read and ignored.
                            Case "RoverQTH"
                                reader.Read()
                                ChangeRoverQTHUDP(reader.Value)
                                Do While reader.Read()
                                Loop       ' read last element and drop out through end select

                            ' Gathers frequency, radio number and mouse button; the frequency is
                            ' applied after the Using block, where a right button redirects it.
                            Case "radio_setfrequency"        ' can send on multiple IP/Port in CYRETEC Com Module
                                Do While reader.Read()
                                    If reader.IsStartElement Then
                                        Select Case reader.Name
                                            Case "app"
                                                ' Each reader.Read after a start element moves onto
                                                ' its text node, so Value is the element's text; an
                                                ' empty element leaves Value empty and the number
                                                ' conversions throw FormatException.
                                                reader.Read()
                                                CleanInvalidXmlChars(reader.Value)
                                            Case "frequency"
                                                reader.Read()
                                                f = uDecimal(CleanInvalidXmlChars(reader.Value))
                                            Case "radionr"
                                                reader.Read()
                                                RadioNr = Convert.ToInt32(CleanInvalidXmlChars(reader.Value))
                                            Case "mousebutton"
                                                reader.Read()
                                                LeftRight = CleanInvalidXmlChars(reader.Value)
                                        End Select
                                    End If
                                Loop

                            ' Radio information sent from this machine, either loopback or its own
                            ' address, is ignored so the logger does not act on its own
                            ' broadcasts.
                            Case "RadioInfo"
                                If receivedIpEndPoint.Address.ToString = "127.0.0.1" OrElse receivedIpEndPoint.Address.ToString = Utility.LocalIP.ToString Then
                                    Exit Select
                                End If

                                Do While reader.Read()
                                    If reader.IsStartElement Then
                                        Select Case reader.Name
                                            Case "Freq"
                                                reader.Read()
                                                ' The frequency text is divided by 100, so "1402500"
                                                ' gives 14025.
                                                f = Convert.ToDouble(CleanInvalidXmlChars(reader.Value)) / 100
                                            Case "RadioNr"
                                                reader.Read()
                                                RadioNr = Convert.ToInt32(CleanInvalidXmlChars(reader.Value))
                                        End Select
                                    End If
                                Loop

                            ' The radio number and command may come from the Nr and Cmd attributes
                            ' or from child elements; children read later overwrite the attribute
                            ' values.
                            Case "RadioCmd", "RCmd"
                                If reader.HasAttributes Then
                                    Dim rnr As Object = reader.GetAttribute("Nr")
                                    If rnr IsNot Nothing Then RadioNr = Convert.ToInt32(CleanInvalidXmlChars(CStr(rnr)))
                                    Command = CleanInvalidXmlChars(reader.GetAttribute("Cmd"))
                                End If
                                Do While reader.Read()
                                    If reader.IsStartElement Then
                                        Select Case reader.Name
                                            Case "Zoom"
                                                reader.Read()
                                                temp = CleanInvalidXmlChars(reader.Value)
                                                'Don't process our own messages
                                                If receivedIpEndPoint.Address.ToString = "127.0.0.1" OrElse receivedIpEndPoint.Address.ToString = Utility.LocalIP.ToString Then Exit Select
                                                Station.RaiseZoomSpectrum(temp)
                                            Case "RadioNr"
                                                reader.Read()
                                                RadioNr = Convert.ToInt32(CleanInvalidXmlChars(reader.Value))
                                            Case "RadioCommand"
                                                reader.Read()
                                                Command = CleanInvalidXmlChars(reader.Value)
                                        End Select
                                    End If
                                Loop
                                ' A radio number of 0, meaning none was given, sends the command
                                ' to the active entry window; any other number goes to that
                                ' radio's entry window.
                                If Command.Length > 0 Then
                                    If RadioNr = 0 Then
                                        Station.ActiveWindow.RadiocommandInvoke(Command)
                                    Else
                                        Station.EntryWindowFor(RadioNr).RadiocommandInvoke(Command)
                                    End If
                                End If
                                ' Returns after re-arming, so radio commands never reach the
                                ' frequency setting at the end of the method.
                                ReceivingUdpClient.BeginReceive(New AsyncCallback(AddressOf HandleUDPMessage), ReceivingUdpClient)
                                Return

                            ' Collects the source name, frequency range, scaling, point count and
                            ' data text, then passes them to the matching spectrum window.
                            Case "Spectrum"   'Spectrum Data!!!
                                newData = ""
                                Do While reader.Read
                                    If reader.IsStartElement Then
                                        Select Case reader.Name
                                            Case "app"
                                                reader.Read()
                                                CleanInvalidXmlChars(reader.Value)
                                            Case "Name"
                                                reader.Read()
                                                newSource = CleanInvalidXmlChars(reader.Value)
                                            Case "LowScopeFrequency"
                                                reader.Read()
                                                ' Both range ends are clamped to 0 through
                                                ' 2,000,000,000, so -5 becomes 0 and the check below
                                                ' on l and h always passes.
                                                l = Math.Min(Math.Max(uDecimal(CleanInvalidXmlChars(reader.Value)), 0), 2000000000)
                                            Case "HighScopeFrequency"
                                                reader.Read()
                                                h = Math.Min(Math.Max(uDecimal(CleanInvalidXmlChars(reader.Value)), 0), 2000000000)
                                            Case "ScalingFactor"
                                                reader.Read()
                                                scalingValue = uDecimal(CleanInvalidXmlChars(reader.Value))
                                            Case "DataCount"
                                                reader.Read()
                                                numberOfDataPoints = Convert.ToInt32(CleanInvalidXmlChars(reader.Value))
                                            Case "ZoomIndex"
                                                reader.Read()
                                            Case "SpectrumData"
                                                reader.Read()
                                                newData = CleanInvalidXmlChars(reader.Value)
                                        End Select
                                    End If
                                Loop

                                ' The window count before the scan lets the handler tell whether
                                ' an enumeration error came with a change in the window set.
                                Dim vs As Integer = SpectrumWindowDictionary.Count
                                Try
                                    If l >= 0 AndAlso h >= 0 AndAlso scalingValue >= 0 Then
                                        ' The name is recorded before the window scan, so every
                                        ' later message from this source finds it already in the
                                        ' set.
                                        If Not SourceHashset.Contains(newSource) Then
                                            SourceHashset.Add(newSource)
                                        End If
                                        ' Sources whose name contains "Enter " are ignored
                                        ' entirely.
                                        If Not newSource.Contains("Enter ") Then

                                            'Have we seen this one before?
                                            For Each w In SpectrumWindowDictionary.ToList
                                                ' ToList gives a snapshot of the dictionary, and
                                                ' windows that are disposed, disposing or without
                                                ' spectrum data are skipped.
                                                If w.Value.IsDisposed Then Continue For
                                                If w.Value.Disposing Then Continue For
                                                If w.Value.SpectrumData Is Nothing Then Continue For
                                                ' Names match without regard to case; data is passed
                                                ' on only while the window is loaded, not shutting
                                                ' down and not still showing a placeholder name.
                                                If String.Equals(w.Value.SpectrumData.SourceName, newSource, StringComparison.OrdinalIgnoreCase) Then
                                                    If Not w.Value.IsSpectrumShuttingDown Then
                                                        If w.Value.IsLoaded AndAlso Not w.Value.SpectrumData.SourceName.Contains("Enter") Then
                                                            w.Value.ProcessSpectrumInvoke(newSource, newData, l, h, scalingValue, numberOfDataPoints)
                                                        End If
                                                    End If
                                                Else
                                                    ' An external window still showing a placeholder
                                                    ' name is given this source and set to
                                                    ' auto-configure, and the scan stops there, so one
                                                    ' message claims at most one window.
                                                    If w.Value.SpectrumData.SourceCategory = "External" Then
                                                        If w.Value.SpectrumData.SourceName.Contains("Enter") Then
                                                            w.Value.SpectrumData.IsAutoConfig = True
                                                            w.Value.SpectrumData.SourceName = newSource
                                                            Exit For
                                                        End If
                                                        If Not SourceHashset.Contains(newSource) Then
                                                            ShowStatus(newSource & " - new spectrum source heard")
                                                        End If

                                                    End If
                                                End If
                                            Next
                                        End If
                                    End If
                                Catch ex As InvalidOperationException
                                    'This usually occurs when attempting to enumerate over the SpectrumWindowDictionary.
                                    'The simple solution is to ignore the contents of the message and hope a window reorganization didn't occur in the mean time.
                                    'A fancier solution would be to repeat the operation again
                                    If SpectrumWindowDictionary.Count = vs Then
                                        ' The dialog appears only when the window count is
                                        ' unchanged; if windows were added or closed, the message
                                        ' is dropped silently.
                                        MsgBox("CYRETEC Interface error iterating over open windows")
                                    End If
                                End Try


                                ReceivingUdpClient.BeginReceive(New AsyncCallback(AddressOf HandleUDPMessage), ReceivingUdpClient)
                                Return

                            ' Unknown root elements are logged in full, and the receive is
                            ' re-armed at the end of the method.
                            Case Else
                                LogError("Message received:" & Chr(13) & Chr(10) & msg.ToString)
                                Exit Select
                        End Select

                    Catch ex As FormatException
                        ' Malformed numbers and XML are reported through SoftExceptions, which
                        ' limits the user messages, and the method still re-arms below.
                        SoftExceptions(ex, msg)
                    Catch ex As XmlException
                        SoftExceptions(ex, msg)
                    Catch ex As Exception
                        HandleError(ex)
                        If Not reader Is Nothing Then LogError("Message received:" & Chr(13) & Chr(10) & msg.ToString)
                    End Try

                End Using

                ' A right click moves the frequency to the other radio without taking focus: radio
                ' 1 becomes 2, and any other number, including 0, becomes 1.
                If LeftRight = "Right" Then
                    focus = False
                    If RadioNr = 1 Then
                        RadioNr = 2
                    Else
                        RadioNr = 1
                    End If
                End If

                ' And finally, set the frequency of the selected radio.
                If f > 0.0 AndAlso RadioNr > 0 Then
                    ' Only the frequency branches set f, and both a positive frequency and a radio
                    ' number are needed, so a RadioInfo message from this machine changes nothing.
                    MainEntryWindow.SetFrequencyInvoke(f, RadioNr, focus)
                End If
                ' Re-arms the receive for every branch that did not return early.
                ReceivingUdpClient.BeginReceive(New AsyncCallback(AddressOf HandleUDPMessage), ReceivingUdpClient)
            End If
        End Sub

        ''' <summary>
        ''' Reports bad incoming UDP data on screen and in the log, at most 50 times per process,
        ''' and only when IsRuntime is true.
        ''' </summary>
        Private Sub SoftExceptions(ex As Exception, temp As String)
            Static SoftExceptionCount As Integer
            If IsRuntime() AndAlso SoftExceptionCount < 50 Then
                SoftExceptionCount += 1
                ShowMessage("Bad or incomplete UDP data received. See LogError.txt for details")
                LogError("Bad or incomplete UDP data received. " & ex.Message & "  Message received:" & Chr(13) & Chr(10) & temp.ToString)
            End If
        End Sub

        ''' <summary>
        ''' Returns the distinct IPv4 addresses found in the Tailscale status output, in the order
        ''' first seen, or an empty list when the command gives nothing.
        ''' </summary>
        Public Function GetTailscaleIPv4List() As List(Of String)
            Dim results As New List(Of String)()
            ' The JSON is not parsed; any run starting with a digit that passes IsIPv4 is taken,
            ' wherever it sits in the output.
            Dim json As String = RunTailscaleStatusJson()
            If String.IsNullOrEmpty(json) Then Return results

            Dim seen As HashSet(Of String) = New HashSet(Of String)(StringComparer.Ordinal)
            Dim i = 0
            While i < json.Length
                If Char.IsDigit(json(i)) Then
                    Dim start As Integer = i
                    While i < json.Length AndAlso Not Char.IsWhiteSpace(json(i)) AndAlso json(i) <> """"c AndAlso json(i) <> ","c AndAlso json(i) <> "]"c AndAlso json(i) <> "}"c
                        i += 1
                    End While
                    Dim token As String = json.Substring(start, i - start)
                    If IsIPv4(token) AndAlso Not seen.Contains(token) Then
                        seen.Add(token)
                        results.Add(token)
                    End If
                Else
                    i += 1
                End If
            End While

            Return results
        End Function

        ''' <summary>
        ''' Runs the Tailscale command from its fixed install path with output captured and no
        ''' window, returning its standard output or Nothing on start failure, non-zero exit or
        ''' exception.
        ''' </summary>
        Private Function RunTailscaleStatusJson() As String
            Try
                Dim psi As New ProcessStartInfo() With {
            .FileName = "C:\program files\tailscale\tailscale",
            .Arguments = "status --json",
            .UseShellExecute = False,
            .RedirectStandardOutput = True,
            .RedirectStandardError = True,
            .CreateNoWindow = True
        }

                Using p As New Process()
                    p.StartInfo = psi
                    ' Both streams are read to the end before WaitForExit, so the exit code is
                    ' checked only after all output has been collected.
                    If Not p.Start() Then Return Nothing

                    Dim stdout = p.StandardOutput.ReadToEnd()
                    Dim stderr = p.StandardError.ReadToEnd()

                    p.WaitForExit()

                    ' A non-zero exit shows the error text and returns Nothing, which
                    ' GetTailscaleIPv4List treats as no peers.
                    If p.ExitCode <> 0 Then
                        ShowMessage("tailscale status failed: " & stderr)
                        Return Nothing
                    End If
                    Return stdout
                End Using
            Catch ex As Exception
                HandleError(ex)
                Return Nothing
            End Try
        End Function

        Private Function IsIPv4(ByVal s As String) As Boolean
            Dim parts As String() = s.Split("."c)
            If parts.Length <> 4 Then Return False
            For Each p In parts
                ' The length test rejects empty parts such as "1..2.3" before parsing.
                If p.Length = 0 OrElse p.Length > 3 Then Return False
                Dim n As Integer
                If Not Integer.TryParse(p, n) Then Return False
                If n < 0 OrElse n > 255 Then Return False
            Next
            Return True
        End Function

    End Class
End Namespace
