' Coordinates a networked multi-station setup: each peer computer is a MultiStation kept in the
' concurrent dictionary mCol, keyed by its upper-cased computer name. Connect loads configured
' peers from the admin table, adds the local station, opens writer connections, starts the UDP
' discovery receiver, then starts a TCP accept/poll thread and two message-processing threads.
' Outgoing traffic is '%'-separated text built by the Send* methods and delivered either to one
' station found with StationNamed or to every non-local station through SendAll.
' IsSendingProhibited applies transmit-blocking rules to the peers' reported state, and CloseAll
' tears everything down under the same lock Connect holds.
Imports System.Threading
Imports System.IO
Imports System.Net.Sockets
Imports NorveNix
Imports System.Net
Imports System.Text
Imports System.Data.SQLite
Imports System.Collections.Concurrent

Namespace AlleRel.Net
    ''' <summary>Multi-user station management code.</summary>
    Public Class MultiOpManager
        ''' <summary>
        ''' Bound with WithEvents to the shared Station object when the manager is constructed, so
        ''' stn_Run1Run2Changed at the end of the class can push a fresh status whenever the run
        ''' mode changes.
        ''' </summary>
        Private WithEvents stn As StationClass = Station
        ''' <summary>
        ''' A Windows Forms timer, so its Tick runs on the UI message loop. Its 200 ms interval and
        ''' Tick handler are only set at the end of Connect, so restarts before then never reach
        ''' IsSendingProhibitedTimer_Tick.
        ''' </summary>
        Private IsSendingProhibitedTimer As New System.Windows.Forms.Timer

        ''' <summary>
        ''' Set by SetXmit on every transmit on/off change; the timer tick reads it so a blocking
        ''' check only interrupts this station while it is actually sending.
        ''' </summary>
        Private IsMeSending As Boolean = False

        ''' <summary>
        ''' Stays Nothing until ServerThread runs and creates it. It then holds accepted TCP clients
        ''' that no serving station has claimed yet, plus any clients still being polled.
        ''' </summary>
        Private ActiveClients As List(Of TcpClient) = Nothing
        Friend Shared clientConnected As ManualResetEvent = New ManualResetEvent(False)

        ''' <summary>
        ''' Once set by CloseAll, the UDP callback stops re-arming and the ServerThread and both
        ''' processing loops leave at their next loop check.
        ''' </summary>
        Private _IsShuttingDownMultiop As Boolean = False
        Private _IsRescoreRequested As Boolean = False

        ''' <summary>
        ''' Created in the constructor. Keys come from Add, which uses the station's ComputerName,
        ''' even though the loops below name the key IpAddr. Keys is a snapshot, so loops may remove
        ''' entries while enumerating, and each TryGetValue can still fail when another thread
        ''' removed the entry in between.
        ''' </summary>
        Friend mCol As ConcurrentDictionary(Of String, MultiStation)
        Private mvarBaseWinsock As Object
        Private mvarMyStationNr As Short
        Private mvarOtherStationComputerName As String
        Private mvarLastPort As Short
        Private mvarIsStartupComplete As Boolean

        Private ReceivingUdpClient As CYRETECUdpClient
        ''' <summary>
        ''' Filled by EndReceive with the address of the datagram's sender; HandleUDPMessage reads
        ''' it right after the receive, so it only describes the most recent datagram.
        ''' </summary>
        Private RemoteIpEndPoint As New IPEndPoint(IPAddress.Any, 0)

        ''' <summary>
        ''' Shared port for the UDP receiver, the TCP listener, and the base of the StationForPort
        ''' calculation.
        ''' </summary>
        Friend Const DefaultNetworkedComputerPort As UInt32 = 12070
        Private Threadtask As Thread = Nothing
        Private dataProcessingThreadHighPrio As Thread = Nothing
        Private dataProcessingThreadLowPrio As Thread = Nothing

        ''' <summary>
        ''' Comment says the period is in minutes; nothing in this class reads it.
        ''' </summary>
        Friend ResyncPeriod As Integer = 60 'Minutes
        Private listener As TcpListener
        ''' <summary>
        ''' Held for the whole of Connect's setup and of CloseAll, so a shutdown cannot interleave
        ''' with startup of the station list and sockets.
        ''' </summary>
        Private MultiOpSyncObject As Object = New Object

        Friend Property IsShuttingDownMultiop As Boolean
            Get
                Return _IsShuttingDownMultiop
            End Get
            Set(ByVal value As Boolean)
                _IsShuttingDownMultiop = value
            End Set
        End Property

        Friend Property IsRescoreRequested As Boolean
            Get
                Return _IsRescoreRequested
            End Get
            Set(ByVal value As Boolean)
                _IsRescoreRequested = value
            End Set
        End Property

        Private _IsPredefinedStations As Boolean = False
        ''' <summary>
        ''' Connect sets this when any STATIONIP row has a non-blank computer name. While true, UDP
        ''' broadcasts never create stations and CloseAndRemoveStation keeps closed stations in
        ''' mCol.
        ''' </summary>
        Public Property IsPredefinedStations As Boolean
            Get
                Return _IsPredefinedStations
            End Get
            Set(ByVal value As Boolean)
                _IsPredefinedStations = value
            End Set
        End Property

        Friend Property BroadcastIP As String = ""

        Public Property LastPort() As Short
            Get
                LastPort = mvarLastPort
            End Get
            Set(ByVal value As Short)
                mvarLastPort = value
            End Set
        End Property

        ''' <summary>Network ID used for this station.  This is a unique value and cannot be duplicated.</summary>
        Public Property MyStationNr() As Short
            Get
                MyStationNr = mvarMyStationNr
            End Get
            Set(ByVal value As Short)
                mvarMyStationNr = value
            End Set
        End Property

        Public Property OtherStationComputerName() As String
            Get
                OtherStationComputerName = mvarOtherStationComputerName
            End Get
            Set(ByVal value As String)
                mvarOtherStationComputerName = value
            End Set
        End Property

        Public Property BaseWinsock() As Object
            Get
                BaseWinsock = mvarBaseWinsock
            End Get
            Set(ByVal value As Object)
                mvarBaseWinsock = value
            End Set
        End Property

        Public Property IsStartupComplete() As Boolean
            Get
                IsStartupComplete = mvarIsStartupComplete
            End Get
            Set(ByVal value As Boolean)
                mvarIsStartupComplete = value
            End Set
        End Property

        ''' <summary>
        ''' TryAdd keeps the first station stored under a name and silently ignores a duplicate; the
        ''' argument is returned either way, so the caller cannot tell whether it was stored.
        ''' </summary>
        Public Function Add(ByRef stn As MultiStation) As MultiStation
            mCol.TryAdd(stn.ComputerName, stn)
            Return stn
        End Function

        ''' <summary>
        ''' Creates the dictionary; the constructor calls it so mCol is never Nothing when any other
        ''' member runs.
        ''' </summary>
        Private Sub Class_Initialize_Renamed()
            mCol = New ConcurrentDictionary(Of String, MultiStation)
        End Sub

        Public Sub New()
            MyBase.New()
            Class_Initialize_Renamed()
        End Sub

        ''' <summary>
        ''' Stopping and then restarting resets the 200 ms countdown, so a burst of calls within
        ''' that window results in a single check when the burst ends.
        ''' </summary>
        Friend Sub RecheckIsSendingProhibited()
            IsSendingProhibitedTimer.Stop()
            IsSendingProhibitedTimer.Start()
        End Sub

        ''' <summary>
        ''' Stopping first makes the timer one-shot per RecheckIsSendingProhibited call.
        ''' Transmission is only stopped when this station is sending and the blocking rules
        ''' currently forbid it.
        ''' </summary>
        Private Sub IsSendingProhibitedTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
            IsSendingProhibitedTimer.Stop()

            If IsMeSending AndAlso IsSendingProhibited() Then
                EntryWindow.StopSending(False, True)
            End If
        End Sub

        ''' <summary>
        ''' Steps run in this order: UDP receiver, configured stations, local station, writer
        ''' connections, startup flag, frequency requests, name broadcast, and only then the worker
        ''' threads and the blocking settings. A shutdown detected while reading the table returns
        ''' before any thread starts. All exceptions go to HandleError.
        ''' </summary>
        Public Sub Connect()
            Dim aStation As MultiStation = Nothing
            Dim aComputerName As String = ""
            Dim aIpAddr As String
            Dim sw As New System.Diagnostics.Stopwatch

            Dim aNetBiosName As String = ""
            Dim myPort As UInt32 = DefaultNetworkedComputerPort

            Try
                SyncLock MultiOpSyncObject
                    sw.Start()
                    IsRunningAsAdmin()

                    SetUpUDPServer()

                    ' Each STATIONIP row has Key (address, optionally host:port) and Abbreviation
                    ' (computer name); the Using block closes the reader even on the early
                    ' shutdown exit.
                    Using reader As SQLiteDataReader = AdminDb.LookupTable.SelectByType("STATIONIP")
                        ' Reset before the scan so the flag reflects only the current table
                        ' contents; one named row is enough to switch to predefined mode.
                        IsPredefinedStations = False
                        While reader.Read()
                            If NullsOk(reader("Abbreviation")).Trim.Length > 0 Then
                                IsPredefinedStations = True
                            End If

                            aIpAddr = NullsOk(reader("Key"))

                            ' An empty Key falls back to resolving the computer name itself. A
                            ' "host:port" Key resolves only the host part and re-appends the port,
                            ' e.g. "pc2:12071" becomes "<resolved ip>:12071". Otherwise the whole
                            ' Key is resolved.
                            If aIpAddr.Trim.Length = 0 Then
                                aIpAddr = ForceToIP(NullsOk(reader("Abbreviation")).Trim.ToUpperInvariant)
                            ElseIf aIpAddr.Contains(":") Then 'get actual ip if host is passed in case of vpn
                                aIpAddr = ForceToIP(aIpAddr.Split(":"c)(0)) & ":" & aIpAddr.Split(":"c)(1)
                            Else
                                aIpAddr = ForceToIP(aIpAddr)
                            End If

                            aComputerName = Trim(NullsOk(reader("abbreviation"))).ToUpperInvariant
                            ' Both a name and an address are needed. The local machine is added
                            ' like any other row here, which is why SetUpMyStation later finds it
                            ' instead of creating it.
                            If aComputerName.Length <> 0 And aIpAddr.Length <> 0 Then '5/26/2013 Treat local machine as any other computer
                                Dim newStn As MultiStation = CreateStation(aIpAddr, aComputerName)
                                If Not newStn Is Nothing Then
                                    ' The parsed port replaces the station's port only when
                                    ' parsing succeeds and yields a non-zero value.
                                    If TryParseAsIpAddress(aIpAddr, aNetBiosName, myPort) Then
                                        If myPort <> 0 Then
                                            newStn.Port = myPort
                                        End If
                                    End If
                                    Add(newStn)
                                End If
                            End If

                            ' Checked after each row so a long table does not delay program exit.
                            If CWIFMain.IsShuttingDown Then
                                Exit Sub
                            End If
                        End While
                    End Using

                    ' Guarantees an entry for this computer even when the table has none, because
                    ' MyStation, IsMaster and the send methods all look it up by host name.
                    SetUpMyStation()

                    ' Writer connections are opened to every stored station except the one named
                    ' like this host.
                    For Each aIpAddr In mCol.Keys
                        If mCol.TryGetValue(aIpAddr, aStation) Then
                            If aStation.ComputerName <> Utility.LocalHostName() Then
                                aStation.OpenWriterConnection()
                            End If
                        End If
                    Next

                    ' Set before the frequency requests so replies arriving immediately are
                    ' handled as a completed startup.
                    IsStartupComplete = True

                    ' Peers answer these requests with their CQ and pass frequencies; the
                    ' broadcast announces this computer's name.
                    RequestCQFrequency()
                    RequestPassFrequency()
                    N1MMIF.BroadcastNetBiosName()
                End SyncLock

                ' The lock is released before the threads start. This thread runs ServerThread,
                ' the TCP accept and poll loop, despite its name.
                Threadtask = New Threading.Thread(AddressOf ServerThread)
                Threadtask.IsBackground = True
                Threadtask.Priority = ThreadPriority.Normal
                Threadtask.Name = "UDPServerThreadMultiOpMgr"
                Threadtask.Start()

                ' Started at normal priority; its loop only sleeps when no station had a
                ' high-priority message, so queued traffic is drained at once.
                dataProcessingThreadHighPrio = New Thread(AddressOf MessageProcessingThreadHighPriority)
                dataProcessingThreadHighPrio.IsBackground = True
                dataProcessingThreadHighPrio.Priority = ThreadPriority.Normal
                dataProcessingThreadHighPrio.Name = "DataProcessingThreadHighPriority"
                dataProcessingThreadHighPrio.Start()

                ' BelowNormal priority so bulk work does not delay the high-priority queue.
                dataProcessingThreadLowPrio = New Thread(AddressOf MessageProcessingThreadLowPriority)
                dataProcessingThreadLowPrio.IsBackground = True
                dataProcessingThreadLowPrio.Priority = ThreadPriority.BelowNormal
                dataProcessingThreadLowPrio.Name = "DataProcessingThreadLowPriority"
                dataProcessingThreadLowPrio.Start()

                ' The blocking switches are copied from settings into the local station's object.
                ' UCase makes "true" and "True" both enable a switch, and a missing setting counts
                ' as "False".
                MyStation.IsF1Pressed_multstn = F1Pressed
                MyStation.IsBlockStation_multstn = UCase(GetCYRETECSetting("Block Transmitting", "False")) = "TRUE"
                MyStation.IsBlockMyTxIfOtherTxOnMyBand_multstn = UCase(GetCYRETECSetting("Block Tx Band", "False")) = "TRUE"
                MyStation.IsBlockMyTxIfOtherTxOnMyBandMode_multstn = UCase(GetCYRETECSetting("Block Tx BandMode", "False")) = "TRUE"
                MyStation.IsForceStationToStopXmit_multstn = UCase(GetCYRETECSetting("Force Stop Transmitting", "False")) = "TRUE"
                MyStation.IsForceStationToStopXmitCqOnly_multstn = UCase(GetCYRETECSetting("Force Stop Transmitting Cq Only", "False")) = "TRUE"
                ' Uses the split frequency of the active radio, the same value the band checks in
                ' IsSendingProhibited compare against.
                MyStation.Freq = Station.ActiveRadio.SplitFrequency

                ' Stop makes sure the timer is idle until the first RecheckIsSendingProhibited
                ' call starts it.
                IsSendingProhibitedTimer.Interval = 200
                IsSendingProhibitedTimer.Stop()
                AddHandler IsSendingProhibitedTimer.Tick, AddressOf IsSendingProhibitedTimer_Tick
            Catch ex As Exception
                HandleError(ex)
            End Try
        End Sub

        ''' <summary>
        ''' The receiver is bound to the default port with tracing callbacks, and only the first
        ''' asynchronous receive is armed here; HandleUDPMessage re-arms it after each datagram.
        ''' </summary>
        Private Sub SetUpUDPServer()
            Try
                ReceivingUdpClient = New CYRETECUdpClient(DefaultNetworkedComputerPort, AddressOf IsNetworkTracingEnabledCheck, AddressOf LogUdpNetworkTraceMessageIfEnabled)
                ReceivingUdpClient.BeginReceive(New AsyncCallback(AddressOf HandleUDPMessage), ReceivingUdpClient)
            Catch ex As Exception
                HandleError(ex)
            End Try
        End Sub
        ''' <summary>
        ''' Runs on a thread-pool thread for each datagram. A valid datagram has exactly 7
        ''' '%'-separated fields: sender name at 0, software version at 3, operator at 4, VPN name
        ''' at 5. Every path that exits early re-arms the receive itself, except a missing or
        ''' disposed client.
        ''' </summary>
        Private Sub HandleUDPMessage(ByVal state As IAsyncResult)
            Dim mySender As String = ""
            Dim _StartTime As Long = TimeGetTime()
            Try
                Dim receiveBytes As Byte() = New Byte() {}
                Dim receiveString As String
                Dim lstArray As String()
                Dim messageContents As String

                ' A missing client or socket means CloseAll already ran, so the receive is not
                ' re-armed.
                If ReceivingUdpClient Is Nothing Then
                    Exit Sub
                End If
                If ReceivingUdpClient.Client Is Nothing Then
                    Exit Sub
                End If

                Try
                    ' EndReceive also stores the sender's address in RemoteIpEndPoint; a disposed
                    ' socket means the connection is being closed.
                    receiveBytes = ReceivingUdpClient.EndReceive(state, RemoteIpEndPoint)
                Catch ex As ObjectDisposedException
                    'Normal when closing conn while waiting for data
                    Exit Sub
                End Try

                ' Bytes are decoded as ASCII. A text such as "PC2%a%b%1.0%OP%%" splits into 7
                ' elements, the trailing '%' producing an empty last one.
                receiveString = Encoding.ASCII.GetString(receiveBytes)

                lstArray = Split(receiveString, "%")
                ' XML payloads on this port are reported and ignored, then the receive is
                ' re-armed.
                If receiveString.Contains("xml version") Then
                    ShowMessage("Bad data received on networking udp port 12070: " & receiveString)
                    ReceivingUdpClient.BeginReceive(New AsyncCallback(AddressOf HandleUDPMessage), ReceivingUdpClient)
                    Exit Sub
                End If

                If lstArray.Count > 0 Then
                    mySender = lstArray(0)
                End If

                'Ensure same software version exists in both stations
                If lstArray.Count = 7 Then
                    ' The version field must match this build exactly. On a mismatch the user is
                    ' told three ways (message box, network message, status line), and the
                    ' datagram is dropped.
                    If lstArray(3) <> AppVersion() Then
                        messageContents = String.Format("{0} (op: {1}) is attempting to connect while using CYRETEC+ version {2}.  This station is running {3}. Software versions must match. Update CYRETEC+. ", lstArray(0), lstArray(4), lstArray(3), MyStation.SoftwareVersion)
                        ShowMessage(messageContents)
                        Station.RaiseNetworkMessageArrived(messageContents, AppStyles.MultColor)
                        ShowStatus(messageContents, False, False, 1, False)
                        ReceivingUdpClient.BeginReceive(New AsyncCallback(AddressOf HandleUDPMessage), ReceivingUdpClient)
                        Exit Sub
                    End If
                Else
                    ' Any field count other than 7 is treated as a datagram from older software
                    ' and dropped after the same three notifications.
                    messageContents = String.Format("{0} is attempting to connect while using an old version of CYRETEC+.  This station is running {2}. Software versions must match. Update CYRETEC+.", lstArray(0), If(lstArray.Count > 3, lstArray(3), ""), MyStation.SoftwareVersion)
                    ShowMessage(messageContents)
                    Station.RaiseNetworkMessageArrived(messageContents, AppStyles.MultColor)
                    ShowStatus(messageContents, False, False, 1, False)
                    ReceivingUdpClient.BeginReceive(New AsyncCallback(AddressOf HandleUDPMessage), ReceivingUdpClient)
                    Exit Sub
                End If

                ' Broadcasts from this computer itself are ignored.
                If mySender <> Utility.LocalHostName() Then 'Don't add ourself
                    ' Only an operator named TEST sees the raw sender address.
                    If CurrentOperator = "TEST" Then
                        ShowMessage("Broadcast received from: " & RemoteIpEndPoint.Address.ToString)
                    End If
                    ' A known station heard from again (e.g. restarted) is connected to again.
                    CheckForReConnect(mySender)
                    ' CheckForReConnect runs first so a disconnected station that had reconnects
                    ' suppressed gets the flag cleared before ReConnect walks every station.
                    ReConnect()
                    If Not IsPredefinedStations Then  'trying defined stations so ignore broadcasts
                        CreateOrGetMultiStationForNetBiosName(mySender, RemoteIpEndPoint.Address.ToString, lstArray(5))
                    End If
                End If
            Catch ex As Exception
                HandleError(ex)
            End Try

            ''Strange things can happen on the network, get ready for next data!
            If Not IsShuttingDownMultiop Then
                ReceivingUdpClient.BeginReceive(New AsyncCallback(AddressOf HandleUDPMessage), ReceivingUdpClient)
            End If
        End Sub

        ''' <summary>
        ''' Looks up the local station by host name and creates it from the local IP when it is
        ''' missing. Either way, its master flag comes from the IsNetworkMaster setting.
        ''' </summary>
        Private Sub SetUpMyStation()
            Dim aStation As MultiStation = Nothing

            Try
                aStation = StationNamed(Utility.LocalHostName())
                If aStation Is Nothing Then
                    aStation = CreateStation(Utility.LocalIP, Utility.LocalHostName.ToUpperInvariant(), True)
                    aStation.SoftwareVersion = AppVersion()
                    If Not aStation Is Nothing Then
                        Add(aStation)
                    End If
                End If

                ' Only the text "TRUE" in any letter case makes this station master; the default
                ' is not master.
                aStation.IsMaster = GetCYRETECSetting("IsNetworkMaster", "FALSE").ToUpperInvariant = "TRUE"
            Catch ex As Exception
                HandleError(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Only acts in multi-user mode without predefined stations, and otherwise returns Nothing.
        ''' A known station is returned as is, except a VPN sender whose address changed, which is
        ''' removed and closed first so it is created again with the new address. New stations are
        ''' created through entry window 1 and then looked up again by name.
        ''' </summary>
        Private Function CreateOrGetMultiStationForNetBiosName(ByVal aNetBiosName As String, ByVal anIPAddress As String, vpnname As String) As MultiStation
            Dim aStation As MultiStation = Nothing
            Try
                If IsMultiUser AndAlso Not IsPredefinedStations Then
                    aStation = StationNamed(aNetBiosName)
                    If vpnname.Length > 0 Then 'this is vpn, ip address could have changed
                        ' When no station exists, aStation?.IPAddress is Nothing, which VB
                        ' compares as an empty string, so the branch runs and TryRemove simply
                        ' finds nothing.
                        If aStation?.IPAddress <> anIPAddress Then 'for vpn forget this station so set IP correctly
                            mCol.TryRemove(aNetBiosName, aStation)
                            aStation?.CloseReader()
                            aStation?.CloseWriter()
                            aStation = Nothing
                        End If
                    End If
                    If Not aStation Is Nothing Then
                        Return aStation
                    End If
                    If N1MMIF IsNot Nothing Then
                        N1MMIF.BroadcastNetBiosName()
                    End If
                    ' Creation happens through entry window 1's Invoke path, so the following
                    ' StationNamed call must find the result; if it does not, Nothing is returned.
                    Station.EntryWindowFor(1).CreateStationInvoke(anIPAddress, aNetBiosName)

                    aStation = StationNamed(aNetBiosName)

                    If Not aStation Is Nothing Then
                        ' A newly created station gets its writer connection at once so replies
                        ' can flow back.
                        aStation.OpenWriterConnection()
                        Return aStation
                    End If
                End If

                Return Nothing
            Catch ex As Exception
                HandleError(ex)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Removes only the first station whose name matches exactly, closing its writer before its
        ''' reader. A name that is not found leaves the collection unchanged.
        ''' </summary>
        Public Sub RemoveByName(ByRef aNetBiosName As String)
            Dim aStation As MultiStation = Nothing
            For Each IpAddr As String In mCol.Keys
                If mCol.TryGetValue(IpAddr, aStation) Then
                    If aStation.ComputerName = aNetBiosName Then
                        If mCol.TryRemove(IpAddr, aStation) = True Then
                            aStation.CloseWriter()
                            aStation.CloseReader()
                            Exit Sub
                        End If
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Linear scan with a case-sensitive comparison. CreateStation stores names upper-cased, so
        ''' "pc2" does not find "PC2". Returns Nothing when no station matches.
        ''' </summary>
        Public Function StationNamed(ByVal aNetBiosName As String) As MultiStation
            Dim c As MultiStation = Nothing
            StationNamed = Nothing
            For Each IpAddr As String In mCol.Keys
                If mCol.TryGetValue(IpAddr, c) = True Then
                    If c.ComputerName = aNetBiosName Then
                        StationNamed = c
                        Exit Function
                    End If
                End If
            Next
        End Function

        ''' <summary>
        ''' Matches by reference, so only the exact TcpClient instance a station holds as its reader
        ''' identifies it.
        ''' </summary>
        Public Function StationByTcpReader(ByVal reader As TcpClient) As MultiStation
            Dim aStation As MultiStation = Nothing
            For Each aIpAddr As String In mCol.Keys
                If mCol.TryGetValue(aIpAddr, aStation) = True Then
                    If aStation.Reader Is reader Then
                        Return aStation
                    End If
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns the first station flagged master in enumeration order, or Nothing; SetMaster
        ''' keeps the flag on at most one station locally.
        ''' </summary>
        Public Function MasterStation() As MultiStation
            For Each aIpAddr As String In mCol.Keys
                Dim aStation As MultiStation = Nothing
                If mCol.TryGetValue(aIpAddr, aStation) = True Then
                    If aStation.IsMaster = True Then
                        Return aStation
                    End If
                End If
            Next
            Return Nothing
        End Function

        Friend Function MasterExists() As Boolean
            Return Not MasterStation() Is Nothing
        End Function

        ''' <summary>
        ''' Exact string comparison; CreateStation strips any ":port" from stored addresses, so
        ''' callers must pass a bare address.
        ''' </summary>
        Public Function StationForIpAddress(ByVal anIpaddress As String) As MultiStation
            Dim c As MultiStation = Nothing
            StationForIpAddress = Nothing
            For Each IpAddr As String In mCol.Keys
                If mCol.TryGetValue(IpAddr, c) = True Then
                    If c.IPAddress = anIpaddress Then
                        StationForIpAddress = c
                        Exit Function
                    End If
                End If
            Next
        End Function

        ''' <summary>
        ''' Returns the first local or writer-connected station on the same band and mode, or
        ''' Nothing. "PH" is mapped to "SB" and "DIG" to "DG" before comparing. With
        ''' IsRunningStation set, stations not running are skipped. E.g. mode "PH" matches a station
        ''' reporting "SB" whose Freq gives the same BandFor value.
        ''' </summary>
        Public Function StationForFreq(ByRef AFreq As Double, Optional ByVal IsRunningStation As Boolean = False, Optional ByVal StationMode As String = "") As MultiStation
            Dim ThisStation As MultiStation = Nothing
            Dim ThisStationMode As String = ""
            Dim ThisBand As Single

            ThisBand = BandFor(AFreq)

            If StationMode = "PH" Then              'Convert CYRETEC+ Mode to DXLog.Net Mode that multistation class understands
                StationMode = "SB"
            End If
            If StationMode = "DIG" Then
                StationMode = "DG"
            End If

            StationForFreq = Nothing
            For Each anIpaddr As String In mCol.Keys
                If mCol.TryGetValue(anIpaddr, ThisStation) = True Then
                    If ThisStation.IsMyStation OrElse ThisStation.IsWriterConnected Then
                        ThisStationMode = ThisStation.Mode
                        ' An empty StationMode blanks the station's mode as well, so the
                        ' comparison passes and only the band decides.
                        If StationMode.Length = 0 Then
                            ThisStationMode = ""
                        End If
                        If StationMode = ThisStationMode AndAlso BandFor(ThisStation.Freq) = ThisBand Then
                            If IsRunningStation Then
                                If Not ThisStation.IsRunning Then Continue For
                                StationForFreq = ThisStation
                                Exit Function
                            Else
                                StationForFreq = ThisStation
                                Exit Function
                            End If
                        End If
                    End If
                End If
            Next
        End Function

        Public Function CreateStation(ByRef anIpaddress As String, ByRef aComputerName As String, Optional ByVal IsMyStation As Boolean = False) As MultiStation
            Dim aStation As New MultiStation
            CreateStation = Nothing
            Try
                If CWIFMain.IsShuttingDown Then
                    Exit Function
                End If
                With aStation
                    .IPAddress = FirstToken(anIpaddress, ":")
                    .ComputerName = aComputerName.ToUpperInvariant
                    .StnRemotePort = 0 'Port
                    If .IsMyStation Then
                        .IPAddress = Utility.LocalIP
                    End If
                    ' 1900-01-01 is the same "not transmitting" value SetXmit writes when
                    ' transmission ends.
                    .TransmitOnTS = CDate("1900-01-01")
                End With
            Catch ex As Exception
                HandleError(ex)
            End Try
            Return aStation
        End Function

        ''' <summary>
        ''' Offset of the port from the default port, modulo 16. E.g. 12073 gives 3 and 12086 gives
        ''' 0; a port below the default gives a negative result, 12069 giving -1.
        ''' </summary>
        Public Function StationForPort(ByRef port As Integer) As Integer
            StationForPort = ((port - DefaultNetworkedComputerPort) Mod 16)
        End Function

        ''' <summary>
        ''' Both the remote port and the address must match. Returns Nothing when no station
        ''' matches.
        ''' </summary>
        Public Function stnForRemotePortandIP(ByRef port As Integer, ByRef ip As String) As MultiStation
            Dim aStation As MultiStation = Nothing
            stnForRemotePortandIP = Nothing
            For Each anIpaddr As String In mCol.Keys
                If mCol.TryGetValue(anIpaddr, aStation) = True Then
                    If aStation.StnRemotePort = port Then
                        If aStation.IPAddress = ip Then
                            stnForRemotePortandIP = aStation
                            Exit Function
                        End If
                    End If
                End If
            Next

            Return Nothing
        End Function

        ''' <summary>
        ''' The shutdown flag is set first so the worker loops and the UDP re-arm stop.
        ''' DISCONNECT_ME goes out while writers are still open, then every station is removed and
        ''' closed, pending TCP clients are closed, and the listener stops. ServerThread also calls
        ''' this on loop exit, so it can run twice; the lock serializes the runs.
        ''' </summary>
        Public Sub CloseAll()
            Try
                SyncLock MultiOpSyncObject
                    IsStartupComplete = False
                    IsShuttingDownMultiop = True
                    SharedLib.CloseUpdClientConnection(ReceivingUdpClient)
                    ' Has to precede closing the writers, because SendAll delivers through each
                    ' station's writer.
                    SendAll("DISCONNECT_ME%")

                    CW.sSleep(500)

                    ' TryRemove while enumerating is allowed because Keys is a snapshot; a station
                    ' already removed elsewhere is skipped.
                    For Each anIpaddr As String In mCol.Keys
                        Dim aStation As MultiStation = Nothing
                        If mCol.TryRemove(anIpaddr, aStation) Then
                            aStation.CloseWriter()
                            aStation.CloseReader()
                        End If
                    Next
                    CW.sSleep(200)

                    ' ActiveClients is only created by ServerThread; this walks the clients no
                    ' station has claimed yet.
                    For Each tc In ActiveClients
                        SharedLib.CloseTcpClientConnection(tc)
                    Next
                    ActiveClients.Clear()

                    mCol.Clear()
                    Me.listener.Stop()
                End SyncLock
            Catch ex As ThreadAbortException
                ' The program is ending while the server thread closes too: Mono aborts background
                ' threads at the end (Windows ends them without an exception), nothing to report.
            Catch ex As Exception
                HandleError(ex)
            Finally
                ' Runs even after an exception so the UDP socket is closed in every case.
                SharedLib.CloseUpdClientConnection(ReceivingUdpClient)
            End Try
        End Sub

        ''' <summary>
        ''' Message is "QSO%", then the old timestamp, then the QSOString fields; callers that do
        ''' not pass an old timestamp send 1900-01-01.
        ''' </summary>
        Public Sub SendQSO(ByRef c As Contact, Optional ByRef OldTimeStamp As Date = #1/1/1900#)
            SendAll("QSO%" & PctAppend(uTS(OldTimeStamp)) & c.QSOString)
        End Sub

        ''' <summary>
        ''' Sends "SKED%" followed by the argument unchanged; SendAllSkeds passes the full
        ''' SkedString text here, not just a GUID.
        ''' </summary>
        Public Sub SendSked(ByVal SkedGuid As String)
            Dim aSkedStringValue As String

            aSkedStringValue = "SKED%" & SkedGuid

            SendAll(aSkedStringValue)
        End Sub

        ''' <summary>
        ''' Doubles single quotes so a value can sit inside a '...' SQL literal, e.g. O'Brien
        ''' becomes O''Brien; Nothing becomes an empty string.
        ''' </summary>
        Private Shared Function SqlText(ByVal value As String) As String
            Return If(value, "").Replace("'", "''")
        End Function

        ''' <summary>
        ''' Reads ten fields in this order from successive NextToken calls, then updates the Skeds
        ''' row with the same GUID or inserts a new one. Open Skeds windows are refreshed
        ''' afterwards, even when the database write failed.
        ''' </summary>
        Public Sub WriteUpdateSked(ByVal astr As String)
            Dim aGuid As String = NextToken(astr)
            Dim aContestName As String = NextToken(astr)
            Dim aComputerName As String = NextToken(astr)
            ' The token is converted to Boolean implicitly before the Try; text that is not a
            ' Boolean throws straight to the caller.
            Dim aIsDeleted As Boolean = NextToken(astr)
            Dim aTimeOfQso As Date = uTS(NextToken(astr))
            Dim aCall As String = NextToken(astr)
            Dim aFrequency As String = NextToken(astr)
            Dim aMode As String = NextToken(astr)
            Dim AOriginStation As String = NextToken(astr)
            Dim aComment As String = NextToken(astr)

            Try
                Dim isExistingSked As Boolean
                ' Only row existence matters; the reader is disposed before the write runs.
                Using existsReader As SQLiteDataReader = DXLogDb.ExecuteQuery("SELECT * FROM Skeds where GUID='" & SqlText(aGuid) & "'")
                    isExistingSked = existsReader.HasRows
                End Using
                If isExistingSked Then
                    ' The Boolean is concatenated as its text form, so Deleted receives True or
                    ' False unquoted.
                    DXLogDb.ExecuteNonQuery("UPDATE Skeds SET ContestName='" & SqlText(aContestName) & "', Deleted=" & aIsDeleted & ", 
                                        Time='" & uTS(aTimeOfQso) & "', Call='" & SqlText(aCall) & "', Frequency='" & SqlText(aFrequency) & "', Mode='" & SqlText(aMode) & "', OriginStation='" & SqlText(AOriginStation) & "', Comment='" & SqlText(aComment) & "' WHERE GUID='" & SqlText(aGuid) & "'")

                Else
                    DXLogDb.ExecuteNonQuery("INSERT INTO Skeds(GUID, ContestName, Deleted, Time, Call, Frequency, Mode, OriginStation, Comment) 
                                          VALUES('" & SqlText(aGuid) & "', '" & SqlText(aContestName) & "', " & aIsDeleted & ",'" & uTS(aTimeOfQso) & "', '" & SqlText(aCall) & "', '" & SqlText(aFrequency) & "', '" & SqlText(aMode) & "', '" & SqlText(AOriginStation) & "', '" & SqlText(aComment) & "')")
                End If
            Catch ex As Exception
                HandleError(ex)
            End Try

            ' Both entry windows are refreshed, but only when at least one Skeds form is open.
            If Application.OpenForms.OfType(Of Skeds).Any Then
                Station.EntryWindowFor(1).SkedsRefreshedInvoke()
                Station.EntryWindowFor(2).SkedsRefreshedInvoke()
            End If
        End Sub

        ''' <summary>
        ''' Sends one SKED message per sked of the current contest. An unparsable GUID throws, which
        ''' ends the loop and skips the remaining rows; the reader is disposed in Finally either
        ''' way.
        ''' </summary>
        Public Sub SendAllSkeds()
            Dim localSkedReader As SQLiteDataReader = Nothing
            Dim skedStringValue As String
            Dim skedGuid As Guid
            Try

                localSkedReader = DXLogDb.ExecuteQuery("SELECT GUID FROM Skeds WHERE ContestName='" & SqlText(Station.CurrentContest.Name) & "'")
                ''Send a SKED message for each row returned.
                While localSkedReader.Read
                    skedGuid = Guid.Parse(localSkedReader("GUID"))
                    skedStringValue = SkedString(skedGuid)

                    SendSked(skedStringValue)
                End While
            Catch ex As Exception
                HandleError(ex)
            Finally
                If localSkedReader IsNot Nothing Then localSkedReader.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Removes only the local skeds for the current contest instance; nothing is sent,
        ''' DeleteAllSkeds does the network part.
        ''' </summary>
        Public Sub DeleteSkeds()
            'lets delete the skeds locally first.  

            Try
                DXLogDb.ExecuteNonQuery("Delete FROM Skeds where ContestName='" & SqlText(Station.CurrentContestInstance.ContestName) & "'")
            Catch ex As Exception
                HandleError(ex)
            End Try

            If Application.OpenForms.OfType(Of Skeds).Any Then
                Station.EntryWindowFor(1).SkedsRefreshedInvoke()
                Station.EntryWindowFor(2).SkedsRefreshedInvoke()
            End If


        End Sub

        ''' <summary>
        ''' Only broadcasts the delete message; the local rows stay unless DeleteSkeds is also
        ''' called.
        ''' </summary>
        Public Sub DeleteAllSkeds()


            'Call procedure to actually send them out over the network.
            SendAll("SKEDD%")

        End Sub

        ''' <summary>
        ''' Goes to one station only; a name StationNamed cannot find leaves Nothing and the call
        ''' throws to the caller.
        ''' </summary>
        Public Sub SendReSyncQSO(ByRef c As Contact, ByRef aComputerName As String, Optional ByRef OldTimeStamp As Date = #1/1/1900#)
            StationNamed(aComputerName).SendData("ReSyncQSO%" & PctAppend(uTS(OldTimeStamp)) & c.QSOString)
        End Sub

        ''' <summary>
        ''' The frequency is scaled by 100 and rounded to a whole number, e.g. 14025.5 is sent as
        ''' "1402550".
        ''' </summary>
        Public Sub SendReserveNr(ByRef NR As Integer, ByRef Freq As Double)
            SendAll("ReserveNr%" & PctAppend(NR) & PctAppend(Format(Freq * 100, "0")))
        End Sub

        Public Sub RejectNr(ByRef OldNr As Integer)
            SendAll("RejectNr%" & PctAppend(OldNr))
        End Sub

        ''' <summary>
        ''' Field order is old timestamp, old callsign, then the current QSOString fields.
        ''' </summary>
        Public Sub SendReEditQSO(ByRef c As Contact, OldTimeStamp As Date, OldCallsign As String)
            SendAll("ReEditQSO%" & PctAppend(uTS(OldTimeStamp)) & PctAppend(OldCallsign) & c.QSOString)
        End Sub

        ''' <summary>
        ''' Sent only to the named station and carries this station's name and the minute count; an
        ''' unknown name throws.
        ''' </summary>
        Public Sub DeleteQsForStation(ByRef ts As Date, ByRef aComputerName As String, ByVal NumMinutes As Integer)

            Dim aStr As String
            aStr = ("DELETEQS%" & PctAppend(uTS(ts)) & PctAppend(MyStation.ComputerName) & PctAppend(NumMinutes))
            StationNamed(aComputerName).SendData(aStr)
        End Sub

        ''' <summary>
        ''' Builds the QSO fields in a fixed order, the order every receiver gets. Free-text fields
        ''' have '%' replaced by '!' so they cannot split the message, e.g. a comment "59%" is sent
        ''' as "59!".
        ''' </summary>
        Public Function QSOString(c As Contact) As String
            QSOString = ""
            With c
                QSOString = _
                    QSOString & PctAppend(uTS(.Timestamp)) & PctAppend(.CallSign) & PctAppend(uNum(.Freq)) & PctAppend(uNum(.XmitFrequency)) & PctAppend(.Mode) & _
                    PctAppend(.ContestName) & PctAppend(ReplaceAll(.SNT, "%", "!")) & PctAppend(ReplaceAll(.RCV, "%", "!")) & _
                    PctAppend(.CountryPrefix) & PctAppend(.StationPrefix) & PctAppend(ReplaceAll(.QTH, "%", "!")) & PctAppend(ReplaceAll(.Name, "%", "!")) & _
                    PctAppend(ReplaceAll(.Comment, "%", "!")) & PctAppend(.NR) & PctAppend(ReplaceAll(.Sect, "%", "!")) & PctAppend(.Prec) & PctAppend(.CK) & PctAppend(.ZN) & PctAppend(.SentNR) & _
                    PctAppend(.Points) & PctAppend(.IsMultiplier1) & PctAppend(.IsMultiplier2) & PctAppend(ReplaceAll(.Power, "%", "!")) & _
                    PctAppend(uNum(.Band)) & PctAppend(.WPXPrefix) & PctAppend(ReplaceAll(.Exchange1, "%", "!")) & PctAppend(.RadioNr) & PctAppend(.Op) & PctAppend(.GridSquare) & _
                    PctAppend(.ContestNR) & PctAppend(.IsMultiplier3) & PctAppend(.MiscText) & PctAppend(.ContactType) & PctAppend(.Run1Run2) & PctAppend(.Continent)

            End With
        End Function

        ''' <summary>
        ''' Only the master forwards packet text, and empty input sends nothing. The last character
        ''' is dropped, e.g. "ABC;" becomes "ABC", and '%' becomes '!' before the text is sent as
        ''' one PACKET field.
        ''' </summary>
        Public Sub SendPacketString(ByRef aString As String)
            If Len(aString) = 0 Then Exit Sub
            If IsMaster = False Then Exit Sub
            If Len(aString) = 0 Then Exit Sub
            Dim packetString As String = Left(aString, Len(aString) - 1)
            packetString = ReplaceAll(packetString, "%", "!")

            packetString = PctAppend(packetString)
            packetString = "PACKET%" & packetString
            SendAll(packetString)
        End Sub

        ''' <summary>
        ''' The callsign is escaped the same way as QSO text, and the frequency is sent multiplied
        ''' by 100.
        ''' </summary>
        Public Sub SendDeleteSpot(ByRef CallSign As String, ByRef Freq As Double)
            SendAll("DELETESPOT%" & PctAppend(ReplaceAll(CallSign, "%", "!")) & PctAppend(Format(Freq * 100, "0")))
        End Sub

        ''' <summary>
        ''' A non-master station asks the master; when no master is known, MasterStation returns
        ''' Nothing and the call throws.
        ''' </summary>
        Public Sub SendClosePort()
            If IsMaster = False Then
                Dim aStation As MultiStation
                aStation = MasterStation()
                aStation.SendData("CLOSEPORT%")
            End If
        End Sub

        ''' <summary>
        ''' An unknown computer name leaves aStation Nothing and the SendData call throws.
        ''' </summary>
        Public Sub SendConfirmation(ByRef aComputerName As String, ByRef ts As Date, ByRef endts As Date, ByRef CheckSum As Integer, ByVal NumMinutes As Integer)
            Dim aStation As MultiStation = StationNamed(aComputerName)
            aStation.SendData("CONFIRMED%" & PctAppend(uTS(ts)) & PctAppend(uTS(endts)) & PctAppend(CheckSum) & PctAppend(NumMinutes))
        End Sub

        ''' <summary>
        ''' Only the master broadcasts its current GMT time.
        ''' </summary>
        Public Sub SendTime()
            Dim aString As String

            If IsMaster Then
                aString = "TIME%"
                aString = aString & PctAppend(uTS(GMTNow))
                SendAll(aString)
            End If
        End Sub

        ''' <summary>
        ''' Records the local transmit state for the timer tick, stamps TransmitOnTS with the
        ''' current time or the 1900-01-01 sentinel, broadcasts XMIT, then raises the local IsTx
        ''' event. CShort turns True into -1 and False into 0 on the wire.
        ''' </summary>
        Public Sub SetXmit(ByRef aBool As Boolean, ByRef FKeyCaption As String)
            Dim aString As String
            IsMeSending = aBool
            MyStation.IsF1Pressed_multstn = F1Pressed
            If aBool = True Then
                MyStation.TransmitOnTS = GMTNowMsec()
            Else
                MyStation.TransmitOnTS = CDate("1900-01-01")
            End If
            aString = "XMIT%"
            aString = aString & PctAppend(CShort(aBool))
            aString = aString & PctAppend(FKeyCaption)
            aString = aString & PctAppend(CShort(IsRun2))
            aString = aString & PctAppend(CShort(F1Pressed))
            ' The last field is 0 here and -1 in StnStopXmitStr, the message SendingNotAllowed
            ' sends to force another station off the air.
            aString = aString & PctAppend(CShort(0))

            SendAll(aString)
            Station.RaiseIsTx(MyStation.ComputerName, aBool, FKeyCaption)
        End Sub

        ''' <summary>
        ''' Always reports transmit off with an empty caption, and ends with -1.
        ''' </summary>
        Public Function StnStopXmitStr() As String

            StnStopXmitStr = "XMIT%" & PctAppend(CShort(False)) &
                                       PctAppend("") &
                                       PctAppend(CShort(IsRun2)) &
                                       PctAppend(CShort(F1Pressed)) &
                                       PctAppend(CShort(-1))
        End Function

        ''' <summary>
        ''' Date and time come from the local clock, while EchoSent is stamped per station in GMT at
        ''' the moment of sending.
        ''' </summary>
        Public Sub SendEchoReq()
            Dim aStation As MultiStation = Nothing

            Dim aString As String
            aString = "ECHOREQ%"
            aString = aString & PctAppend(uDate(Today))
            aString = aString & PctAppend(Format(TimeOfDay, "HH:mm:ss"))

            For Each aIpAddr As String In mCol.Keys
                If mCol.TryGetValue(aIpAddr, aStation) = True Then
                    If Not aStation.IsMyStation Then
                        aStation.SendData(aString)
                        aStation.EchoSent = GMTNow
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' The text keeps a space after the first '%', e.g. station number 3 gives "IAM% 3%". It
        ''' goes only to remote stations flagged IsSendIAM.
        ''' </summary>
        Public Sub SendIAM()
            Dim aStation As MultiStation = Nothing

            Dim aString As String
            aString = "IAM% " & MyStationNr & "%"

            For Each aIpAddr As String In mCol.Keys
                If mCol.TryGetValue(aIpAddr, aStation) = True Then
                    If Not aStation.IsMyStation AndAlso aStation.IsSendIAM Then
                        aStation.SendData(aString)
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' The timestamp is looked up for ComputerName, not for stn's name, and is sent only to
        ''' stn.
        ''' </summary>
        Public Sub SendLASTQAT(ByRef stn As MultiStation)

            Dim aString As String
            aString = "LASTQAT%"
            aString = aString & PctAppend(uTS(LastQSOTimeForStation(ComputerName)))

            stn.SendData(aString)
        End Sub

        ''' <summary>
        ''' Sent only when updates are allowed: contest name first, then every element of QSONumbers
        ''' from index 0 to the upper bound.
        ''' </summary>
        Public Sub SendQSONrs()
            Dim aString As String

            If Allowqsonrupdates = True Then
                aString = "QSONRS%"
                aString = aString & PctAppend(Station.CurrentContest.Name)

                For aShort As Short = 0 To UBound(QSONumbers)
                    aString = aString & PctAppend(QSONumbers(aShort))
                Next
                SendAll(aString)
            End If

        End Sub

        ''' <summary>
        ''' Whole file in one message. The master SCP file is sent as FILE%name%content%, any other
        ''' file as FILE%content% without a name field. A read failure is reported and nothing is
        ''' sent.
        ''' </summary>
        Public Sub SendFile(ByVal FileName As String)
            Dim aString As New StringBuilder
            Dim bString As String

            Try
                aString.Append("FILE%")
                If (FileName.Contains(FilePathMgr.Master_Scp.FileName)) Then
                    aString.Append(FilePathMgr.Master_Scp.FileName)
                    aString.Append("%")
                    aString.Append(File.ReadAllText(FilePathMgr.Master_Scp.FilePath))
                Else
                    aString.Append(File.ReadAllText(FileName))
                End If

                aString.Append("%")
                bString = aString.ToString
                SendAll(bString)

            Catch ex As Exception
                HandleError(ex)
            End Try

        End Sub

        Public Sub ResetQSONrs()
            Dim aString As String
            aString = "RESETQSONRS%"
            SendAll(aString)
        End Sub

        ''' <summary>
        ''' Sets both the CQ and the pass frequency locally but broadcasts only CQFREQ.
        ''' </summary>
        Public Sub SendCQFrequency(ByRef Freq As Double)
            Dim aStation As MultiStation = Nothing
            Dim aString As String

            aStation = MyStation()
            aStation.CQFrequency = Freq
            aStation.PassFrequency = Freq
            Station.RaiseStationStatusUpdate(aStation)
            aString = "CQFREQ%"
            aString = aString & PctAppend(Format(Freq * 100, "0"))
            SendAll(aString)
        End Sub

        Public Sub RequestCQFrequency()
            Dim aString As String
            ' The return value of MyStation is discarded; only the REQCQFREQ broadcast has an
            ' effect.
            MyStation() 'request My CQ Frequency so resync works correctly - no point though I think
            aString = "REQCQFREQ%"
            SendAll(aString)
        End Sub

        ''' <summary>
        ''' Updates only the pass frequency, then notifies the UI and the peers.
        ''' </summary>
        Public Sub SendPassFrequency(ByRef Freq As Double)
            Dim aStation As MultiStation = Nothing
            Dim aString As String

            aStation = MyStation()
            aStation.PassFrequency = Freq
            aString = "PASSFREQ%"
            aString = aString & PctAppend(Format(Freq * 100, "0"))
            Station.RaiseStationStatusUpdate(aStation)
            SendAll(aString)
        End Sub

        ''' <summary>
        ''' Does nothing while the local station is missing; otherwise stores the frequency before
        ''' notifying.
        ''' </summary>
        Public Sub SendFreq(ByRef Freq As Double)
            Dim aStation As MultiStation = Nothing
            Dim aString As String

            aStation = MyStation()
            If IsNotObject(aStation) Then Exit Sub
            aStation.Freq = Freq

            aString = "FREQ%"
            aString = aString & PctAppend(Format(Freq * 100, "0"))
            Station.RaiseStationStatusUpdate(aStation)
            SendAll(aString)
        End Sub

        ''' <summary>Send my station's status to all others.</summary>
        Public Sub SendStatus(Optional ByRef IsRunning As Object = Nothing)
            Dim myStn As MultiStation

            ' TypeName returns "Nothing" for a null reference, so this is a null check on the
            ' local station.
            If TypeName(MyStation()) <> "Nothing" Then
                myStn = MyStation()
                myStn.IsRunning = Station.EntryWindowFor(1).RunBox.Checked
                myStn.Operator_Renamed = CurrentOperator
                myStn.Mode = TwoCharActiveRadioMode()
                Station.RaiseStationStatusUpdate(MyStation)
                ' The contest name message goes before the status, so peers get contest and
                ' subtype before the status string.
                SendAll("CONTESTNAME%" & ComputerName() & "%" & Station.CurrentContest.Name & "%" & Station.CurrentContestInstance.SubType & "%")
                SendAll("STATUS%" & MyStation.StatusString())
            End If
        End Sub

        Public Sub RequestPassFrequency()
            Dim aString As String

            aString = "REQPASSFREQ%"
            SendAll(aString)
        End Sub

        ''' <summary>
        ''' Receivers are sent the callsign and timestamp of the deleted contact.
        ''' </summary>
        Public Sub DeleteQSO(ByRef c As Contact)
            Dim aString As String
            With c
                aString = "QSODELETE%"
                aString = aString & PctAppend(.CallSign)
                aString = aString & PctAppend(uTS(.Timestamp))
            End With
            SendAll(aString)
        End Sub

        ''' <summary>
        ''' Field order: start, end, checksum, contest name, own call, minutes, resync-all flag,
        ''' rescore flag. An unknown station name throws.
        ''' </summary>
        Public Sub SendCheckSum(ByRef StartTS As Date, ByRef endts As Date, ByRef CheckSum As Integer, ByRef aComputerName As String, ByVal NumMinutes As Integer, ResyncAll As Boolean, RescoreRequested As Boolean)
            Dim aString As String

            aString = "CHECKSUM%"
            aString = aString & PctAppend(uTS(StartTS))
            aString = aString & PctAppend(uTS(endts))
            aString = aString & PctAppend(CheckSum)
            aString = aString & PctAppend(Station.CurrentContest.Name)
            aString = aString & PctAppend(Station.MyCall)
            aString = aString & PctAppend(NumMinutes)
            aString = aString & PctAppend(ResyncAll)
            aString = aString & PctAppend(RescoreRequested)

            StationNamed(aComputerName).SendData(aString)
        End Sub

        ''' <summary>Send a text message.  The message can start with a computer name to direct it to an intended recipient instead of all stations.</summary>
        Public Function SendMessage(ByRef str_Renamed As String, Optional ByVal IsSilent As Boolean = False) As Boolean
            Dim other_Renamed As String
            Dim aString As String
            Dim msgString As String

            SendMessage = False
            other_Renamed = FirstToken(str_Renamed, " ").ToUpperInvariant
            If Trim(other_Renamed) = Utility.LocalHostName() Then
                Exit Function
            End If
            SendMessage = True
            aString = "TALK%[" + MyStation.ComputerName + "] "
            Select Case True
                Case other_Renamed = "*", other_Renamed = "-"
                    ' Mid starts after the target token and its space: "PC2 hello" yields "hello".
                    ' Min keeps the start inside the text, so a lone "*" sends "*".
                    msgString = aString & PctAppend(Mid(str_Renamed, Min(Len(other_Renamed) + 2, Len(str_Renamed))))
                    SendAll(msgString)
                    ' Mid(aString, 6) drops the five characters "TALK%", so the local echo shows
                    ' "[NAME] " followed by the whole original text.
                    Station.RaiseMessageArrived(Mid(aString, 6) & str_Renamed, Color.Black)
                Case Not IsNotObject(StationNamed(other_Renamed))
                    Dim ast As MultiStation = StationNamed(other_Renamed)
                    msgString = aString & PctAppend(Mid(str_Renamed, Min(Len(other_Renamed) + 2, Len(str_Renamed))))
                    ast.SendData(msgString)
                    If Not IsSilent Then
                        Station.RaiseMessageArrived(Mid(aString, 6) & str_Renamed, Color.Black)
                    End If
                Case Else
                    Station.RaiseNetworkMessageArrived("Invalid station name: " & other_Renamed, AppStyles.MultColor)
            End Select
        End Function

        ''' <summary>
        ''' Non-master stations forward packet text to the master; nothing is sent when this station
        ''' is master or no master is known.
        ''' </summary>
        Public Sub SendPacketMessage(ByRef str_Renamed As String)
            Dim ast As MultiStation
            If IsMaster Then
                Exit Sub
            End If
            ast = MasterStation()
            If ast Is Nothing Then
                Exit Sub
            End If

            ast.SendData("PACKETSTRING%" & PctAppend(ReplaceAll(str_Renamed, "%", "!")))
        End Sub

        ''' <summary>
        ''' Sends the same text to every stored station except the local one; stations whose entry
        ''' was removed during the loop are skipped.
        ''' </summary>
        Public Sub SendAll(ByRef aStr As String)
            Dim aStation As MultiStation = Nothing

            For Each aIpAddr As String In mCol.Keys
                If mCol.TryGetValue(aIpAddr, aStation) Then
                    If Not aStation.IsMyStation() Then
                        aStation.SendData(aStr)
                    End If
                End If
            Next
        End Sub
        ''' <summary>Is this station the current master? If yes, the primary responsibilities are: assigning the network station 
        ''' network numbers, and sending time sync messages to the other stations.</summary>
        Public ReadOnly Property IsMaster() As Boolean
            Get
                ' False when the local station is not in mCol yet, e.g. before SetUpMyStation.
                Return If(StationNamed(Utility.LocalHostName)?.IsMaster, False)
            End Get
        End Property

        ''' <summary>
        ''' Empty when no station has that name.
        ''' </summary>
        Public Function PassOrCQFrequencyString(ByRef aComputerName As String) As String
            Dim aStation As MultiStation = Nothing

            aStation = StationNamed(aComputerName)
            PassOrCQFrequencyString = ""
            If TypeName(aStation) <> "Nothing" Then
                PassOrCQFrequencyString = aStation.PassOrCQFrequencyString
            End If
        End Function

        ''' <summary>
        ''' StationForFreq is called without a mode, so only the band decides which station's string
        ''' is returned.
        ''' </summary>
        Public Function PassOrCQFrequencyStringForFreq(ByRef Freq As Double) As String
            Dim aStation As MultiStation = Nothing

            aStation = StationForFreq(Freq)
            PassOrCQFrequencyStringForFreq = ""

            If TypeName(aStation) <> "Nothing" Then
                PassOrCQFrequencyStringForFreq = aStation.PassOrCQFrequencyString
            End If
        End Function

        ''' <summary>
        ''' Both frequency getters throw while the local station is missing.
        ''' </summary>
        Public Function MyPassFrequency() As Double
            MyPassFrequency = MyStation().PassFrequency
        End Function

        Public Function MyCQFrequency() As Double
            MyCQFrequency = MyStation().CQFrequency
        End Function

        ''' <summary>
        ''' Checksums go only to remote stations with a connected writer; each station's StnCheckSum
        ''' builds and sends its own request.
        ''' </summary>
        Public Sub CheckSums(ByRef ts As Date, ByRef endts As Date, ByVal NumMinutes As Integer, ResyncAll As Boolean, RescoreRequested As Boolean)
            Dim aStation As MultiStation = Nothing

            For Each aIpAddr As String In mCol.Keys
                If mCol.TryGetValue(aIpAddr, aStation) Then
                    If Not aStation.IsMyStation AndAlso aStation.IsWriterConnected Then
                        aStation.StnCheckSum(ts, endts, NumMinutes, ResyncAll, RescoreRequested)
                    End If
                End If
            Next
        End Sub

        ''' <summary>Return the station object representing my station.</summary>
        Public Function MyStation() As MultiStation
            ' Nothing until a station named like this host is in mCol.
            MyStation = StationNamed(Utility.LocalHostName())
        End Function

        Public Sub AddSpot(ByRef CallSign As String, ByRef ts As String, ByRef f As Double, ByRef cm As String, ByRef qsx As Double, ByRef sp As String, ByRef IsWorked As Boolean)
            Dim aString As String

            ' The CQ-Frequency pseudo-spot is never shared in the FD and FDGOTA contests.
            If (Station.CurrentContest.Name = "FD" Or Station.CurrentContest.Name = "FDGOTA") And CallSign = "CQ-Frequency" Then
                Exit Sub
            End If
            aString = "ADDSPOT%"
            aString = aString & PctAppend(CallSign)
            aString = aString & PctAppend(uTS(ts))
            ' Frequency and QSX are scaled by 100 and rounded, and IsWorked is sent as -1 or 0.
            aString = aString & PctAppend(Format(f * 100, "0"))
            aString = aString & PctAppend(cm)
            aString = aString & PctAppend(Format(qsx * 100, "0"))
            aString = aString & PctAppend(sp)
            aString = aString & PctAppend(CShort(IsWorked))
            SendAll(aString)
        End Sub

        Public Sub SendBlacklist(ByRef CallSign As String)
            Dim aString As String

            aString = "ADDBLACKLISTCALL%"
            aString = aString & PctAppend(CallSign)

            SendAll(aString)
        End Sub

        ''' <summary>
        ''' Goes only to remote stations within 0.5 of the active radio's frequency, inclusive: with
        ''' the radio at 14025.0, stations from 14024.5 to 14025.5 qualify.
        ''' </summary>
        Public Sub StackCall(ByRef c As Contact)
            Dim aStation As MultiStation = Nothing
            Dim aString As String

            For Each aIpAddr As String In mCol.Keys
                If mCol.TryGetValue(aIpAddr, aStation) Then
                    If Not aStation.IsMyStation AndAlso
                            (aStation.Freq >= Station.ActiveRadio.Frequency - 0.5 And
                            aStation.Freq <= Station.ActiveRadio.Frequency + 0.5) Then
                        aString = "STACKCALL%" & c.QSOString
                        aStation.SendData(aString)
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Same 0.5 window as StackCall, but only the callsign is sent.
        ''' </summary>
        Public Sub StackAnother(ByRef Callsign As String)
            Dim aStation As MultiStation = Nothing
            Dim aString As String

            For Each aIpAddr As String In mCol.Keys
                If mCol.TryGetValue(aIpAddr, aStation) Then
                    If Not aStation.IsMyStation AndAlso
                            (aStation.Freq >= Station.ActiveRadio.Frequency - 0.5 And
                            aStation.Freq <= Station.ActiveRadio.Frequency + 0.5) Then
                        aString = "STACKANOTHERCALL%" & Callsign & "%"
                        aStation.SendData(aString)
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Same 0.5 window, so only nearby stations are told to drop the callsign.
        ''' </summary>
        Public Sub RemoveFromCallStack(ByRef Callsign As String)
            Dim aStation As MultiStation = Nothing
            Dim aString As String

            For Each aIpAddr As String In mCol.Keys
                If mCol.TryGetValue(aIpAddr, aStation) Then
                    If Not aStation.IsMyStation AndAlso
                            (aStation.Freq >= Station.ActiveRadio.Frequency - 0.5 And
                            aStation.Freq <= Station.ActiveRadio.Frequency + 0.5) Then
                        aString = "REMOVECALLSTACKCALLSIGN%" & Callsign & "%"
                        aStation.SendData(aString)
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' True as soon as any remote station is a call-stack target, False when none is.
        ''' </summary>
        Public Function IsStackingForOtherStations() As Boolean
            Dim aStation As MultiStation = Nothing

            IsStackingForOtherStations = True 'Accumulate as many calls as possible

            For Each aIpAddr As String In mCol.Keys
                If mCol.TryGetValue(aIpAddr, aStation) Then
                    If Not aStation.IsMyStation AndAlso aStation.IsCallStackTarget Then Exit Function
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Opens a writer for each station that reports itself reconnectable; one exception ends
        ''' the pass for the stations after it.
        ''' </summary>
        Public Sub ReConnect()
            Dim aStation As MultiStation = Nothing
            Try
                For Each aIpAddr As String In mCol.Keys
                    If mCol.TryGetValue(aIpAddr, aStation) Then
                        If aStation.IsReconnectable Then
                            aStation.OpenWriterConnection()
                        End If
                    End If
                Next
            Catch ex As Exception
                HandleError(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Clears the reconnect suppression only for a station with the given name whose writer is
        ''' down; connected stations keep their flag.
        ''' </summary>
        Public Sub CheckForReConnect(ByRef aComputerName As String)
            Dim aStation As MultiStation = Nothing
            For Each aIpAddr As String In mCol.Keys
                If mCol.TryGetValue(aIpAddr, aStation) Then
                    If aStation.ComputerName = aComputerName Then
                        If aStation.IsPreventReconnectAttempts Then
                            If Not aStation.IsWriterConnected Then
                                aStation.IsPreventReconnectAttempts = False
                            End If
                        End If
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Marks as master only the stored station whose name equals aStn's and clears all others,
        ''' then broadcasts MASTER%name%. If no stored station has that name, none stays master
        ''' locally.
        ''' </summary>
        Friend Sub SetMaster(aStn As MultiStation)
            Dim sb As New StringBuilder
            Dim aStation As MultiStation = Nothing

            For Each aIpAddr As String In mCol.Keys
                If mCol.TryGetValue(aIpAddr, aStation) Then
                    aStation.IsMaster = (aStation.ComputerName = aStn.ComputerName)
                End If
            Next

            sb.Append("MASTER%")
            sb.Append(aStn.ComputerName)
            sb.Append("%")
            SendAll(sb.ToString)
        End Sub

        Friend Sub SendIamMaster()
            Dim sb As New StringBuilder

            ' The broadcast happens only when the local station exists and is flagged master.
            If MyStation() IsNot Nothing AndAlso MyStation.IsMaster Then
                sb.Append("MASTER%")
                sb.Append(ComputerName())
                sb.Append("%")
                SendAll(sb.ToString)
            End If
        End Sub

        ''' <summary>
        ''' Empty outside multi-user mode, otherwise all stations sorted by computer name.
        ''' </summary>
        Friend Function StationsAsArray() As MultiStation()
            Dim lst As New List(Of MultiStation)
            Dim aStation As MultiStation
            If IsMultiUser = False Then
                Return lst.ToArray
            End If
            For Each aIpAddr As String In mCol.Keys
                aStation = Nothing
                If mCol.TryGetValue(aIpAddr, aStation) = True Then
                    lst.Add(aStation)
                End If
            Next
            Return lst.OrderBy(Function(item) item.ComputerName).ToArray
        End Function
        ''' <summary>
        ''' Returns True to forbid transmitting. "First One Wins" without band lockout always
        ''' forbids; combined with network blocking it warns and allows. Otherwise the first enabled
        ''' switch selects the rule, band before band+mode before whole-station blocking. Each
        ''' remote station is checked through SendingNotAllowed, with a forced stop when it has
        ''' force-stop set, or CQ-only force-stop while its F1 is pressed.
        ''' </summary>
        Public Function IsSendingProhibited() As Boolean
            Dim aStation As MultiStation = Nothing
            Dim bIsInteligentBlockingActive As Boolean = MyStation.IsBlockStation_multstn OrElse MyStation.IsBlockMyTxIfOtherTxOnMyBand_multstn OrElse MyStation.IsBlockMyTxIfOtherTxOnMyBandMode_multstn
            Dim IsIssueStopTX_multstn As Boolean

            If FSFunctStr = "First One Wins" AndAlso FSBandLockout = False Then
                Return True
            ElseIf FSFunctStr = "First One Wins" AndAlso bIsInteligentBlockingActive = True Then
                ShowStatus("Network blocking and footswitch First One Wins are both enabled, disable one", True)
                Return False
            Else
                ' Set before the scans so any Exit Function inside them returns True.
                IsSendingProhibited = True

                Select Case True
                    Case MyStation.IsBlockMyTxIfOtherTxOnMyBand_multstn
                        For Each aIpAddr As String In mCol.Keys
                            If mCol.TryGetValue(aIpAddr, aStation) Then
                                With aStation
                                    IsIssueStopTX_multstn = .IsForceStationToStopXmit_multstn
                                    If .IsForceStationToStopXmitCqOnly_multstn = True Then
                                        If .IsF1Pressed_multstn Then
                                            IsIssueStopTX_multstn = True
                                        End If
                                    End If
                                    ' Updated for every station visited, so after a blocking match
                                    ' it names the station that caused it.
                                    OtherStationComputerName = .ComputerName
                                    If Not .IsMyStation Then
                                        ' Band rule: only remote stations on the same band as this
                                        ' station's split frequency can block.
                                        If BandFor(.Freq) = BandFor(Station.ActiveRadio.SplitFrequency) AndAlso SendingNotAllowed(aStation, IsIssueStopTX_multstn) Then Exit Function
                                    End If
                                End With
                            End If
                        Next
                    Case MyStation.IsBlockMyTxIfOtherTxOnMyBandMode_multstn
                        For Each stnIp As String In mCol.Keys
                            If mCol.TryGetValue(stnIp, aStation) Then
                                With aStation
                                    IsIssueStopTX_multstn = .IsForceStationToStopXmit_multstn
                                    If .IsForceStationToStopXmitCqOnly_multstn = True Then
                                        If .IsF1Pressed_multstn Then
                                            IsIssueStopTX_multstn = True
                                        End If
                                    End If

                                    OtherStationComputerName = .ComputerName
                                    If Not .IsMyStation Then
                                        If BandFor(.Freq) = BandFor(Station.ActiveRadio.SplitFrequency) Then
                                            ' Band+mode rule: the peer's mode is reduced to CW, SB
                                            ' or DG with TwoCharStnMode and compared with this
                                            ' radio's mode.
                                            If TwoCharStnMode(.Mode) = TwoCharActiveRadioMode() Then
                                                If SendingNotAllowed(aStation, IsIssueStopTX_multstn) Then Exit Function
                                            End If
                                        End If
                                    End If
                                End With
                            End If
                        Next
                    Case MyStation.IsBlockStation_multstn
                        Select Case True
                            ' Multi-two contests: the first pass blocks on any station on the same
                            ' run side regardless of band, the second only on stations of the
                            ' other side on the same band.
                            Case Station.CurrentContestInstance.IsMultiTwo
                                For Each aIpAddr As String In mCol.Keys
                                    If mCol.TryGetValue(aIpAddr, aStation) Then
                                        With aStation
                                            IsIssueStopTX_multstn = .IsForceStationToStopXmit_multstn
                                            If .IsForceStationToStopXmitCqOnly_multstn = True Then
                                                If .IsF1Pressed_multstn Then
                                                    IsIssueStopTX_multstn = True
                                                End If
                                            End If

                                            OtherStationComputerName = .ComputerName
                                            If Not .IsMyStation Then
                                                If .IsRemoteRun2 = IsRun2 Then
                                                    If SendingNotAllowed(aStation, IsIssueStopTX_multstn) Then Exit Function
                                                End If
                                            End If
                                        End With
                                    End If
                                Next

                                For Each stnIp As String In mCol.Keys
                                    If mCol.TryGetValue(stnIp, aStation) Then
                                        With aStation
                                            IsIssueStopTX_multstn = .IsForceStationToStopXmit_multstn
                                            If .IsForceStationToStopXmitCqOnly_multstn = True Then
                                                If .IsF1Pressed_multstn Then
                                                    IsIssueStopTX_multstn = True
                                                End If
                                            End If

                                            OtherStationComputerName = .ComputerName
                                            If Not .IsMyStation Then
                                                If .IsRemoteRun2 <> IsRun2 Then
                                                    If BandFor(.Freq) = BandFor(Station.ActiveRadio.SplitFrequency()) Then
                                                        If SendingNotAllowed(aStation, IsIssueStopTX_multstn) Then Exit Function
                                                    End If
                                                End If
                                            End If
                                        End With
                                    End If
                                Next
                            Case Station.CurrentContestInstance.IsMultiOne
                                ' Multi-one with run and mult stations uses the same two passes;
                                ' otherwise every remote station counts.
                                If IsContestMult1HaveRunAndMult() Then
                                    For Each aIpAddr As String In mCol.Keys
                                        If mCol.TryGetValue(aIpAddr, aStation) Then
                                            With aStation
                                                IsIssueStopTX_multstn = .IsForceStationToStopXmit_multstn
                                                If .IsForceStationToStopXmitCqOnly_multstn = True Then
                                                    If .IsF1Pressed_multstn Then
                                                        IsIssueStopTX_multstn = True
                                                    End If
                                                End If
                                                OtherStationComputerName = .ComputerName
                                                If Not .IsMyStation Then
                                                    If .IsRemoteRun2 = IsRun2 Then
                                                        If SendingNotAllowed(aStation, IsIssueStopTX_multstn) Then Exit Function
                                                    End If
                                                End If
                                            End With
                                        End If
                                    Next

                                    For Each aIpAddr As String In mCol.Keys
                                        If mCol.TryGetValue(aIpAddr, aStation) Then
                                            With aStation
                                                IsIssueStopTX_multstn = .IsForceStationToStopXmit_multstn
                                                If .IsForceStationToStopXmitCqOnly_multstn = True Then
                                                    If .IsF1Pressed_multstn Then
                                                        IsIssueStopTX_multstn = True
                                                    End If
                                                End If
                                                OtherStationComputerName = .ComputerName
                                                If Not .IsMyStation Then
                                                    If .IsRemoteRun2 <> IsRun2 Then
                                                        If BandFor(.Freq) = BandFor(Station.ActiveRadio.SplitFrequency()) Then
                                                            If SendingNotAllowed(aStation, IsIssueStopTX_multstn) Then Exit Function
                                                        End If
                                                    End If
                                                End If
                                            End With
                                        End If
                                    Next
                                Else
                                    For Each aIpAddr As String In mCol.Keys
                                        If mCol.TryGetValue(aIpAddr, aStation) Then
                                            With aStation
                                                IsIssueStopTX_multstn = .IsForceStationToStopXmit_multstn
                                                If .IsForceStationToStopXmitCqOnly_multstn = True Then
                                                    If .IsF1Pressed_multstn Then
                                                        IsIssueStopTX_multstn = True
                                                    End If
                                                End If
                                                OtherStationComputerName = .ComputerName
                                                If Not .IsMyStation Then
                                                    If SendingNotAllowed(aStation, IsIssueStopTX_multstn) Then Exit Function
                                                End If
                                            End With
                                        End If
                                    Next
                                End If
                            ' Single-op categories: any transmitting remote station blocks,
                            ' whatever its band.
                            Case Station.CurrentContestInstance.IsSingleOp, Station.CurrentContestInstance.IsSingleOpAssisted
                                For Each aIpAddr As String In mCol.Keys
                                    If mCol.TryGetValue(aIpAddr, aStation) Then
                                        With aStation
                                            IsIssueStopTX_multstn = .IsForceStationToStopXmit_multstn
                                            If .IsForceStationToStopXmitCqOnly_multstn = True Then
                                                If .IsF1Pressed_multstn Then
                                                    IsIssueStopTX_multstn = True
                                                End If
                                            End If
                                            OtherStationComputerName = .ComputerName
                                            If Not .IsMyStation Then
                                                If SendingNotAllowed(aStation, IsIssueStopTX_multstn) Then Exit Function
                                            End If
                                        End With
                                    End If
                                Next
                            ' Any other category: only stations on the same band block.
                            Case Else
                                For Each aIpAddr As String In mCol.Keys
                                    If mCol.TryGetValue(aIpAddr, aStation) Then
                                        With aStation
                                            IsIssueStopTX_multstn = .IsForceStationToStopXmit_multstn
                                            If .IsForceStationToStopXmitCqOnly_multstn = True Then
                                                If .IsF1Pressed_multstn Then
                                                    IsIssueStopTX_multstn = True
                                                End If
                                            End If
                                            OtherStationComputerName = .ComputerName
                                            If Not .IsMyStation Then
                                                If BandFor(.Freq) = BandFor(Station.ActiveRadio.SplitFrequency()) Then
                                                    If SendingNotAllowed(aStation, IsIssueStopTX_multstn) Then Exit Function
                                                End If
                                            End If
                                        End With
                                    End If
                                Next
                        End Select
                End Select

                ' Reached only when no scan exited early, so transmitting is allowed.
                IsSendingProhibited = False
            End If
        End Function

        ''' <summary>
        ''' False when the peer has blocking on but its writer is down (a warning is shown and this
        ''' station stays on the air), or when the peer is not transmitting. A transmitting peer
        ''' gets a stop message and False when a stop is forced, otherwise the result is True.
        ''' </summary>
        Private Function SendingNotAllowed(stn As MultiStation, IsStopTx_multstn As Boolean) As Boolean
            SendingNotAllowed = False
            With stn
                If .IsBlockStation_multstn AndAlso Not .IsWriterConnected Then
                    Dim str As String = "Multi-Station network failure." & vbCr &
                                       .ComputerName & " is enabled with blocking prior to the network failure." &
                                       vbCr & "Recent and future transmissions may result In a violation."
                    Station.EntryWindowFor(1).NIMBAppendTextInvoke(str, ForeColorFor(AppStyles.GridAlternateColor), True)
                    SendingNotAllowed = False 'This station must remain on the air, network may be temporarily down
                ElseIf .IsTx Then
                    If IsStopTx_multstn Then
                        .SendData(StnStopXmitStr())
                        SendingNotAllowed = False
                    Else
                        SendingNotAllowed = True
                    End If
                End If
            End With
        End Function

        ''' <summary>
        ''' Every call-stack target gets FREQMODE with the radio's frequency times 100, its mode,
        ''' and "True".
        ''' </summary>
        Public Sub SendFreqToCallStackTarget(ByRef RadioNr As Short)
            Dim aStation As MultiStation = Nothing
            Dim aString As String = ""
            For Each aIpAddr As String In mCol.Keys
                If mCol.TryGetValue(aIpAddr, aStation) Then
                    If aStation.IsCallStackTarget Then
                        aString = aString & PctAppend(Format(Station.RadioFor(RadioNr).Frequency * 100, "0"))
                        aString = aString & PctAppend(Station.RadioFor(RadioNr).Mode)
                        aString = aString & PctAppend("True")
                        aStation.SendData("FREQMODE%" & aString)
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Each call-stack target gets FREQMODE with "False", then FUNCTIONKEY with radio number,
        ''' callsign and key. Returns True when at least one target received them.
        ''' </summary>
        Public Function SendFunctionKeyToCallStackTarget(ByRef RadioNr As Short, ByRef KeyNum As Short, ByRef CallSign As String) As Boolean
            Dim aStation As MultiStation = Nothing
            Dim aString As String = ""
            Dim aString2 As String = ""

            SendFunctionKeyToCallStackTarget = False

            For Each aIpAddr As String In mCol.Keys
                If mCol.TryGetValue(aIpAddr, aStation) Then
                    If aStation.IsCallStackTarget Then
                        aString2 = aString2 & PctAppend(Format(Station.RadioFor(RadioNr).Frequency * 100, "0"))
                        aString2 = aString2 & PctAppend(Station.RadioFor(RadioNr).Mode)
                        aString2 = aString2 & PctAppend("False")
                        aStation.SendData("FREQMODE%" & aString2)

                        aString = aString & PctAppend(RadioNr)
                        aString = aString & PctAppend(CallSign)
                        aString = aString & PctAppend(KeyNum)
                        aStation.SendData("FUNCTIONKEY%" & aString)
                        SendFunctionKeyToCallStackTarget = True
                    End If
                End If
            Next
        End Function

        ''' <summary>
        ''' CW and SSB map to "CW" and "SB"; every other mode becomes "DG".
        ''' </summary>
        Private Function TwoCharActiveRadioMode() As String
            'Convert FullMode to Digital or two character for the DXLogger stations.
            Select Case True
                Case Station.ActiveRadio.IsCWMode
                    TwoCharActiveRadioMode = "CW"
                Case Station.ActiveRadio.IsSSBMode
                    TwoCharActiveRadioMode = "SB"
                Case Else
                    TwoCharActiveRadioMode = "DG"
            End Select
        End Function

        ''' <summary>
        ''' "CW-R" also maps to "CW", and "LSB", "USB" and "SB" map to "SB". Anything else, an empty
        ''' string included, becomes "DG".
        ''' </summary>
        Private Function TwoCharStnMode(ByRef ModeStr As String) As String
            'Convert FullMode to Digital or two character for the DXLogger stations.
            Select Case ModeStr
                Case "CW", "CW-R"
                    Return "CW"
                Case "LSB", "USB", "SB"
                    Return "SB"
            End Select
            Return "DG"
        End Function

        ''' <summary>
        ''' Accepts connections on every IPv4 interface with a backlog of 1000, then polls each
        ''' unclaimed client. The first data from a client identifies its station, which then takes
        ''' the socket over as its reader. Clients that fail identification or disconnect are
        ''' closed. The loop ends on program or multi-op shutdown, or when multi-user mode turns
        ''' off.
        ''' </summary>
        Private Sub ServerThread()
            ActiveClients = New List(Of TcpClient)
            Try
                'IP V6 - "Any" comes through as IPV6 address.  Specify explicit IPV4 address.  May need to enhance to handle IPV6.
                listener = New TcpListener(New IPEndPoint(IPAddress.Any, DefaultNetworkedComputerPort))
                listener.Start(1000)
                Dim tc As TcpClient = Nothing

                Do While CWIFMain.IsShuttingDown = False AndAlso
                        IsMultiUser AndAlso
                        Not MultiOpMgr.IsShuttingDownMultiop
                    tc = Nothing

                    If listener.Pending Then
                        tc = listener.AcceptTcpClient
                        ' A one-second receive timeout and a 512 KB receive buffer are set before
                        ' the client is tracked.
                        tc.ReceiveTimeout = 1000
                        tc.ReceiveBufferSize = 512 * 1024
                        ActiveClients.Add(tc)

                        Station.RaiseNetworkMessageArrived($"Incoming request from {tc.Client.RemoteEndPoint.ToString}", Color.Black)
                    End If

                    If ActiveClients.Count > 0 Then
                        ' Walks backwards so removing the current client does not skip the next
                        ' one.
                        For i = ActiveClients.Count - 1 To 0 Step -1
                            Dim aTcpClient As TcpClient = ActiveClients(i)
                            Dim aStation = MultiOpMgr.StationByTcpReader(aTcpClient) 'is station serving this connection?
                            ' Clients already owned by a serving station are skipped; that
                            ' station's own reader thread handles their data.
                            If aStation Is Nothing OrElse aStation.IsServing = False Then 'no station for active client
                                If IsNotObject(aTcpClient) = False AndAlso IsConnected(aTcpClient) Then 'still connected, process data if available
                                    If aTcpClient.GetStream().DataAvailable Then 'is there data available?
                                        Dim aStn As MultiStation = Nothing
                                        ' A True result with no station, e.g. a message with fewer
                                        ' than two fields, also ends in the else branch, so the
                                        ' client is dropped.
                                        If DispatchDataFromTcpClient(aTcpClient, aStn) = True AndAlso aStn IsNot Nothing Then
                                            ' Ownership passes to the station, which from now on
                                            ' is found through StationByTcpReader and is skipped
                                            ' by this loop.
                                            aStn.mvarReader = aTcpClient
                                            aStn.StartReading() 'start, background thread reader
                                        Else
                                            ActiveClients.Remove(aTcpClient)
                                            CloseTcpClientConnection(aTcpClient)
                                            aTcpClient = Nothing
                                        End If
                                    End If
                                Else
                                    ' When a station still owned this lost client, the drop is
                                    ' logged on it and its writer is closed too.
                                    If IsNotObject(aStation) = False Then
                                        With aStation
                                            .LogEvent("Connection dropped", True)
                                            .CloseWriter()
                                        End With
                                    End If

                                    ActiveClients.Remove(aTcpClient)
                                    If IsNotObject(aTcpClient) = False Then
                                        CloseTcpClientConnection(aTcpClient)
                                    End If
                                    aTcpClient = Nothing
                                End If
                            End If
                        Next
                    End If
                    tc = Nothing
                    CW.sSleep(400)
                Loop

                ' The loop can only end on shutdown, so full cleanup runs here as well as from
                ' whoever requested it.
                MultiOpMgr.CloseAll()
                listener.Stop()
            Catch ex As Exception
                ' Exceptions raised while shutting down are expected from closing sockets and are
                ' not reported.
                If CWIFMain.IsShuttingDown OrElse
                        (IsMultiUser AndAlso MultiOpMgr.IsShuttingDownMultiop) Then
                Else
                    HandleError(ex)
                End If
            End Try
        End Sub

        ''' <summary>
        ''' While running, each pass gives every remote station one chance to process a
        ''' high-priority message, but only while the log database is active. The thread sleeps only
        ''' when nothing was processed or the database is down, so a backlog drains without pauses.
        ''' </summary>
        Private Sub MessageProcessingThreadHighPriority()
            Dim stn As MultiStation = Nothing
            Dim HaveDoneProcessing As Boolean = False
            Dim win As EntryWindow = Station.EntryWindowFor(1)
            Dim IsDXLogDatabaseIsActive As Boolean

            Try
                Do While CWIFMain.IsShuttingDown = False AndAlso
                       IsMultiUser AndAlso
                       Not MultiOpMgr.IsShuttingDownMultiop
                    HaveDoneProcessing = False
                    IsDXLogDatabaseIsActive = DXLogDatabase.IsDxLogDatabaseActive

                    If IsDXLogDatabaseIsActive Then
                        For Each aIpAddr As String In mCol.Keys
                            If mCol.TryGetValue(aIpAddr, stn) Then
                                If Not stn.IsMyStation Then
                                    If stn.ProcessNextHighPriorityMessage(win) Then
                                        HaveDoneProcessing = True
                                    End If
                                End If
                            End If
                        Next
                    End If

                    If IsDXLogDatabaseIsActive = False OrElse HaveDoneProcessing = False Then
                        CW.sSleep(5)
                    End If
                Loop
            Catch ex As Exception
                HandleError(ex)
            End Try
        End Sub


        ''' <summary>
        ''' Work needs both the log and the packet database active. Each pass logs a warning per
        ''' inactive database and then sleeps, so the warnings repeat on every pass until the
        ''' database returns.
        ''' </summary>
        Private Sub MessageProcessingThreadLowPriority()
            Dim stn As MultiStation = Nothing
            Dim IsAtLeastOneMessageProcessed As Boolean = False
            Dim win As EntryWindow = Station.EntryWindowFor(1)

            Try
                Do While CWIFMain.IsShuttingDown = False AndAlso
                    IsMultiUser AndAlso
                    Not MultiOpMgr.IsShuttingDownMultiop

                    IsAtLeastOneMessageProcessed = False

                    Dim IsDxLogDatabaseIsActiveLocal As Boolean = DXLogDatabase.IsDxLogDatabaseActive
                    Dim IsPacketDatabaseIsActiveLocal As Boolean = PacketDatabase.IsPacketDatabaseActive

                    If IsDxLogDatabaseIsActiveLocal Then
                        If IsPacketDatabaseIsActiveLocal Then
                            For Each aIpAddr As String In mCol.Keys
                                If mCol.TryGetValue(aIpAddr, stn) Then
                                    If Not stn.IsMyStation Then
                                        If stn.ProcessNextLowPriorityMessage(win) Then
                                            IsAtLeastOneMessageProcessed = True
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If

                    If IsDxLogDatabaseIsActiveLocal = False Then
                        CYRETECTracer.Warning("MessageProcessingThreadLowPriority: IsDxLogDatabaseActive is false. Waiting until it comes back online.")
                    End If
                    If IsPacketDatabaseIsActiveLocal = False Then
                        CYRETECTracer.Warning("MessageProcessingThreadLowPriority: IsPacketDatabaseActive is false. Waiting until it comes back online.")
                    End If

                    If IsDxLogDatabaseIsActiveLocal = False OrElse
                       IsPacketDatabaseIsActiveLocal = False OrElse
                       IsAtLeastOneMessageProcessed = False Then
                        CW.sSleep(100)
                    End If
                Loop
            Catch ex As Exception
                HandleError(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Reads the bytes available now in one Read, decodes them as ASCII and strips the DATA__
        ''' and __DATA markers, e.g. "DATA__X%PC2%...__DATA" becomes "X%PC2%...". Returns False only
        ''' when DispatchDataFromString rejects the sender; a null client or an exception returns
        ''' True.
        ''' </summary>
        Private Function DispatchDataFromTcpClient(ByVal tc As TcpClient, ByRef stn As MultiStation) As Boolean
            Dim DataBytes() As Byte = New Byte() {}
            Dim DataString As String = ""
            Dim availableBytes As Integer = 0
            Dim iReturn As Integer

            Try
                If tc Is Nothing Then
                    Return True
                End If
                With tc
                    availableBytes = .Available
                    ReDim DataBytes(availableBytes - 1)
                    iReturn = .GetStream().Read(DataBytes, 0, availableBytes)
                    DataString = Encoding.ASCII.GetString(DataBytes, 0, availableBytes)
                    DataString = DataString.Replace("DATA__", "").Replace("__DATA", "")
                End With

                If DispatchDataFromString(DataString, tc.Client.RemoteEndPoint, stn) = False Then
                    Return False
                End If
            Catch ex As Exception
                HandleError(ex)
                Return True
            End Try
            Return True
        End Function

        ''' <summary>
        ''' The sender's computer name is field 1. An unknown endpoint address first triggers
        ''' CreateOrGetMultiStationForNetBiosName, then the station is looked up again by that name.
        ''' The address it was registered with must equal the endpoint's. Accepted text goes whole
        ''' to entry window 1's DoDataArrival.
        ''' </summary>
        Friend Function DispatchDataFromString(ByVal aStr As String, ByVal endPoint As EndPoint, ByRef stn As MultiStation) As Boolean
            Dim vPort As String()
            Try
                vPort = Split(endPoint.ToString, ":")
                stn = StationForIpAddress(vPort(0))
                Dim msg As String() = Split(aStr, "%")

                ' Shows a message box when neither the address is known nor a name is present; the
                ' result is True even though no station is identified.
                If (stn Is Nothing) And (msg.Count < 2) Then
                    MsgBox("Didn't get full NetBios name: " & aStr)
                    Return True 'since we have no idea who this is from
                End If

                If msg.Count < 2 Then
                    Return True
                End If

                If stn Is Nothing Then 'This is the first post, comes from a remote
                    stn = CreateOrGetMultiStationForNetBiosName(msg(1), FirstToken(endPoint.ToString, ":"), "")
                End If

                ' The name in the message replaces the address match, so a station is accepted
                ' only when that name is in mCol.
                stn = StationNamed(msg(1)) 'now use actual computer name for future processing
                If stn Is Nothing Then
                    Return False
                End If

                ' Parsing and printing the endpoint address gives the same text form as the stored
                ' station address for the comparison below.
                Dim hostName = System.Net.IPAddress.Parse(CType(endPoint, IPEndPoint).Address.ToString).ToString
                If stn Is Nothing Then
                    Station.RaiseNetworkMessageArrived(
                        $"{hostName} tried to connect as Stn {msg(1)}", AppStyles.MultColor)
                    Return False
                ElseIf stn.IPAddress <> hostName Then
                    Station.RaiseNetworkMessageArrived(
                        $"{hostName} tried to connect as Stn {msg(1)}", AppStyles.MultColor)
                    stn.LogEvent($"{hostName} attempted to connect as Station #{msg(1)}", True)
                    stn.CloseWriter()
                    Return False
                End If

                Station.EntryWindowFor(1).DoDataArrival(stn, aStr)
            Catch ex As Exception
                HandleError(ex, "", "aStr = " & aStr & " endPoint = " & endPoint.ToString)
            End Try
            Return True
        End Function

        ''' <summary>
        ''' Always closes the writer. The station is removed only when stations come from
        ''' broadcasts; predefined stations stay so they can be reconnected.
        ''' </summary>
        Friend Sub CloseAndRemoveStation(stn As MultiStation)
            stn.CloseWriter()
            If Not IsPredefinedStations Then 'No reason to remove since can't be deleted
                RemoveByName(stn.ComputerName)
            End If
        End Sub

        ''' <summary>
        ''' True when any remote station is within 0.5 of the active radio frequency, inclusive,
        ''' otherwise False.
        ''' </summary>
        Friend Function IsHelperStation() As Boolean
            Dim c As MultiStation = Nothing
            IsHelperStation = False

            For Each aIpAddr As String In mCol.Keys
                If mCol.TryGetValue(aIpAddr, c) Then
                    If Not c.IsMyStation Then

                        If c.Freq >= Station.ActiveRadio.Frequency - 0.5 And
                            c.Freq <= Station.ActiveRadio.Frequency + 0.5 Then
                            Return True
                        End If
                    End If
                End If
            Next
        End Function

        ''' <summary>
        ''' Raised through the WithEvents field bound to Station; re-sends the full status so peers
        ''' see the new run mode.
        ''' </summary>
        Private Sub stn_Run1Run2Changed() Handles stn.Run1Run2Changed
            SendStatus()
        End Sub

    End Class
End Namespace
