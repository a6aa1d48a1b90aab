' Partial class members for one radio. A timer folds queued tuning distance into a single RIT
' change or frequency step. Parallel-port setup can share a PrinterPort between radios. Read-only
' queries classify the connected model, mode, band and VFO in use. Two toggles, AF gain mute and
' receive antenna, build model-specific commands and either send them through Output or queue them
' on CmdManager. Shared state is AccelPendingDistance and AccelTargetFreq for the timer, the Mute
' flag, and static per-port flags that remember which antenna command was sent last.
Namespace AlleRel.Net
Partial Public Class RadioInterface


    ''' <summary>
    ''' Each tick turns the distance gathered since the last tick into one tuning action. The timer
    ''' is stopped first, so it fires once per batch. AccelPendingDistance is cleared before any
    ''' tuning, and again on error, so input arriving during the step starts a fresh batch.
    ''' </summary>
    Private Sub AccelFlushTimer_Tick(sender As Object, e As EventArgs) Handles AccelFlushTimer.Tick
        Try
            AccelFlushTimer.Stop()
            If AccelPendingDistance = 0 Then Return
            If IsNotObject(Me.Port) Then
                AccelPendingDistance = 0
                Return
            End If

            ' The sign gives the step direction for RIT. The full signed total drives the VFO
            ' path.
            Dim iDir As Integer = Math.Sign(AccelPendingDistance)
            Dim iTotal As Double = AccelPendingDistance
            AccelPendingDistance = 0
            ' This pulls a stale target back to the current frequency when it lies behind the new
            ' direction, so a step never first jumps backwards. Example: tuning up with the target
            ' at 14000.0 and the radio at 14010.0, the target becomes 14010.0 before the step is
            ' added.
            If iDir > 0 Then
                If AccelTargetFreq < Me.Frequency() Then AccelTargetFreq = Me.Frequency()
            Else
                If AccelTargetFreq > Me.Frequency() Then AccelTargetFreq = Me.Frequency()
            End If
            Dim t As Long = TimeGetTime()
            ' OutputMinDelay is swapped for the faster accel value only for this step. The Finally
            ' restores it even when a zero increment causes an early Return inside the Try.
            Dim savedOutputMinDelay As Double = OutputMinDelay
            OutputMinDelay = AccelOutputMinDelay
            Try
                Select Case Me.Mode
                    Case "CW", "CW-R", "RTTY", "RTTY-R", "PSK", "PSK-R", "AFSK", "AFSK-R"
                        If CWUpDownIncrement = 0 Then Return
                        IsResetRadios = True
                        Me.SetRITOnOrOff()
                        ' Stores a timestamp 300 ms ahead of now in MouseWheelTuning.
                        MouseWheelTuning = t + 300
                        If Me.IsRITOn Then
                            ' With RIT on, only the direction counts and the magnitude is ignored.
                            ' One third of the CW increment is applied, for example ±10 for an
                            ' increment of 30.
                            Me.RITChange(iDir * CWUpDownIncrement / 3)
                        Else
                            ' The VFO moves by increment times total distance. With an increment
                            ' of 10 and a pending total of 4, the target rises by 40.
                            AccelTargetFreq += (CWUpDownIncrement * iTotal)
                            Me.SetFrequency(AccelTargetFreq, False, True, False, False)
                        End If
                    Case Else
                        If SSBUpDownIncrement = 0 Then Return
                        IsResetRadios = True
                        Me.SetRITOnOrOff()
                        MouseWheelTuning = t + 300
                        If Me.IsRITOn Then
                            ' In SSB-type modes RIT moves one full increment per flush, whatever
                            ' the distance.
                            Me.RITChange(iDir * SSBUpDownIncrement)
                        Else
                            ' Non-CW modes step three times harder. With an increment of 10 and a
                            ' total of -2, the target drops by 60.
                            AccelTargetFreq += (3 * SSBUpDownIncrement * iTotal)
                            Me.SetFrequency(AccelTargetFreq, False, True, False, False)
                        End If
                End Select
            Finally
                OutputMinDelay = savedOutputMinDelay
            End Try
        Catch ex As Exception
            HandleError(ex, "", "", "")
            AccelPendingDistance = 0
        End Try
    End Sub

    ''' <summary>
    ''' This returns at once when no LPT port is configured for this radio. Otherwise it creates or
    ''' reuses the control port, picks the antenna port, sets the initial pin states, and warns if
    ''' the I/O driver is not open.
    ''' </summary>
    Public Sub InitializeParallelPort()
        Try
            Dim mParallelPort As CYRETECPort = CYRETECPorts.LPTPortFor(RadioNr)
            If IsNotObject(mParallelPort) Then Return
            If IsNotObject(Me.RadioControlPort) Then
                RadioControlPort = New PrinterPort
            End If
            ' When both radios are configured on the same LPT port number, radio 1 takes radio 2's
            ' PrinterPort object, so both drive one port. This only works if radio 2 was set up
            ' first. If radio 2's port is still Nothing, RadioControlPort becomes Nothing and the
            ' pin setup below is skipped.
            If RadioNr = 1 Then
                If Not IsNotObject(CYRETECPorts.LPTPortFor(1)) Then
                    If Not IsNotObject(CYRETECPorts.LPTPortFor(2)) Then
                        If CYRETECPorts.LPTPortFor(1).PortNumber = CYRETECPorts.LPTPortFor(2).PortNumber Then
                            RadioControlPort = Station.RadioFor(2).RadioControlPort
                        End If
                    End If
                End If
            End If
            ' Only radio 2 can have its own antenna port. In every other case the antenna port is
            ' the same object as the control port, so pin writes through either one affect both.
            If CYRETECPorts.SeparateAntennaPort > 0 AndAlso RadioNr = 2 Then
                AntennaControlPort = New PrinterPort
                AntennaControlPort.SetBasePort(CYRETECPorts.SeparateAntennaPort)
                AntennaControlPort.SetAll(False)
            Else
                AntennaControlPort = RadioControlPort
            End If
            If Not IsNotObject(RadioControlPort) Then
                ' The order matters: set the base address, clear every pin, then raise pin 14. Pin
                ' 3 is cleared only when no DVK is active for this radio, so an active DVK keeps
                ' its pin state.
                RadioControlPort.SetBasePort(LPTPortSelection())
                RadioControlPort.SetAll(False)
                RadioControlPort.PinSet(14, True)
                If Not IsDVKActive(RadioNr) Then
                    RadioControlPort.PinSet(3, False)
                End If
            End If
            ' A return value of 0 means the driver did not open, so LPT writes cannot take effect
            ' until the program runs elevated.
            If IsInpOutDriverOpen() = 0 Then
                MsgBox("CYRETEC Logger must be Run As Administrator for LPT ports to operate." & vbCrLf & "You will only have to do this once." & vbCrLf & "Stop and restart CYRETEC Logger as Administrator now.", vbCritical, "LPT Port Inoperative")
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Models are matched by the numeric range between kMinIcom and kMaxIcom. With no radio
    ''' interface or no port, the result is False.
    ''' </summary>
    Public Function IsIcom() As Boolean
        Dim mIsIcom As Boolean
        If RadioInterfaceType = RadioCodes.kNoRadio OrElse IsNotObject(Me.Port) Then
            mIsIcom = False
            Return mIsIcom
        End If
        Select Case Me.Port.RadioType
            Case kMinIcom To kMaxIcom
                mIsIcom = True
            Case Else
                mIsIcom = False
        End Select
        Return mIsIcom
    End Function
    ''' <summary>
    ''' Unlike IsIcom, this is an explicit model list, so a new Icom model gets the digital-filter
    ''' treatment only once it is added here.
    ''' </summary>
    Public Function IsIcomWithDigitalFilterCommand() As Boolean
        Dim mIsIcomWithDigitalFilter = False
        If RadioInterfaceType = RadioCodes.kNoRadio OrElse IsNotObject(Me.Port) Then
            mIsIcomWithDigitalFilter = False
            Return mIsIcomWithDigitalFilter
        End If
        Select Case Me.Port.RadioType
            Case kIC705, kIC7300, kIC7300MK2, kIC905, kIC7600, kIC7800, kIC7610, kIC7760, kIC7850_51, kIC9700
                mIsIcomWithDigitalFilter = True
            Case Else
                mIsIcomWithDigitalFilter = False
        End Select
        Return mIsIcomWithDigitalFilter
    End Function
    Public Function IsYaesu() As Boolean
        Dim mIsYaesu As Boolean
        If RadioInterfaceType = RadioCodes.kNoRadio OrElse IsNotObject(Me.Port) Then
            mIsYaesu = False
            Return mIsYaesu
        End If
        Select Case Me.Port.RadioType
            Case kMinYaesu To kMaxYaesu
                mIsYaesu = True
            Case Else
                mIsYaesu = False
        End Select
        Return mIsYaesu
    End Function
    ''' <summary>
    ''' An explicit subset of Yaesu models, checked independently of the kMinYaesu to kMaxYaesu
    ''' range used by IsYaesu.
    ''' </summary>
    Public Function IsYaesuMX() As Boolean
        Dim mIsYaesu As Boolean
        If RadioInterfaceType = RadioCodes.kNoRadio OrElse IsNotObject(Me.Port) Then
            mIsYaesu = False
            Return mIsYaesu
        End If
        Select Case Me.Port.RadioType
            Case kFTDX10, kFTX1, kFT891, kFT991, kFT991a, kFTDX101D, kFTDX1200, kFT2000, kFTDX3000, kFTDX5000
                mIsYaesu = True
            Case Else
                mIsYaesu = False
        End Select
        Return mIsYaesu
    End Function
    ''' <summary>
    ''' The function name serves as the result variable. It is False unless a CW port exists for
    ''' this radio and reports WinKey.
    ''' </summary>
    Public Function IsWinKey() As Boolean
        IsWinKey = False
        If Not IsNotObject(CWPort) Then
            IsWinKey = CWPort.IsWinKey
        End If
        Return IsWinKey
    End Function
    ''' <summary>
    ''' The port is looked up on every call by RadioNr, so it tracks configuration changes.
    ''' </summary>
    Private Function CWPort() As CYRETECPort
        Return CYRETECPorts.CWPortFor(Me.RadioNr)
    End Function
    Public Function IsNoRadio() As Boolean
        Dim mIsNoRadio As Boolean
        mIsNoRadio = RadioInterfaceType = RadioCodes.kNoRadio
        Return mIsNoRadio
    End Function
    ''' <summary>
    ''' VFO B counts as the transmit VFO when split is on, or when the interface type is kVFORadio
    ''' even without split. Otherwise VFO A is used.
    ''' </summary>
    Public Function TXFreq() As Double
        TXFreq = 0
        If (IsSplit OrElse (RadioInterfaceType = RadioCodes.kVFORadio)) Then
            TXFreq = VFOBFrequency
        Else
            TXFreq = VFOAFrequency
        End If
        Return TXFreq
    End Function

    Public Function FullDescription() As String
        Dim fstring As String
        ' Values below 1,000,000 are shown numerically with two decimals. Larger values are shown
        ' as a band label, in "mm" above 24,250,000 and in "cm" otherwise.
        If Frequency() < 1000000 Then
            fstring = Format(Frequency(), "0.00")
        Else
            If Frequency() > 24250000 Then
                fstring = MMeterBandFor(Frequency()) & " mm"
            Else
                fstring = MeterBandFor(Frequency()) & " cm"
            End If
        End If
        If IsRITOn = True Then
            ' A positive offset gets an explicit plus sign, for example "+0.50". A negative one
            ' keeps its own minus, for example "-0.50".
            If RITFrequency >= 0 Then
                fstring = fstring & Format(RITFrequency, "+0.00")
            Else
                fstring = fstring & Format(RITFrequency, "0.00")
            End If
        End If
        If IsSplit = True Then
            fstring = fstring & " (" & Format(SplitFrequency(), "0.00") & ")"
        End If

        fstring = fstring & " " & Me.Mode
        fstring = fstring & " " & Description()
        ' The WAV directory is shown only for SSB, FM or AM, and only when it differs from the
        ' operator or station call. Only WavDir is upper-cased before the comparison.
        If WavDir IsNot Nothing AndAlso IsSSBMode() Then
            If WavDir.ToUpper <> OpOrStationCall(False) Then
                fstring = fstring & "   WavDir: " & WavDir
            End If
        End If
        fstring = fstring & " " & CYRETECDeveloperCaption
        Return fstring
    End Function

    ''' <summary>
    ''' Any RadioNr other than 1 maps to radio 1.
    ''' </summary>
    Public Function OtherRadio() As RadioInterface
        If Me.RadioNr = 1 Then
            Return Station.RadioFor(2)
        Else
            Return Station.RadioFor(1)
        End If
    End Function

    Public Function Band() As Single
        Return BandFor(Frequency())
    End Function

    Public Function IsCWMode() As Boolean
        ' Matches both "CW" and "CW-R".
        Return Left(Me.Mode, 2) = "CW"
    End Function
    Public Function IsSSBMode() As Boolean
        ' A mode ending in "SB" (USB, LSB) counts as voice, as do FM and AM.
        Return Right(Me.Mode, 2) = "SB" OrElse (Me.Mode = "FM") OrElse (Me.Mode = "AM")
    End Function
    ''' <summary>
    ''' This filters out one-off bogus readings. Values under 100 are rejected, and a repeat of the
    ''' last reading is accepted. A new reading is accepted only if it is on the same band as the
    ''' previous one, but lastfreq is updated either way. Example: last 14020 and reading 7010 gives
    ''' False and stores 7010; a second 7010 then gives True.
    ''' </summary>
    Private Function IsConfirmedVFOAFrequency(ByRef AFreq As Double) As Boolean
        If AFreq < 100 Then Return False
        If lastfreq = AFreq Then Return True
        IsConfirmedVFOAFrequency = BandFor(AFreq) = BandFor(lastfreq)
        lastfreq = AFreq
    End Function

    Private Function IsConfirmedVFOBFrequency(ByRef AFreq As Double) As Boolean
        If AFreq < 100 Then Return False
        ' When LastVFOBFreq is unset, it is seeded with the reading, so the first valid VFO B
        ' value is accepted immediately.
        If LastVFOBFreq = 0 Then
            LastVFOBFreq = AFreq
        End If
        If LastVFOBFreq = AFreq Then Return True
        IsConfirmedVFOBFrequency = BandFor(AFreq) = BandFor(LastVFOBFreq)
        LastVFOBFreq = AFreq
    End Function

    Public Function IsCQFrequency() As Boolean
        IsCQFrequency = True
        ' True if either the receive frequency or the transmit frequency is a CQ frequency
        ' according to PacketManager. This matters in split operation.
        If PacketManager.IsCQFrequency(Frequency()) OrElse PacketManager.IsCQFrequency(TXFreq()) Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function IsConnected() As Boolean
        Dim mIsConnected As Boolean
        mIsConnected = Not (RadioInterfaceType = RadioCodes.kNoRadio)
        Return mIsConnected
    End Function

    Public Sub SetTransceiverOffset(ByRef AFreq As Double)
        ' If either digital interface exists with SFC enabled, the offset is left alone. Both
        ' sides of And are evaluated.
        If DigitalMMTYIo.DigitalInterface1 IsNot Nothing And DigitalMMTYIo.SFCEnabled1 Then
            Return
        End If
        If DigitalMMTYIo.DigitalInterface2 IsNot Nothing And DigitalMMTYIo.SFCEnabled2 Then
            Return
        End If
        TrvrOffset = OffsetForBand(BandFor(AFreq))
        ' In non-SO2R use, radio 1 copies its transverter offset to the other radio, so both stay
        ' consistent.
        If IsSO2R = False AndAlso (Me.RadioNr = 1) Then
            OtherRadio.TrvrOffset = TrvrOffset
        End If
    End Sub

    ''' <summary>
    ''' The radio model of the port, RadioType.None without a port. A property typed like its name,
    ''' so RadioType.X inside this class names the enum's members.
    ''' </summary>
    Public ReadOnly Property RadioType() As RadioType
        Get
            If IsNotObject(Me.Port) Then
                Return RadioType.None
            End If
            ' CType only reinterprets the number, so a port type with no matching enum member
            ' still passes through as that raw value.
            Return CType(Port.RadioType, RadioType)
        End Get
    End Property

    ''' <summary>
    ''' Values above 255 wrap modulo 256, and the result is padded to two digits. Example: 300
    ''' becomes 44, shown as "2C".
    ''' </summary>
    Private Function HexOf(ByVal AscNum As Short) As String
        If AscNum > 255 Then
            AscNum = AscNum Mod 256
        End If
        HexOf = Hex(AscNum)
        If Len(HexOf) = 1 Then HexOf = "0" & HexOf
    End Function

    ''' <summary>
    ''' Non-string input is formatted first. Because aStr is ByRef, the caller's variable is
    ''' replaced by the formatted string.
    ''' </summary>
    Public Sub TraceRadioLog(ByRef aStr As Object, Optional ByVal Include2ndLine As Boolean = True)
        If IsRadioCommandLogging = True Then
            If TypeName(aStr) <> "String" Then
                aStr = FormatString(aStr)
            End If
            LogError(aStr, "", False)
        End If
    End Sub

    ''' <summary>
    ''' tDelay is a Static local in an instance method, so each radio keeps its own countdown. A
    ''' suspend call sets it to 30 and returns 200. After that, 30 ordinary calls, each restamping
    ''' LastTime and counting down, must happen before a check call reports real elapsed
    ''' milliseconds.
    ''' </summary>
    Public Function IsRadioTimeout(ByRef rn As Short, Optional ByRef CheckTimeout As Boolean = False, Optional ByRef SuspendTimeout As Boolean = False) As Integer
        Static tDelay As Short
        Dim dt As Integer = 200
        If SuspendTimeout Then
            tDelay = 30
            Return dt
        End If
        If CheckTimeout AndAlso tDelay = 0 AndAlso LastTime <> 0 Then
            dt = TimeGetTime() - LastTime
            ' A negative difference, as when the millisecond counter wraps, falls back to the
            ' default of 200.
            If dt < 0 Then
                dt = 200
            End If
        Else
            LastTime = TimeGetTime()
            If tDelay <> 0 Then tDelay -= 1
        End If
        Return dt
    End Function
    Public Sub SuspendRadioTimeout()
        ' Both the active and the second radio objects are suspended, whichever one this is.
        Station.ActiveRadio.IsRadioTimeout(Me.RadioNr, False, True)
        Station.SecondRadio.IsRadioTimeout(Me.RadioNr, False, True)
        IsResetRadios = False
    End Sub
    ''' <summary>
    ''' Mute = True means audio is currently silenced, so the command restores AFGain and then Mute
    ''' flips to False. SetAudio 1 therefore forces unmute, 2 forces mute, and 0 toggles. Models not
    ''' listed get no command and keep their Mute state.
    ''' </summary>
    Public Sub AFGainToggle(Optional ByRef SetAudio As Short = 0)
        Try
            Dim s As String
            Dim b() As Byte
            If Me.IsNoRadio OrElse IsSending OrElse (Me.isRX = False) Then Return
            If SetAudio = 1 Then Me.Mute = True
            If SetAudio = 2 Then Me.Mute = False
            Select Case Me.Port.RadioType
                Case kMinFlex To kMaxFlex
                    If Mute = True Then
                        ' The gain is zero-padded to three digits, for example AFGain 45 gives
                        ' "ZZAG045;".
                        s = "ZZAG" & Format(AFGain, "000") & ";"
                    Else
                        s = "ZZAG000;"
                    End If
                    Output(s)
                    Mute = Not Mute
                Case kMinIcom To kMaxIcom
                    ' The gain is packed into CI-V bytes from its three decimal digits. For "045",
                    ' b(6) = 0 and b(7) = 16*4+5, which is &H45. The frame is queued on CmdManager
                    ' instead of being written directly.
                    ReDim b(8)
                    b(0) = &HFE
                    b(1) = &HFE
                    b(2) = RadioCodes.kIcomCode(RadioNr)
                    b(3) = &HE0
                    b(4) = &H14
                    b(5) = &H1
                    If Mute = True Then
                        s = Format(AFGain, "000")
                        b(6) = CShort(Mid(s, 1, 1))
                        b(7) = 16 * CShort(Mid(s, 2, 1)) + CShort(Mid(s, 3, 1))
                        b(8) = &HFD
                        If IsNothing(CmdManager) = False Then
                            CmdManager.Add(&H21, b, "")
                        End If
                    Else
                        b(6) = &H1
                        b(7) = &H0
                        b(8) = &HFD
                        If IsNothing(CmdManager) = False Then
                            CmdManager.Add(&H21, b, "")
                        End If
                    End If
                    Mute = Not Mute
                Case kTS480, kTS590, kTS890, kTS2000, kTS990, kFTDX10, kFT450, kFTX1, kFT710, kFT950, kFT991, kFT991a, kFTDX101D, kFTDX1200, kFT2000, kFTDX3000, kFTDX5000, kFTDX9000
                    If Mute = True Then
                        ' Kenwood and Yaesu models take an extra "0" after AG. The Elecraft branch
                        ' below does not.
                        s = "AG0" & Format(AFGain, "000") & ";"
                    Else
                        s = "AG0000;"
                    End If
                    Output(s)
                    Mute = Not Mute
                Case kK3, kKX3, kK4
                    If Mute = True Then
                        s = "AG" & Format(AFGain, "000") & ";"
                    Else
                        s = "AG000;"
                    End If
                    Output(s)
                    Mute = Not Mute
                Case kOmniVII
                    ReDim b(4)
                    b(0) = 42
                    b(1) = 85
                    If Mute = True Then
                        ' In this binary frame, the gain goes directly into the third byte.
                        b(2) = AFGain
                    Else
                        b(2) = 0
                    End If
                    b(3) = 13
                    Output(b)
                    Mute = Not Mute
                Case kOrion
                    s = "*UM"
                    If Mute = True Then
                        ' The gain is sent as an unpadded decimal followed by a carriage return.
                        s = s & CStr(AFGain) & vbCr
                    Else
                        s = s & "0" & vbCr
                    End If
                    Output(s)
                    Mute = Not Mute
            End Select
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub
    ''' <summary>
    ''' The static flags persist across calls for this radio. For toggling models, selecting a new
    ''' port first inverts that port's flag. This undoes the trailing toggle, so returning to a port
    ''' repeats the variant last sent for it, while repeated presses on the same port alternate
    ''' between the plain and Rx commands. From the initial False state, the first press sends the
    ''' Rx variant.
    ''' </summary>
    Public Sub RadioAntRxAnt(ByRef AntennaPort As Short)
        Static lastAntennaPort As Short
        Static ant1Rx As Boolean
        Static ant2Rx As Boolean
        Static ant3Rx, ant4Rx As Boolean
        Try
            If Me.IsNoRadio OrElse IsSending OrElse (Me.isRX = False) Then Return
            Select Case Me.Port.RadioType
                Case kFlexRX2, kFlex, kFlex6000
                    Select Case AntennaPort
                        Case 1
                            If lastAntennaPort <> AntennaPort Then ant1Rx = Not ant1Rx
                            If ant1Rx Then
                                Output(RadioCodes.sAnt1Rx(RadioNr))
                            Else
                                Output(RadioCodes.sAnt1(RadioNr))
                            End If
                            ant1Rx = Not ant1Rx
                        Case 2
                            If lastAntennaPort <> AntennaPort Then ant2Rx = Not (ant2Rx)
                            If ant2Rx Then
                                Output(RadioCodes.sAnt2Rx(RadioNr))
                            Else
                                Output(RadioCodes.sAnt2(RadioNr))
                            End If
                            ant2Rx = Not (ant2Rx)
                        Case 3
                            If lastAntennaPort <> AntennaPort Then ant3Rx = Not (ant3Rx)
                            If ant3Rx Then
                                Output(RadioCodes.sAnt3Rx(RadioNr))
                            Else
                                Output(RadioCodes.sAnt3(RadioNr))
                            End If
                            ant3Rx = Not (ant3Rx)
                    End Select
                Case kIC756, kIC756Pro, kIC756Pro2, kIC756Pro3, kIC7700, kIC7600, kIC7800, kIC7610, kIC7760, kIC7850_51
                    ' Icom commands go through CmdManager. Without one, the method returns before
                    ' lastAntennaPort is updated.
                    If IsNothing(CmdManager) Then Return
                    Select Case AntennaPort
                        Case 1
                            If lastAntennaPort <> AntennaPort Then ant1Rx = Not ant1Rx
                            If ant1Rx Then
                                CmdManager.Add(&H3, RadioCodes.sAnt1Rx(RadioNr), "")
                            Else
                                CmdManager.Add(&H3, RadioCodes.sAnt1(RadioNr), "")
                            End If
                            ant1Rx = Not ant1Rx
                        Case 2
                            If lastAntennaPort <> AntennaPort Then ant2Rx = Not (ant2Rx)
                            If ant2Rx Then
                                CmdManager.Add(&H3, RadioCodes.sAnt2Rx(RadioNr), "")
                            Else
                                CmdManager.Add(&H3, RadioCodes.sAnt2(RadioNr), "")
                            End If
                            ant2Rx = Not (ant2Rx)
                        Case 3
                            ' Ports 3 and 4 are honoured only on these three models. Other Icoms
                            ' in this group ignore those ports.
                            If Me.Port.RadioType = kIC7700 OrElse Me.Port.RadioType = kIC7800 OrElse Me.Port.RadioType = kIC7850_51 Then
                                If lastAntennaPort <> AntennaPort Then ant3Rx = Not (ant3Rx)
                                If ant3Rx Then
                                    CmdManager.Add(&H3, RadioCodes.sAnt3Rx(RadioNr), "")
                                Else
                                    CmdManager.Add(&H3, RadioCodes.sAnt3(RadioNr), "")
                                End If
                                ant3Rx = Not (ant3Rx)
                            End If
                        Case 4
                            If Me.Port.RadioType = kIC7700 OrElse Me.Port.RadioType = kIC7800 OrElse Me.Port.RadioType = kIC7850_51 Then
                                If lastAntennaPort <> AntennaPort Then ant4Rx = Not (ant4Rx)
                                If ant4Rx Then
                                    CmdManager.Add(&H3, RadioCodes.sAnt4Rx(RadioNr), "")
                                Else
                                    CmdManager.Add(&H3, RadioCodes.sAnt4(RadioNr), "")
                                End If
                                ant4Rx = Not (ant4Rx)
                            End If
                    End Select
                ' These models get plain antenna selection only, for ports 1 and 2, with no Rx
                ' toggle.
                Case kIC746, kIC746Pro, kIC775
                    If IsNothing(CmdManager) Then Return
                    Select Case AntennaPort
                        Case 1
                            CmdManager.Add(&H3, RadioCodes.sAnt1(RadioNr), "")
                        Case 2
                            CmdManager.Add(&H3, RadioCodes.sAnt2(RadioNr), "")
                    End Select
                Case kKenwood, kKenwoodSlow, kK2, kFT950
                    Select Case AntennaPort
                        Case 1
                            Output(RadioCodes.sAnt1(RadioNr))
                        Case 2
                            Output(RadioCodes.sAnt2(RadioNr))
                    End Select
                Case kK3, kK4
                    Select Case AntennaPort
                        Case 1
                            ' The K3 and K4 receive the antenna and Rx commands together in one
                            ' write.
                            Output(RadioCodes.sAnt1(RadioNr) & RadioCodes.sAnt1Rx(RadioNr))
                        Case 2
                            Output(RadioCodes.sAnt2(RadioNr) & RadioCodes.sAnt2Rx(RadioNr))
                    End Select
                Case kTS590, kTS890, kTS2000, kTS990, kFTDX101D, kFT2000, kFTDX5000, kFTDX9000, kOrion
                    Select Case AntennaPort
                        Case 1
                            If lastAntennaPort <> AntennaPort Then ant1Rx = Not (ant1Rx)
                            If ant1Rx Then
                                Output(RadioCodes.sAnt1Rx(RadioNr))
                            Else
                                Output(RadioCodes.sAnt1(RadioNr))
                            End If
                            ant1Rx = Not (ant1Rx)
                        Case 2
                            If lastAntennaPort <> AntennaPort Then ant2Rx = Not (ant2Rx)
                            If ant2Rx Then
                                Output(RadioCodes.sAnt2Rx(RadioNr))
                            Else
                                Output(RadioCodes.sAnt2(RadioNr))
                            End If
                            ant2Rx = Not (ant2Rx)
                        Case 3
                            ' In this group, only the FTDX9000 handles ports 3 and 4.
                            If Me.Port.RadioType = kFTDX9000 Then
                                If lastAntennaPort <> AntennaPort Then ant3Rx = Not (ant3Rx)
                                If ant3Rx Then
                                    Output(RadioCodes.sAnt3Rx(RadioNr))
                                Else
                                    Output(RadioCodes.sAnt3(RadioNr))
                                End If
                                ant3Rx = Not (ant3Rx)
                            End If
                        Case 4
                            If Me.Port.RadioType = kFTDX9000 Then
                                If lastAntennaPort <> AntennaPort Then ant4Rx = Not (ant4Rx)
                                If ant4Rx Then
                                    Output(RadioCodes.sAnt4Rx(RadioNr))
                                Else
                                    Output(RadioCodes.sAnt4(RadioNr))
                                End If
                                ant4Rx = Not (ant4Rx)
                            End If
                    End Select
                ' These two models send nothing, but lastAntennaPort is still updated below.
                Case kFTDX1200
                Case kFTDX3000
            End Select
            ' The port is recorded even when no command was sent, so the next press on a different
            ' port still sees a port change.
            lastAntennaPort = AntennaPort
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub
End Class
End Namespace
