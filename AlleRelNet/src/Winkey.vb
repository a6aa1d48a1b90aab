Option Explicit On

Imports System.IO
Imports System.IO.Ports
Imports System.Threading

Namespace AlleRel.Net
Public Class Winkey
    Inherits CYRETECObject

    'Winkey public command data
    Private Const WPM_DEFAULT As Integer = 18
    Private Const ASCII_SP As Integer = 32 'ascii for space
    Private Const ASCII_BS As Integer = 8   'ascii for backspace
    Private Const ASCII_ES As Integer = 27  'ascii for Escape
    Private Const ASCII_CR As Integer = 13  'ascii for Carriage return
    Private Const ASCII_DE As Integer = 127 'ascii for Delete
    Private Const MIN_ASCI As Integer = 43    'only limited ASCII chars defined in Winkey
    Private Const MAX_ASCII As Integer = 90
    Private Const K_NULL As Integer = 0      '&O0 '  <nul>
    Private Const PUNC_COM As Integer = 44    '<comma>
    Private Const PRO_BT As Integer = 45   ' <prosigns>
    Private Const PUNC_PER As Integer = 46   '<period>
    Private Const PRO_DN As Integer = 47   '<DN>
    Private Const PRO_KN As Integer = 58     '":" <KN>
    Private Const PRO_BTT As Integer = 59   'BTT
    Private Const PRO_AR As Integer = 60     '<AR>
    Private Const PRO_NEW As Integer = 61     '<=>
    Private Const PRO_SK As Integer = 62      '>
    Private Const PUNC_QUE As Integer = 63   '?
    Private Const PRO_AS As Integer = 64      '<AS>  wait
    Private Const ADMIN_CMD As Integer = K_NULL
    Private Const FREQ_CMD As Integer = 1
    Private Const SPEED_CMD As Integer = 2
    Private Const WEIGHT_CMD As Integer = 3
    Private Const LEADTAIL_CMD As Integer = 4
    Private Const WPMRANGE_CMD As Integer = 5
    Private Const PAUSE_CMD As Integer = 6
    Private Const GETPOT_CMD As Integer = 7
    Private Const BACKSP_CMD As Integer = 8
    Private Const PINCFG_CMD As Integer = 9
    Private Const CLRBUF_CMD As Integer = 10
    Private Const KEYIMM_CMD As Integer = 11
    Private Const HSCW_CMD As Integer = 12
    Private Const SETFARNS_CMD As Integer = 13
    Private Const MODE_CMD As Integer = 14
    Private Const DFLTS_CMD As Integer = 15
    Private Const XTND_CMD As Integer = 16
    Private Const KCOMP_CMD As Integer = 17
    Private Const SAMPADJ_CMD As Integer = 18
    Private Const NULLIMM_CMD As Integer = 19
    Private Const DIRECTKEY_CMD As Integer = 20
    Private Const GETSTAT_CMD As Integer = 21
    Private Const POINTER_CMD As Integer = 22
    Private Const DUTY_CMD As Integer = 23


    Private Const FIRST_BUF_CMD As Integer = 24 'Begin of Buffered commands
    Private Const BUFPTT_CMD As Integer = &H18
    Private Const BUFKEY_CMD As Integer = &H19
    Private Const WAIT_CMD As Integer = &H1A
    Private Const MERGE_CMD As Integer = &H1B
    Private Const BUFSPEED_CMD As Integer = &H1C
    Private Const BUFHSCW_CMD As Integer = &H1D  'End of buffered commands

    Private Const CANCEL_SPEED As Integer = &H1E
    Private Const NULLBUF_CMD As Integer = &H1F
    Private Const CMD_TBL_END As Integer = 31
    Private Const KWAIT As Integer = 16
    Private Const KTUNE As Integer = 132
    Private Const KBUSY As Integer = 67
    Private Const BREAKIN As Integer = 2
    Private Const XOFF As Integer = 1
    Private Const ADMIN_CAL As Integer = 0
    Private Const ADMIN_RESET As Integer = 1
    Private Const ADMIN_OPEN As Integer = 2
    Private Const ADMIN_CLOSE As Integer = 3
    Private Const ADMIN_ECHO As Integer = 4
    Private Const ADMIN_A2DPDL As Integer = 5
    Private Const ADMIN_A2DPOT As Integer = 6
    Private Const ADMIN_STATE As Integer = 7
    Private Const ADMIN_DEBUG As Integer = 8
    Private Const ADMIN_RETCAL As Integer = 9
    Private Const ADMIN_LOADDEFAULTS As Integer = 15  '&O17 '15
    Private Const ADMIN_RTTY As Integer = 19
    Private Const ADMIN_WK3 As Integer = 20
    Private Const ADMIN_MINOR_VER As Integer = 23
    Private Const PTR_RESET As Integer = 0
    Private Const PTR_SETOVR As Integer = 1
    Private Const PTR_SETINS As Integer = 2
    Private Const PTR_ADDNULLS As Integer = 3


    'local variable(s) to hold property value(s)
    Private WithEvents UDP As UDPClass

    ' CommPort is public, so the port can be closed/opened from outside
    Public Property CommPort As SafeSerialPort
    Public Property CWIntObj As CWInt
    Public Property WinkeyInitiatedStop As Boolean = False

    Public Property NextChar As String
    Public Property EchoStr As String
    Public Property CallBeingSent As String
    Public Property SendString As String
    Public Property CallBegin As Integer
    Public Property MinSpeed As Integer
    Public Property Rev As Integer
    Public Property SpeedRange As Integer
    Public Property ReversePaddles As Boolean
    Public Property LeadTime As Integer
    Public Property TailTime As Integer
    Public Property CharExtension As Integer
    Public Property KeyComp As Integer
    Public Property HangTime As Integer
    Public Property PosCount As Integer
    Public Property IsSendingCall As Boolean
    ''' <summary>
    ''' Shared fields are common to every Winkey instance: this lock, ManualSpeed,
    ''' PaddleCWBeingSent, buffspeed and the chunk limits.
    ''' </summary>
    Shared Winkeysyncobject As New Object
    Private Shared ManualSpeed As Integer   'Value of speedpot unmodified by independent sidefone setting
    Dim Leftover As String
    Dim HasGottenFirstSpeed As Boolean
    Shared PaddleCWBeingSent As Boolean
    Dim WinkeySuspend As Boolean
    Dim WinkeySuspendedMessage As String
    ''' <summary>
    ''' MaxWinkeyChars bounds how many buffer slots one sendCW pass fills.
    ''' </summary>
    Shared MaxWinkeyChars As Integer = 51, DefaultWinkeyChars As Integer = 31
    Dim IsKeepAlive As Boolean = False
    Public Sub SetManualSpeed(ByVal aSpeed As Integer)

        ManualSpeed = aSpeed

    End Sub
    Public ReadOnly Property GetManualSpeed As Integer
        Get
            Return ManualSpeed

        End Get

    End Property


    Sub New()

        UDP = CWIFMain.UDPListener

    End Sub
    ''' <summary>
    ''' Sets the serial line to 1200 baud, 8 data bits, no parity and 2 stop bits. A single received
    ''' byte is enough to raise DataReceived.
    ''' </summary>
    Private Sub InitComm()


        With CommPort
            .BaudRate = 1200
            .Parity = Parity.None
            .DataBits = 8
            .StopBits = StopBits.Two
            .ReceivedBytesThreshold = 1
            .DtrEnable = True
        End With

    End Sub
    ''' <summary>
    ''' Opens the port and sends the host-open command. Setup continues in HandleData when the
    ''' revision byte comes back, not here.
    ''' </summary>
    Public Sub init(PortNumber As Integer, Optional CloseFirst As Boolean = False)
        Try

            If Not CWIntObj.IsWinkey Then Exit Sub

            CW.Revision = 0
            CW.Minor_Version = 0
            IsSendingCall = False
            CommPort = CWIntObj.CommPort

            ' Closing first and waiting a second gives the driver time to release the port before
            ' it is reopened.
            If CloseFirst Then
                CommPort.Close()
                CWIFMain.UDPListener.PortOpenChgd(PortNumber, False)
                CW.sSleep(1000)
            End If

            ' DTR and RTS are dropped before reopening. InitComm raises DTR again before the open.
            CommPort.DtrEnable = False
            CommPort.RtsEnable = False


            CommPort.Encoding = System.Text.Encoding.UTF8
            If CommPort.IsOpen Then
                CommPort.Close()
                CWIFMain.UDPListener.PortOpenChgd(PortNumber, False)
            End If

            CW.sSleep(600)
            If Not CWIFMain.SerialPortExists(CommPort.PortName) Then Exit Sub

            InitComm()

            If Not CommPort.IsOpen Then
                Try
                    CommPort.OpenWithRetry()

                Catch UnauthorizedAccessException As UnauthorizedAccessException

                    ' After a failed open the port is closed, and one retry follows a 1 s wait. If
                    ' the retry also fails, the first exception's message is shown.
                    If CommPort.IsOpen Then
                        CommPort.Close()
                        CWIFMain.UDPListener.PortOpenChgd(PortNumber, False)
                    End If

                    CW.sSleep(1000)
                    If Not CommPort.IsOpen Then
                        Try
                            CommPort.OpenWithRetry()
                        Catch UnauthorizedAccessException2 As UnauthorizedAccessException
                            MsgBox(UnauthorizedAccessException.Message, MsgBoxStyle.Critical, "Winkey Open Error")
                            Exit Sub
                        End Try

                    End If
                Catch IOException As IOException
                    MsgBox(IOException.Message & vbNewLine & vbNewLine &
                        "Reboot, or try reconnecting your Winkey USB cable, then open/close configururer.", MsgBoxStyle.Critical, "Winkey Open Error")
                    Exit Sub

                End Try

                CWIFMain.UDPListener.PortOpenChgd(PortNumber, True)
            End If

            ' Revision 1 only marks the port as opened. HandleData replaces it with the revision
            ' the keyer reports.
            CW.Revision = 1

            CWIntObj.PortMgr.IsOpen = CommPort.IsOpen
            CWIFMain.UDPListener.PortOpenChgd(PortNumber, CommPort.IsOpen)


            CW.sSleep(400)
            Wait(500)  'Allow port to open before sending Winkey Initialize command

            'Send_init command
            PutInt(ADMIN_CMD)
            PutInt(ADMIN_OPEN)

            ' Keep-alives are allowed only after host mode has been requested.
            IsKeepAlive = True

        Catch UnauthorizedAccessException As UnauthorizedAccessException

            MsgBox("The Winkey can not be accessed. Try restarting CYRETEC Logger or rebooting your computer", MsgBoxStyle.Exclamation)

            Exit Sub

        Catch IOException As IOException
            For Each s In SafeSerialPort.GetPortNames
                LogError("Winkey.init port " & s & " found")
            Next
            HandleError(IOException, CommPort.PortName)

            Exit Sub


        Catch ex As Exception

            HandleError(ex, CommPort.PortName)

        End Try

    End Sub

    ''' <summary>
    ''' Called once the revision is known. Each setup step is separated by a 200 ms wait.
    ''' </summary>
    Public Sub init2()

        Try

            Rev = CW.Revision
            CWIntObj.RaiseWinkeyVersionEvent(Rev)
            Wait(200) ' # initialize keyer chip to "host mode" and set up paddle mode.

            SetMode()
            Wait(200)
            MinSpeed = 10
            SpeedRange = 45
            SetPaddleSpeed(MinSpeed, SpeedRange)
            Wait(200)
            EchoStr = ""
            SetSidetone()
            Wait(200)
            ' Radio 1 must be set before SetPinConfig, because the pin value depends on it.
            CWIntObj.RadioNr = 1
            SetPinConfig()
            Wait(200)

            SetLeadTail()
            Wait(200)
            SetCharExtension()
            SetkeyComp()

            SetWeight()
            ' The reply comes back as a speed-pot byte (128..191) and sets ManualSpeed.
            GetPot() ' Preload Pot reading

            SetRTTYParameters()

            PaddleCWBeingSent = False
            CWIntObj.RaiseSendWinkeySpeed()

        Catch IOException As IOException
            For Each s In SafeSerialPort.GetPortNames
                LogError("Winkey.init2 port " & s & " found")
            Next

            HandleError(IOException, CommPort.PortName)
            Exit Sub
        Catch ex As Exception
            If CWIFMain.IsShuttingDown Then
                Exit Sub
            End If
            HandleError(ex, CommPort.PortName)
        End Try

    End Sub



    Public Sub GetPot()


        SyncLock Winkeysyncobject


            PutInt(GETPOT_CMD)


        End SyncLock

    End Sub

    ''' <summary>
    ''' The 15 bytes after the command are positional, and only the tone frequency comes from
    ''' settings. Reordering them moves values into other settings.
    ''' </summary>
    Public Sub LoadDefaults()
        PutInt(ADMIN_CMD)
        PutInt(ADMIN_LOADDEFAULTS)
        PutInt(0)
        PutInt(20)
        PutInt(CWIntObj.WinkeyToneFreq)
        PutInt(50)
        PutInt(0)
        PutInt(0)
        PutInt(16)
        PutInt(32)
        PutInt(0)
        PutInt(0)
        PutInt(18)
        PutInt(50)
        PutInt(50)
        PutInt(0)
        PutInt(127)
    End Sub

    Public Sub SetLeadTail()


        PutInt(LEADTAIL_CMD)
        PutInt(LeadTime)
        PutInt(TailTime)
    End Sub
    Public Sub SetCharExtension()

        PutInt(XTND_CMD)
        PutInt(CharExtension)
    End Sub
    Public Sub SetkeyComp()

        PutInt(KCOMP_CMD)
        PutInt(KeyComp)
    End Sub
    Public Sub SetPaddleSpeed(Minspd As Integer, Range As Integer)
        PutInt(WPMRANGE_CMD)
        PutInt(Minspd)
        PutInt(Range)


        If CWIntObj.IsWinkeyTwoLeadPot Then
            PutInt(127) 'this says the second Winkey pot controls paddle speed
        Else
            PutInt(255) 'this says the second Winkey pot is ignored
        End If

    End Sub

    Public Sub term()

        If TypeName(CommPort) = "Nothing" Then Exit Sub

        ' Host close is written before Close, because PutInt writes nothing once the port is
        ' closed.
        If CommPort.IsOpen Then
            PutInt(ADMIN_CMD)
            PutInt(ADMIN_CLOSE)
            Try
                CommPort.Close()
            Catch UnauthorizedAccessException As UnauthorizedAccessException
            End Try
            Try
                CWIFMain.UDPListener.PortOpenChgd(PortNum, False)
            Catch UnauthorizedAccessException As UnauthorizedAccessException

            End Try

        End If

    End Sub

    Public Sub PutInt(aNum As Integer)

        Dim sendbuf As String
        ' CByte is evaluated before the Try. A value outside 0..255 throws OverflowException to
        ' the caller instead of being logged here.
        Dim byt() As Byte = {CByte(aNum)}

        If CWIFMain.IsShuttingDown Then
            Exit Sub
        End If

        If TypeName(CommPort) = "Nothing" Then       'When a tab is selected before the port is set up, it comes to here.

            LogError("CommPort set to null in Winkey.PutInt. PortNum = " & PortNum)
            Exit Sub
        End If

        Try
            If Not CommPort.IsOpen Then Exit Sub
            CommPort.Write(byt, 0, 1)
            ' Bytes outside printable ASCII are shown as <hex> in the port monitor.
            If aNum < ASCII_SP Or aNum > 126 Then
                sendbuf = "<" & Hex(aNum) & ">"
                CWIntObj.PortMgr.RaisePortWrite(sendbuf)
                If CWIntObj.PortMgr.IsLogging Then
                    LogError("Written: " & sendbuf, CommPort.PortName)
                End If
            Else
                CWIntObj.PortMgr.RaisePortWrite(Chr(aNum))
                If CWIntObj.PortMgr.IsLogging Then
                    LogError("Written: " & CHex(aNum), CommPort.PortName)
                End If
            End If

        Catch IOException As IOException
            LogError("Winkey PutInt IOException")

            For Each s In SafeSerialPort.GetPortNames
                LogError("Winkey.PutInt port " & s & " found")
            Next

        Catch ex As TimeoutException
            ShowStatus("Winkey Timed Out")

            LogError("Winkey.PutInt timed out port = " & CommPort.PortName)

        Catch ex3 As UnauthorizedAccessException
            ShowStatus("Winkey serial port could not be accessed. Already being used by another application ?")

            LogError("Winkey.PutInt unauthorized access, port = " & CommPort.PortName)

        Catch ex2 As Exception
            HandleError(ex2)
        End Try

    End Sub
    Public Sub PutChar(aStr As String)
        Dim sendbuf As String

        Dim sendStr As String = aStr
        'this adjusts for the differences in the keycode sent by CYRETEC vs that expected by Winkey
        Dim useaStr As String = aStr
        Try

            If Not CommPort.IsOpen Then Exit Sub
            ' In CW mode "_" becomes backspace and "]" becomes ">", the PRO_SK byte. A ">" in
            ' message text never reaches here, because sendCW consumes it as a speed marker. The
            ' log shows the unmapped text.
            If Not CWIntObj.IsWinkeyRTTYEnabled Then
                Select Case sendStr
                    Case "_" : useaStr = Chr(ASCII_BS) 'backspace
                    Case "]" : useaStr = ">"
                End Select
            End If

            CommPort.Write(useaStr)

            ' Asc reads only the first character, so a whole call is classified by its first
            ' letter. An empty string throws and ends in the general handler.
            If Asc(aStr) < ASCII_SP Or Asc(aStr) > 126 Then
                sendbuf = "<" & Hex(Asc(aStr)) & ">"
                CWIntObj.PortMgr.RaisePortWrite(sendbuf)
                If CWIntObj.PortMgr.IsLogging Then
                    LogError("Written: " & sendbuf, CommPort.PortName)
                End If
            Else
                CWIntObj.PortMgr.RaisePortWrite(aStr)
                If CWIntObj.PortMgr.IsLogging Then
                    LogError("Written: " & aStr, CommPort.PortName)
                End If

            End If


        Catch IOException As IOException
            LogError("Winkey PutChar IOException")

            For Each s In SafeSerialPort.GetPortNames
                LogError("Winkey.PutChar port " & s & " found")
            Next

        Catch ex3 As UnauthorizedAccessException
            ShowStatus("Winkey serial port could not be accessed. Already being used by another application ?")

            LogError("Winkey.PutChar unauthorized access, port = " & CommPort.PortName)

        Catch ex2 As Exception
            HandleError(ex2, CommPort.PortName)


        End Try

    End Sub
    Public Function HandleData(byt() As Byte, num_bytes As Short) As Integer
        Dim input_byte As Integer = 0
        Dim j As Integer = 0
        Dim inp As Integer

        For i As Short = 0 To num_bytes - 1
            inp = byt(i)
            If Waiting_For_Minor_Version Then    'This executes when minor version is expected as a result of sending an Admin command
                'Probable minor version output includes maybe a noisy character or two followed by our minor version

                Dim cand_min_ver As Integer
                ' Replies in this state are reduced mod 50 and accepted when the result is 0..29
                ' or 32..49; 30 and 31 are rejected. Example: byte 55 gives minor version 5, while
                ' byte 80 gives 30 and is skipped. Once a value is accepted, the rest of the batch
                ' is dropped and 0 is returned.
                cand_min_ver = byt(i) Mod 50

                If cand_min_ver <> CANCEL_SPEED AndAlso cand_min_ver <> NULLBUF_CMD Then
                    If cand_min_ver >= 0 AndAlso cand_min_ver <= BUFHSCW_CMD OrElse cand_min_ver >= ASCII_SP AndAlso cand_min_ver <= 49 Then 'Note it will not match the stats and permissible port config commands 0x20 .. 0x2F
                        CW.Minor_Version = inp Mod 50
                        Waiting_For_Minor_Version = False
                        minorTimer.Stop()
                        init2()
                        CW.SetIsWinkeyInitComplete(True)
                        Return j

                    End If
                End If
            End If
            ' Bytes 4..31 are revision replies to host-open. Only the last one in a batch is kept,
            ' and it is acted on after the loop.
            Select Case inp
                Case 4 To 31
                    input_byte = byt(i)
                Case 38, 60, 62
                    'Winkey Noop. Other poorly documented states, if they exist, will appear as <5F>, <3C>, <3E>
                Case ASCII_SP To ASCII_DE
                    HandleChar(byt(i))
                    IsCharBeenSent = True
                Case 192 To 223

                    ' Status and speed-pot bytes carry their value in the low six bits, and And 63
                    ' strips the marker bits. Example: 196 (&HC4) gives status 4, and 138 (&H8A)
                    ' gives pot offset 10.
                    HandleStatus(CType((byt(i) And 63), Byte))
                Case 128 To 191

                    HandleSpeedPot(CType((byt(i) And 63), Byte))
                Case Else

            End Select
        Next

        ' A revision of 31 or more with no minor version yet asks the keyer for it. If no reply
        ' arrives, the 2-second timer finishes initialization. Otherwise setup runs now.
        If input_byte >= 4 And input_byte <= 31 Then
            CW.Revision = input_byte
            If CW.Revision >= 31 AndAlso CW.Minor_Version = 0 Then
                Waiting_For_Minor_Version = True
                minorTimer.Interval = 2000 ' 2 seconds
                minorTimer.Start()

                PutInt(ADMIN_CMD)
                PutInt(ADMIN_MINOR_VER)
            Else
                init2()
                ' Below revision 23, each sendCW pass is limited to 31 buffer slots instead of 51.
                If CW.Revision < 23 Then MaxWinkeyChars = DefaultWinkeyChars
                CW.SetIsWinkeyInitComplete(True)
            End If


        Else
            ' Without a revision byte, the last byte of the batch is returned. With one, 0 is
            ' returned.
            j = byt(num_bytes - 1)
        End If

        Return j

    End Function
    Private WithEvents minorTimer As New Timers.Timer
    Private SetSecondPort As Boolean = False

    ''' <summary>
    ''' Runs on a timer thread when no minor-version reply came within 2 seconds. It assumes minor
    ''' version 10 and completes initialization.
    ''' </summary>
    Private Sub minorTimer_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs) Handles minorTimer.Elapsed


        minorTimer.Stop()
        Waiting_For_Minor_Version = False
        CW.Minor_Version = 10
        init2()

        CW.SetIsWinkeyInitComplete(True)


    End Sub
    Dim IsCharBeenSent As Boolean

    ''' <summary>
    ''' Status bits used here: 2 is paddle break-in, 1 is XOFF (keyer buffer filling), and 4 is
    ''' treated as the keyer busy sending.
    ''' </summary>
    Private Sub HandleStatus(ByVal byt As Byte)

        ' Break-in abandons the current message. Host state and the keyer buffer are cleared, so
        ' anything not yet keyed is lost.
        If (byt And BREAKIN) Then
            'paddle CW is being sent, even though no CW has been echoed yet

            PaddleCWBeingSent = True
            If WinkeyInitiatedStop Then
                WinkeyInitiatedStop = False
            End If

            If IsSending Then
                IsSending = False

                CallBeingSent = ""
                EchoStr = ""

                SyncLock Winkeysyncobject
                    PutInt(CLRBUF_CMD)
                End SyncLock
                CWIntObj.RaiseStoppedSending()

            ElseIf CWIntObj.IndependentPot Then
                SetPaddleWPM(ManualSpeed)
            End If

            CWIntObj.RaisePaddleInterrupt()

            Exit Sub

        End If
        ' This is the first status after paddle CW ends. A message parked by sendCW while the
        ' paddle was in use starts now. IsSending must be True before sendCW is called, or its
        ' loop exits at once.
        If PaddleCWBeingSent Then
            WinkeyInitiatedStop = True
            IsSending = False ' IsSending might never get set from Winkey Status byte
            PaddleCWBeingSent = False

            If WinkeySuspend Then             'If we are in hardware wait mode reset the Winkey condition because paddle CW now over
                SendString = WinkeySuspendedMessage
                IsSending = True
                sendCW("")
                WinkeySuspendedMessage = ""
                Exit Sub
            End If



        Else        'We don't need any of the below  if we have just handled a paddle input to send CW
            PaddleCWBeingSent = False
            If WinkeySuspend Then             'We also go here if happened to send CW and complete it without also sending PaddleCW as it all happened together
                SendString = WinkeySuspendedMessage
                IsSending = True
                sendCW("")
                WinkeySuspendedMessage = ""
            End If

            ' Once the buffer is out of XOFF and at least one character has been echoed, the next
            ' piece of Leftover is queued. The first 9 characters go now and the rest waits for a
            ' later status. Example: with 20 left, characters 1..9 are sent and 10..20 are kept.
            If (byt And XOFF) = 0 And IsCharBeenSent Then    'Test if XON buffer empty, and character is finished transmitting
                If Len(Leftover) > 0 Then

                    ' A piece made only of "<" and ">" markers gets a "|" appended, so PutChar
                    ' writes at least one character after the speed commands.
                    If IsJustASpeedChange(Leftover) Then Leftover = Leftover & "|"
                    ' sendCW ignores its argument and reads CW.GetCWToSend, so the piece must be
                    ' stored there first. Initial False appends to the keyer buffer without
                    ' clearing it or resetting the speed.
                    CW.SetCWToSend(Left(Leftover, 9))  '8 send left and 1 spacer
                    SendString = CW.GetCWToSend
                    sendCW(Left(Leftover, 9), False)  '8 send left and 1 spacer
                    Leftover = Mid(Leftover, 10)
                    Exit Sub
                End If
            End If

            If (byt And 4) = 0 AndAlso IsSending Then
                IsSending = False
                If CWIntObj.IndependentPot Then SetPaddleWPM(ManualSpeed)

                CWIntObj.RaiseStoppedSending()
            End If
            If (byt And 4) <> 0 Then
                IsSending = True
            End If
            ' MaxWinkeyChars is only lowered here and this class never raises it back to 51. Being
            ' Shared, the change affects every instance.
            If (byt And XOFF) <> 0 Then
                MaxWinkeyChars = DefaultWinkeyChars

            End If
        End If
    End Sub
    ''' <summary>
    ''' Also returns True for an empty string.
    ''' </summary>
    Private Function IsJustASpeedChange(aString As String)
        Dim ASCIIstring As String
        For x As Integer = 1 To Len(aString)
            ASCIIstring = Mid(aString, x, 1)
            If ASCIIstring <> ">" And ASCIIstring <> "<" Then
                Return False
            End If
        Next
        Return True
    End Function
    Private Sub HandleChar(ByVal byt As Byte)
        Dim char_in As String
        char_in = Chr(byt)

        CWIntObj.RaiseSentCharacter(char_in)

        EchoStr = EchoStr & char_in
        ' With no call to watch, the echo is discarded so EchoStr does not grow.
        If Len(CWIntObj.CallToSend) = 0 Then
            EchoStr = ""
        Else


            ' The call counts as finished once its whole text appears in the echo, compared
            ' case-sensitively.
            If InStr(EchoStr, CWIntObj.CallToSend, CompareMethod.Binary) Then
                CWIntObj.RaiseCallFinished()
                CWIntObj.CallSent = CallBeingSent
                CallBeingSent = ""
                EchoStr = ""
            End If
        End If

    End Sub
    Private Shared buffspeed As Integer
    Private Sub HandleSpeedPot(ByVal byt As Byte)

        If CWIntObj.IgnoreWinkeyPot Then Exit Sub
        ManualSpeed = byt
        ' Example: pot offset 10 with MinSpeed 10 gives 20 WPM.
        ManualSpeed = ManualSpeed + MinSpeed
        ' With an independent pot, the knob sets paddle speed directly, but not while a message is
        ' sending.
        If CWIntObj.IndependentPot Then
            If Not IsSending Then
                SetPaddleWPM(ManualSpeed)
            End If

        Else
            CWIntObj.RaiseWinkeyManualSpeed(ManualSpeed)

        End If

    End Sub
    Dim Waiting_For_Minor_Version As Boolean = False
    Public Sub sendCW(aString As String, Optional Initial As Boolean = True)  'set to false when continuing to send after hardware wait


        Try

            ' Messages are dropped silently until initialization has completed.
            If Not CW.IsWinkeyInitComplete Then Exit Sub

            If Initial Then
                ' While paddle CW is in progress, the message is parked. HandleStatus starts it
                ' when the paddle status clears.
                If PaddleCWBeingSent Then  'Monitor conditions and send to winkey only when doing CW
                    WinkeySuspend = True
                    WinkeySuspendedMessage = aString
                    Exit Sub
                End If


                ' buffspeed is the base that the "<" and ">" markers step from. It is Shared
                ' across instances.
                buffspeed = CWIntObj.wpm
                ' A new message replaces whatever is still queued, both in the keyer and in
                ' Leftover.
                If Not CWIntObj.IsWinkeyRTTYEnabled Then ClearBuf()
                PutInt(POINTER_CMD)
                PutInt(PTR_RESET)
                PutInt(POINTER_CMD)
                PutInt(PTR_ADDNULLS)
                PutInt(0)

                IsCharBeenSent = False              'Flag used in processing end of words AKA XON in Winkey word

                If Not CWIntObj.IsWinkeyRTTYEnabled Then SetBufWPM(buffspeed)


                If PermPinCfg <> CurPinCfg Then  'Might already be set good
                    SetPinConfig()
                End If
                SetRTTYParameters()
            End If

            WinkeySuspend = False   'Indicate either that have just started sending from Winkey Suspended condition, and no longer need to test
            'initializes the position in the string
            pos = 1
            PosCount = 1
            CallBegin = -1
            Dim WinkWPM As Integer = CWIntObj.wpm
            ' The text sent always comes from CW.GetCWToSend, so the argument and SendString are
            ' overwritten. It is re-read on each pass because substitutions rewrite it.
            aString = SendString
            aString = CW.GetCWToSend
            Dim FirstASCII As String
            IsKeepAlive = False
            SyncLock Winkeysyncobject   ' this prevents other threads from manipulating data in our loop

                ' PosCount counts keyer buffer slots used: one per character and two per speed
                ' command. Text beyond the limit becomes Leftover.
                While (pos <= Len(aString)) And (PosCount < MaxWinkeyChars)
                    aString = CW.GetCWToSend

                    Dim ASCIIstring As String
                    ASCIIstring = Mid(aString, pos, 1)
                    FirstASCII = UCase(ASCIIstring)
                    ' IsSending is cleared on break-in, and the loop stops writing as soon as that
                    ' happens.
                    If Not IsSending Then Exit While
                    Select Case FirstASCII
                        Case "!"  'replace with call
                            EchoStr = ""
                            ' The call is written as a unit only when it starts the buffer, so
                            ' CallChanged can find it at CallBegin and overwrite it.
                            If Len(CWIntObj.CallToSend) > 0 And PosCount = 1 Then
                                IsSendingCall = True
                                PutChar(CWIntObj.CallToSend)
                                If CallBegin < 0 Then
                                    CallBegin = PosCount
                                End If
                                PosCount = PosCount + Len(CWIntObj.CallToSend)
                                If PosCount + 4 > MaxWinkeyChars Then Exit While          'A call is long (Buffer size for Winkey)
                                CallBeingSent = CWIntObj.CallToSend
                                ' Calls shorter than 4 characters are padded with nulls to 4
                                ' slots. A correction that grows the call up to 4 characters then
                                ' overwrites nulls instead of the following text. Example: "K1A"
                                ' takes slots 1..3 plus one null, and PosCount becomes 5.
                                If Len(CWIntObj.CallToSend) < 4 Then
                                    PutInt(POINTER_CMD)
                                    PutInt(PTR_ADDNULLS)
                                    PutInt(4 - Len(CWIntObj.CallToSend))
                                    PosCount = PosCount + (4 - Len(CWIntObj.CallToSend))

                                End If


                            ElseIf Len(CWIntObj.CallToSend) > 0 Then
                                aString = Replace(aString, "!", CWIntObj.CallToSend, 1, -1, CompareMethod.Binary)

                                CW.SetCWToSend(aString)
                                If Left(aString, 1) <> "<" And Left(aString, 1) <> ">" Then
                                    If Len(CWIntObj.CallToSend) >= pos Then
                                        pos = pos - 1       'Make it go around loop again to find the command, exposing prosigns in call if any
                                    ElseIf logthenpop_invoke = True Then
                                        pos = pos - 1
                                        logthenpop_invoke = False
                                    Else
                                        pos = pos + Len(CWIntObj.CallToSend) - 2
                                    End If
                                Else
                                    pos -= 1
                                End If
                            End If
                        Case "#"  'replace with number

                            ' All "#" are replaced at once. Stepping pos back makes the loop read
                            ' the first substituted character at the same position.
                            aString = Replace(aString, "#", CW.CutNumbers(CWIntObj.CutNumberStyle, CWIntObj.NumToSend, CWIntObj.IsLeadingZeroFilled), 1, -1, CompareMethod.Binary)
                            CW.SetCWToSend(aString)
                            pos -= 1
                        Case "*" 'replace with my call

                            aString = Replace(aString, "*", CWIntObj.MyCall, 1, -1, CompareMethod.Binary)
                            CW.SetCWToSend(aString)
                            pos -= 1

                        Case ">"  'So ">"  ">" will change speed twice
                            If PosCount > MaxWinkeyChars Then Exit While

                            ' Each marker moves the speed by 2 WPM, and a run of markers is merged
                            ' into one command. Example: buffspeed 30 with ">>" gives 28, then 26,
                            ' and a single command for 26 that costs two slots.
                            buffspeed -= 2
                            If Mid(aString, pos + 1, 1) <> ">" Then          'A following ">" is neither sent nor counted
                                SetBufWPM(buffspeed)
                                PosCount += 2
                            End If
                        Case "<"  'So "<" "<" will change speed twice
                            If PosCount > MaxWinkeyChars Then Exit While

                            buffspeed += 2
                            If Mid(aString, pos + 1, 1) <> "<" Then          'A following "<" is neither sent nor counted
                                SetBufWPM(buffspeed)
                                PosCount += 2
                            End If

                        Case Else
                            PutChar(FirstASCII)
                            PosCount += 1
                    End Select
                    pos += 1
                    aString = CW.GetCWToSend
                End While

                If Len(aString) >= pos Then

                    Leftover = Mid(aString, pos)
                End If

                pos = 9999

                ' A message of only "!" with no call writes nothing, so no busy status will end
                ' it. The stop is raised here instead.
                If Len(CWIntObj.CallToSend) = 0 And aString = "!" Then
                    IsSending = False
                    CWIntObj.RaiseStoppedSending()
                End If

            End SyncLock
            IsKeepAlive = True
            CWIntObj.RaiseMessageCompleted()    'Message as sent

        Catch ex As Exception
            HandleError(ex, CommPort.PortName)

        End Try

    End Sub

    Public Sub SetBufPTT(aOnOff As Boolean, aDisablePttPin As Boolean)
        'On = sets up a buffer for PTTing on at the start of a CW transmission
        If CW.IsWinkeyInitComplete Then
            If CWIntObj.IsWinkeyRTTYEnabled Then Exit Sub
            SyncLock Winkeysyncobject
                If aDisablePttPin Then
                    ' Clearing bit 0 turns PTT off. Example: PermPinCfg 7 gives 6, and on revision
                    ' 20 or later with HangTime 2 it becomes 38.
                    Dim pinValue As Integer = (PermPinCfg And &HE)   'PTT bit off
                    If CW.Revision >= 20 Then 'for winkey3
                        pinValue += (HangTime * &H10)
                    End If
                    PutInt(PINCFG_CMD)
                    PutInt(pinValue) ' turn off PTT Pin
                End If

                Dim OnOff As Integer = 1
                If aOnOff = False Then OnOff = 0
                PutInt(BUFPTT_CMD)
                PutInt(OnOff)
                ' After buffered PTT is turned off, the permanent pin configuration is restored
                ' 100 ms later.
                If aOnOff = False Then
                    CW.sSleep(100)
                    PutInt(PINCFG_CMD)
                    PutInt(PermPinCfg) ' restore pin config
                End If

            End SyncLock
        End If
    End Sub
    Public Sub SetBufWPM(ByVal anInteger As Integer)

        If CW.IsWinkeyInitComplete = False Then Exit Sub

        If anInteger <= 0 Then
            Exit Sub
        End If
        SyncLock Winkeysyncobject
            PutInt(BUFSPEED_CMD)
            PutInt(anInteger)
        End SyncLock

    End Sub

    Public Sub SetWPM(ByVal anInteger As Integer)

        If anInteger <= 0 Then
            Exit Sub
        End If
        ' With an independent pot, host speed applies only while a message is sending and never
        ' during paddle CW, so the knob keeps control of paddle speed.
        If CWIntObj.IndependentPot AndAlso PaddleCWBeingSent Then
            Exit Sub
        End If
        If CWIntObj.IndependentPot AndAlso Not IsSending Then Exit Sub
        SyncLock Winkeysyncobject
            PutInt(SPEED_CMD)
            PutInt(anInteger)


        End SyncLock

    End Sub
    Public Sub SetPaddleWPM(ByVal anInteger As Integer)   'Need to separate this from Internal speed

        If anInteger <= 0 Then
            Exit Sub
        End If


        SyncLock Winkeysyncobject
            PutInt(SPEED_CMD)
            PutInt(anInteger)


        End SyncLock

    End Sub
    Public Sub HostClose()
        PutInt(ADMIN_CMD)
        PutInt(ADMIN_CLOSE)

    End Sub
    Public Sub SetSpeed()

    End Sub
    Public Sub CancelWPM()
        SyncLock Winkeysyncobject


            PutInt(CANCEL_SPEED)
        End SyncLock

    End Sub
    Private Sub SetMode(Optional anOption As Integer = 0)

        PutInt(MODE_CMD)
        ' extend is 1 unless contest word spacing is 7.
        Dim extend As Integer = If(CWIntObj.ContestWordSpacing = 7, 0, 1) 'first char extend off?

        Dim mode1 As Integer = If(CWIntObj.IsWinkeyAutospace, 2, 0)   'autospace 2 on
        Dim mode2 As Integer = If(ReversePaddles, &H8, 0)              'paddle reverse

        ' Example: keying mode 0, autospace on, reversed paddles and word spacing 7 give 0 + 8 + 4
        ' + 2 + 0 = 14.
        PutInt(CWIntObj.WinkeyKeyingMode + mode2 + 4 + mode1 + extend + anOption)


    End Sub
    Public Sub StoppedSending()

        CallBeingSent = ""
        EchoStr = ""
        PutInt(POINTER_CMD)
        PutInt(PTR_RESET)

        SetWPM(ManualSpeed)

        CWIntObj.RaiseStoppedSending()

    End Sub

    Public Sub StopSending(Optional raise As Boolean = True)
        If Not CW.IsWinkeyInitComplete Then Exit Sub

        'DO NOT USE this in CW.abortSending

        CallBeingSent = ""
        EchoStr = ""
        Leftover = ""
        SyncLock Winkeysyncobject

            PutInt(CLRBUF_CMD)
        End SyncLock
        If raise Then
            CW.sSleep(10)
            CWIntObj.RaiseStoppedSending()
        End If

    End Sub
    Public Sub ClearBuf()

        Leftover = ""
        SyncLock Winkeysyncobject

            PutInt(CLRBUF_CMD)
        End SyncLock

    End Sub
    Private Sub Wait(msec As Integer)

        Dim p As Long
        p = TimeGetTime()
        ' Busy-waits in 1 ms sleeps against TimeGetTime milliseconds.
        Do While p + msec > TimeGetTime()
            CW.sSleep(1)
        Loop

    End Sub

    Dim pos As Integer
    Public Sub CallChanged()

        'This routine has been carefully rewritten to avoid sending null characters. July 2020
        'User in Tab 2 can be changing the characters in the call window while CW is being sent

        Try
            ' CallBegin stays -1 unless sendCW wrote the call at the start of the buffer.
            ' Otherwise nothing is corrected.
            If CallBegin < 0 Then Exit Sub


            Dim newCall As String
            Dim callWindow As String = CWIntObj.CallToSend
            Dim mlen As Integer
            Dim ReplaceStart As Integer


            If Len(CallBeingSent) = 0 Then Exit Sub
            If CallBeingSent = callWindow Then Exit Sub

            SyncLock Winkeysyncobject
                If Len(CallBeingSent) > Len(callWindow) Then                                               'When call being sent is longer than call in call window
                    If InStr(CallBeingSent, callWindow, CompareMethod.Binary) <> 1 Then                    'User is typing new char that is different than being sent
                        CWIntObj.CallToSend = CallBeingSent                                            'Dont let them continue type mistakes. Reset to what is going out
                        Exit Sub
                    End If
                    ' Padding with spaces makes deleted trailing characters show up as
                    ' differences, which are then filled with nulls.
                    newCall = callWindow & Space(Len(CallBeingSent) - Len(callWindow))   'sentinel

                Else                                                                          'Call window is as long or longer

                    If InStr(callWindow, CallBeingSent, CompareMethod.Binary) <> 1 Then            'User has mangled the beginning of the call in the call window
                        CWIntObj.CallToSend = CallBeingSent         'Tell then there is a problem and reset callwindow with correct call as recorded in calling ME.
                        Exit Sub
                    End If
                    CallBeingSent = CallBeingSent & Space(Len(callWindow) - Len(CallBeingSent)) 'sentinel to prevent pointing past end of short list

                    newCall = callWindow                                                         'Treat as if both same length.
                End If


                ' Example: sending "K1ABC" with window "K1ABD" gives ReplaceStart 5, the pointer
                ' at 5, and "D" overwrites. Window "K1AB" makes newCall "K1AB ", so ReplaceStart
                ' is 5 and one null is written. Window "K1ABCD" pads CallBeingSent to "K1ABC ", so
                ' ReplaceStart is 6 and "D" is written.
                mlen = Len(CallBeingSent)

                For x As Integer = 1 To mlen
                    ReplaceStart = x
                    If Mid(CallBeingSent, x, 1) <> Mid(newCall, x, 1) Then Exit For   'test up to shortest length of incoming call vs. call window
                Next

                'We go ahead and insert at least one character, so there will be no trailing old call.
                'The rest of the call is written again, regardless if different at first char. Character WILL flash.
                PutInt(POINTER_CMD)
                PutInt(PTR_SETOVR)
                PutInt(ReplaceStart + CallBegin - 1)  'Buffer positions start with 1
                For x = ReplaceStart To Len(CallBeingSent)

                    If Mid(newCall, x, 1) = " " Then
                        PutInt(POINTER_CMD)
                        PutInt(PTR_ADDNULLS)
                        PutInt(Len(CallBeingSent) - ReplaceStart + 1)

                        Exit For
                    End If
                    PutChar(Mid(newCall, x, 1))           'different
                Next
                'At this point have found the first changed character and set the buffer pointer there. If overtype mode, the buffer end
                'may move (in Overtype mode if inserted character fills up buffer, buffer end will move.
                PutInt(POINTER_CMD)
                ' Returns the pointer to insert mode at the end of what sendCW queued, so later
                ' appends do not land inside the call.
                PutInt(PTR_SETINS)
                PutInt(PosCount)
                ' Trim drops the sentinel spaces so the next comparison sees the real call.
                CallBeingSent = Trim(newCall)
            End SyncLock

        Catch ex As Exception
            HandleError(ex, CommPort.PortName)
        End Try

    End Sub

    Public Sub Tune()

        PutInt(KEYIMM_CMD)     'Tune

        PutInt(1)

    End Sub

    Public Sub SetSidetone()

        PutInt(FREQ_CMD)

        If CWIntObj.IsWinkeyPaddelOnlySidetone Then
            ' Adding 128 sets the high bit. The tone value must be below 128 so the sum fits in a
            ' byte.
            PutInt(CWIntObj.WinkeyToneFreq + 128)   'This paddle-only sidetone mode is a hardware thing Winkey, which I assume does not depend on revision

        Else
            PutInt(CWIntObj.WinkeyToneFreq)

        End If

    End Sub
    Dim CurPttPin As Boolean
    Dim CurPinCfg As Integer
    Dim PermPinCfg As Integer          'Does not have WK3 Timer bits set, if they exist in permanent configuration.
    Public Sub SetPinConfig()

        Dim PinCfg As Integer
        SyncLock Winkeysyncobject

            PutInt(PINCFG_CMD)
            ' Revisions below 20 use a fixed code chosen by the pin 5 function. Later revisions
            ' build the value from bits.
            Select Case CW.Revision
                Case 0 To 19
                    Select Case CWIntObj.WinkeyPin5Func
                        Case 0       'is ptt line
                            PinCfg = 5
                            CurPttPin = True
                        Case 1
                            PinCfg = 6
                        Case 2       'RCA 1'

                            If CWIntObj.RadioNr = 2 Then
                                PinCfg = 8
                            Else
                                PinCfg = 4
                            End If

                        Case 3
                            PinCfg = 4
                    End Select
                Case Else
                    If CWIntObj.WinkeyPin5Func < 3 Then
                        PinCfg = 1
                        CurPttPin = True
                    End If
                    If CWIntObj.IsWinkeySidetone Then
                        PinCfg = PinCfg + 2
                    End If
                    PinCfg = PinCfg + 4  'Force ground bit on all the time for internal winkey sidetone
                    If CWIntObj.IsWinkeyUse2ndOutput Then

                        ' Adding 4 when the 4 bit is already set carries into 8. Example: 1 + 4 +
                        ' 4 = 9, so bit 2 is cleared and bit 3 is set.
                        If CWIntObj.RadioNr = 2 OrElse SetSecondPort Then
                            PinCfg = PinCfg + 4   'force sidetone ground bit on for RCA 2
                        End If

                    End If
            End Select

            ' Both fields hold the value without hang-time bits. SetBufPTT and sendCW compare
            ' against and restore from them.
            CurPinCfg = PinCfg
            PermPinCfg = PinCfg
            'It turned out to be necessary to set the Winkey3 Timer timout after each TX cycle
            'in order to avoid it coming on again after cycle
            PinCfg = PinCfg + (HangTime * 16)
            ' HangTime goes in the upper four bits. Example: 1 + 2 + 4 = 7 with HangTime 2 sends
            ' 39. The total must stay within 255.
            PutInt(PinCfg)
        End SyncLock

    End Sub


    Public Sub SetPinAndBufWPM(ByVal anInteger As Integer)
        If anInteger <= 0 Then Exit Sub
        If IsNothing(CommPort) Then Exit Sub
        If Not CommPort.IsOpen Then Exit Sub
        SetPinConfig()
        SetBufWPM(anInteger)
    End Sub
    Private Sub SetWeight()
        PutInt(WEIGHT_CMD)
        ' Weight × 100 is sent as one byte, so the product must fall within 0..255 after rounding.
        PutInt(CWIntObj.weight * 100)
    End Sub

    Private Sub SetRTTYParameters()
        Dim btWrd As Integer = 0
        Dim btMode As Integer = 0

        Static LastbtWrd As Integer = 0
        Static LastbtMode As Integer = 0
        Static LastRTTYPort As String = ""
        Static FirstTime As Boolean = False
        ' RTTY settings exist only from revision 31. The Static locals persist between calls for
        ' each instance.
        If CW.Revision >= 31 Then

            ' With RTTY off, the off command and pin reset go out once. While RTTY is on, the
            ' settings are re-evaluated on every call.
            If FirstTime = False Or CWIntObj.IsWinkeyRTTYEnabled Then




                If Not CWIntObj.IsWinkeyRTTYEnabled Then   'turn off RTTY mode

                    'Restore port
                    PutInt(ADMIN_CMD)
                    PutInt(ADMIN_RTTY)
                    PutInt(0)
                    PutInt(0)

                    SetSecondPort = False  'Force a relook at port config.
                    SetPinConfig()

                    FirstTime = True
                Else
                    FirstTime = False
                    If LastRTTYPort <> CWIntObj.WinkeyRTTYPort Then

                        LastRTTYPort = CWIntObj.WinkeyRTTYPort
                        ' The fourth character of a name like "COM2" selects the second output.
                        ' "COM12" gives 1 and selects the first.
                        If IsNumeric(Mid(LastRTTYPort, 4, 1)) Then       'If other than COM number, we leave it alone
                            If Mid(LastRTTYPort, 4, 1) = 2 Then

                                SetSecondPort = True
                            Else
                                SetSecondPort = False
                            End If

                            PutInt(ADMIN_CMD)  'Change to pin config
                            PutInt(ADMIN_RTTY) 'This has to happen first. First clause sets pins per status controls and legal to set that up now

                            PutInt(0) 'btRtty Mode settings were OR'd to send PIN info
                            PutInt(0) 'btWrd Speed (high bits = uOS, diddle
                            SetPinConfig()
                        End If
                        CW.sSleep(50)
                    End If


                    ' Bits 0-1 hold the baud index (45→0, 50→1, 75→2, 100→3, and any other rate
                    ' falls back to 0). Flags fill bits 2-7. Example: 50 baud with TX monitor and
                    ' RTTY on gives 1 + 8 + 128 = 137.
                    Select Case CWIntObj.WinkeyRTTYSetBaudRate
                        Case 45
                            btWrd = 0

                        Case 50
                            btWrd = 1

                        Case 75
                            btWrd = 2

                        Case 100
                            btWrd = 3

                        Case Else
                            btWrd = 0
                    End Select
                    If CWIntObj.IsWinkeyMarkSpaceReversed Then btWrd = btWrd + 4
                    If CWIntObj.IsWinkeyTxMonitorEnabled Then btWrd = btWrd + 8
                    If CWIntObj.IsWinkeyAutoCRLFEnabled Then btWrd = btWrd + 16
                    If CWIntObj.IsWinkeyFSKtoPTT Then btWrd = btWrd + 32
                    If CWIntObj.IsWinkeyDiddleEnabled Then btWrd = btWrd + 64
                    If CWIntObj.IsWinkeyRTTYEnabled Then btWrd = btWrd + 128
                    If CWIntObj.IsWinkeyUOSEnabled Then btMode = 1
                    ' The settings are sent only when they change.
                    If LastbtWrd <> btWrd Or LastbtMode <> btMode Then
                        PutInt(ADMIN_CMD)
                        PutInt(ADMIN_RTTY)
                        PutInt(btWrd)
                        LastbtWrd = btWrd


                        PutInt(btMode)

                        LastbtMode = btMode
                    End If

                End If
            End If

        End If
    End Sub
    ''' <summary>
    ''' Keep-alives are suppressed before host open and while sendCW is writing a message.
    ''' </summary>
    Public Sub SendKeepAlive()
        If IsKeepAlive Then
            SyncLock Winkeysyncobject
                PutInt(NULLIMM_CMD)
            End SyncLock

        End If
    End Sub


    Public Overrides Function FullDescriptionOn(aStream As Text.StringBuilder) As Text.StringBuilder
        With aStream
            'write setting for .Rev
            .Append(vbCrLf)
            .Append("Version Number" & vbTab & vbTab)
            .Append(Rev)
            .Append(vbCrLf)

            'write setting for .WinkeyKeyingMode
            .Append("Keying Mode" & vbTab & vbTab)
            .Append(CWIntObj.WinkeyKeyingMode)
            .Append(vbCrLf)

            'write setting for .IsWinkeyAutospace
            .Append("Autospace" & vbTab & vbTab)
            .Append(CWIntObj.IsWinkeyAutospace)


            'write setting for .IsWinkeyTwoLeadPot
            .Append(vbCrLf)
            .Append("Two Lead Pot" & vbTab & vbTab)
            .Append(CWIntObj.IsWinkeyTwoLeadPot)
            .Append(vbCrLf)


            'write setting for .WinkeyPin5Func
            .Append("Pin 5 Function" & vbTab & vbTab)
            .Append(CWIntObj.WinkeyPin5Func)
            .Append(vbCrLf)

            'write setting for .WinkeyToneFreq
            .Append("Sidetone Freq" & vbTab & vbTab)
            .Append(CWIntObj.WinkeyToneFreq)
            .Append(vbCrLf)

            'write setting for .IsWinkeySidetone
            .Append("WK2 Sidetone" & vbTab & vbTab)
            .Append(CWIntObj.IsWinkeySidetone)
            .Append(vbCrLf)

            'write setting for .IsWinkeyUse2ndOutput
            .Append("WK2 Use 2nd Output" & vbTab & vbTab)
            .Append(CWIntObj.IsWinkeyUse2ndOutput)
            .Append(vbCrLf)

            'write setting for .IsWinkeyPaddelOnlySidetone
            .Append("WK2 Paddle only sidetone" & vbTab)
            .Append(CWIntObj.IsWinkeyPaddelOnlySidetone)
            .Append(vbCrLf)

            'write setting for .ReversePaddles
            .Append("Reverse Paddles" & vbTab & vbTab)
            .Append(ReversePaddles)
            .Append(vbCrLf)

            'write setting for .IgnoreWinkeyPot
            .Append("Ignore WK Speed Pot" & vbTab & vbTab)
            .Append(CWIntObj.IgnoreWinkeyPot)
            .Append(vbCrLf)




            'write setting for .Leadtime
            .Append("Lead Time" & vbTab & vbTab & vbTab)
            .Append(LeadTime)
            .Append(vbCrLf)

            'write setting for .TailTime
            .Append("Tail Time" & vbTab & vbTab & vbTab)
            .Append(TailTime)
            .Append(vbCrLf)

            'write setting for .Hangtime
            .Append("HangTime" & vbTab & vbTab)
            .Append(HangTime)
            .Append(vbCrLf)


            'write setting for .CharExtension
            .Append("First Char Extension" & vbTab & vbTab)
            .Append(CharExtension)
            .Append(vbCrLf)


            'write setting for .KeyComp
            .Append("Keying Compensation" & vbTab)
            .Append(KeyComp)
            .Append(vbCrLf)

            'write setting for .HangTime
            .Append("Hang Time" & vbTab & vbTab)
            .Append(HangTime)


        End With

        Return aStream

    End Function

    Public Function PortNum()
        Return CWIntObj.PortNum
    End Function

End Class
End Namespace
