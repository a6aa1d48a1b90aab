' Sends VFO-swap, RIT and tuning-step commands to the attached radio, picking the command form
' from the port's radio type. A swap either sends a native swap code from RadioCodes or is done by
' hand: this radio's mode and frequency are saved, OtherRadio's values are written here, and then
' the saved values are written to OtherRadio. Mouse-wheel steps are throttled, RIT is switched to
' follow the entry window's Run box, and each step then goes either to RITChange or to
' SetFrequency. Accelerated tuning sends nothing itself; it adds to AccelPendingDistance and
' starts AccelFlushTimer. IgnoreRadioInterruptTimeValue turns a number of ignored polls into timer
' ticks.
Imports System.Threading
Imports AlleRel.SharedCode
Imports AlleRel.AlleRelCommon
Namespace AlleRel.Net
Partial Public Class RadioInterface

    'Acceleration smoothing state
    'End Acceleration smoothing state

    Public Function IgnoreRadioInterruptTimeValue() As Integer
        'convert the number of polls to be ignored by the radio interrupt (frequency dialog) to timer ticks

        If RadioInterfaceType = RadioCodes.kNoRadio OrElse IsNotObject(Port) Then
            ' With no radio or no port there is no poll timer to scale, so a fixed 400 is
            ' returned. The same fallback is used when a timer is missing or an exception is
            ' caught.
            Return 400
        End If

        Try

            Dim nmbrPollsToIgnore As Integer

            ' The result is the poll count times the timer interval. For example, an Icom polled
            ' every 100 ms gives 5 × 100 = 500, and any other type gives 4 × 100 = 400.
            Select Case Port.RadioType
                Case kMinIcom To kMaxIcom
                    'Icoms produce a lot of unsolicited messages from myriad knob twiddling, otherwise it messes up the poll statemachine
                    nmbrPollsToIgnore = 5
                Case Else
                    nmbrPollsToIgnore = 4
            End Select


            ' Outside SO2R, radio 2 takes its value from OtherRadio's RadioTimer interval rather
            ' than its own.
            If Not IsSO2R And RadioNr = 2 Then
                If IsNotObject(OtherRadio.RadioTimer) Then
                    Return 400
                Else
                    Return nmbrPollsToIgnore * OtherRadio.RadioTimer.interval
                End If
            Else
                If IsNotObject(RadioTimer) Then
                    Return 400
                Else
                    Return nmbrPollsToIgnore * RadioTimer.interval
                End If
            End If

        Catch ex As Exception
            ' The error is reported, and control then falls through to the default of 400 below.
            HandleError(ex, "", "", "")
        End Try


        Return 400

    End Function

    Public Function IsActive() As Boolean
        ' Returns True when this instance's RadioNr matches Station.ActiveRadio's.
        If RadioNr = Station.ActiveRadio.RadioNr Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Chooses per radio family between a native swap code and a manual swap. Kenwood and generic
    ''' Yaesu send sSwapVfos only when IsRadioCode accepts it, and Icom queues it through CmdManager
    ''' instead of writing it directly.
    ''' </summary>
    Public Sub SwapVFOFreqs()
        If IsNotObject(Port) Then Exit Sub
        Select Case Port.RadioType
            Case kMinKenwood To kMaxKenwood
                If IsRadioCode(RadioCodes.sSwapVfos(RadioNr)) Then
                    Output(RadioCodes.sSwapVfos(RadioNr))

                Else
                    SwapVFOsManual()
                End If
            Case kMinIcom To kMaxIcom
                If IsRadioCode(RadioCodes.sSwapVfos(RadioNr)) Then
                    If Not IsNothing(CmdManager) Then CmdManager.Add(3, RadioCodes.sSwapVfos(RadioNr), "")
                Else
                    SwapVFOsManualIcom()
                End If

            Case kFT817, kFT857, kFT897
                SwapVFOsManualNoVfoSelect()
            ' These models get no swap code here; selecting whichever receive VFO is not current,
            ' as told by IsVFOA, stands in for the swap.
            Case kFT80c, kFT757gxii
                If IsVFOA Then
                    Output(RadioCodes.sVFOBRx(RadioNr))
                Else
                    Output(RadioCodes.sVFOARx(RadioNr))
                End If
            ' These models always get sVFOBRx, whichever VFO is current.
            Case kFT990, kFT990_1p2, kFT920
                Output(RadioCodes.sVFOBRx(RadioNr))
            Case kFTDX10, kFT710
                'K3 code
                SwapVFOsManual()

            ' Select Case takes the first matching case, so the specific model cases above win
            ' over this range for any model they list.
            Case kMinYaesu To kMaxYaesu
                If IsRadioCode(RadioCodes.sSwapVfos(RadioNr)) Then
                    Output(RadioCodes.sSwapVfos(RadioNr))
                Else
                    SwapVFOsManual()
                End If

            Case kOrion, kFlexRX2, kFlex, kFlex6000
                Output(RadioCodes.sSwapVfos(RadioNr))

            Case Else
                SwapVFOsManual()
        End Select

        ' Every branch ends here, so state is re-read from the radio after any kind of swap.
        GetInformation()
    End Sub

    ''' <summary>
    ''' Mode and frequency are saved first because the SetMode and SetFrequency calls below
    ''' overwrite them.
    ''' </summary>
    Private Sub SwapVFOsManual()
        Dim savedMode As String
        Dim freq As Double
        savedMode = Mode ' Variable to store mode to be set after swapping.
        freq = Frequency()

        ' In SO1V or SO2V the modes are exchanged with OtherRadio too; in other arrangements only
        ' the frequencies move.
        If IsSO1V OrElse IsSO2V Then
            SetMode(OtherRadio.Mode, False, True)
        End If

        SetFrequency(VFOBFrequency(), False, False, False, True) ' Set the frequency, too late to set the mode which would be overwritten.

        If IsSO1V OrElse IsSO2V Then
            OtherRadio.SetMode(savedMode, False, True)
        End If

        ' Example in SO2R: with the radio at 14025 and VFOB at 14030, the radio moves to 14030,
        ' the split frequency becomes 14025, and split is turned off.
        If IsSO2R Then
            SetSplitFrequency(freq)
            SetSplit(False)
        Else
            OtherRadio.SetFrequency(freq, False, False, False, True)
        End If
    End Sub

    ''' <summary>
    ''' Writes raw frequency bytes with IcomBCDByte while switching the receive VFO between them.
    ''' Each write is mirrored into both this radio's and OtherRadio's VFOA/VFOB fields, so the
    ''' cached values agree with what was sent. In SO2R nothing is sent.
    ''' </summary>
    Private Sub SwapVFOsManualIcom()

        ' Manually swap frequencies between the current radio and its other VFO
        Dim amode As String
        Dim afreq As Double
        amode = Mode ' Variable to store this radio's mode.
        afreq = Frequency() ' Variable to remember this radio's original frequency.

        Select Case True
            Case IsSO2V, IsSO1V

                ' Without kVFORadio, OtherRadio's frequency goes into VFOA, the radio switches to
                ' VFOB and writes the saved frequency, then returns to VFOA. Example: this radio
                ' at 7010 and the other at 7020 end with VFOA at 7020 and VFOB at 7010.
                If RadioInterfaceType <> RadioCodes.kVFORadio Then
                    SetMode(OtherRadio.Mode, False, False)


                    'Need to swap VFOs and
                    'Set the frequency of this radio's frequency to the other radio
                    Output(IcomBCDByte(OtherRadio.Frequency, 5, Port.IcomCode, 0))
                    VFOAFrequency = OtherRadio.Frequency
                    OtherRadio.VFOAFrequency = OtherRadio.Frequency


                    'This radio's frequency in Other Radio VFOB
                    Output(RadioCodes.sVFOBRx(RadioNr))
                    OtherRadio.SetMode(amode, False, False)   ' This radio mode on Other Radio
                    Output(IcomBCDByte(afreq, 5, Port.IcomCode, 0))
                    VFOBFrequency = afreq
                    OtherRadio.VFOBFrequency = afreq


                    ' Other radio is back on VFOA
                    Output(RadioCodes.sVFOARx(RadioNr))
                Else
                    ' With kVFORadio the same sequence runs mirrored: VFOB gets the other
                    ' frequency, VFOA gets the saved one, and the radio ends on VFOB.
                    SetMode(OtherRadio.Mode, False, False)


                    'Need to swap VFOs and
                    'Set the frequency of this radio's frequency to the other radio
                    Output(IcomBCDByte(OtherRadio.Frequency, 5, Port.IcomCode, 0))
                    VFOBFrequency = OtherRadio.Frequency
                    OtherRadio.VFOBFrequency = OtherRadio.Frequency


                    'This radio's frequency in Other Radio VFOA
                    Output(RadioCodes.sVFOARx(RadioNr))
                    OtherRadio.SetMode(amode, False, False)   ' This radio mode on Other Radio
                    Output(IcomBCDByte(afreq, 5, Port.IcomCode, 0))
                    VFOAFrequency = afreq
                    OtherRadio.VFOAFrequency = afreq


                    ' Other radio is back on VFOB
                    Output(RadioCodes.sVFOBRx(RadioNr))
                End If


            Case IsSO2R

        End Select


    End Sub

    ''' <summary>
    ''' The current VFO takes OtherRadio's mode and frequency, and sSwapVfos toggles over. The saved
    ''' values are then written through OtherRadio, and a second toggle leaves the original VFO
    ''' selected.
    ''' </summary>
    Private Sub SwapVFOsManualNoVfoSelect()
        Dim savedMode As String
        Dim freq As Double
        savedMode = Mode ' Variable to store mode to be set after swapping.
        freq = Frequency()

        SetMode(OtherRadio.Mode, False, True)
        SetFrequency(OtherRadio.Frequency, True, False, False, True)
        Output(RadioCodes.sSwapVfos(RadioNr))

        OtherRadio.SetMode(savedMode, False, True)
        OtherRadio.SetFrequency(freq, True, False, False, True)
        Output(RadioCodes.sSwapVfos(RadioNr))

        Return

    End Sub

    Public Sub SetRITOnOrOff()

        ' Both RIT codes must be configured, or the call does nothing.
        If Not IsRadioCode(RadioCodes.sRITOn(RadioNr)) Then Exit Sub
        If Not IsRadioCode(RadioCodes.sRITOff(RadioNr)) Then Exit Sub

        ' RIT follows this radio's Run box. IsRITOn remembers the last state sent, so a command
        ' goes out only when that state changes.
        If Station.EntryWindowFor(RadioNr).RunBox.Checked Then
            If Not IsRITOn Then
                Output(RadioCodes.sRITOn(RadioNr))
                IsRITOn = True
            End If
        Else
            If IsRITOn Then
                Output(RadioCodes.sRITOff(RadioNr))
                IsRITOn = False
            End If
        End If

    End Sub


    ''' <summary>
    ''' Frequencies are multiplied by 1000 to give the Hz fields the commands take. Some branches
    ''' send the new total offset (RITFrequency + incr), others only the step. RITFrequency is
    ''' advanced at the end unless a branch exits early.
    ''' </summary>
    Private Sub RITChange(ByRef incr As Double)
        Dim s As String = ""
        Dim y As Double
        Dim x As Double

        Dim t As Integer = 0
        Dim h As Integer = 0
        Dim m As Integer = 0
        Dim th As Integer = 0
        Dim b(9) As Byte

        Select Case Port.RadioType
            Case kIC7800, kIC7850_51, kIC7100, kIC7700, kIC7600, kIC7610, kIC7760, kIC7300, kIC7300MK2, kIC9700, kIC705, kIC905
                'Icom 756, 736, 7410, Elecraft K4 
                y = (RITFrequency + incr) * 1000
                ' The Icom offset field holds four digits, so a total beyond ±9999 Hz is dropped
                ' without updating RITFrequency.
                If y > 9999 Or y < -9999 Then
                    Exit Sub
                End If
                ' b(8) is the sign byte: 1 for a negative offset, 0 otherwise.
                If y < 0 Then
                    b(8) = 1
                Else
                    b(8) = 0
                End If
                y = Math.Abs(y)
                ' Splits the offset into decimal digits. For example, y = 1234 gives t=1, h=2,
                ' m=3, th=4, packed as b(6)=&H34 and b(7)=&H12, low digits first.
                t = CInt((y) \ 1000)
                h = CInt((y - (t * 1000)) \ 100)
                m = CInt((y - (t * 1000) - (h * 100)) \ 10)
                th = CInt((y - (t * 1000) - (h * 100) - (m * 10)) * 1)
                ' This is standard CI-V framing: two FE preambles, the radio address, controller
                ' E0, command 21 with sub-command 00, the data bytes, and the FD terminator.
                b(0) = &HFE
                b(1) = &HFE
                b(2) = RadioCodes.kIcomCode(RadioNr)
                b(3) = &HE0
                b(4) = &H21
                b(5) = 0
                b(6) = (CByte(m) << 4) Or CByte(th) ' RIT frequency 10 Hz and 1 Hz digits
                b(7) = (CByte(t) << 4) Or CByte(h) ' RIT frequency 1 kHz and 100 Hz digits
                b(9) = &HFD
                ' Only this Icom branch moves IgnorePollsUntil forward, to RITKeyDelayTime past
                ' now.
                IgnorePollsUntil = TimeGetTime() + RITKeyDelayTime
                If Not IsNothing(CmdManager) Then CmdManager.Add(4, b, "")
            Case kK3, kK4, kKX3
                'TS590, TS990, TS890
                y = (RITFrequency + incr) * 1000
                ' Sends the absolute offset. The "+0000" format forces a plus sign, and negative
                ' values carry their own minus: 0.05 gives "RO+0050;" and -0.05 gives "RO-0050;".
                If y < 0 Then
                    s = "RO" + Format(y, "0000") + ";"
                Else
                    s = "RO" + Format(y, "+0000") + ";"
                End If
                Output(s)

            Case kTS480, kTS590, kTS890, kTS990, kTS2000, kExpertSDR
                ' These models take a relative step instead: incr -0.02 gives "RD00020;".
                y = Math.Abs(incr) * 1000
                If incr > 0 Then
                    s = "RU" + Format(y, "00000") + ";"
                Else
                    s = "RD" + Format(y, "00000") + ";"
                End If
                Output(s)
            ' The remaining Kenwood models get repeated ru/rd steps, two of them when |incr| is
            ' below 30 and ten otherwise.
            Case kMinKenwood To kMaxKenwood
                If incr > 0 Then
                    If Math.Abs(incr) < 30 Then
                        Output("ru;ru;")
                    Else
                        Output("ru;ru;ru;ru;ru;ru;ru;ru;ru;ru;")
                    End If
                Else
                    If Math.Abs(incr) < 30 Then
                        Output("rd;rd;")
                    Else
                        Output("rd;rd;rd;rd;rd;rd;rd;rd;rd;rd;")
                    End If
                End If

            Case kFlexRX2, kFlex
                y = (RITFrequency + incr) * 1000
                If y < 0 Then
                    ' Uses the same sign handling as the RO form, with four digits for these
                    ' models and five for Flex6000.
                    s = "ZZRF" + Format(y, "0000") + ";"
                Else
                    s = "ZZRF" + Format(y, "+0000") + ";"
                End If
                Output(s)
            Case kFlex6000
                y = (RITFrequency + incr) * 1000
                If y < 0 Then
                    s = "ZZRG" + Format(y, "00000") + ";"
                Else
                    s = "ZZRG" + Format(y, "+00000") + ";"
                End If
                Output(s)
            Case kOrion
                ' The offset is sent in Hz, unformatted, to main (RMR) or sub (RMS) according to
                ' IsVFOA.
                If IsVFOA Then
                    Output("*RMR" & (RITFrequency + incr) * 1000 & vbCr)
                Else
                    Output("*RMS" & (RITFrequency + incr) * 1000 & vbCr)
                End If
            Case kFT1000, kFT890, kFT920, kFT990, kFT990_1p2, kFT1000MP
                ' YaesuClarifierCmd is given the new total, not the step.
                Output(YaesuClarifierCmd(RITFrequency + incr))

            Case kFTX1
                Dim a As String = "0"
                y = Math.Abs(RITFrequency + incr) * 1000
                ' The sign is written separately from the absolute digits, and the third character
                ' is 1 for kVFORadio. Example: a total of -0.12 without kVFORadio gives
                ' "CF001-0120;".
                If RadioInterfaceType = RadioCodes.kVFORadio Then
                    a = "1"
                End If
                If (RITFrequency + incr) >= 0 Then
                    s = "CF" + a & "01+" + Format(y, "0000") + ";"
                Else
                    s = "CF" + a & "01-" + Format(y, "0000") + ";"
                End If
                Output(s)
            Case kFTDX9000, kFTDX5000, kFTDX3000, kFT2000, kFTDX1200, kFT950, kFT891, kFTDX101D, kFTDX10, kFT450, kFT991, kFT991a
                '231 FT991
                '272 FTdx101D
                '270 FT710
                y = Math.Abs(incr) * 1000
                ' These models take a relative four-digit step, such as "RU0050;" for incr 0.05.
                If incr > 0 Then
                    s = "RU" + Format(y, "0000") + ";"
                Else
                    s = "RD" + Format(y, "0000") + ";"
                End If
                Output(s)

            Case kFT710
                ' Unlike kFTX1, this sends only incr, not the running total.
                y = Math.Abs(incr) * 1000
                If RadioInterfaceType = RadioCodes.kVFORadio Then
                    If incr >= 0 Then
                        s = "CF101+" + Format(y, "0000") + ";"
                    Else
                        s = "CF101-" + Format(y, "0000") + ";"
                    End If
                Else
                    If incr >= 0 Then
                        s = "CF001+" + Format(y, "0000") + ";"
                    Else
                        s = "CF001-" + Format(y, "0000") + ";"
                    End If
                End If
                Output(s)

            Case Else
                ' Radios with no RIT command here retune the main frequency by incr instead.
                SetFrequency(Frequency() + incr, False, True, False, True)

        End Select
        ' Runs for every branch that did not exit early, so the RIT total stays in step with what
        ' was sent.
        RITFrequency += incr
        IgnoreSwapsUntil = 1
    End Sub

    Public Sub TuneUp()
        TuneStep(1)
    End Sub
    Public Sub TuneDown()
        TuneStep(-1)
    End Sub

    Private Sub TuneStep(ByVal direction As Integer)
        Dim timestamp As Long = TimeGetTime()
        ' A call within OutputMinDelay of the last accepted one is dropped while the radio is
        ' alive and a type is set. The timestamp below is updated only for accepted calls.
        If (lastmousewheelevent + OutputMinDelay) > TimeGetTime() And Not IsDead() And RadioType() <> RadioType.None Then
            Exit Sub
        End If

        lastmousewheelevent = TimeGetTime()

        If IsNotObject(Port) Then
            Exit Sub
        End If

        ' CW and digital modes step by CWUpDownIncrement and all others by SSBUpDownIncrement; a
        ' zero increment turns stepping off.
        Select Case Mode()
            Case "CW", "CW-R", "RTTY", "RTTY-R", "PSK", "PSK-R", "AFSK", "AFSK-R"
                If CWUpDownIncrement = 0 Then Exit Sub
                IsResetRadios = True

                ' Called first so that IsRITOn reflects the Run box before the choice between RIT
                ' and main tuning.
                SetRITOnOrOff()
                ' MouseWheelTuning is set to 300 ms past the time this event started.
                MouseWheelTuning = timestamp + 300

                If IsRITOn Then
                    RITChange(direction * CWUpDownIncrement)
                Else
                    ' Modifier keys snap to a grid: Ctrl+Alt to 100, Ctrl to 10, Alt to 1.
                    ' Ctrl+Alt must come first because the first true case wins. Example with
                    ' Ctrl: 14025.37 steps up to 14030 and down to 14020, and an on-grid 14020
                    ' steps down to 14010.
                    Select Case True
                        Case My.Computer.Keyboard.CtrlKeyDown And My.Computer.Keyboard.AltKeyDown
                            SetFrequency(If(direction > 0, (Math.Floor(Frequency() / 100)) * 100 + 100, (Math.Ceiling(Frequency() / 100)) * 100 - 100), False, True, False, False)
                        Case My.Computer.Keyboard.CtrlKeyDown
                            SetFrequency(If(direction > 0, (Math.Floor(Frequency() / 10)) * 10 + 10, (Math.Ceiling(Frequency() / 10)) * 10 - 10), False, True, False, False)
                        Case My.Computer.Keyboard.AltKeyDown
                            SetFrequency(If(direction > 0, (Math.Floor(Frequency())) * 1 + 1, (Math.Ceiling(Frequency())) * 1 - 1), False, True, False, False)
                        Case Else
                            SetFrequency(Frequency() + direction * CWUpDownIncrement, False, True, False, False)
                    End Select
                End If
            Case Else
                If SSBUpDownIncrement = 0 Then Exit Sub
                IsResetRadios = True
                SetRITOnOrOff()
                MouseWheelTuning = timestamp + 300

                ' Same RIT-or-frequency choice as above, using the SSB increment.
                If IsRITOn Then
                    RITChange(direction * SSBUpDownIncrement)
                Else
                    Select Case True
                        Case My.Computer.Keyboard.CtrlKeyDown And My.Computer.Keyboard.AltKeyDown
                            SetFrequency(If(direction > 0, (Math.Floor(Frequency() / 100)) * 100 + 100, (Math.Ceiling(Frequency() / 100)) * 100 - 100), False, True, False, False)
                        Case My.Computer.Keyboard.CtrlKeyDown
                            SetFrequency(If(direction > 0, (Math.Floor(Frequency() / 10)) * 10 + 10, (Math.Ceiling(Frequency() / 10)) * 10 - 10), False, True, False, False)
                        Case My.Computer.Keyboard.AltKeyDown
                            SetFrequency(If(direction > 0, (Math.Floor(Frequency())) * 1 + 1, (Math.Ceiling(Frequency())) * 1 - 1), False, True, False, False)
                        Case Else
                            SetFrequency(Frequency() + direction * SSBUpDownIncrement, False, True, False, False)
                    End Select
                End If
        End Select

    End Sub
    Public Sub AcceleratedTuneUp()
        AcceleratedTuneStep(1)
    End Sub

    Public Sub AcceleratedTuneDown()
        AcceleratedTuneStep(-1)
    End Sub

    Private Sub AcceleratedTuneStep(ByVal direction As Integer)
        Try
            ' Frequencies below 1800 are ignored.
            If Frequency() < 1800 Then
                Exit Sub
            End If

            ' A gap of more than 500 ms starts a new burst, which resets the target frequency and
            ' the smoothed interval.
            Dim newAccelEvent As Boolean = lastAccelEvent = 0 OrElse
                (TimeGetTime() - lastAccelEvent) > 500

            If newAccelEvent Then
                AccelTargetFreq = Frequency()
            Else
                ' Within a burst, the target is resynced if the radio's band no longer matches it.
                If BandFor(AccelTargetFreq) <> BandFor(Frequency()) Then
                    AccelTargetFreq = Frequency()
                End If
            End If

            ' Averaging with the previous value damps jitter, with gaps floored at 3 ms. Example:
            ' a previous 1000 and a gap of 40 ms give 520.
            If newAccelEvent Then
                'If newAccelEvent, reset
                AccelSmoothedInterval = 1000
            Else
                'Smooth the instantaneous interval to get stable speed estimation
                AccelSmoothedInterval = (AccelSmoothedInterval +
                    Math.Max(3, (TimeGetTime() - lastAccelEvent))) / 2.0
            End If
            lastAccelEvent = TimeGetTime()


            ' Compute instantaneous speed
            ' Use larger denominator for longer interval, which translates to slower knob movement
            ' Large speedFactor means fast knob movement
            Dim speedFactor = Math.Min(15, 200 / AccelSmoothedInterval)


            ' Compute increment, noting that exponential rise would be too rapid
            ' to be useful
            Dim increment As Double = Math.Max(0.25, Math.Pow(speedFactor / 15, 1.8) * 15 * AccelScaleFactor)

            ' accumulate remaining manual tuning increments 
            ' in this variable with each new event.
            AccelPendingDistance += direction * increment

            ' Start the timer if necessary
            If AccelFlushTimer Is Nothing Then
                ' The timer is created once and reused across bursts.
                AccelFlushTimer = New System.Windows.Forms.Timer
            End If

            If AccelFlushTimer.Enabled = False Then
                ' The interval is at least 1 ms and is set only when starting, so a running timer
                ' keeps its interval.
                AccelFlushTimer.Interval = Math.Max(1, CInt(AccelOutputMinDelay))
                AccelFlushTimer.Start()
            End If
        Catch ex As Exception
            ' After an error the state is cleared, so the next event starts a fresh burst with
            ' nothing pending.
            HandleError(ex, "", "", "")
            lastAccelEvent = 0
            AccelSmoothedInterval = 1000
            AccelPendingDistance = 0
        End Try
    End Sub
End Class
End Namespace
