Option Explicit On
Imports System.Text
Imports System.Net.Sockets
Imports System.Threading
Imports System.Net

Namespace AlleRel.Net
<DebuggerDisplay("{ComputerName}")> _
Public Class MultiStation

    '========================================================================================
    'A read and a write connection are aggregated together in the multi-op station object.
    '========================================================================================

    'The read and the write connections are accessed from different threads and so require locking objects to ensure they are accessed safely.

    'Incoming messages are queued here and processed later by DataArrivalProcessing() through the entry window, so the read connection's BeginRead callback thread does not block the GUI.

    'Currently, when a station is closed, the write connection is terminated and the read connection socket object has its EndReceive callback thread aborted.  It would be better to put a mechanism in place where the remote operator is given a chance to disconnect from their network listener port.  It could also notify the other stations of their desired to leave the network.  Doing this would prevent numerous existing problems related to multiple computers listening on the same port after a terminate, and also the situation where the EndReceive callback thread is called with "Arg_PlatformNotSupportedException Cannot cancel a synchronously-completing operation." exception.


    'Variables
    Private mvarIPAddress As String 'ip address of station
    Private mvarWriter As TcpClient
    Friend mvarReader As TcpClient
    Private mvarCQFrequency As Double
    Private mvarPassFrequency As Double
    Private mvarFreq As Double  'frequency
    Private mvarMode As String  'mode
    Private mvarOperator As String  'operator
    Private mvarLast10 As Short
    Private mvarLast100 As Short
    Private mvarIsCallStackTarget As Boolean 'Is this station the STS target
    Private mvarIsRunning As Boolean 'Is this station running
    Private mvarEchoSent As Date  'used for keep alive
    Private mvarEchoReceived As Date  'used for keep alive
    Private mvarLastCQ As Date  'used for tracking when the last CQ
    Private mvarIsAwaitingConfirmation As Boolean 'Used for keep alive
    Private mvarIsPreventReconnectAttempts As Boolean 'used if stations goes away on purpose.
    Private mvarTransmitOnTS As Date
    Private mvarComputerName As String  'computer name
    Private numattempts As Short
    Private mvarSocketIndex As Short
    Private mvarStnRemotePort As Integer
    Private mvarSendIAM As Boolean
    Private ConnectionLog As StringBuilder = Nothing
    Private mvarIsMaster As Boolean = False
    Private mvarStatus As String = String.Empty
    Private tcpClientSyncObject As New Object
    Private connectionLogSyncObject As New Object
    Private mvarIsRemoteRun2 As Boolean

    Public Property Message As String = "" 'last message
    Public Property Port As UInteger = 12070
    Private Property WasConnected As Boolean = False
    Friend Property FailedConnectionAttempts As Object = 0

    Public Property CRCOk As Boolean = True
    Public Property IsResyncInProgress As Boolean = False
    Public Property ResyncStatus As String

    Public Property CheckCount As Integer = 0
    Public Property Ok As Integer = 0
    Public Property Fixed As Integer = 0
    Public Property Failed As Integer = 0
    Private Property ResyncTimePeriods As Integer = 0
    Public Property SoftwareVersion As String = SharedLib.AppVersion()


    ' MULTISTATION OBJECT properties
    Public Property mvarIsBlockStation As Boolean
    Public Property mvarIsForceStationToStopXmit As Boolean
    Public Property mvarIsForceStationToStopXmitCqOnly As Boolean
    Public Property mvarIsRun2Status As Boolean
    Public Property mvarIsBlockMyTxIfOtherTxOnMyBand As Boolean
    Public Property mvarIsBlockMyTxIfOtherTxOnMyBandMode As Boolean
    Public Property IsF1Pressed_multstn As Boolean

    ' MULTISTATION OBJECT read-and-set properties - designed to look like their Run1 and Run2 object access
    Public Property IsBlockStation_multstn() As Boolean
        Get
            Return mvarIsBlockStation
        End Get
        Set(ByVal value As Boolean)
            mvarIsBlockStation = value
        End Set
    End Property
    Public Property IsForceStationToStopXmit_multstn() As Boolean
        Get
            Return mvarIsForceStationToStopXmit
        End Get
        Set(ByVal value As Boolean)
            mvarIsForceStationToStopXmit = value
        End Set
    End Property
    Public Property IsForceStationToStopXmitCqOnly_multstn() As Boolean
        Get
            Return mvarIsForceStationToStopXmitCqOnly
        End Get
        Set(ByVal value As Boolean)
            mvarIsForceStationToStopXmitCqOnly = value
        End Set
    End Property
    Public Property IsRun2Status() As Boolean
        Get
            Return mvarIsRun2Status
        End Get
        Set(ByVal value As Boolean)
            mvarIsRun2Status = value
        End Set
    End Property
    Public Function IsRun1Run2Status() As String
        Return If(IsRun2Status, "2", "1")
    End Function
    Public Property IsBlockMyTxIfOtherTxOnMyBand_multstn() As Boolean
        Get
            Return mvarIsBlockMyTxIfOtherTxOnMyBand
        End Get
        Set(ByVal value As Boolean)
            mvarIsBlockMyTxIfOtherTxOnMyBand = value
        End Set
    End Property
    Public Property IsBlockMyTxIfOtherTxOnMyBandMode_multstn() As Boolean
        Get
            Return mvarIsBlockMyTxIfOtherTxOnMyBandMode
        End Get
        Set(ByVal value As Boolean)
            mvarIsBlockMyTxIfOtherTxOnMyBandMode = value
        End Set
    End Property

    'Properties
    Public Property IsPreventReconnectAttempts() As Boolean
        Get
            IsPreventReconnectAttempts = mvarIsPreventReconnectAttempts
        End Get
        Set(ByVal Value As Boolean)
            mvarIsPreventReconnectAttempts = Value
        End Set
    End Property

    Public Property IsAwaitingConfirmation() As Boolean
        Get
            IsAwaitingConfirmation = mvarIsAwaitingConfirmation
        End Get
        Set(ByVal Value As Boolean)
            mvarIsAwaitingConfirmation = Value
        End Set
    End Property


    Public Property IsRemoteRun2 As Boolean
        Get
            Return mvarIsRemoteRun2
        End Get
        Set(value As Boolean)
            mvarIsRemoteRun2 = value
        End Set
    End Property

    Public Property LastCQ() As Date
        Get
            LastCQ = mvarLastCQ
        End Get
        Set(ByVal Value As Date)
            mvarLastCQ = Value
        End Set
    End Property

    Public Property IsRunning() As Boolean
        Get
            IsRunning = mvarIsRunning
        End Get
        Set(ByVal Value As Boolean)
            mvarIsRunning = Value
        End Set
    End Property

    Public Property IsCallStackTarget() As Boolean
        Get
            IsCallStackTarget = mvarIsCallStackTarget
        End Get
        Set(ByVal Value As Boolean)
            mvarIsCallStackTarget = Value
        End Set
    End Property

    Public Property Operator_Renamed() As String
        Get
            Operator_Renamed = mvarOperator
        End Get
        Set(ByVal Value As String)
            mvarOperator = Value
        End Set
    End Property

    Public Property ComputerName() As String
        Get
            ComputerName = mvarComputerName
        End Get
        Set(ByVal Value As String)
            mvarComputerName = Value
        End Set
    End Property

    Public Property Status As String
        Get
            Return mvarStatus
        End Get
        Set(value As String)
            mvarStatus = value
        End Set
    End Property

    Public Property Last10() As Short
        Get
            Last10 = mvarLast10
        End Get
        Set(ByVal Value As Short)
            mvarLast10 = Value
        End Set
    End Property

    Public Property Last100() As Short
        Get
            Last100 = mvarLast100
        End Get
        Set(ByVal Value As Short)
            mvarLast100 = Value
        End Set
    End Property

    Public Property EchoSent() As Date
        Get
            EchoSent = mvarEchoSent
        End Get
        Set(ByVal Value As Date)
            mvarEchoSent = Value
        End Set
    End Property

    Public Property TransmitOnTS() As Date
        Get
            TransmitOnTS = mvarTransmitOnTS
        End Get
        Set(ByVal Value As Date)
            mvarTransmitOnTS = Value
        End Set
    End Property

    Public Property EchoReceived() As Date
        Get
            EchoReceived = mvarEchoReceived
        End Get
        Set(ByVal Value As Date)
            mvarEchoReceived = Value
        End Set
    End Property

    Public Property PassFrequency() As Double
        Get
            PassFrequency = Math.Abs(mvarPassFrequency)
        End Get
        Set(ByVal Value As Double)
            mvarPassFrequency = Value
        End Set
    End Property

    Public Property Freq() As Double
        Get
            Freq = mvarFreq
        End Get
        Set(ByVal Value As Double)
            mvarFreq = Value
        End Set
    End Property
    Public Property Mode() As String
        Get
            Mode = mvarMode
        End Get
        Set(ByVal Value As String)
            mvarMode = Value
        End Set
    End Property

    Public Property CQFrequency As Double
        Get
            Return mvarCQFrequency
        End Get
        Set(value As Double)
            If (mvarPassFrequency <= 0) AndAlso (mvarCQFrequency > 0) Then
                mvarPassFrequency = -mvarCQFrequency
            End If
            mvarCQFrequency = value
            Me.LastCQ = GMTNow()
        End Set
    End Property

    Public Property SocketIndex() As Short
        Get
            SocketIndex = mvarSocketIndex
        End Get
        Set(ByVal Value As Short)
            mvarSocketIndex = Value
        End Set
    End Property

    Public Property IsSendIAM() As Boolean
        Get
            IsSendIAM = mvarSendIAM
        End Get
        Set(ByVal Value As Boolean)
            mvarSendIAM = Value
        End Set
    End Property

    Public Property StnRemotePort() As Integer
        Get
            StnRemotePort = mvarStnRemotePort
        End Get
        Set(ByVal Value As Integer)
            mvarStnRemotePort = Value
        End Set
    End Property


    Private ReadOnly Property Writer() As TcpClient
        Get
            Writer = mvarWriter
        End Get
    End Property

    Friend ReadOnly Property Reader() As TcpClient
        Get
            Reader = mvarReader
        End Get
    End Property


    Public Property IPAddress() As String
        Get
            IPAddress = mvarIPAddress
        End Get
        Set(ByVal Value As String)
            mvarIPAddress = Value
        End Set
    End Property

    Public Property IsMaster() As Boolean
        Get
            IsMaster = mvarIsMaster
        End Get
        Set(value As Boolean)
            If mvarIsMaster = value Then Return
            ' if this station is this computer, record the setting.
            mvarIsMaster = value
            If Not IsMyStation() Then Return
            SaveCYRETECSetting("IsNetworkMaster", value)
            Station.RaiseMultiUserMasterChanged()
        End Set
    End Property

    Private Sub AsyncConnect(ConnectionState As IAsyncResult)
        If Not IsWriterConnected() Then
            LogEvent("Connection failed", True)
            Me.FailedConnectionAttempts += 1
            If (Me.FailedConnectionAttempts > 2) And Me.IsPreventReconnectAttempts Then
                AlleRelCommon.MultiOpMgr.RemoveByName(Me.ComputerName)
            End If
        Else
            LogEvent("Connected to: " & IPAddress, True)
            FailedConnectionAttempts = 0
            Me.Status = String.Empty
            Exit Sub
        End If

    End Sub
    Private previousIsWriterConnected As Boolean = False
    Public Function IsWriterConnected() As Boolean
        Dim result As Boolean = SharedLib.IsConnected(Me.Writer, True)
        If previousIsWriterConnected <> result Then
            Station.RaiseStationStatusUpdate(Me)
        End If

        previousIsWriterConnected = result
        If Not result Then WasConnected = result
        Return result
    End Function

    Private previousIsReaderConnected As Boolean = False
    Public Function IsReaderConnected() As Boolean
        Dim result As Boolean = SharedLib.IsConnected(Me.Reader, True)
        If previousIsReaderConnected <> result Then
            Station.RaiseStationStatusUpdate(Me)
        End If

        previousIsReaderConnected = result
        If Not result Then WasConnected = result
        Return result
    End Function

    Public Function IsServing() As Boolean
        Return Me.IsReaderConnected()
    End Function

    'exposed methods
    Public Sub New()
        Me.mvarIsRun2Status = IsRun2
        ConnectionLog = New StringBuilder
        receivedMessageQueueHighPriority = New Concurrent.ConcurrentQueue(Of Tuple(Of String, String))
        receivedMessageQueueLowPriority = New Concurrent.ConcurrentQueue(Of Tuple(Of String, String))
        LogEvent("Station object created", True)
    End Sub


    '   ----------------------------
    '   Close the write connection
    '   Set up callback handler for open connection
    '   Test for invalid cases:
    '       No Ip address for station (unconfigured case)
    '       Can't reach address in poll phase
    '           Poll => NetworkUnreachable
    '   ----------------------------

    'New connection initiated by client.  One connection is established on well-known port. Additional two connections are initiated by the server to the client on the contra port.
    Friend Sub OpenWriterConnection()
        Try
            SyncLock tcpClientSyncObject
                CloseWriter()  'close any existing write client connections.

                If IPAddress.Length = 0 Or IPAddress = "0.0.0.0" Then
                    LogEvent("Missing IP Address - Check Computer Names", True)
                    Exit Sub
                End If

                LogEvent("Opening Connection", True)

                'This will be the write connection.  If the other end takes your typed data and sends it into the program code on the other computer they type it on, then the other end is reading data from this connection.
                'Open the write connection.  Respect VPN setting of AddressFamily.
                If AlleRelCommon.N1MMIF.VPNIP Is Nothing Then
                    mvarWriter = New TcpClient(AddressFamily.InterNetwork)
                Else
                    mvarWriter = New TcpClient(AlleRelCommon.N1MMIF.VPNIP.AddressFamily)
                End If

                'Turn on the no delay option (meaning do not use the nagle algorithm, so messages are sent right away instead of being batched up.)
                Writer.NoDelay = True
                Writer.BeginConnect(IPAddress, CInt(Port), New AsyncCallback(AddressOf AsyncConnect), Writer)


                sSleep(10)
                Application.DoEvents()
                If CurrentOperator = "TEST" Then ShowMessage("Sending TCP on " & Writer.Client.LocalEndPoint.ToString)
            End SyncLock

        Catch ex As System.Net.Sockets.SocketException When (ex.SocketErrorCode = SocketError.NetworkUnreachable Or ex.SocketErrorCode = SocketError.HostUnreachable)
            MsgBox("You attempted to connect to " & IPAddress & " which is unreachable from your network.  Correct & retry", MsgBoxStyle.Critical, "Unreachable Host Error")
            Exit Sub

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    Public Function IPandPort() As String

        If Port = 12070 Then
            Return (IPAddress)
        Else
            Return (IPAddress & ":" & Port)
        End If


    End Function

    '   ----------------------------
    '   Close the write connection
    '   ----------------------------
    Public Sub CloseWriter()
        SyncLock tcpClientSyncObject
            LogEvent("Closing Connection", True)

            SharedLib.CloseTcpClientConnection(Writer)
        End SyncLock

    End Sub

    Public Sub CloseReader()
        LogEvent("Closing Connection", True)
        SharedLib.CloseTcpClientConnection(Reader)
    End Sub

    'Return number of this station
    Public Function MyStationNr() As Short
        MyStationNr = MultiOpMgr.MyStationNr
    End Function

    Public Sub SendData(ByRef aStr As String)
        Dim astr2 As String
        Dim ScrPadStr As New System.Text.StringBuilder

        Try
            SyncLock tcpClientSyncObject

                'If we are not connected, then we don't want to waste time here.  We will try again later.
                If IsWriterConnected() = False Then
                    Exit Sub
                End If

                'This is the main method used to send things to the other computer.  You replace the tilde with an exclamation point and add a tilde at the end as a terminator.
                astr2 = ReplaceAll(aStr, "~", "!")
                astr2 = astr2 & "~"
                'Let's give up quick if we are shutting down.
                If IsShuttingDown Then
                    Exit Sub
                End If

                'Here we identify the machine that this data is going to.
                ScrPadStr.Append(Format(MyStationNr(), "00"))
                ScrPadStr.Append("%")
                ScrPadStr.Append(Utility.LocalHostName().ToUpperInvariant())
                ScrPadStr.Append("%")

                'This is the string that we will send.
                ScrPadStr.Append(astr2)


                'Wrap up the data in some markers so we can identify the original message boundaries when multiple messages arrive together in the same packet.
                Dim dataToSend = String.Format("{0}{1}{2}", dataSendBeginMarker, ScrPadStr.ToString(), dataSendEndMarker)


                'Convert the message to send into a format that can be used over the wire.
                Dim SendBuffer() As Byte = UTF8Encoding.UTF8.GetBytes(dataToSend)

                'Check to make sure we are still connected
                If IsWriterConnected() Then
                    'Get the connection that we are going to write writer.  Writer represents the write half of the two connections we maintain for each other computer.
                    Dim s As NetworkStream = Writer.GetStream()   'Write writer

                    If Writer.Client.Connected AndAlso s.CanWrite Then
                        'Write the string out to the output stream.  Wait only for the time we need to copy it out, not for it to be written on the other end.
                        s.BeginWrite(SendBuffer, 0, SendBuffer.Count(), New AsyncCallback(AddressOf WriteCallBack), s)   'Need to make asynchronous to significantly reduce lag.
                        'Trace of network traffic
                        NorveNix.CYRETECTcpClient.TraceAfterWriteIfEnabled(Writer,
                                                                           dataToSend,
                                                                           AddressOf IsNetworkTracingEnabledCheck,
                                                                           AddressOf LogTcpNetworkTraceMessageIfEnabled)

                    End If
                Else
                    CloseWriter()
                End If
            End SyncLock
        Catch ex As IO.IOException
            AlleRelCommon.Station.RaiseNetworkMessageArrived("Timeout sending data to: " & ComputerName & ". Closing connection", System.Drawing.Color.Black)
            LogEvent("********Timeout sending data********", True)
            CloseWriter()
        Catch ex As Exception
            If Err.Number = 340 Then Exit Sub 'ignoring "control array element" error - 340.

            HandleError(ex, "", "Multstation.SendData - " & aStr, "")

        End Try

    End Sub

    Private Sub WriteCallBack(ar As IAsyncResult)
        Dim ns As NetworkStream = CType(ar.AsyncState, NetworkStream)
        Try
            ns.EndWrite(ar)
        Catch ex As IO.IOException
            'We may also want to make sure that the client socket had not yet been disposed too. I think you will have to eventually dispose of the socket, but probably shouldn't do it in the catch block?
            LogEvent("We were not able to finish writing, probably because the other end dropped the connection.", True)
        Catch ex As ObjectDisposedException
            LogEvent("We were not able to finish writing, probably because the other end dropped the connection.", True)
        End Try

    End Sub


    '   ----------------------------
    '   Check to see if the other computers network is transmitting
    '   ----------------------------
    Public Function IsTx() As Boolean
        IsTx = (TransmitOnTS > CDate("1900-01-01"))
    End Function


    '   ----------------------------
    '   Combined formatting function for writing the CQ or Pass frequency
    '   ----------------------------
    Public Function PassOrCQFrequencyString() As String
        Dim frequencyString As String

        frequencyString = Format(CDbl(PassOrCQFrequency()), "0.0")
        If Right(frequencyString, 2) = ".0" Then
            frequencyString = Left(frequencyString, Len(frequencyString) - 2)
        End If

        If Station.ActiveRadio.IsCWMode() Or Station.ActiveRadio.IsSSBMode() Then
            frequencyString = CStr(CInt(frequencyString))
        End If

        Return frequencyString
    End Function

    '   ----------------------------
    '   Combined return of Cq or Pass frequency value
    '   ----------------------------
    Public Function PassOrCQFrequency() As String
        If IsRunning AndAlso CQFrequency <> 0 Then
            Return CStr(CQFrequency)
        Else
            If IsRunning = False AndAlso PassFrequency <> 0 Then
                Return CStr(PassFrequency)
            End If
        End If
        Return CStr(Freq)
    End Function

    '   ----------------------------
    '   ----------------------------
    Public Function IsWorking() As Boolean
        If IsMyStation() Then Return True
        Return DateDiff(DateInterval.Second, EchoReceived, GMTNow()) < 20
    End Function

    '   ----------------------------
    '   
    '   ----------------------------
    Public Function IsMyStation() As Boolean
        Return ComputerName = Utility.LocalHostName()
    End Function

    '   ----------------------------
    '   Return a string of values representing this station status
    '   ----------------------------
    Public Function StatusString() As String

        Dim result As String

        IsRun2Status = IsRun2

        If IsRunning Or DateDiff(DateInterval.Second, Me.LastCQ, GMTNow()) < 60 Then
            result = PctAppend(Format(CDbl(PassOrCQFrequency()) * 100, "0"))
        Else
            result = PctAppend(Format(PassFrequency() * 100, "0"))
            CQFrequency = 0 'no longer on CQ so reset last CQ frequency
        End If
        result = result & PctAppend(Format(Freq * 100, "0"))
        result = result & PctAppend(CShort(IsRunning))
        result = result & PctAppend(Operator_Renamed)
        result = result & PctAppend(CStr(Last10))
        result = result & PctAppend(CStr(Last100))
        result = result & PctAppend(Me.Mode)
        result = result & PctAppend(Station.CurrentContestInstance.OperatorCategory)
        result = result & PctAppend(Station.CurrentContestInstance.TransmitterCategory)
        result = result & PctAppend(DBSupport.CTYDATVersionPrefix(False))
        result = result & PctAppend(SharedLib.AppVersion())
        result = result & PctAppend(CShort(IsBlockStation_multstn))
        result = result & PctAppend(CShort(IsBlockMyTxIfOtherTxOnMyBand_multstn))
        result = result & PctAppend(CShort(IsBlockMyTxIfOtherTxOnMyBandMode_multstn))
        result = result & PctAppend(CShort(IsForceStationToStopXmit_multstn))
        result = result & PctAppend(CShort(IsForceStationToStopXmitCqOnly_multstn))
        result = result & PctAppend(CShort(IsRun2))
        Return result
    End Function

    '   ----------------------------
    '   True if we want to try to reconnect to this computer.
    '   ----------------------------
    Public Function IsReconnectable() As Boolean
        Return Not IsMyStation() AndAlso
            Not IsPreventReconnectAttempts AndAlso
            Not IsWriterConnected()
    End Function


    '   ----------------------------
    '   Send the checksum to a station
    '   ----------------------------
    Public Sub StnCheckSum(ByRef ts As Date, ByRef endts As Date, ByVal NumMinutes As Integer,
                           ResyncAll As Boolean, RescoreRequested As Boolean)

        Dim TimePeriod As Integer
        Dim CheckSumVal As Integer

        ResetResync()
        If NumMinutes = 0 Then
            TimePeriod = 1
        Else
            TimePeriod = NumMinutes
        End If
        ResyncTimePeriods = CInt(DateDiff(DateInterval.Minute, ts, endts) / TimePeriod)

        'Compute a checksum based on station number and number of minutes given.
        CheckSumVal = CInt(ComputeCheckSum(ts, ComputerName, NumMinutes, True))
        MultiOpMgr.SendCheckSum(ts, endts, CheckSumVal, Me.ComputerName, NumMinutes, ResyncAll, RescoreRequested)

    End Sub


    Private Sub ResetResync()
        IsResyncInProgress = True
        ResyncStatus = "Starting"
        CheckCount = 0
        Ok = 0
        Fixed = 0
        Failed = 0

    End Sub

    '   ----------------------------
    '   Return the current status of the Re-Sync with this station
    '   ----------------------------
    Public Function Checked() As String
        If IsMyStation() Then
            ResyncStatus = ""
        Else
            If CheckCount = ResyncTimePeriods Then
                ResyncStatus = "Complete"
                Me.IsResyncInProgress = False
            End If
        End If
        Return CStr(CheckCount) & "/" & CStr(ResyncTimePeriods)
    End Function


    Public Function RunningLabel() As String

        If Me.IsRunning Then
            Return "Run"
        End If
        Return "S&P"
    End Function

    '   ----------------------------
    '   Show the OP column of the GUI if there is no message string.
    '   ----------------------------
    Public Function OpOrMessage() As String
        If Message.Length > 0 Then
            Return Message
        Else
            Return Me.Operator_Renamed
        End If
    End Function

    '   ----------------------------
    '   Try to give a meaningful tooltip for the GUI symbol
    '   ----------------------------
    Public Function Description() As String

        Dim msg As New StringBuilder

        If IsMyStation() Then
            msg.Append(String.Format("Station {0} is this station ({1}) ",
                                     Me.ComputerName,
                                     Me.IPAddress))
        Else
            msg.Append(String.Format("Station {0} IsConnected = {1} to {2} ",
                                     Me.ComputerName,
                                     Me.IsWriterConnected(),
                                     Me.IPAddress))
        End If

        If IsWriterConnected() Then
            msg.Append(String.Format(" from this computer ({0})", Writer.Client.LocalEndPoint))
        End If

        Return msg.ToString()
    End Function

    Friend Sub LogEvent(ByVal aString As String, ByVal ShowInMessageColumn As Boolean, ParamArray args() As Object)
        SyncLock connectionLogSyncObject
            ConnectionLog.Append(vbCrLf)
            ConnectionLog.Append(GMTNow)
            ConnectionLog.Append(" - ")
            If args Is Nothing OrElse args.Length = 0 Then
                ConnectionLog.Append(aString)
            Else
                ConnectionLog.AppendFormat(aString, args)
            End If

            If ShowInMessageColumn = False Then Exit Sub
            If aString.Contains("created") Then Exit Sub
            If aString.Contains("Connected") Then
                Message = ""
                Exit Sub
            End If
            Message = String.Format(aString, args)

        End SyncLock

    End Sub

    Friend Function ConnectionHistory() As String
        SyncLock connectionLogSyncObject
            Return Description() & vbCrLf & "Log: " & vbCrLf & ConnectionLog.ToString
        End SyncLock
    End Function

    'This method processes the raw data coming in from the network as strings containing tildes and a count.
    'The idea is that the InStr function locates a tilde in the string and extracts the preceding characters from the string.
    'Then we take that message, mvarOldStr, and analyze it and queue the message type and its data for DataArrivalProcessing, which actually handles the data.
    Private mvarOldStr As String = String.Empty
    Private dataArrivalQueingSyncObject As New Object

    Public Function DataArrivalQueing(ByRef aStr As String) As Integer

        SyncLock dataArrivalQueingSyncObject
            Dim datatype As String
            Dim datastr As String = ""
            Dim itemp As Integer
            Dim cpname As String

            DataArrivalQueing = 0

            'This string, mvarOldStr, represents the data that came over the network so far.  We add a bit more to the end of it as it is arriving.
            mvarOldStr = mvarOldStr & aStr

            'Let's see if we have reached a tilde in the data we have so far.  The tilde symbol represents the end of a message in our simple protocol.  The first two characters have the length of the message.
            itemp = InStr(mvarOldStr, "~")

            'If the end of message symbol, a tilde is not found, then we return a zero, meaning that we have processed the string and need more data arriving to complete it.
            If itemp = 0 Then
                DataArrivalQueing = 0
                Exit Function
            End If

            'Otherwise, if we have a tilde in the string, we then take out the message up to the tilde.
            datatype = Mid$(mvarOldStr, 3, itemp - 2)

            If mvarOldStr.Length > itemp Then
                mvarOldStr = Mid$(mvarOldStr, itemp + 1)
            Else
                mvarOldStr = ""
            End If

            NextToken(datatype)              'get rid of the length of the message in the first two characters.
            cpname = NextToken(datatype)  'Computer name sending message.

            Multilog(vbCrLf & "DataArrivalQueing", cpname & ">" & Utility.LocalHostName() & "   " & FirstToken(datatype, "~"))

            'Check to see if the netbios name of the station sending the message matches the name in our multi-op station object.  If this is a mismatch, then we will ignore the message.
            'This is an important check, because data from incoming sockets goes into this multi-op station object.  But we could receive data from a remote computer for any other station number.  This check prevents that problem.
            If cpname <> ComputerName Then
                Dim msg As String = "Discarding messages from " & cpname & " arriving on connection for " & ComputerName
                Station.RaiseNetworkMessageArrived(msg, AppStyles.MultColor)

                Exit Function
            End If

            'The next token is the name of the message, the rest is its content.
            datastr = NextToken(datatype).ToUpperInvariant()
            Dim receivedMessage As New Tuple(Of String, String)(datastr, datatype)

            Select Case datastr
                Case "PACKET"
                    receivedMessageQueueLowPriority.Enqueue(receivedMessage)
                    LastSpotReceived = TimeGetTime()
                Case "ADDBLACKLISTCALL", "ADDSPOT", "CHECKSUM", "CLOSEPORT", "CONFIRMED", "CONTESTNAME",
                     "CQFREQ", "DELETEQS", "DELETESPOT", "DISCONNECT_ME", "ECHO", "ECHOREQ", "FILE",
                     "FREQ", "FREQMODE", "FUNCTIONKEY", "IAM", "LASTQAT", "MASTER", "PACKETSTRING",
                     "PASSFREQ", "QSO", "QSODELETE", "QSONRS", "REEDITQSO", "REJECTNR",
                     "REMOVECALLSTACKCALLSIGN", "REQCONTESTNAME", "REQCQFREQ", "REQPASSFREQ",
                     "RESERVENR", "RESETQSONRS", "RESYNCQSO", "SKED", "SKEDD", "SKEDSYNC",
                     "STACKCALL", "STACKANOTHERCALL", "STATUS", "STOPIAM", "TIME", "TALK",
                     "WHOAREU", "XMIT"
                    receivedMessageQueueHighPriority.Enqueue(receivedMessage)
                Case Else
                    Station.RaiseNetworkMessageArrived("Error from Station # " & ComputerName & vbCrLf & datatype, AppStyles.MultColor)
            End Select


            'If we found a tilde, then we know there is more data in the buffer.
            If InStr(mvarOldStr, "~") > 0 Then
                DataArrivalQueing = Len(mvarOldStr)
                Exit Function
            End If

            '===================================================

            DataArrivalQueing = 0

        End SyncLock
    End Function
    Public Function DataArrivalProcessing(datatype As String, datastr As String) As Integer

        DataArrivalProcessing = 0
        Dim str2 As String = datastr  'str2 keeps a copy of the data for reporting in a SQL error message if one should happen.

        Try

            Dim c As Contact

            Dim var As Boolean

            Dim str As String
            Dim txtmsg As String
            Dim cpName As String
            Dim activestatus As String
            Dim testmsg As String
            Dim band As String
            Dim fstr As String
            Dim funstr As String
            Dim drstr As String
            Dim nr As Integer
            Dim a As Integer
            Dim b As Integer
            Dim c1 As Integer
            Dim mycheckSum As Integer
            Dim ts As Date
            Dim endts As Date
            Dim dbcheckSum As Integer
            Dim ResyncAll As Boolean
            Dim RescoreRequested As Boolean
            Dim rbtime As Date
            Dim frequency As Double
            Dim catOp As String
            Dim catXmit As String
            Dim CTYDATData As String
            Dim rqsonr As Integer
            Dim timestr As Date

            Dim ReleaseControl_NotCW As String = "NotCW"
            ReleaseControl(ReleaseControl_NotCW, False)

            If WasConnected = False Then 'did we connect at one time, this will be true if reconnected as well.
                MultiOpMgr.SendLASTQAT(Me) 'send last qtc time to station
                WasConnected = True 'we were connected at one time
            End If

            Select Case datatype
                Case "ADDBLACKLISTCALL"
                    str = NextToken(datastr)
                    AdminDb.LookupTable.DeleteByTypeAndAbbreviation("BADSPOTS", str)
                    AdminDb.LookupTable.InsertInto("BADSPOTS", str, CurrentOperator & " " & CStr(Now))

                Case "ADDSPOT"
                    str = NextToken(datastr)
                    testmsg = NextToken(datastr)
                    band = NextToken(datastr)
                    fstr = NextToken(datastr) '(263)
                    funstr = NextToken(datastr)
                    drstr = NextToken(datastr) '(1)
                    Packet.AddRowForBatchedProcessing(str,
                                                      CDate(testmsg),
                                                     CDbl(band) / 100,
                                                     fstr,
                                                     CDbl(funstr) / 100,
                                                     drstr,
                                                     CBool(NextToken(datastr)),
                                                     False, Nothing, False)

                Case "CHECKSUM"
                    ts = NextToken(datastr)
                    endts = NextToken(datastr)
                    mycheckSum = NextToken(datastr)
                    str = NextToken(datastr) 'call
                    txtmsg = NextToken(datastr) '1
                    dbcheckSum = NextToken(datastr) '(263)
                    ResyncAll = NextToken(datastr)
                    RescoreRequested = NextToken(datastr)
                    If RescoreRequested Then
                        MultiOpMgr.IsRescoreRequested = True
                    End If

                    If IsLogQsAtAllStations = False Then Exit Function
                    Station.RaiseStationStatusUpdate(Me)
                    If txtmsg <> Station.MyCall Then
                        MultiOpMgr.SendMessage(ComputerName & " My callsign " & Station.MyCall & ", yours: " & txtmsg, True)
                    End If

                    b = CInt(ComputeCheckSum(ts, MultiOpMgr.MyStation.ComputerName, dbcheckSum, True))

                    If str <> Station.CurrentContest.Name Then
                        MultiOpMgr.SendMessage(ComputerName & " My contest " & Station.CurrentContest.Name & ", yours: " & str, True)
                        Exit Select
                    End If

                    If ResyncAll Then
                        MultiOpMgr.CheckSums(ts, endts, dbcheckSum, False, False)
                    End If

                    If mycheckSum <> b Then
                        Station.RaiseNetworkMessageArrived("Initiating sync with station " & ComputerName & " at time: " & CStr(ts), System.Drawing.Color.Black)
                        MultiOpMgr.DeleteQsForStation(ts, ComputerName, dbcheckSum)
                        DBSupport.SendQs(ts, ComputerName, dbcheckSum, True)
                    End If


                    MultiOpMgr.SendConfirmation(ComputerName, ts, endts, b, dbcheckSum)

                Case "CLOSEPORT"
                    ' force all computers to disconnect their telnet connections if the 
                    ' master computer presses the shift f5 keys.
                    Dim telnetForm As TelnetClient = Nothing
                    If SharedLib.TryGetFormIfOpen(telnetForm) = False Then Exit Select
                    telnetForm.StopTelnet()

                Case "CONFIRMED"
                    ts = NextToken(datastr)
                    endts = NextToken(datastr)
                    dbcheckSum = NextToken(datastr) '(263)
                    nr = NextToken(datastr) '4 (no of qsos in resync)
                    If ts > endts Then
                        Station.RaiseNetworkMessageArrived("Resync complete, stn " & ComputerName, Color.Black)
                        Me.ResyncStatus = "Resync complete"
                        Station.RaiseResyncCompleted()
                        IsResyncInProgress = False
                        Exit Select
                    End If

                    Me.ResyncStatus = "Syncing " & Format(ts, "yyyy-MM-dd HHmmZ")
                    Me.IsResyncInProgress = True
                    Station.RaiseStationStatusUpdate(Me)
                    a = CInt(ComputeCheckSum(ts, Me.ComputerName, nr, True))  'replace with new way based on total QSOs for timeperiod
                    If dbcheckSum = a Then
                        Me.Ok += 1
                    Else
                        Station.RaiseNetworkMessageArrived("Resync incomplete " & ComputerName & " " & CStr(ts), Color.Black)
                        Me.Failed += 1
                    End If
                    ts = DateAdd(DateInterval.Minute,
                                 nr,
                                 ts)
                    c1 = CInt(ComputeCheckSum(ts, ComputerName, nr, True))  'this gives us the next checksum

                    MultiOpMgr.SendCheckSum(ts, endts, c1, Me.ComputerName, nr, False, False)  'send next checksum
                    CheckCount += 1
                    Station.RaiseStationStatusUpdate(Me)
                Case "CONTESTNAME"
                    ' This section is meant to make sure that the contests 
                    ' loaded on each computer are the same contest. For example, qsoparty and qsoparty.
                    Dim deltok() As Char = {"%"c}
                    Dim networkstationdata() As String = datastr.Split(deltok)
                    Dim networkstationname As String = NextToken(datastr)
                    ContestNameStr = NextToken(datastr)
                    If networkstationdata.Count <> 4 Then
                        'The overall token count in this message has an expected value of 4.
                        ContestSubTypeStr = "Mismatched_Program_Version"
                        Station.RaiseNetworkMessageArrived("Station " & networkstationname & " needs to be updated to the current program version.", Color.Black)
                    Else
                        ContestSubTypeStr = NextToken(datastr)
                    End If


                    If Station.CurrentContestInstance.ContestName = "QSOPARTY" AndAlso
                    ContestNameStr = "QSOPARTY" AndAlso
                    ContestSubTypeStr <> Station.CurrentContestInstance.SubType Then
                        Station.RaiseNetworkMessageArrived("Your QSOParty contest selected state " & Station.CurrentContestInstance.SubType & " but station " & networkstationname & " Is logging with state " & ContestSubTypeStr & ".", Color.Red)
                        Exit Select
                    End If

                    If ContestNameStr <> Station.CurrentContestInstance.ContestName Then
                        Station.RaiseNetworkMessageArrived("Your contest is: " & Station.CurrentContest.Name & " but station " & networkstationname & " Is logging using " & ContestNameStr & ".", Color.Red)
                    End If
                Case "CQFREQ"
                    str = NextToken(datastr)
                    CQFrequency = CDbl(str) / 100
                    PassFrequency = CDbl(str) / 100
                    Station.RaiseStationStatusUpdate(Me)
                    Packet.AddCQLiteralRowAndSpot(CQFrequency, "Station " & ComputerName, CQFrequency, Station.MyCall, True, False)
                Case "DELETEQS"
                    If Me.IsOkToStoreQSO Then
                        ts = NextToken(datastr)
                        cpName = NextToken(datastr)
                        nr = NextToken(datastr)
                        DeleteQsFor(ts, cpName, nr, True)
                        Me.ResyncStatus = "Delete " & Format(ts, "yyyy-MM-dd HHmmZ")
                        Me.Fixed += 1
                    Else
                        Me.PrintIncompatibleVersionMessage()
                    End If
                Case "DELETESPOT"
                    str = NextToken(datastr)
                    band = NextToken(datastr)
                    PacketManager.DeleteSpot(str, CDbl(band) / 100)
                Case "DISCONNECT_ME"
                    MultiOpMgr.CloseAndRemoveStation(Me)
                Case "ECHO"
                    'get rid of first value
                    fstr = NextToken(datastr) 'get the first value
                    fstr = NextToken(datastr) 'get remote computer name

                    If DateDiff(DateInterval.Second,
                                    EchoReceived,
                                    GMTNow) > 15 Then
                        Station.RaiseNetworkStatus()
                    End If

                    EchoReceived = GMTNow()

                Case "ECHOREQ"
                    cpName = NextToken(datastr) 'get computer name sent echo
                    testmsg = NextToken(datastr)
                    SendData("ECHO%" & cpName & "%" & testmsg & "%")

                Case "FILE"
                    str = NextToken(datastr)
                    txtmsg = NextToken(datastr)
                    If Not str.Contains("\") Then
                        str = FilePathMgr.FolderPathUser & "\" & str
                    End If
                    ProcessFileCommand(str, txtmsg)

                Case "FREQ"
                    str = NextToken(datastr)
                    Freq = CDbl(str) / 100
                    Station.RaiseStationStatusUpdate(Me)
                Case "FREQMODE"
                    str = NextToken(datastr)
                    testmsg = NextToken(datastr)
                    funstr = NextToken(datastr)

                    '* * * * * * * * * * * * * * * * 
                    'Some stations have a radio that does not properly change modes when commanded to.  Switch radios when commanded to work with that radio.
                    '* * * * * * * * * * * * * * * * 
                    Select Case Station.MyCall
                        Case "XX1AA", "XX2BB", "XX1CC"
                            Station.leftRadio.MakeActiveRadio()
                            If Station.leftRadio.Frequency * 100 <> CDbl(str) Then
                                Station.leftRadio.SetFrequency(CDbl(str) / 100, False, False, False, True)
                            End If
                            Station.leftRadio.SetMode(testmsg, False, True)

                        Case Else
                            If Station.rightRadio.Mode <> testmsg Then

                                Station.rightRadio.MakeActiveRadio()

                                sSleep(SO2VSwitchover)

                                Station.rightRadio.SetMode(testmsg, False, True)
                                If funstr = "True" Then
                                    sSleep(SO2VSwitchover)
                                    Station.leftRadio.MakeActiveRadio()
                                    sSleep(SO2VSwitchover)
                                End If

                            End If

                            If Station.rightRadio.Frequency * 100 <> CDbl(str) Then

                                Station.rightRadio.SetFrequency(CDbl(str) / 100, False, False, False, True)

                                If funstr = "False" Then
                                    sSleep(SO2VSwitchover)
                                End If

                            End If
                    End Select

                Case "FUNCTIONKEY"
                    str = NextToken(datastr) 'nr
                    funstr = NextToken(datastr) 'fkey
                    ForcedSO2RWindow()
                    Station.RadioFor(Val(str)).MakeActiveRadio()

                    Station.EntryWindowFor(CInt(Val(str))).SetFocus()
                    Station.EntryWindowFor(CInt(Val(str))).CalFrame.Text = funstr
                    funstr = NextToken(datastr)
                    Station.EntryWindowFor(CInt(Val(str))).SendInfo(CShort(Val(funstr)), "")
                Case "IAM"
                    'responding to request and who am I transmission.

                    activestatus = "STOPIAM%"

                    SendData(activestatus)
                Case "LASTQAT"
                    str = NextToken(datastr)
                    rbtime = CDate(str) 'remote qtc time
                    timestr = LastQSOTimeForStation(ComputerName, True)  'this is local qtc
                    If (rbtime > timestr) Then 'if remote greater that local
                        If NumContactsMoreThanZero Then
                            ' only resync when there are qsos. If the log is empty, don't resync.
                            Station.RaiseNetworkMessageArrived("Station #" & ComputerName & " connected has last QSO Time:" & CStr(rbtime), Color.Black)
                            Station.RaiseNetworkMessageArrived("Last QSO time in this log for Station #" & ComputerName & " Is:" & CStr(timestr), Color.Black)
                            Station.RaiseNetworkMessageArrived("Will Re-Sync with Stn# " & ComputerName, Color.Black)
                            StnCheckSum(timestr, GMTNow, 1 + CInt(DateDiff(DateInterval.Minute,
                                                                           timestr,
                                                                           GMTNow)), False, False) 'get all the qsos we are missing
                        Else
                            Station.RaiseNetworkMessageArrived("Auto Re-Sync suppressed because this log Is empty.  Re-sync may be needed with Stn: " & ComputerName, AppStyles.MultColor)
                        End If
                    End If
                    MultiOpMgr.SendAllSkeds()
                Case "MASTER"

                    ' cpName is the name of the master computer
                    cpName = NextToken(datastr)
                    For Each thisStation As MultiStation In MultiOpMgr.StationsAsArray
                        thisStation.IsMaster = (thisStation.ComputerName = cpName)
                    Next
                Case "PACKET"
                    cpName = NextToken(datastr)

                    ' Look for an open TELNET dialog.
                    Dim telnetForm As TelnetClient = Nothing
                    If SharedLib.TryGetFormIfOpen(telnetForm) = False Then Exit Select

                    Dim data As Byte() = System.Text.Encoding.UTF8.GetBytes(cpName)
                    Dim packetlist = cpName.Split(New String() {vbLf}, StringSplitOptions.RemoveEmptyEntries)
                    For Each p In packetlist
                        Dim packetextrainfo = Packet.PacketArrived(p)
                        Call telnetForm.TheNewMessage(0, p, packetextrainfo)
                        ReleaseControl_NotCW = "NotCW"
                        ReleaseControl(ReleaseControl_NotCW, False)
                    Next
                Case "PACKETSTRING"
                    cpName = NextToken(datastr)
                    Dim telnetForm As TelnetClient = Nothing
                    If SharedLib.TryGetFormIfOpen(telnetForm) = False Then Exit Select
                    telnetForm.Output(cpName, True)

                Case "PASSFREQ"
                    str = NextToken(datastr)
                    PassFrequency = CDbl(str) / 100
                    Station.RaiseStationStatusUpdate(Me)

                Case "QSO"
                    If Me.IsOkToStoreQSO Then
                        Dim NetworkSentDebugMode As Boolean = False
                        NewLogQSO(datastr, Me.ComputerName, NetworkSentDebugMode, False, True)
                    Else
                        Me.PrintIncompatibleVersionMessage()
                    End If

                Case "QSODELETE"
                    If Me.IsOkToStoreQSO Then
                        c = New Contact
                        c.CallSign = NextToken(datastr)
                        c.Timestamp = CDate(NextToken(datastr))
                        c.NetBiosName = Me.ComputerName
                        c.IsOriginal = True
                        c.DeleteContactNoPrompt(True, True)
                    Else
                        Me.PrintIncompatibleVersionMessage()
                    End If

                Case "QSONRS"
                    str = NextToken(datastr)     'remote station contest name
                    If str <> Station.CurrentContest.Name Then Exit Select

                    If Allowqsonrupdates = False Then Exit Select
                    For b = 0 To UBound(QSONumbers)
                        rqsonr = CInt(NextToken(datastr))  'qso number from remote partner
                        If rqsonr >= QSONumbers(b) Then QSONumbers(b) = rqsonr  'see if remote higher than me
                    Next b
                    'this segment is to keep all logs in sync so they are all at same qso number
                Case "REEDITQSO"
                    If Me.IsOkToStoreQSO Then
                        BackupLog(String.Format("# {0}: Received Edited QSO from: {1}: {2}",
                                             GMTNow,
                                             ComputerName,
                                             datastr))

                        NewLogQSO(datastr, ComputerName, True, False, True)
                    Else
                        Me.PrintIncompatibleVersionMessage()
                    End If

                Case "REJECTNR"
                    'This will only handle one for now. 2 or more not logged space will mess this up
                    a = NextToken(datastr)
                    If ReservedQSONumber(1) = a Then
                        ReservedQSONumber(1) = 0
                        Station.RaiseRejectedQSONr(1)
                    End If
                    If ReservedQSONumber(2) = a Then
                        ReservedQSONumber(2) = 0
                        Station.RaiseRejectedQSONr(2)
                    End If
                Case "REMOVECALLSTACKCALLSIGN"
                    str = NextToken(datastr)
                    Station.EntryWindowFor(Max(Station.ActiveRadio.RadioNr, 1)).DeleteCallFromCallstack(str)

                Case "REQCONTESTNAME"
                    cpName = NextToken(datastr)
                    testmsg = NextToken(datastr)
                    Dim requestingStation As MultiStation = MultiOpMgr.StationNamed(Me.ComputerName)
                    activestatus = "CONTESTNAME%" & Me.ComputerName & "%" &
                    Station.CurrentContest.Name & "%" &
                    Station.CurrentContestInstance.SubType & "%"
                    requestingStation.SendData(activestatus)

                Case "REQCQFREQ"
                    testmsg = NextToken(datastr)
                    MultiOpMgr.SendCQFrequency(MultiOpMgr.MyCQFrequency())
                    MultiOpMgr.SendFreq(Station.ActiveRadio.SplitFrequency)

                Case "REQPASSFREQ"
                    testmsg = NextToken(datastr)
                    MultiOpMgr.SendPassFrequency(MultiOpMgr.MyPassFrequency())

                Case "RESERVENR"

                    'only handle one for now.  2 not logged will mess this up
                    rqsonr = CInt(NextToken(datastr))  'nr was reserved on another node
                    frequency = CDbl(NextToken(datastr)) / 100
                    If Station.CurrentContest.IsQsoNumbersByBand Then
                        If rqsonr <= QSONumbers(BandIndexFor(frequency)) Then
                            MultiOpMgr.SendQSONrs()
                        Else
                            QSONumbers(BandIndexFor(frequency)) = rqsonr  'set byband
                        End If
                    Else
                        If rqsonr <= MaxQSONr() Then
                            If QSONumbers(BandIndexFor(frequency)) = rqsonr Then
                                Multilog("ReserveNr", "Nr " & CStr(rqsonr) & " reject avoided")

                            Else
                                MultiOpMgr.SendQSONrs()
                            End If
                        Else
                            QSONumbers(BandIndexFor(frequency)) = rqsonr
                        End If
                    End If

                Case "RESETQSONRS"
                    ClearSerialNumbers(False)
                Case "RESYNCQSO"
                    If Me.IsOkToStoreQSO Then
                        BackupLog(String.Format("# {0}: Received Resync QSO from: {1}: {2}",
                                           GMTNow,
                                           ComputerName,
                                           datastr))
                        NewLogQSO(datastr, ComputerName, False, True, True)
                    Else
                        Me.PrintIncompatibleVersionMessage()
                    End If

                Case "SKED"
                    MultiOpMgr.WriteUpdateSked(datastr)
                Case "SKEDD"
                    MultiOpMgr.DeleteSkeds()
                Case "SKEDSYNC"
                    MultiOpMgr.SendAllSkeds()
                Case "STACKCALL"
                    c = SetNewContact(datastr & PctAppend(ComputerName))
                    Station.Stack.StackContact(c)

                Case "STACKANOTHERCALL"
                    testmsg = NextToken(datastr)
                    Station.EntryWindowFor(Max(Station.ActiveRadio.RadioNr, 1)).PartnerStackAnother(testmsg)

                Case "STATUS"
                    PassFrequency = CDbl(NextToken(datastr)) / 100
                    Freq = CDbl(NextToken(datastr)) / 100
                    IsRunning = NextToken(datastr)
                    Operator_Renamed = NextToken(datastr)
                    Last10 = CShort(NextToken(datastr))
                    Last100 = CShort(NextToken(datastr))
                    Me.Mode = NextToken(datastr)
                    catOp = NextToken(datastr)
                    catXmit = NextToken(datastr)
                    CTYDATData = NextToken(datastr)
                    ' Keep track of the program version running on each station.
                    Me.SoftwareVersion = NextToken(datastr)

                    IsBlockStation_multstn = NextToken(datastr)
                    IsBlockMyTxIfOtherTxOnMyBand_multstn = NextToken(datastr)
                    IsBlockMyTxIfOtherTxOnMyBandMode_multstn = NextToken(datastr)
                    IsForceStationToStopXmit_multstn = NextToken(datastr)
                    IsForceStationToStopXmitCqOnly_multstn = NextToken(datastr)
                    IsRun2Status = NextToken(datastr)


                    Static errorWasDisplayed As Boolean = False
                    If (errorWasDisplayed = False) Then
                        If (catOp <> Station.CurrentContestInstance.OperatorCategory) Or
                        (catXmit <> Station.CurrentContestInstance.TransmitterCategory) Then
                            If DBSupport.FirstContactTS = #1/1/1900# And Me.IsMaster = True Then
                                Station.CurrentContestInstance.OperatorCategory = catOp
                                Station.CurrentContestInstance.TransmitterCategory = catXmit
                                Station.CurrentContestInstance.ToRow(False)
                                Station.RaiseNetworkMessageArrived("Operator category or Transmitter category changed to match master station: " & ComputerName, System.Drawing.Color.Black)
                            Else
                                errorWasDisplayed = True
                                Station.RaiseNetworkMessageArrived("The OPERATOR CATEGORY or TRANSMITTER CATEGORY for Station " & ComputerName & " is different than this station. This must be corrected.", AppStyles.MultColor)
                            End If
                        End If

                        ' add the network program version check here for all stations.
                        If Me.SoftwareVersion <> SharedLib.AppVersion() Then
                            Station.RaiseNetworkMessageArrived(String.Format("This program version: {0}, Computer: {1} program version: {2}. These must be the same for proper program operation", SharedLib.AppVersion(), Me.ComputerName, Me.SoftwareVersion), AppStyles.MultColor)
                        End If

                        Dim myCty As New CountryClass
                        myCty.FindCountry("VERSION")
                        If CTYDATData <> myCty.CountryPrefix Then
                            Station.RaiseNetworkMessageArrived("wl_cty.dat version for this station is " & myCty.CountryPrefix & ", the version for " & Me.ComputerName & " is " & CTYDATData & " make sure the current wl_cty.dat is loaded on each computer. Scores may not match if this is not done.", System.Drawing.Color.Black)
                        End If
                    End If

                    If Len(Me.Mode) <> 2 Then
                        Me.Mode = "??"
                    End If

                    If IsRunning = True Then LastCQ = GMTNow()
                    Station.RaiseStationStatusUpdate(Me)

                Case "STOPIAM"
                    'responding to request and who am I transmission.
                    IsSendIAM = False


                Case "TIME"
                    testmsg = NextToken(datastr)
                    Dim gmt As Date = GMTNow()
                    Dim local As Date = DateAndTime.Now
                    Dim diff As Long = DateAndTime.DateDiff(DateInterval.Second, gmt, CDate(testmsg))
                    If Math.Abs(diff) > 1 Then 'seconds of difference, so as not to bother when there's 1, hopefully from rounding.
                        If IsRunningAsAdmin() Then
                            Dim adjustedNow As Date = DateAdd(DateInterval.Second, DateAndTime.DateDiff(DateInterval.Second, gmt, local), CDate(testmsg))
                            DateAndTime.Today = adjustedNow
                            DateAndTime.TimeOfDay = adjustedNow
                            Dim msg As String = String.Format("Time was off by {0} s from master station. Time has been synced.", diff)
                            LogEvent(msg, False, Nothing)
                            Station.RaiseNetworkMessageArrived(msg, ForeColorFor(AppStyles.GridMainColor))
                        Else
                            Static admin_warning_displayed As Boolean = False
                            If Not admin_warning_displayed Then
                                LogEvent("Time off by {0} s from master station. No admin, can't sync.", False, diff)
                                Station.RaiseNetworkMessageArrived(String.Format("Time off by {0} s. Not running as admin, can't synchronize time.  Set the time or reopen the program and run as admin", diff), AppStyles.MultColor)
                                admin_warning_displayed = True
                            End If
                        End If
                    End If
                Case "TALK"  'displays a message in message center
                    ' Look for the string the remote computer is sending.
                    ' If it is found, then play the sound with a matching pattern.
                    txtmsg = NextToken(datastr)
                    If txtmsg.Contains("needs assistance") = True Then
                        If IsFilePathValid(FilePathMgr.FolderPathApplicationWav & "\" & FilePathMgr.Assist_wav.FileName) Then
                            ShowMessage(txtmsg, AppStyles.MultColor)
                        Else
                            Station.RaiseNetworkMessageArrived("Needs assistance file " & FilePathMgr.Assist_wav.FileName & " is missing.", AppStyles.MultColor)
                        End If
                    ElseIf txtmsg.Contains(" My callsign") = True Then
                        Station.RaiseNetworkMessageArrived(txtmsg, AppStyles.MultColor)
                    ElseIf txtmsg.Contains(" My contest") = True Then
                        Station.RaiseNetworkMessageArrived(txtmsg, AppStyles.MultColor)
                    ElseIf txtmsg.Contains("Passing ") = True Then
                        Station.RaiseTalkMessageArrived(txtmsg, AppStyles.MultColor)
                        Station.RaiseMessageArrived(txtmsg, AppStyles.MultColor)
                    Else
                        Station.RaiseTalkMessageArrived(txtmsg, AppStyles.MultColor)
                    End If

                Case "WHOAREU"
                    SendData("IAM% " & MyStationNr() & "%")
                    MultiOpMgr.SendEchoReq()
                    MultiOpMgr.SendFreq(Station.ActiveRadio.Frequency)
                    MultiOpMgr.SendLASTQAT(Me) 'send remote last qtc info 4.0.8
                    EchoReceived = GMTNow
                    Station.RaiseNetworkStatus()
                Case "XMIT"
                    var = CBool(NextToken(datastr)) 'Toggle
                    str = NextToken(datastr) 'Message (?)
                    If var Then
                        Message = str
                    Else
                        Message = ""
                    End If

                    IsRemoteRun2 = NextToken(datastr)
                    IsF1Pressed_multstn = NextToken(datastr)

                    Static isSendingHaltedByOtherStation As Boolean = False
                    ' is the other operator asking me to stop transmitting, and am I Tx-ing? Can check for band/mode conflict here if desired.
                    If CBool(NextToken(datastr)) AndAlso MultiOpMgr.MyStation.IsTx Then
                        My.Forms.EntryWindow.StopSending(False, True)
                        ShowStatus("Sending halted by " & mvarOperator & " on stn " & mvarComputerName, True, True, 1, False)
                        isSendingHaltedByOtherStation = True
                    ElseIf var Then
                        TransmitOnTS = GMTNowMsec()

                        MultiOpMgr.RecheckIsSendingProhibited()
                    Else
                        TransmitOnTS = CDate("1900-01-01")
                        Dim isAnotherStationSendingShown As Boolean = Station.EntryWindowFor(1).ToolStripStatusLabel1.Text.Contains(Station.EntryWindowFor(1)("ANOTHERSTASEND"))
                        If isSendingHaltedByOtherStation OrElse isAnotherStationSendingShown Then
                            Select Case True
                                Case Station.CurrentContestInstance.IsSingleOp(), Station.CurrentContestInstance.IsMultiOne()
                                    ShowStatus("", False, False, 1, False)
                                    isSendingHaltedByOtherStation = False
                                Case Station.CurrentContestInstance.IsMultiTwo()
                                    If IsRemoteRun2 = IsRun2 Then
                                        ShowStatus("", False, False, 1, False)
                                        isSendingHaltedByOtherStation = False
                                    End If
                                Case Else
                                    If BandFor(Station.ActiveRadio.SplitFrequency) = BandFor(Freq) Then
                                        ShowStatus("", False, False, 1, False)
                                        isSendingHaltedByOtherStation = False
                                    End If
                            End Select
                        End If
                    End If
                    Station.RaiseNetworkStatus()
                Case Else
                    Station.RaiseNetworkMessageArrived("Error from Station # " & ComputerName & ":" & vbCrLf & datastr, AppStyles.MultColor)

            End Select

            EchoReceived = GMTNow() ' btw, if we received it then they are not inactive.
            c = Nothing
        Catch ex As ObjectDisposedException
            LogError("MultiStation DataArrivalProcessing ObjectDisposedException caught - Stn: " & ComputerName & ", datatype= " & datatype & ", datastr = " & str2, "", False)
        Catch ex As Exception
            HandleError(ex, "", "MultiStation DataArrivalProcessing - Stn: " & ComputerName & ", datatype= " & datatype & ", datastr = " & str2, "")
        End Try
    End Function

    Private Function IsOkToStoreQSO() As Boolean

        If SoftwareVersion <> SharedLib.AppVersion() Then
            Return False ' not the same version of program.
        End If

        If ContestNameStr = "STARTING" Then
            ' queries the program when it sets up the network. These tests will fail
            ' during that one instance. This will not affect the running of the program.
            Return True ' starting up, first time.
        End If

        If Station.CurrentContestInstance.ContestName = "QSOPARTY" AndAlso
            ContestNameStr = "QSOPARTY" AndAlso
            ContestSubTypeStr <> Station.CurrentContestInstance.SubType Then
            Return False ' must have matching QSO party state
        End If

        If ContestNameStr <> Station.CurrentContestInstance.ContestName Then
            Return False ' must have match contest names
        End If

        Return True ' can store qso

    End Function

    Private Sub ProcessFileCommand(ByVal FileName As String, ByVal FileContents As String)
        Dim targetPath As String
        Select Case True
            Case FileName.Contains(FilePathMgr.Wl_cty_Dat.FileName)
                'set the cty.dat file
                targetPath = ResolveUserFilePath(FileName, FilePathMgr.Wl_cty_Dat.FileName)
                If targetPath Is Nothing Then Exit Select
                IO.File.WriteAllText(targetPath, FileContents)
                LoadCtyData(True)

            Case FileName.Contains(FilePathMgr.Master_Scp.FileName)

                'set the master.scp file
                targetPath = ResolveUserFilePath(FileName, FilePathMgr.Master_Scp.FileName)
                If targetPath Is Nothing Then Exit Select
                IO.File.WriteAllText(targetPath, FileContents)
                MasterDtaCallsArray.GetInstance().InitializeData()

        End Select
    End Sub

    Private Function ResolveUserFilePath(ByVal FileName As String, ByVal expectedName As String) As String
        Dim root As String = If(String.IsNullOrEmpty(FilePathMgr.FolderPathUser), Environment.CurrentDirectory, FilePathMgr.FolderPathUser)
        Dim baseFolder As String = IO.Path.GetFullPath(root).TrimEnd(IO.Path.DirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
        Dim fullPath As String = IO.Path.GetFullPath(If(IO.Path.IsPathRooted(FileName), FileName, IO.Path.Combine(baseFolder, FileName)))
        If Not fullPath.StartsWith(baseFolder, StringComparison.OrdinalIgnoreCase) Then Return Nothing
        If Not String.Equals(IO.Path.GetFileName(fullPath), expectedName, StringComparison.OrdinalIgnoreCase) Then Return Nothing
        Return fullPath
    End Function


    Private Sub PrintIncompatibleVersionMessage()
        Station.RaiseNetworkMessageArrived("Database QSO operation from a networked computer canceled due to program version or contest name.", System.Drawing.Color.Red)
    End Sub

    Private Sub ForceStopNetworking()
        ' This sequence is to reset the MULTI OP STATUS and MESSAGE window to empty
        Dim rcode As Int32 = WM_CLOSE
        IsMultiUser = False

        GenericInvoker(Station.EntryWindowFor(1), "StartStopMultiUserMode")
        SaveCYRETECSetting("MultiOp Mode", IsMultiUser)

        ' Now close it with a WM_CLOSE message
        Dim hWindow As IntPtr = FindWindowContaining("Network Status", False)
        If hWindow <> Nothing Then SafeNativeMethods.SendMessage(hWindow, CType(rcode, UInt32), Nothing, Nothing)
    End Sub


    ' <summary>
    ' Dispatched one instruction off the queue of instructions from other computers, if available, and if not currently
    ' transmitting data.  Returns True if there are more items queued
    ' </summary>
    Private receivedMessageQueueHighPriority As Concurrent.ConcurrentQueue(Of Tuple(Of String, String)) = Nothing
    Private receivedMessageQueueLowPriority As Concurrent.ConcurrentQueue(Of Tuple(Of String, String)) = Nothing
    Private queueLengthLastCheckTime As Date = Date.MinValue
    Private ContestNameStr As String = "STARTING"
    Private ContestSubTypeStr As String = "STARTING"
    Friend Function ProcessNextHighPriorityMessage(ew As EntryWindow) As Boolean
        Dim currentMessage As Tuple(Of String, String) = Nothing
        If IsReadyToProcessInvokeCalls(ew) AndAlso
           receivedMessageQueueHighPriority.TryDequeue(currentMessage) Then
            Dim ReleaseControl_NotCW As String = "NotCW"
            ReleaseControl(ReleaseControl_NotCW, False)
            ew.DataArrivalProcessingInvoke(Me, currentMessage.Item1, currentMessage.Item2)
        End If
        Return Not receivedMessageQueueHighPriority.IsEmpty
    End Function
    ' <summary>
    ' Dispatched one instruction off the queue of instructions from other computers, if available, and if not currently
    ' transmitting data.  Returns True if there are more items queued
    ' </summary>
    Friend Function ProcessNextLowPriorityMessage(ew As EntryWindow) As Boolean
        Dim currentMessage As Tuple(Of String, String) = Nothing
        If IsReadyToProcessInvokeCalls(ew) AndAlso
           receivedMessageQueueLowPriority.TryDequeue(currentMessage) Then
            Dim ReleaseControl_NotCW As String = "NotCW"
            ReleaseControl(ReleaseControl_NotCW, False)
            ew.DataArrivalProcessingInvoke(Me, currentMessage.Item1, currentMessage.Item2)
        End If
        Return Not receivedMessageQueueLowPriority.IsEmpty
    End Function

    '   ----------------------------
    '   Start the Async TCP read.
    '   Close the read connection.
    '   Check for empty connection
    '   Create a callback thread
    '   ----------------------------

    'Starts the process of reading from the other end of this connection.
    Public Sub StartReading()
        Try
            'Let's see if we're already reading from this connection.
            If IsReaderConnected() Then
                'If we are making it this far, we found an open port and are ready to communicate.
                Dim s As NetworkStream = Reader.GetStream

                If (s.CanRead) Then
                    Try

                        'Here we allocate a buffer that represents the data we are reading over the network.
                        Dim ro As New ReadStateObject 'reusable object used to receive arrying packets
                        Dim readers(Reader.ReceiveBufferSize) As Byte
                        ro.buffer = readers

                        'In this method, AddressOf ReadCallback, we are requesting the network code to call ReadCallback when data arrives on our connection.
                        'This is how the data gets to ReadCallback where we process it.
                        s.BeginRead(readers, 0, readers.Count(), New AsyncCallback(AddressOf ReadCallback), ro)
                    Catch ex As System.IO.IOException
                        LogEvent("MultiStation.StartReading() IOException not able to BeginRead, probably because the other end dropped the connection.", True)
                        Exit Sub
                    Catch ex As ObjectDisposedException
                        LogEvent("MultiStation.StartReading() ObjectDisposedException not able to BeginRead, probably because the other end dropped the connection.", True)
                    End Try
                End If
            End If
        Catch ex As System.ObjectDisposedException
            Exit Sub
        End Try

    End Sub

    '   ----------------------------
    '   This is a Callback for the Read Data.
    '   Additional callbacks occur in the Queing handlers
    '   ----------------------------
    Private Sub ReadCallback(ByVal result As IAsyncResult)
        Dim bytesRead As Integer = 0

        Try

            'Here is where we handle the network data that was received by the TCP/IP stack.  The result variable contains the data to be read.

            'Check to see if reader is still connected.
            If IsReaderConnected() Then

                Dim s As NetworkStream = Reader.GetStream
                If (s.CanRead) Then
                    Try
                        'The data that arrived is available through the state object of the parameter.  Reads the data from the stream to the buffer and returns the number of bytes read.
                        bytesRead = s.EndRead(result)
                    Catch ex As System.IO.IOException
                        LogEvent("MultiStation.ReadCallback() IOException not able to finish reading, probably because the other end dropped the connection.", True)
                        Exit Sub
                    Catch ex As ObjectDisposedException
                        LogEvent("MultiStation.ReadCallback() ObjectDisposedException not able to finish reading, probably because the other end dropped the connection.", True)
                    End Try

                    'This represents the case where there were no bytes read.  This is what happens when the connection is closed.  We can leave, and we are not notified.
                    If bytesRead = Nothing Then
                        LogEvent("MultiStation.ReadCallback() not able to finish reading, connection has been closed.", True)
                        Exit Sub
                    End If

                    Dim rs As ReadStateObject = CType(result.AsyncState, ReadStateObject) 'cast the held ro class to a usable state class.

                    'Convert the data to a string that we can use.
                    Dim readText As String = System.Text.UTF8Encoding.UTF8.GetString(rs.buffer, 0, bytesRead) 'convert the byte to string here.
                    rs.sb.Append(readText)

                    ' -- A simplified list of read convenience methods and the underlying TcpClient methods they call
                    '========================================================================================
                    'MultiStation.StartReading() [Once Only]
                    '   TcpClient.GetStream()
                    '   NetworkStream.BeginRead(readers, 0, readers.count, ReadCallback, ro)
                    '========================================================================================
                    'Invoked on the ThreadPool thread when a network stream has become available
                    'MultiStation.ReadCallback()
                    '   NetworkStream.EndRead()
                    '   <If initial marker found, Hand processing over to another thread and start the next BeginRead>
                    '   NetworkStream.BeginRead(readers, 0, readers.count, ReadCallback, rs)
                    '   NetworkStream.EndRead()
                    NorveNix.CYRETECTcpClient.TraceAfterReadIfEnabled(Reader,
                                                                     readText,
                                                                      AddressOf IsNetworkTracingEnabledCheck,
                                                                      AddressOf LogTcpNetworkTraceMessageIfEnabled)


                    If bytesRead >= Reader.ReceiveBufferSize Then
                        LogError(ComputerName & ": TCP Rx Buffer overrun", True, False)
                        Station.RaiseNetworkMessageArrived(ComputerName & ": TCP Rx Buffer overrun", AppStyles.MultColor)
                    End If

                    Dim testStr As String = rs.sb.ToString

                    If testStr.StartsWith(dataSendBeginMarker) AndAlso testStr.EndsWith(dataSendEndMarker) Then
                        Dim StationNumber As MultiStation = Nothing
                        testStr = testStr.Replace(dataSendBeginMarker, "").Replace(dataSendEndMarker, "")
                        MultiOpMgr.DispatchDataFromString(testStr, Reader.Client.RemoteEndPoint, StationNumber)

                        Dim rsPlaceholder As New ReadStateObject

                        Dim readers(Reader.ReceiveBufferSize) As Byte
                        rsPlaceholder.buffer = readers

                        s.BeginRead(readers, 0, readers.Length, New AsyncCallback(AddressOf ReadCallback), rsPlaceholder)

                    Else
                        '4.2.20
                        'We can handle this better into byte streams, tcp, and wifi.
                        s.BeginRead(rs.buffer, 0, rs.buffer.Length, New AsyncCallback(AddressOf ReadCallback), rs)
                    End If

                End If
            End If

        Catch ex As System.ObjectDisposedException
            Exit Sub
        End Try
    End Sub

    Private Class ReadStateObject
        Public buffer() As Byte
        Public sb As New StringBuilder
    End Class

    Friend Const dataSendBeginMarker As String = "DATA__"
    Friend Const dataSendEndMarker As String = "__DATA"

    'This represents the band associated with the frequency in my frequency variable freq.
    Public Function Band() As Single
        Band = BandFor(Freq)
    End Function


End Class

End Namespace
