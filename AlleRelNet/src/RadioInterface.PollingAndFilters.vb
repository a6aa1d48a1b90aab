' Manages one radio's control link. It resets an interface whose radio has stopped responding and
' polls the radio for status one query per call, either queued on CmdManager or written with
' Output. It also splits strings that hold several commands into separate writes, sends
' filter-width commands, and switches between receive and transmit. Each polling routine keeps its
' place in a Static counter, which VB keeps per instance, so every call sends only the next step
' of a fixed rotation and the routine has to be called repeatedly. SetXmit uses isRX to send radio
' PTT commands only when the state actually changes, and then decides whether to key the hardware
' through CYRETECPorts as well.
Imports System.IO.Ports
Imports System.Net.Sockets

Namespace AlleRel.Net
Partial Public Class RadioInterface
    Public Sub KillRadio()
        ' During shutdown the interface is left exactly as it is, so RadioDied is not raised.
        If CWIFMain.IsShuttingDown Then Exit Sub
        ' A relay radio drives the right radio too, so that radio is also set to no-radio and
        ' given a fixed 21200 frequency when it reports zero.
        If RadioInterfaceType = RadioCodes.kRelayRadio Then
            Station.rightRadio.RadioInterfaceType = RadioCodes.kNoRadio
            If Station.rightRadio.Frequency() = 0 Then Station.rightRadio.SetFrequency(21200, False, False, False, True)
        End If
        ' The event is raised before RadioInterfaceType is changed, so handlers still see the type
        ' of the radio that died.
        RaiseEvent RadioDied()
        RadioInterfaceType = RadioCodes.kNoRadio
        Initialize(RadioNr)
        If Frequency() = 0 Then SetFrequency(14200, False, False, False, True)
        ' Setting LastResponse to now restarts the response timing from the moment of the reset.
        LastResponse = TimeGetTime()
        IsRadioTimeout(RadioNr, False, False)
        InitiateInterrupt()
    End Sub
    ''' <summary>
    ''' Each call queues the query for the current step and advances the counter. After step 11 the
    ''' Case Else step queues AF gain and wraps to 0, giving a 13-call cycle. VFO A frequency and
    ''' info are queued at both step 0 and step 6, so they are read twice per cycle.
    ''' </summary>
    Public Sub IcomGetInformationPollingRadio()
        Static sIcomCtrPR As Byte = 0
        If IsNothing(CmdManager) Then Exit Sub
        Select Case sIcomCtrPR
            Case 0
                sIcomCtrPR += 1
                CmdManager.Add(39, RadioCodes.sGetVfoAFreq(RadioNr), "") ' Slot 2.
                CmdManager.AddNoDupe(36, RadioCodes.sGetInfo(RadioNr)) ' Slot 3.
            Case 1
                sIcomCtrPR += 1
                CmdManager.Add(40, RadioCodes.sGetVfoBFreq(RadioNr), "") ' Slot 3.
            Case 2
                sIcomCtrPR += 1
                CmdManager.AddNoDupe(41, RadioCodes.sGetVfoAMode(RadioNr)) ' Slot 6.
            Case 3
                sIcomCtrPR += 1
                CmdManager.AddNoDupe(42, RadioCodes.sGetVfoBMode(RadioNr)) ' Slot 7.
            Case 4
                sIcomCtrPR += 1
                CmdManager.AddNoDupe(35, RadioCodes.sGetRit(RadioNr)) ' Slot 4.
            Case 5
                sIcomCtrPR += 1
                CmdManager.AddNoDupe(38, RadioCodes.sGetRitStatus(RadioNr)) ' Slot 4.
            Case 6
                sIcomCtrPR += 1
                CmdManager.Add(39, RadioCodes.sGetVfoAFreq(RadioNr), "") ' Slot 2.
                CmdManager.AddNoDupe(36, RadioCodes.sGetInfo(RadioNr)) ' Slot 3.
            Case 7
                ' These models skip from step 7 to step 10, missing the dual-watch, diversity and
                ' selected-VFO queries. For example, on an IC-7300 the counter goes 7 to 10, so
                ' its cycle is 11 calls instead of 13.
                If Port.RadioType = kIC7300 OrElse Port.RadioType = kIC7300MK2 OrElse
                    Port.RadioType = kIC9700 OrElse Port.RadioType = kIC705 OrElse Port.RadioType = kIC905 Then
                    sIcomCtrPR += 3
                Else
                    sIcomCtrPR += 1
                End If
                CmdManager.Add(40, RadioCodes.sGetVfoBFreq(RadioNr), "") ' Slot 3.
            Case 8
                sIcomCtrPR += 1
                CmdManager.AddNoDupe(43, RadioCodes.sGetDualWatch(RadioNr)) ' Slot 5.
                ' Only the IC-7610 and IC-7760 get the extra diversity query on this step.
                If Port.RadioType = kIC7610 OrElse Port.RadioType = kIC7760 Then
                    CmdManager.AddNoDupe(46, RadioCodes.sGetDiversity(RadioNr)) ' Extra check for IC-7610 diversity mode.
                End If
            Case 9
                sIcomCtrPR += 1
                CmdManager.AddNoDupe(44, RadioCodes.sGetVfoSelected(RadioNr)) ' slot 6.
            Case 10
                sIcomCtrPR += 1
                CmdManager.AddNoDupe(38, RadioCodes.sGetRitStatus(RadioNr)) ' Slot 4.
                ' The RIT offset is read a second time in the cycle only when diversity, dual
                ' receive and RIT are all on for an IC-7610 or IC-7760.
                If IsDiversity AndAlso IsDualReceive AndAlso IsRITOn AndAlso
                    (Port.RadioType = kIC7610 OrElse Port.RadioType = kIC7760) Then
                    CmdManager.AddNoDupe(35, RadioCodes.sGetRit(RadioNr))   'slot 8. Extra check for IC-7610 diversity mode.
                End If
            Case 11
                sIcomCtrPR += 1
                CmdManager.AddNoDupe(34, RadioCodes.sGetSplit(RadioNr))  ' slot 30.
            Case Else
                sIcomCtrPR = 0
                CmdManager.AddNoDupe(33, RadioCodes.sGetAFGain(RadioNr))  ' slot 5.
        End Select
    End Sub

    Public Sub IcomGetInformation()
        If IsNothing(CmdManager) Then Exit Sub

        ' IcomCnt counts calls up to 14 and then stops, so the one-off VFO A read at count 12
        ' happens only once. Without SO2R the other radio is given the same count.
        If IcomCnt < 14 Then
            IcomCnt += 1
            If IsSO2R = False Then
                OtherRadio().IcomCnt = IcomCnt
            End If
            If IcomCnt = 12 Then
                GetIcomVFOAFreq()
            End If
        End If

        ' Round-robin over steps 0 to 6, with Case Else (step 7) queuing info and wrapping to 0,
        ' so one cycle is 8 calls. A step whose command IsRadioCode rejects queues nothing on that
        ' call but still advances.
        Static sIcomCtr As Byte
        Select Case sIcomCtr
            Case 0
                sIcomCtr += 1
                CmdManager.AddNoDupe(37, RadioCodes.sGetMode(RadioNr))  ' slot 0.
            Case 1
                sIcomCtr += 1
                If IsRadioCode(RadioCodes.sGetDigMode(RadioNr)) Then
                    CmdManager.AddNoDupe(45, RadioCodes.sGetDigMode(RadioNr))   ' slot 12.
                Else
                    CmdManager.Add(36, RadioCodes.sGetInfo(RadioNr), "")  '  slot 1.
                End If
            Case 2
                sIcomCtr += 1
                If IsRadioCode(RadioCodes.sGetSplit(RadioNr)) Then  '  slot 30.
                    CmdManager.AddNoDupe(34, RadioCodes.sGetSplit(RadioNr))
                    Exit Sub
                End If
            Case 3
                sIcomCtr += 1
                CmdManager.Add(36, RadioCodes.sGetInfo(RadioNr), "")  '  slot 1.
            Case 4
                sIcomCtr += 1
                If IsRadioCode(RadioCodes.sGetRit(RadioNr)) Then
                    CmdManager.AddNoDupe(35, RadioCodes.sGetRit(RadioNr))   'slot 7.
                Else
                    Exit Sub
                End If
            Case 5
                sIcomCtr += 1
                ' When there is no RIT-status command, the mode query from step 0 is repeated
                ' instead.
                If IsRadioCode(RadioCodes.sGetRitStatus(RadioNr)) Then  '  slot 7.
                    CmdManager.AddNoDupe(38, RadioCodes.sGetRitStatus(RadioNr))
                    Exit Sub
                Else
                    CmdManager.AddNoDupe(37, RadioCodes.sGetMode(RadioNr))  '  slot 0.
                    Exit Sub
                End If

            Case 6
                sIcomCtr += 1
                If IsRadioCode(RadioCodes.sGetAFGain(RadioNr)) Then
                    CmdManager.AddNoDupe(33, RadioCodes.sGetAFGain(RadioNr))
                Else
                    Exit Sub
                End If
            Case Else
                sIcomCtr = 0
                CmdManager.Add(36, RadioCodes.sGetInfo(RadioNr), "")
        End Select
    End Sub
    ''' <summary>
    ''' Alternates between the info and flags commands on successive calls. Reset only rewinds to
    ''' the info command without sending anything. SingleCmd sends info and leaves the counter at 0,
    ''' so the next call sends info again.
    ''' </summary>
    Public Sub FT840_990GetInformation(Optional Reset As Boolean = False, Optional SingleCmd As Boolean = False)
        Static FTCmd As Byte
        If Reset Then
            FTCmd = 0
            Exit Sub
        End If
        If FTCmd = 0 Then
            Output(RadioCodes.sGetInfo(RadioNr))
            If SingleCmd = True Then
                FTCmd = 0
                Exit Sub
            End If
            FTCmd = 1
        Else
            Output(RadioCodes.sGetFlags(RadioNr))
            FTCmd = 0
        End If
    End Sub
    ''' <summary>
    ''' Sends OutputCmd in blocks of five bytes, reusing the FTCmd buffer for each block. It expects
    ''' a length that is a multiple of five. For 10 bytes (UBound 9), block 0 to 4 is sent and then
    ''' a delay is made because 0+5 &lt; 9; block 5 to 9 is sent with no delay after it because 10
    ''' &lt; 9 is false.
    ''' </summary>
    Public Sub ParseFT1000Output(ByRef OutputCmd As Object)
        Dim FTCmd(4) As Byte
        Dim LoopCounter As Object
        Dim LoopCounter2 As Short
        For LoopCounter = 0 To UBound(OutputCmd) Step 5
            For LoopCounter2 = 0 To 4
                FTCmd(LoopCounter2) = OutputCmd(LoopCounter + LoopCounter2)
            Next
            SendOutput(FTCmd)
            If LoopCounter + 5 < UBound(OutputCmd) Then
                CW.sSleep(OutputMinDelay)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Sends one CR-terminated command from the info string per call. The counter wraps at UBound,
    ''' so the piece after the last separator is never sent. For example, "A" &amp; vbCr &amp; "B"
    ''' &amp; vbCr splits to A, B and an empty piece (UBound 2), so the calls cycle through A and B.
    ''' </summary>
    Private Sub TentecGetInformation()
        Dim sArray() As String
        Static sCtr As Short
        sArray = Split(RadioCodes.sGetInfo(RadioNr), vbCr)
        If sCtr >= UBound(sArray) Then sCtr = 0
        Output(sArray(sCtr) & vbCr)
        sCtr += 1
    End Sub
    ''' <summary>
    ''' Works like the Tentec version but with ";" separators. "FA;MD;" splits into three pieces
    ''' with UBound 2, so the calls send "FA;" and "MD;" in turn.
    ''' </summary>
    Private Sub ParseGetInformation()
        Dim sArray() As String
        Static sCtr As Short
        sArray = Split(RadioCodes.sGetInfo(RadioNr), ";")
        If sCtr >= UBound(sArray) Then sCtr = 0
        Output(sArray(sCtr) & ";")
        sCtr += 1
    End Sub
    ''' <summary>
    ''' Writes every piece before the last one, putting the separator back on each. "FA;MD;" becomes
    ''' two writes, "FA;" and "MD;". Any text after the final separator is dropped.
    ''' </summary>
    Private Sub ParseB4Output(ByRef RadioCommand As Object, Optional separator As String = ";")
        Dim sArray() As String
        sArray = Split(RadioCommand, separator)
        Dim LoopCounter As Short
        For LoopCounter = 0 To UBound(sArray) - 1
            Output(sArray(LoopCounter) & separator)
        Next
    End Sub
    ''' <summary>
    ''' Every filter setter follows the same pattern: Icom commands are queued on CmdManager under
    ''' id 2, if the manager exists, and other radios get the command written straight away with
    ''' Output.
    ''' </summary>
    Private Sub SetSSBNarrow()
        If IsIcom() Then
            If IsNothing(CmdManager) = False Then
                CmdManager.Add(2, RadioCodes.sSSBNarrow(RadioNr), "")
            End If
        Else
            Output(RadioCodes.sSSBNarrow(RadioNr))
        End If
    End Sub
    Private Sub SetLSBNarrow()
        If IsIcom() Then
            If IsNothing(CmdManager) = False Then
                CmdManager.Add(2, RadioCodes.sLSBNarrow(RadioNr), "")
            End If
        Else
            Output(RadioCodes.sSSBNarrow(RadioNr))
        End If
    End Sub
    Private Sub SetSSBWide()
        If IsIcom() Then
            If IsNothing(CmdManager) = False Then
                CmdManager.Add(2, RadioCodes.sSSBWide(RadioNr), "")
            End If
        Else
            Output(RadioCodes.sSSBWide(RadioNr))
        End If
    End Sub
    Private Sub SetLSBWide()
        If IsIcom() Then
            If IsNothing(CmdManager) = False Then
                CmdManager.Add(2, RadioCodes.sLSBWide(RadioNr), "")
            End If
        Else
            Output(RadioCodes.sSSBWide(RadioNr))
        End If
    End Sub
    Private Sub SetDigiNarrow()
        If IsIcom() Then
            If IsNothing(CmdManager) = False Then
                CmdManager.Add(2, RadioCodes.sDigiNarrow(RadioNr), "")
            End If
        Else
            Output(RadioCodes.sDigiNarrow(RadioNr))
        End If
    End Sub
    Private Sub SetDigiWide()
        If IsIcom() Then
            If IsNothing(CmdManager) = False Then
                CmdManager.Add(2, RadioCodes.sDigiWide(RadioNr), "")
            End If
        Else
            Output(RadioCodes.sDigiWide(RadioNr))
        End If
    End Sub
    Public Sub SetCWNarrow()
        If IsIcom() Then
            If IsNothing(CmdManager) = False Then
                CmdManager.Add(2, RadioCodes.sCWNarrow(RadioNr), "")
            End If
        Else
            Output(RadioCodes.sCWNarrow(RadioNr))
        End If
    End Sub
    Public Sub SetCWWide()
        If IsIcom() Then
            If IsNothing(CmdManager) = False Then
                CmdManager.Add(2, RadioCodes.sCWWide(RadioNr), "")
            End If
        Else
            Output(RadioCodes.sCWWide(RadioNr))
        End If
    End Sub
    ''' <summary>
    ''' aBoolean True asks for transmit. The radio branches run only when isRX equals aBoolean,
    ''' which means the state is really changing, for example receiving (isRX True) and transmit
    ''' requested (True).
    ''' </summary>
    Public Sub SetXmit(ByRef aBoolean As Boolean)
        ' With no radio attached, only the hardware line is keyed and isRX is updated.
        If IsNoRadio() Then
            CYRETECPorts.SetXmit(aBoolean, RadioNr, RadioControlPort)
            isRX = Not aBoolean
            Exit Sub
        End If
        If isRX = aBoolean Then
            Dim RMode As Object
            ' The contact mode decides which PTT-via-radio option (CW, phone or digital) applies.
            RMode = ModeClass.ContactMode(RadioNr, -1)
            If RMode = "CW" OrElse RMode = "CW-R" Then
                If Port.IsPTTviaRadioCw = True Then
                    Select Case Port.RadioType
                        ' Orion radios get no CW PTT command, so isRX stays unchanged here and the
                        ' hardware keying further down takes over.
                        Case kOrion
                        Case Else
                            If IsYaesuMX() Then
                                If aBoolean Then
                                    Output(RadioCodes.sXMITMXOn(RadioNr))
                                Else
                                    Output(RadioCodes.sXMITMXOff(RadioNr))
                                End If
                            Else
                                If aBoolean Then
                                    Output(RadioCodes.sXMITOn(RadioNr))
                                    ' Icom radios get a 50 pause after the transmit command before
                                    ' the caller goes on.
                                    If IsIcom() Then CW.sSleep(50)
                                Else
                                    Output(RadioCodes.sXMITOff(RadioNr))
                                End If
                            End If
                            isRX = Not aBoolean
                    End Select
                End If
            Else
                If RMode = "USB" OrElse RMode = "LSB" OrElse RMode = "AM" OrElse RMode = "FM" Then
                    If Port.IsPTTviaRadioSsb = True Then
                        Select Case Port.RadioType
                            Case kTS480, kTS590, kTS890, kTS990, kExpertSDR
                                ' With a radio codec, transmit is started by the codec command,
                                ' and the call blocks for up to 1000 ms until senttoradioEvent
                                ' signals. Resetting the event first stops an old signal from
                                ' ending the wait early. A timeout is only logged and the switch
                                ' still counts as done.
                                If IsRadioCodec Then
                                    If aBoolean Then
                                        senttoradioEvent.Reset()
                                        Output(RadioCodes.sDvkCodecOn(RadioNr))
                                        If senttoradioEvent.WaitOne(1000) = False Then LogError("senttoradioEvent.WaitOne timed out", "", False)
                                        senttoradioEvent.Reset()
                                    Else
                                        Output(RadioCodes.sXMITOff(RadioNr))
                                    End If
                                    isRX = Not aBoolean
                                Else
                                    If aBoolean Then
                                        Output(RadioCodes.sXMITOn(RadioNr))
                                    Else
                                        Output(RadioCodes.sXMITOff(RadioNr))
                                    End If
                                    isRX = Not aBoolean
                                End If
                            Case Else
                                If aBoolean Then
                                    Output(RadioCodes.sXMITOn(RadioNr))
                                    If IsIcom() Then CW.sSleep(50)
                                Else
                                    Output(RadioCodes.sXMITOff(RadioNr))
                                End If
                                isRX = Not aBoolean
                        End Select
                    End If
                Else
                    ' Any mode other than CW, USB, LSB, AM or FM is handled as digital. Accessory
                    ' PTT turns on the AFSK input instead of sending the normal transmit command.
                    If Port.IsDigitalAccPtt Then
                        If aBoolean Then
                            Output(RadioCodes.sAfskInputEnable(RadioNr))
                        Else
                            Output(RadioCodes.sXMITOff(RadioNr))
                        End If
                        isRX = Not aBoolean
                    Else
                        ' The codec path for digital modes applies only to the TS-590, TS-890 and
                        ' TS-990. When it does not run, isRX still equals aBoolean and the generic
                        ' digital PTT below is used.
                        If Port.IsPTTviaRadioDigital Then
                            Select Case Port.RadioType
                                Case kTS590, kTS890, kTS990
                                    If IsRadioCodec Then
                                        If aBoolean Then
                                            senttoradioEvent.Reset()
                                            Output(RadioCodes.sDvkCodecOn(RadioNr))
                                            If senttoradioEvent.WaitOne(1000) = False Then LogError("senttoradioEvent.WaitOne timed out", "", False)
                                            senttoradioEvent.Reset()
                                        Else
                                            Output(RadioCodes.sXMITOff(RadioNr))
                                        End If
                                        isRX = Not aBoolean
                                    End If
                            End Select
                        End If
                    End If
                    ' This runs only if no digital branch above has already switched the radio.
                    If isRX = aBoolean Then
                        If Port.IsPTTviaRadioDigital = True Then
                            Select Case Port.RadioType
                                Case kOrion
                                Case Else
                                    If aBoolean Then
                                        Output(RadioCodes.sXMITOn(RadioNr))
                                        If IsIcom() Then CW.sSleep(50)
                                    Else
                                        Output(RadioCodes.sXMITOff(RadioNr))
                                    End If
                                    isRX = Not aBoolean
                            End Select
                        End If
                    End If
                End If
            End If
        End If
        ' Hardware keying always happens when both hardware and software PTT are set. Otherwise it
        ' happens only when no radio command changed isRX, for example on an Orion in CW.
        If Port.IsHdwAndSoftPtt Then
            CYRETECPorts.SetXmit(aBoolean, RadioNr, RadioControlPort)
        Else
            If isRX = aBoolean Then
                CYRETECPorts.SetXmit(aBoolean, RadioNr, RadioControlPort)
            End If
        End If
        ' isRX is set at the end even when nothing was sent, so it always matches the state that
        ' was asked for.
        isRX = Not aBoolean
    End Sub
End Class
End Namespace
