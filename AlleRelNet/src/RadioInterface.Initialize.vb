' Brings one radio slot into a running state and then starts polling it. The method resets the
' slot's frequency and status state, rebuilds its TCP helpers, and decides whether the radio can
' be driven through its port or must fall back to manual mode. It then picks a command manager and
' sets the polling interval, serial receive parameters and output pacing for the radio type before
' the port is opened. After opening, it sends or queues the start-up commands, re-enables the
' timer and raises InitializationComplete. Manual paths jump ahead through the FixUpRadioTypes and
' EndInterface labels, and any exception goes to SharedCode.HandleError.
Imports System.Data.SqlTypes

Imports System.Security.Cryptography

Namespace AlleRel.Net
Partial Public Class RadioInterface

    ''' <summary>
    ''' NR is stored in RadioNr, and RadioNr then indexes every per-slot table used below
    ''' (kIcomCode, sSplitOff, sInitRadio, sDualRxOn and others) and builds the setting keys. Slot 1
    ''' and slot 2 take different paths. Slot 2 drives its own port only when AlleRelCommon.IsSO2R
    ''' is true; otherwise it leans on the other radio.
    ''' </summary>
    Public Function Initialize(ByVal NR As Int16) As Integer
        'user selects radio in Config i.e. Kenwood TS-940. Is there a port assigned to that radio? If so get settings, open and run.
        '01/08/2018 Flex Radio CUI.

        Dim Retval As Integer = 0
        ' PortOK becomes True in only three ways: a matching system port name, a ComPortNum of
        ' 1000 or more, or, for a slot that doesn't drive its own port, the other radio not being
        ' in manual mode. If it stays False, the radio is switched to manual.
        Dim PortOK As Boolean = False
        Dim SerialPortArray() As String

        Try
            ' The system port names are captured once, before the radio's port is closed and
            ' reconfigured below. The port check later compares against this snapshot.
            SerialPortArray = SafeSerialPort.GetPortNames
            RadioNr = NR

            ' A fresh FrequencyManager replaces any earlier one, so calling Initialize again
            ' starts the slot's frequency tracking from scratch.
            FreqMgr = New FrequencyManager
            FreqMgr.Initialize(RadioNr)

            ' These are start-up defaults. IsDualReceive only turns True further down, when a
            ' dual-receive-on code actually exists and is sent or queued.
            IsVFOA = True
            IsDualReceive = False

            ' LastResponse is set to the current time so that response timing starts from this
            ' moment rather than from a stale value.
            LastResponse = AlleRelCommon.TimeGetTime

            IsRadioTimeout(RadioNr, 0, False)

            FlushBuffer = False

            ' The offset is read from the setting "OffsetRadio 1" or "OffsetRadio 2", defaults to
            ' "0", and is converted to a local number string.
            TrvrOffset = SharedCode.CvtToLocalNumberString(CommonWithPost.GetCYRETECSetting("OffsetRadio " & RadioNr, ("0")))

            ' Both TCP helpers are closed before new ones are built, so re-initializing doesn't
            ' leave the old connections open. tcpSpectrum is closed on the strength of the
            ' tcpRadio check alone, because the two are always created together just below.
            If Not tcpRadio Is Nothing Then
                tcpRadio.Close()
                tcpSpectrum.Close()
            End If

            tcpRadio = New TCPRadio(Me)
            tcpSpectrum = New TCPElecraftSpectrum(Me)

            ' Slot 2 copies the codec flag from the left radio while SO2RNaudioOption is below 3.
            ' In every other case the flag comes from the setting "IsRadioCodecRadio" & RadioNr,
            ' whose default is the string form of False.
            If RadioNr = 2 And AlleRelCommon.SO2RNaudioOption < 3 Then
                IsRadioCodec = AlleRelCommon.Station.leftRadio.IsRadioCodec
            Else
                IsRadioCodec = CommonWithPost.GetCYRETECSetting("IsRadioCodecRadio" & RadioNr, CStr(False))
            End If

            ' The no-radio case skips every port check. At FixUpRadioTypes it still picks a
            ' command manager and loads command codes, and then the second IsNoRadio test sends it
            ' to EndInterface.
            If IsNoRadio() Then
                name = "Manual"
                SetManualRadioMode(True)   'Manual Mode
                GoTo FixUpRadioTypes
            End If

            ' Slot 1 must have a base port. Without one, it shows the config error and drops to
            ' manual mode, skipping the port-existence check.
            If RadioNr = 1 Then  'Stations 1 and 2 must have radios.
                If IsNothing(AlleRelCommon.CYRETECPorts.BaseRadioPortFor(RadioNr)) Then
                    Dim mymsgbox As CustomMessageBox = New CustomMessageBox("Config Error", vbCrLf & "The radio number assigned to COM" & Port.ComPortNum & " is set incorrectly." & vbCrLf & vbCrLf & "Open Config and correct the error.", "", "", "Close", Nothing)
                    mymsgbox.ShowDialog()
                    name = "Manual"
                    RadioInterfaceType = RadioInterfaceTypes.ManualMode
                    GoTo FixUpRadioTypes
                End If
            End If

            ' This block runs only for a slot that drives its own port and has a COM port
            ' configured. The port is registered with CWIFMain, its settings are loaded, and it is
            ' closed with RTS/DTR set. Port.OpenPort reopens it later, after the per-type receive
            ' parameters are in place.
            If AlleRelCommon.CYRETECPorts.IsComPortExistForRadioNr(RadioNr) Then
                If RadioNr = 1 Or (RadioNr = 2 And AlleRelCommon.IsSO2R) Then
                    With (AlleRelCommon.CYRETECPorts.BaseRadioPortFor(RadioNr))
                        CWIFMain.AddAPort(.ComPortNum)
                        .GetSettings()
                        .ClosePort()
                        .SetRTSDTR()
                    End With
                End If
            End If

            ' The name is taken from the port here and may be replaced with "Manual" below if the
            ' port check fails.
            name = Port.RadioName

            ' Only slot 1, or slot 2 under SO2R, checks its port against the system list. The
            ' string comparison is exact, so ComPortNum 3 matches "COM3" and nothing else.
            If RadioNr = 1 OrElse (RadioNr = 2 AndAlso AlleRelCommon.IsSO2R) Then
                For Each PortName As String In SerialPortArray
                    If "COM" & CStr(Port.ComPortNum) = PortName Then
                        PortOK = True
                        Exit For
                    End If
                Next PortName
                ' Port numbers of 1000 or more are accepted even though they never appear in the
                ' system COM list.
                If Port.ComPortNum >= 1000 Then PortOK = True   '01/08/2018 Flex Radio CUI.
                If Not PortOK Then
                    Dim mymsgbox As CustomMessageBox = New CustomMessageBox("Missing Com Port", vbCrLf & "COM" & CStr(Port.ComPortNum) & " for the " & name & ", Radio # " & CStr(RadioNr) & ", does not exist in this computer." & vbCrLf & vbCrLf & "Switching to Manual Radio.", "", "", "OK", Nothing)
                    mymsgbox.ShowDialog()
                End If
            Else
                ' A slot 2 that isn't in SO2R shares the other radio. It counts as usable whenever
                ' that radio is not in manual mode.
                If OtherRadio.RadioInterfaceType <> RadioInterfaceTypes.ManualMode Then    'Radio slave to Main Radio
                    PortOK = True   'SO2V
                End If

            End If

            ' A failed check switches to manual mode but doesn't jump anywhere; execution simply
            ' falls through into FixUpRadioTypes.
            If Not PortOK Then
                name = "Manual"
                RadioInterfaceType = RadioInterfaceTypes.ManualMode
            End If

FixUpRadioTypes:

            ' Relay and normal interfaces each get their own new command queue. A kVFORadio reuses
            ' the left radio's CmdManager, so both VFOs feed a single queue. Any other interface
            ' type keeps whatever CmdManager it already had.
            If RadioInterfaceType = RadioCodes.kRelayRadio OrElse RadioInterfaceType = RadioCodes.kNormalRadio Then CmdManager = New RadioCommandManager(Me)
            If RadioInterfaceType = RadioCodes.kVFORadio Then CmdManager = AlleRelCommon.Station.leftRadio.CmdManager


            ' TypeName returns "Nothing" when no Port object exists. In that case the slot gets
            ' the default command table instead of codes built from the port's radio type.
            If TypeName(Port) <> "Nothing" Then
                kIcomCode(RadioNr) = Port.IcomCode
                Port.SetPortSettings()
                SetUpRadioCodes(Port.RadioType, RadioNr)
            Else
                LoadRadioCommandDefaults(RadioNr)
            End If

            ' The TX delay is read per slot from "TX Delay " & RadioNr and defaults to 40.
            TXDelay = CommonWithPost.GetCYRETECSetting("TX Delay " & RadioNr, (40))

            ' For no radio, the timer is stopped and set to 500 ms and split is cleared. The jump
            ' to EndInterface then skips opening the port, the start-up commands, re-enabling the
            ' timer and the InitializationComplete event.
            If IsNoRadio() Then
                IsSplit = False
                If Not IsNotObject(RadioTimer) Then RadioTimer.enabled = False
                If Not IsNotObject(RadioTimer) Then RadioTimer.Interval = 500
                GoTo EndInterface
            End If
            If RadioNr <> 2 Then
                If IsIcom() And AlleRelCommon.Station.leftRadio.IsIcom AndAlso Port.PortNumber = Port.PortNumber Then
                    Port = AlleRelCommon.Station.leftRadio.Port
                End If
                ' Port settings are applied again here because the Port object may have just been
                ' replaced by the left radio's Port.
                Port.SetPortSettings()
                If RadioInterfaceType <> RadioCodes.kVFORadio Then
                    If Port.RadioType = kFT990 OrElse Port.RadioType = kFT990_1p2 OrElse Port.RadioType = kFT100 OrElse Port.RadioType = kFT757gxii _
                         OrElse Port.RadioType = kFT80c Then
                        IsVFOA = True
                    End If
                End If
            End If
            ' The timer is stopped while the interval and port parameters change. Only the normal
            ' path re-enables it near the end, so an exception leaves it stopped.
            If Not IsNotObject(RadioTimer) Then RadioTimer.Enabled = False
            ' The first matching Case wins. A type listed on its own, such as kK3 or kTS590,
            ' therefore keeps its own values even if it also falls within a range case like
            ' kMinKenwood To kMaxKenwood. Each interval is a base value in ms times
            ' PollingRateOffset, so kK3 with an offset of 2 polls every 800 ms.
            Select Case Port.RadioType
                Case kK3, kKX3
                    If Not IsNotObject(RadioTimer) Then RadioTimer.Interval = 400 * Port.PollingRateOffset
                    Port.CYRETECCommPort.InputLen = 0
                    Port.CYRETECCommPort.RThreshold = 1
                    OutputMinDelay = 40
                    Port.CYRETECCommPort.InputMode = 1
                Case kK4
                    If Not IsNotObject(RadioTimer) Then RadioTimer.Interval = 300 * Port.PollingRateOffset
                    Port.CYRETECCommPort.InputLen = 0
                    Port.CYRETECCommPort.RThreshold = 1
                    OutputMinDelay = 30
                    Port.CYRETECCommPort.InputMode = 1
                Case kKenwoodSlow
                    If Not IsNotObject(RadioTimer) Then RadioTimer.Interval = 500 * Port.PollingRateOffset
                    Port.CYRETECCommPort.InputLen = 0
                    Port.CYRETECCommPort.RThreshold = 1
                    OutputMinDelay = 100
                    Port.CYRETECCommPort.InputMode = 0
                Case kTS590
                    If Not IsNotObject(RadioTimer) Then RadioTimer.Interval = 500 * Port.PollingRateOffset
                    Port.CYRETECCommPort.InputLen = 0
                    Port.CYRETECCommPort.RThreshold = 1
                    OutputMinDelay = 20
                    Port.CYRETECCommPort.InputMode = 0
                Case kTS990, kTS890
                    If Not IsNotObject(RadioTimer) Then RadioTimer.Interval = 400 * Port.PollingRateOffset
                    Port.CYRETECCommPort.InputLen = 0
                    Port.CYRETECCommPort.RThreshold = 1
                    OutputMinDelay = 20
                    Port.CYRETECCommPort.InputMode = 0
                Case kMinKenwood To kMaxKenwood
                    If Not IsNotObject(RadioTimer) Then RadioTimer.Interval = 500 * Port.PollingRateOffset
                    Port.CYRETECCommPort.InputLen = 0
                    Port.CYRETECCommPort.RThreshold = 1
                    OutputMinDelay = 75
                    Port.CYRETECCommPort.InputMode = 0
                ' kFT80c polls much more slowly than most types: a 2000 ms base, a receive
                ' threshold of 345 and a 300 ms output delay.
                Case kFT80c
                    If Not IsNotObject(RadioTimer) Then RadioTimer.Interval = 2000 * Port.PollingRateOffset
                    Port.CYRETECCommPort.InputLen = 0
                    Port.CYRETECCommPort.RThreshold = 345
                    OutputMinDelay = 300
                    Port.CYRETECCommPort.InputMode = 1
                Case kFT100
                    If Not IsNotObject(RadioTimer) Then RadioTimer.Interval = 400 * Port.PollingRateOffset
                    Port.CYRETECCommPort.InputLen = 0
                    Port.CYRETECCommPort.RThreshold = 40
                    OutputMinDelay = 150
                    Port.CYRETECCommPort.InputMode = 1
                Case kFT847
                    If Not IsNotObject(RadioTimer) Then RadioTimer.Interval = 400 * Port.PollingRateOffset
                    Port.CYRETECCommPort.InputLen = 0
                    Port.CYRETECCommPort.RThreshold = 5
                    OutputMinDelay = 150
                    Port.CYRETECCommPort.InputMode = 1
                Case kFT817
                    If Not IsNotObject(RadioTimer) Then RadioTimer.Interval = 500 * Port.PollingRateOffset
                    Port.CYRETECCommPort.InputLen = 0
                    Port.CYRETECCommPort.RThreshold = 7
                    OutputMinDelay = 200
                    Port.CYRETECCommPort.InputMode = 1
                Case kFT857, kFT897
                    If Not IsNotObject(RadioTimer) Then RadioTimer.Interval = 400 * Port.PollingRateOffset
                    Port.CYRETECCommPort.InputLen = 0
                    Port.CYRETECCommPort.RThreshold = 7
                    OutputMinDelay = 150
                    Port.CYRETECCommPort.InputMode = 1
                Case kFT840, kFT900, kFT890
                    If Not IsNotObject(RadioTimer) Then RadioTimer.Interval = 300 * Port.PollingRateOffset
                    Port.CYRETECCommPort.InputLen = 0
                    Port.CYRETECCommPort.RThreshold = 23
                    OutputMinDelay = 150
                    Port.CYRETECCommPort.InputMode = 1
                Case kFT990
                    If Not IsNotObject(RadioTimer) Then RadioTimer.Interval = 300 * Port.PollingRateOffset
                    Port.CYRETECCommPort.InputLen = 0
                    Port.CYRETECCommPort.RThreshold = 37
                    OutputMinDelay = 150
                    Port.CYRETECCommPort.InputMode = 1
                Case kFT990_1p2
                    ' kFT990_1p2 has the largest values in the table: a 4000 ms base interval and
                    ' a receive threshold of 1492. Only OutputMinDelay matches kFT990.
                    If Not IsNotObject(RadioTimer) Then RadioTimer.Interval = 4000 * Port.PollingRateOffset
                    Port.CYRETECCommPort.InputLen = 0
                    Port.CYRETECCommPort.RThreshold = 1492
                    OutputMinDelay = 150
                    Port.CYRETECCommPort.InputMode = 1
                Case kFT920
                    If Not IsNotObject(RadioTimer) Then RadioTimer.Interval = 300 * Port.PollingRateOffset
                    Port.CYRETECCommPort.InputLen = 0
                    Port.CYRETECCommPort.RThreshold = 36
                    OutputMinDelay = 150
                    Port.CYRETECCommPort.InputMode = 1
                Case kFT757gxii
                    If Not IsNotObject(RadioTimer) Then RadioTimer.Interval = 500 * Port.PollingRateOffset
                    Port.CYRETECCommPort.InputLen = 0
                    Port.CYRETECCommPort.RThreshold = 75
                    OutputMinDelay = 250
                    Port.CYRETECCommPort.InputMode = 1
                ' This range covers every type code from kFT1000 through kFT1000MP that no earlier
                ' Case has already claimed.
                Case kFT1000 To kFT1000MP '256 here says CYRETEC does not support this radio v9.9.2
                    If Not IsNotObject(RadioTimer) Then RadioTimer.Interval = 300 * Port.PollingRateOffset
                    Port.CYRETECCommPort.InputLen = 0
                    Port.CYRETECCommPort.RThreshold = 37
                    Port.CYRETECCommPort.InputMode = 1
                    OutputMinDelay = 80
                Case kFTDX10
                    If Not IsNotObject(RadioTimer) Then RadioTimer.Interval = 250 * Port.PollingRateOffset
                    Port.CYRETECCommPort.InputLen = 0
                    Port.CYRETECCommPort.RThreshold = 1
                    Port.CYRETECCommPort.InputMode = 0
                    OutputMinDelay = 40
                Case kFTX1
                    If Not IsNotObject(RadioTimer) Then RadioTimer.Interval = 300 * Port.PollingRateOffset
                    Port.CYRETECCommPort.InputLen = 0
                    Port.CYRETECCommPort.RThreshold = 1
                    Port.CYRETECCommPort.InputMode = 0
                    OutputMinDelay = 15
                Case kFT710
                    If Not IsNotObject(RadioTimer) Then RadioTimer.Interval = 400 * Port.PollingRateOffset
                    Port.CYRETECCommPort.InputLen = 0
                    Port.CYRETECCommPort.RThreshold = 1
                    Port.CYRETECCommPort.InputMode = 0
                    OutputMinDelay = 25
                Case kFTDX101D
                    If Not IsNotObject(RadioTimer) Then RadioTimer.Interval = 250 * Port.PollingRateOffset
                    Port.CYRETECCommPort.InputLen = 0
                    Port.CYRETECCommPort.RThreshold = 1
                    Port.CYRETECCommPort.InputMode = 0
                    OutputMinDelay = 35
                Case kFT2000, kFTDX5000
                    If Not IsNotObject(RadioTimer) Then RadioTimer.Interval = 250 * Port.PollingRateOffset
                    Port.CYRETECCommPort.InputLen = 0
                    Port.CYRETECCommPort.RThreshold = 1
                    Port.CYRETECCommPort.InputMode = 0
                    OutputMinDelay = 10
                Case kFTDX9000, kFTDX3000, kFTDX1200, kFT950, kFT991, kFT991a, kFT891
                    If Not IsNotObject(RadioTimer) Then RadioTimer.Interval = 300 * Port.PollingRateOffset
                    Port.CYRETECCommPort.InputLen = 0
                    Port.CYRETECCommPort.RThreshold = 1
                    Port.CYRETECCommPort.InputMode = 0
                    OutputMinDelay = 150
                Case kFT450
                    If Not IsNotObject(RadioTimer) Then RadioTimer.Interval = 400 * Port.PollingRateOffset
                    Port.CYRETECCommPort.InputLen = 0
                    Port.CYRETECCommPort.RThreshold = 1
                    Port.CYRETECCommPort.InputMode = 0
                    OutputMinDelay = 200
                Case kIC7850_51
                    ' The baud rate is the text of Settings up to the first comma; Val stops at
                    ' the comma. For example, "4800,N,8,1" gives 4800, which is below 9600, so the
                    ' slower 250/125 pair applies. "19200,N,8,1" gives the 150/80 pair. With no
                    ' comma, InStr returns 0, Left returns an empty string and Val returns 0, so
                    ' the slow pair applies.
                    If Val(Left(Port.CYRETECCommPort.Settings, InStr(1, Port.CYRETECCommPort.Settings, ",", vbTextCompare))) < 9600 Then
                        IcomNormalTimer = 250 * Port.PollingRateOffset
                        ' In the cases that test the baud rate, OutputMinDelay is also multiplied
                        ' by PollingRateOffset. In the other cases it is a fixed number.
                        OutputMinDelay = 125 * Port.PollingRateOffset
                    Else
                        IcomNormalTimer = 150 * Port.PollingRateOffset
                        OutputMinDelay = 80 * Port.PollingRateOffset
                    End If
                    If Not IsNotObject(RadioTimer) Then RadioTimer.Interval = IcomNormalTimer
                    ' The cases that test the baud rate use InputLen 1. All the others use 0.
                    Port.CYRETECCommPort.InputLen = 1
                    Port.CYRETECCommPort.RThreshold = 1
                    Port.CYRETECCommPort.InputMode = 1
                Case kIC7300, kIC7300MK2, kIC7600, kIC9700, kIC705, kIC905
                    If Val(Left(Port.CYRETECCommPort.Settings, InStr(1, Port.CYRETECCommPort.Settings, ",", vbTextCompare))) < 9600 Then
                        IcomNormalTimer = 250 * Port.PollingRateOffset
                        OutputMinDelay = 125 * Port.PollingRateOffset
                    Else
                        IcomNormalTimer = 150 * Port.PollingRateOffset
                        OutputMinDelay = 60 * Port.PollingRateOffset
                    End If
                    If Not IsNotObject(RadioTimer) Then RadioTimer.Interval = IcomNormalTimer
                    Port.CYRETECCommPort.InputLen = 1
                    Port.CYRETECCommPort.RThreshold = 1
                    Port.CYRETECCommPort.InputMode = 1
                Case kIC7610, kIC7760
                    ' This case has three tiers. Exactly 115200 baud gives 80/25, below 9600 gives
                    ' 250/125, and anything else gives 90/30.
                    If Val(Left(Port.CYRETECCommPort.Settings, InStr(1, Port.CYRETECCommPort.Settings, ",", vbTextCompare))) < 9600 Then
                        IcomNormalTimer = 250 * Port.PollingRateOffset
                        OutputMinDelay = 125 * Port.PollingRateOffset
                    ElseIf Val(Left(Port.CYRETECCommPort.Settings, InStr(1, Port.CYRETECCommPort.Settings, ",", vbTextCompare))) = 115200 Then
                        IcomNormalTimer = 80 * Port.PollingRateOffset
                        OutputMinDelay = 25 * Port.PollingRateOffset
                    Else
                        IcomNormalTimer = 90 * Port.PollingRateOffset
                        OutputMinDelay = 30 * Port.PollingRateOffset
                    End If
                    If Not IsNotObject(RadioTimer) Then RadioTimer.Interval = IcomNormalTimer
                    Port.CYRETECCommPort.InputLen = 1
                    Port.CYRETECCommPort.RThreshold = 1
                    Port.CYRETECCommPort.InputMode = 1
                Case kIC7100
                    If Val(Left(Port.CYRETECCommPort.Settings, InStr(1, Port.CYRETECCommPort.Settings, ",", vbTextCompare))) < 9600 Then
                        IcomNormalTimer = 250 * Port.PollingRateOffset
                        OutputMinDelay = 120 * Port.PollingRateOffset
                    Else
                        IcomNormalTimer = 175 * Port.PollingRateOffset
                        OutputMinDelay = 50 * Port.PollingRateOffset
                    End If
                    If Not IsNotObject(RadioTimer) Then RadioTimer.Interval = IcomNormalTimer
                    Port.CYRETECCommPort.InputLen = 1
                    Port.CYRETECCommPort.RThreshold = 1
                    Port.CYRETECCommPort.InputMode = 1
                Case kMinIcom To kMaxIcom
                    ' In the generic range, the timer is 250 at any baud rate; only OutputMinDelay
                    ' drops from 120 to 60 at 9600 and above.
                    If Val(Left(Port.CYRETECCommPort.Settings, InStr(1, Port.CYRETECCommPort.Settings, ",", vbTextCompare))) < 9600 Then
                        IcomNormalTimer = 250 * Port.PollingRateOffset
                        OutputMinDelay = 120 * Port.PollingRateOffset
                    Else
                        IcomNormalTimer = 250 * Port.PollingRateOffset
                        OutputMinDelay = 60 * Port.PollingRateOffset
                    End If
                    If Not IsNotObject(RadioTimer) Then RadioTimer.Interval = IcomNormalTimer
                    Port.CYRETECCommPort.InputLen = 1
                    Port.CYRETECCommPort.RThreshold = 1
                    Port.CYRETECCommPort.InputMode = 1
                Case kOrion
                    If Not IsNotObject(RadioTimer) Then RadioTimer.Interval = 80 * Port.PollingRateOffset
                    Port.CYRETECCommPort.InputLen = 0
                    Port.CYRETECCommPort.RThreshold = 1
                    OutputMinDelay = 80
                    Port.CYRETECCommPort.InputMode = 0
                Case kArgonaut
                    If Not IsNotObject(RadioTimer) Then RadioTimer.Interval = 250 * Port.PollingRateOffset
                    Port.CYRETECCommPort.InputLen = 0
                    Port.CYRETECCommPort.RThreshold = 1
                    OutputMinDelay = 80
                    Port.CYRETECCommPort.InputMode = 1
                Case kEagle
                    If Not IsNotObject(RadioTimer) Then RadioTimer.Interval = 300 * Port.PollingRateOffset
                    Port.CYRETECCommPort.InputLen = 0
                    Port.CYRETECCommPort.RThreshold = 1
                    OutputMinDelay = 200
                    Port.CYRETECCommPort.InputMode = 0
                Case kJupiter, kOmniVII
                    If Not IsNotObject(RadioTimer) Then RadioTimer.Interval = 150 * Port.PollingRateOffset
                    Port.CYRETECCommPort.InputLen = 0
                    Port.CYRETECCommPort.RThreshold = 1
                    OutputMinDelay = 50
                    Port.CYRETECCommPort.InputMode = 1
                Case kDx77
                    If Not IsNotObject(RadioTimer) Then RadioTimer.Interval = 300 * Port.PollingRateOffset
                    Port.CYRETECCommPort.InputLen = 0
                    Port.CYRETECCommPort.RThreshold = 1
                    OutputMinDelay = 150
                    Port.CYRETECCommPort.InputMode = 0
                Case kFlexRX2, kFlex, kFlex6000
                    If Not IsNotObject(RadioTimer) Then RadioTimer.Interval = 300 * Port.PollingRateOffset
                    Port.CYRETECCommPort.InputLen = 0
                    Port.CYRETECCommPort.RThreshold = 1
                    OutputMinDelay = 5
                    Port.CYRETECCommPort.InputMode = 0
                Case kRs2000
                    If Not IsNotObject(RadioTimer) Then RadioTimer.Interval = 300 * Port.PollingRateOffset
                    Port.CYRETECCommPort.InputLen = 0
                    Port.CYRETECCommPort.RThreshold = 1
                    OutputMinDelay = 150
                    Port.CYRETECCommPort.InputMode = 0
                Case kHamlib
                    If Not IsNotObject(RadioTimer) Then RadioTimer.Interval = 50 * Port.PollingRateOffset
                    Port.CYRETECCommPort.InputLen = 0
                    Port.CYRETECCommPort.RThreshold = 1
                    OutputMinDelay = 50
                    Port.CYRETECCommPort.InputMode = 0
                ' Any type not matched above gets a 500 ms base interval, a threshold of 1, a 150
                ' output delay and InputMode 0.
                Case Else
                    If Not IsNotObject(RadioTimer) Then RadioTimer.Interval = 500 * Port.PollingRateOffset
                    Port.CYRETECCommPort.InputLen = 0
                    Port.CYRETECCommPort.RThreshold = 1
                    OutputMinDelay = 150
                    Port.CYRETECCommPort.InputMode = 0
            End Select

            ' The port is opened only after the interval, thresholds and input mode are set for
            ' the radio type.
            Port.OpenPort()

            ' On the IsIcom path, start-up commands go into CmdManager rather than straight to the
            ' port. The listed models always queue split-off and VFO A receive. The others queue
            ' split-off only when IsIcomPollingRadio is false for the slot.
            If IsIcom() Then
                Select Case Port.RadioType
                    Case kIC705, kIC7300, kIC7300MK2, kIC905, kIC9700
                        CmdManager.Add(5, sSplitOff(RadioNr), "")
                        CmdManager.Add(3, sVFOARx(RadioNr), "")
                    Case Else
                        If Not IsIcomPollingRadio(RadioNr) Then CmdManager.Add(5, sSplitOff(RadioNr), "")
                End Select
            Else
                ' Power-on is sent only when the station call is exactly CYRETEC.
                If AlleRelCommon.Station.MyCall = "CYRETEC" Then
                    Output(sPowerOn(RadioNr))
                End If

                ' An init string is used only when IsRadioCode accepts it. kKenwoodSlow hands it
                ' to ParseB4Output with ";" as the separator. The kFT840 group outputs it and then
                ' calls RxFT8X7Comm(True). kFT920 calls RxFT8X7Comm(True) without outputting the
                ' init string at all.
                If IsRadioCode(sInitRadio(RadioNr)) Then
                    Select Case Port.RadioType
                        Case kKenwoodSlow
                            ParseB4Output(sInitRadio(RadioNr), ";")
                        Case kFT840, kFT890, kFT900, kFT990, kFT990_1p2
                            Output(sInitRadio(RadioNr))
                            RxFT8X7Comm(True)
                        Case kFT920
                            RxFT8X7Comm(True)
                        Case Else
                            Output(sInitRadio(RadioNr))
                    End Select

                End If
            End If
            ' This condition reduces to "SO2R, or slot 1". In a non-SO2R setup, slot 2 never
            ' changes dual receive here.
            If IsSO2R Or (Not IsSO2R And RadioNr = 1) Then
                ' IsDualReceive changes only when the matching on or off code exists. Without one
                ' it keeps the False set at the start. Again, IsIcom radios queue the code while
                ' the others output it directly.
                If IsDualRx Then
                    If IsIcom() Then
                        If IsRadioCode(sDualRxOn(RadioNr)) Then
                            CmdManager.Add(3, sDualRxOn(RadioNr), "")
                            IsDualReceive = True
                        End If
                    Else
                        If IsRadioCode(sDualRxOn(RadioNr)) Then
                            Output(sDualRxOn(RadioNr))
                            IsDualReceive = True
                        End If
                    End If
                Else
                    If IsIcom() Then
                        If IsRadioCode(sDualRxOff(RadioNr)) Then
                            CmdManager.Add(3, sDualRxOff(RadioNr), "")
                            IsDualReceive = False
                        End If
                    Else
                        If IsRadioCode(sDualRxOff(RadioNr)) Then
                            Output(sDualRxOff(RadioNr))
                            IsDualReceive = False
                        End If
                    End If
                End If
            End If

            setLPTPort(True)

            ' The timer is turned back on only after the port is open and the start-up commands
            ' are sent or queued, so polling doesn't overlap initialization.
            If TypeName(RadioTimer) <> "Nothing" Then
                If Not IsNotObject(RadioTimer) Then RadioTimer.Enabled = True
            End If

            ' Only the full path reaches this event. The no-radio jump to EndInterface and any
            ' exception both skip it.
            RaiseEvent InitializationComplete()

        Catch ex As Exception
            ' An exception is passed to HandleError and the function still returns Retval through
            ' EndInterface, so the caller cannot tell from the result that initialization stopped
            ' early.
            SharedCode.HandleError(ex, "", "", "")
        End Try
EndInterface:
        Return Retval
    End Function

End Class
End Namespace
