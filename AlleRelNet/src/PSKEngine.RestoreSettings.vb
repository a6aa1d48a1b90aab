' Restores the PSK engine's saved settings into the form's controls and into the shared MMVARI,
' DigitalMMTYIo and XMMVView state. Each value is read through GetCYRETECSetting with a fallback
' default, turned into a number with Val where needed, and range-checked before use. Many keys
' carry the interface number MyInterfaceNr, and per-channel keys add a channel digit. Order
' matters: the mode lists are filled before saved indices are restored, each ModeSelect_Click or
' mnuFilter_Click runs after its control or field is set, and Starting is cleared only at the end.
' Any exception ends the restore and goes to HandleError.
Imports System.Data.SqlClient
Imports System.Math
Imports System.Numerics
Imports System.Runtime.CompilerServices


Namespace AlleRel.Net
Partial Public Class PSKEngine
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Must run after the mode combo boxes and menus exist, because it fills and selects them
    ''' directly. Settings are restored in a fixed order, so later steps such as the channel 0
    ''' carrier or the FFT view build on values set earlier.
    ''' </summary>
    Public Sub Initialize()
        ' Holds the interface's digital mode number first, and is reused later as a loop counter
        ' for the demodulator flags and the colour loop.
        Dim i As Short

        Try
            MMVARI.bSendSingleTone = True

            SetDigitalMode()
            Dim X2 As Integer

            ' Every selector gets the full strModeList in list order, so a restored SelectedIndex
            ' is the same number as the mode's index in strModeList.
            For j As Integer = 0 To MMVARI.wModeMax - 1
                ModeSelect0.Items.Add(MMVARI.strModeList(j))
                ModeSelect1.Items.Add(MMVARI.strModeList(j))
                ModeSelect2.Items.Add(MMVARI.strModeList(j))
                ModeSelect3.Items.Add(MMVARI.strModeList(j))
            Next j

            ' For TinyFSK, selector 0 keeps only strModeList entries 5 and 6. Its indices are then
            ' 0 and 1, so saved mode numbers must be remapped before selection, and the transmit
            ' button is disabled.
            If Hostform.interfacetype = "TinyFSK" Then
                ModeSelect0.Items.Clear()
                For j As Integer = 5 To 6
                    ModeSelect0.Items.Add(MMVARI.strModeList(j))
                Next
                BtnTX.Enabled = False
            End If

            ' NumberChannels picks how many receive channels are restored. For N channels, mode
            ' and speed come from keys ending in 1..N, extra carriers wRxCarrier(1..N-1) are
            ' loaded, those bRxEnabled entries are set, and every other entry up to index 8 is
            ' cleared.
            Select Case DigitalMMTYIo.NumberChannels
                Case 1
                    If Hostform.interfacetype = "TinyFSK" Then
                        ' A TinyFSK saved mode is folded into selector 0's two-item list. For
                        ' example, a stored 6 becomes index 1 and a stored 5 becomes 0, while
                        ' anything else outside 0..1, including -1, falls back to 0.
                        X2 = Val(GetCYRETECSetting("PSKMODE" & CStr(MyInterfaceNr) & "1", 0))
                        If X2 = -1 Then X2 = 0
                        If X2 = 5 Then X2 = 0
                        If X2 = 6 Then X2 = 1
                        If X2 <> 0 And X2 <> 1 Then X2 = 0
                        ModeSelect0.SelectedIndex = X2
                        ' Called after SelectedIndex is set, so the handler works on the mode just
                        ' restored for channel 0.
                        ModeSelect_Click(0)

                        ' A stored -1 is not a valid SelectedIndex, so it is mapped to the first
                        ' speed entry. The same guard follows every mode and speed read below.
                        X2 = Val(GetCYRETECSetting("PSKSpeed" & CStr(MyInterfaceNr) & "1", 0))
                        If X2 = -1 Then X2 = 0
                        Speed0.SelectedIndex = X2

                        ' With one channel there are no extra receive markers to move, so all
                        ' three move menus are hidden.
                        mnuRXFreqMove0.Visible = False
                        mnuRXFreqMove1.Visible = False
                        mnuRXFreqMove2.Visible = False

                        ' Single-channel operation leaves only channel 0 receiving, so entries 1
                        ' to 8 are all switched off.
                        MMVARI.bRxEnabled(1) = 0
                        MMVARI.bRxEnabled(2) = 0
                        MMVARI.bRxEnabled(3) = 0
                        For j As Integer = 4 To 8
                            MMVARI.bRxEnabled(j) = 0
                        Next
                    Else
                        ' Outside TinyFSK the full mode list is in place, so the stored index is
                        ' used as is, with 5 as the default.
                        X2 = Val(GetCYRETECSetting("PSKMODE" & CStr(MyInterfaceNr) & "1", 5))
                        If X2 = -1 Then X2 = 0
                        ModeSelect0.SelectedIndex = X2
                        ModeSelect_Click(0)

                        X2 = Val(GetCYRETECSetting("PSKSpeed" & CStr(MyInterfaceNr) & "1", 0))
                        If X2 = -1 Then X2 = 0
                        Speed0.SelectedIndex = X2

                        mnuRXFreqMove0.Visible = False
                        mnuRXFreqMove1.Visible = False
                        mnuRXFreqMove2.Visible = False

                        MMVARI.bRxEnabled(1) = 0
                        MMVARI.bRxEnabled(2) = 0
                        MMVARI.bRxEnabled(3) = 0
                        For j As Integer = 4 To 8
                            MMVARI.bRxEnabled(j) = 0
                        Next
                    End If
                ' Two channels: channel 0 plus one extra receiver whose carrier is kept in
                ' wRxCarrier(1).
                Case 2
                    ' Multi-channel setups default every channel's mode to index 4 rather than the
                    ' single-channel default of 5.
                    X2 = Val(GetCYRETECSetting("PSKMODE" & CStr(MyInterfaceNr) & "1", 4))
                    If X2 = -1 Then X2 = 0
                    ModeSelect0.SelectedIndex = X2
                    ModeSelect_Click(0)

                    X2 = Val(GetCYRETECSetting("PSKSpeed" & CStr(MyInterfaceNr) & "1", 0))
                    If X2 = -1 Then X2 = 0
                    Speed0.SelectedIndex = X2

                    X2 = Val(GetCYRETECSetting("PSKMODE" & CStr(MyInterfaceNr) & "2", 4))
                    If X2 = -1 Then X2 = 0
                    ModeSelect1.SelectedIndex = X2
                    ModeSelect_Click(1)

                    X2 = Val(GetCYRETECSetting("PSKSpeed" & CStr(MyInterfaceNr) & "2", 0))
                    If X2 = -1 Then X2 = 0
                    Speed1.SelectedIndex = X2

                    ' Only the move menu for the one extra receiver is shown.
                    mnuRXFreqMove0.Visible = True
                    mnuRXFreqMove1.Visible = False
                    mnuRXFreqMove2.Visible = False

                    ' Any stored carrier below 500 Hz, including 0 or a non-numeric value, resets
                    ' to 1700. For example, a stored 300 becomes 1700.
                    ReceiveFreq1 = Val(GetCYRETECSetting("PSKRXFreq" & CStr(MyInterfaceNr) & "1", 1700))
                    If ReceiveFreq1 = 0 Or ReceiveFreq1 < 500 Then ReceiveFreq1 = 1700
                    MMVARI.wRxCarrier(1) = ReceiveFreq1

                    ' Only channel 1 is enabled besides channel 0, and the multi-channel menu is
                    ' hidden in this mode.
                    MMVARI.bRxEnabled(1) = True
                    MMVARI.bRxEnabled(2) = 0
                    MMVARI.bRxEnabled(3) = 0
                    For j As Integer = 4 To 8
                        MMVARI.bRxEnabled(j) = 0
                    Next
                    mnuMultiChan.Visible = False
                ' Three channels: the extra receivers use keys 2 and 3 for mode and speed, and
                ' wRxCarrier(1) and (2) for carriers.
                Case 3
                    X2 = Val(GetCYRETECSetting("PSKMODE" & CStr(MyInterfaceNr) & "1", 4))
                    If X2 = -1 Then X2 = 0
                    ModeSelect0.SelectedIndex = X2
                    ModeSelect_Click(0)

                    X2 = Val(GetCYRETECSetting("PSKSpeed" & CStr(MyInterfaceNr) & "1", 0))
                    If X2 = -1 Then X2 = 0
                    Speed0.SelectedIndex = X2

                    X2 = Val(GetCYRETECSetting("PSKMODE" & CStr(MyInterfaceNr) & "2", 4))
                    If X2 = -1 Then X2 = 0
                    ModeSelect1.SelectedIndex = X2
                    ModeSelect_Click(1)

                    X2 = Val(GetCYRETECSetting("PSKSpeed" & CStr(MyInterfaceNr) & "2", 0))
                    If X2 = -1 Then X2 = 0
                    Speed1.SelectedIndex = X2

                    X2 = Val(GetCYRETECSetting("PSKMODE" & CStr(MyInterfaceNr) & "3", 4))
                    If X2 = -1 Then X2 = 0
                    ModeSelect2.SelectedIndex = X2
                    ModeSelect_Click(2)

                    X2 = Val(GetCYRETECSetting("PSKSpeed" & CStr(MyInterfaceNr) & "3", 0))
                    If X2 = -1 Then X2 = 0
                    Speed2.SelectedIndex = X2

                    mnuRXFreqMove0.Visible = True
                    mnuRXFreqMove1.Visible = True
                    mnuRXFreqMove2.Visible = False

                    ReceiveFreq1 = Val(GetCYRETECSetting("PSKRXFreq" & CStr(MyInterfaceNr) & "1", 1700))
                    If ReceiveFreq1 = 0 Or ReceiveFreq1 < 500 Then ReceiveFreq1 = 1700
                    MMVARI.wRxCarrier(1) = ReceiveFreq1
                    ' The second extra carrier defaults to 1900 and follows the same under-500
                    ' rule.
                    ReceiveFreq2 = Val(GetCYRETECSetting("PSKRXFreq" & CStr(MyInterfaceNr) & "2", 1900))
                    If ReceiveFreq2 = 0 Or ReceiveFreq2 < 500 Then ReceiveFreq2 = 1900
                    MMVARI.wRxCarrier(2) = ReceiveFreq2

                    MMVARI.bRxEnabled(1) = True
                    MMVARI.bRxEnabled(2) = True
                    MMVARI.bRxEnabled(3) = 0
                    For j As Integer = 4 To 8
                        MMVARI.bRxEnabled(j) = 0
                    Next
                    mnuMultiChan.Visible = False

                ' Four channels: all three move menus are shown and carriers 1 to 3 default to
                ' 1700, 1900 and 2100.
                Case 4
                    X2 = Val(GetCYRETECSetting("PSKMODE" & CStr(MyInterfaceNr) & "1", 4))
                    If X2 = -1 Then X2 = 0
                    ModeSelect0.SelectedIndex = X2
                    ModeSelect_Click(0)

                    X2 = Val(GetCYRETECSetting("PSKSpeed" & CStr(MyInterfaceNr) & "1", 0))
                    If X2 = -1 Then X2 = 0
                    Speed0.SelectedIndex = X2

                    X2 = Val(GetCYRETECSetting("PSKMODE" & CStr(MyInterfaceNr) & "2", 4))
                    If X2 = -1 Then X2 = 0
                    ModeSelect1.SelectedIndex = X2
                    ModeSelect_Click(1)

                    X2 = Val(GetCYRETECSetting("PSKSpeed" & CStr(MyInterfaceNr) & "2", 0))
                    If X2 = -1 Then X2 = 0
                    Speed1.SelectedIndex = X2

                    X2 = Val(GetCYRETECSetting("PSKMODE" & CStr(MyInterfaceNr) & "3", 4))
                    If X2 = -1 Then X2 = 0
                    ModeSelect2.SelectedIndex = X2
                    ModeSelect_Click(2)

                    X2 = Val(GetCYRETECSetting("PSKSpeed" & CStr(MyInterfaceNr) & "3", 0))
                    If X2 = -1 Then X2 = 0
                    Speed2.SelectedIndex = X2

                    X2 = Val(GetCYRETECSetting("PSKMODE" & CStr(MyInterfaceNr) & "4", 4))
                    If X2 = -1 Then X2 = 0
                    ModeSelect3.SelectedIndex = X2
                    ModeSelect_Click(3)

                    X2 = Val(GetCYRETECSetting("PSKSpeed" & CStr(MyInterfaceNr) & "4", 0))
                    If X2 = -1 Then X2 = 0
                    Speed3.SelectedIndex = X2

                    mnuRXFreqMove0.Visible = True
                    mnuRXFreqMove1.Visible = True
                    mnuRXFreqMove2.Visible = True

                    ReceiveFreq1 = Val(GetCYRETECSetting("PSKRXFreq" & CStr(MyInterfaceNr) & "1", 1700))
                    If ReceiveFreq1 = 0 Or ReceiveFreq1 < 500 Then ReceiveFreq1 = 1700
                    MMVARI.wRxCarrier(1) = ReceiveFreq1
                    ReceiveFreq2 = Val(GetCYRETECSetting("PSKRXFreq" & CStr(MyInterfaceNr) & "2", 1900))
                    If ReceiveFreq2 = 0 Or ReceiveFreq2 < 500 Then ReceiveFreq2 = 1900
                    MMVARI.wRxCarrier(2) = ReceiveFreq2

                    ReceiveFreq3 = Val(GetCYRETECSetting("PSKRXFreq" & CStr(MyInterfaceNr) & "3", 2100))
                    If ReceiveFreq3 = 0 Or ReceiveFreq3 < 500 Then ReceiveFreq3 = 2100
                    MMVARI.wRxCarrier(3) = ReceiveFreq3

                    MMVARI.bRxEnabled(1) = True
                    MMVARI.bRxEnabled(2) = True
                    MMVARI.bRxEnabled(3) = True
                    For j As Integer = 4 To 8
                        MMVARI.bRxEnabled(j) = 0
                    Next
                    mnuMultiChan.Visible = False
            End Select

            ' Selects the digital mode of this interface. If MyInterfaceNr is neither 1 nor 2, i
            ' stays 0 and the non-RTTY branch below is taken.
            Select Case MyInterfaceNr
                Case 1
                    i = DigitalMMTYIo.DigitalMode
                Case 2
                    i = DigitalMMTYIo.DigitalMode2
            End Select


            ' Mode 1 restores the RTTY alignment frequency (default 2210) and shows the RTTY shift
            ' and demodulator menus. Any other mode uses the shared default of 1500 and hides
            ' them.
            If i = 1 Then 'RTTY
                Alignfreq = Val(GetCYRETECSetting("MMVARIAlignFreqRTTY", 2210))
                mnuShift.Visible = True
                mnuShiftSelect0.Checked = True
                ' RTTY starts with a fixed 170 Hz shift for receive channel 0 and for transmit,
                ' matching the shift menu entry checked above.
                MMVARI.dblRxShift(0) = 170
                MMVARI.dblTxShift = 170
                ' Speed 0 is locked only for FSK on an EXTFSK port. Other FSK ports enable it, and
                ' non-FSK types leave it as it was.
                If (MMVARIType = "FSK") AndAlso (FSKPortType = "EXTFSK") Then
                    Speed0.Enabled = False
                ElseIf (MMVARIType = "FSK") AndAlso (FSKPortType = "EXTFSK64") Then
                    Speed0.Enabled = True
                ElseIf (MMVARIType = "FSK") Then
                    Speed0.Enabled = True
                End If
                mnuRTTYDemodulatorBase.Visible = True

            Else
                Alignfreq = Val(GetCYRETECSetting("DigitalMMVARIAlignFreqOther", 1500))
                mnuShift.Visible = False
                mnuRTTYDemodulatorBase.Visible = False

            End If

            ' The alignment frequency becomes channel 0's carrier. Below 500 Hz it falls back to
            ' 1500, even in RTTY where the stored default is 2210.
            ReceiveFreq0 = Alignfreq
            If ReceiveFreq0 = 0 Or ReceiveFreq0 < 500 Then ReceiveFreq0 = 1500
            MMVARI.wRxCarrier(0) = ReceiveFreq0

            ' A stored filter number of 0 means no band-pass filter: every filter entry is
            ' unchecked and disabled, the toggle offers enabling, and the view's mouse attachment
            ' is switched on.
            X2 = Val(GetCYRETECSetting("MMVARInBPF", 0))
            If X2 = 0 Then
                BandpassOnOff = False
                mnuFilter0.Checked = False
                mnuFilter0.Enabled = False
                mnuFilter1.Checked = False
                mnuFilter1.Enabled = False
                mnuFilter2.Checked = False
                mnuFilter2.Enabled = False
                mnuFilter3.Checked = False
                mnuFilter3.Enabled = False
                mnuFilter4.Checked = False
                mnuFilter4.Enabled = False
                mnufilterOnOff.Text = "Enable BPF"
                XMMVView.bAttachMouse = True
            Else
                BandpassOnOff = True
                ' Filter 5 uses a custom range, so its start and end drag frequencies (defaults 0
                ' and 3000) are loaded before mnuFilter_Click(5) runs and can use them.
                If X2 = 5 Then
                    XmviewStdragFreq = CInt(Val(GetCYRETECSetting("MMVARIBPFStartFreq" & CStr(MyInterfaceNr), 0)))
                    XmviewEndragFreq = CInt(Val(GetCYRETECSetting("MMVARIBPFEndFreq" & CStr(MyInterfaceNr), 3000)))
                End If

                mnufilterOnOff.Text = "Disable BPF"
                ' Any nonzero filter number is passed straight to the filter handler, which
                ' applies the chosen filter.
                mnuFilter_Click(X2)
            End If

            ' Both latency FIFOs are stored per interface and default to 12.
            MMVARI.wSoundRxFIFO = Val(GetCYRETECSetting("PSKRXFifo" & CStr(MyInterfaceNr), 12)) 'Receiving latency 
            MMVARI.wSoundTxFIFO = Val(GetCYRETECSetting("PSKTXFifo" & CStr(MyInterfaceNr), 12)) 'Transmitting latency

            ' The receive sample rate defaults to 11025, and the transmit clock correction
            ' defaults to 0, meaning no offset.
            MMVARI.dblSampleFreq = Val(GetCYRETECSetting("PSKRXClockFq" & CStr(MyInterfaceNr), 11025)) 'Receive Clock frequency
            MMVARI.dblTxOffset = Val(GetCYRETECSetting("PSKTXClockFq" & CStr(MyInterfaceNr), 0)) 'Transmitt Clock inaccuracy

            ' Only the exact strings IIR and FFT are handled. Any other stored value leaves both
            ' menu checks and the bRTTYFFT flags as they were.
            Select Case GetCYRETECSetting("MMVARIRTTYDemodulator" & CStr(MyInterfaceNr), "IIR")
                Case "IIR"
                    mnuRTTYDemodulator0.Checked = True
                    mnuRTTYDemodulator1.Checked = False
                    ' The demodulator choice is copied into bRTTYFFT for channels 0 to
                    ' NumberChannels-1, so every active channel uses the same demodulator.
                    For i = 0 To DigitalMMTYIo.NumberChannels - 1 'in all channels
                        MMVARI.bRTTYFFT(i) = 0
                    Next
                Case "FFT"
                    mnuRTTYDemodulator0.Checked = False
                    mnuRTTYDemodulator1.Checked = True
                    For i = 0 To DigitalMMTYIo.NumberChannels - 1 'in all channels
                        MMVARI.bRTTYFFT(i) = 1
                    Next
            End Select

            ' Each interface keeps its own sound card pair as "out,in". The result is stored back
            ' into SndCardnum1 or SndCardnum2 and also becomes MMVARI.strSoundID.
            Select Case MyInterfaceNr
                Case 1
                    DigitalMMTYIo.SndCardnum1 = GetCYRETECSetting("PSKSoundCardNum1", "0,0")
                    ' Stored forms with ':' or '+' are normalised. For example, "1:+2" loses the
                    ' colon to give "1+2", and the plus becomes a comma to give "1,2".
                    DigitalMMTYIo.SndCardnum1 = Replace(DigitalMMTYIo.SndCardnum1, ":", "")
                    DigitalMMTYIo.SndCardnum1 = Replace(DigitalMMTYIo.SndCardnum1, "+", ",")

                    ' The number of output and input devices currently present is used to check
                    ' the stored device numbers.
                    Dim totalWaveOutDevices As ULong = SafeNativeMethods.waveOutGetNumDevs()
                    Dim devicesAvailable As ULong = SafeNativeMethods.waveInGetNumDevs()
                    ' The first field is the output device and the optional second field is the
                    ' input device.
                    Dim parts = Split(DigitalMMTYIo.SndCardnum1, ",")
                    'Out SndCard
                    Dim WaveoutNum As Integer = Val(parts(0))
                    Dim WaveIntNum As Integer
                    ' A value without a comma, such as "3", gives output 3 and input 0.
                    If parts.Length > 1 Then
                        WaveIntNum = Val(parts(1))
                    Else
                        WaveIntNum = 0
                    End If

                    ' A device number the check rejects is reported to the user and replaced by 0,
                    ' so initialisation carries on with the first device. Device 0, the default
                    ' that Digital Setup offers, is taken without a check.
                    If WaveoutNum > 0 AndAlso totalWaveOutDevices <= WaveoutNum Then
                        MsgBox("Soundcard number " & CStr(WaveoutNum) & " is not available on this computer." & vbCrLf & " Please check your settings in Digital Setup.", MsgBoxStyle.Critical, "Soundcard Error")
                        WaveoutNum = 0
                    End If

                    If WaveIntNum > 0 AndAlso devicesAvailable <= WaveIntNum Then
                        MsgBox("Soundcard number " & CStr(WaveIntNum) & " is not available on this computer." & vbCrLf & " Please check your settings in Digital Setup.", MsgBoxStyle.Critical, "Soundcard Error")
                        WaveIntNum = 0
                    End If

                    ' Str puts a leading space before non-negative numbers, so outputs 1 and 2
                    ' give " 1, 2", and Trim removes only the outer space, leaving "1, 2".
                    DigitalMMTYIo.SndCardnum1 = Trim(Str(WaveoutNum) & "," & Str(WaveIntNum) & "")
                    MMVARI.strSoundID = DigitalMMTYIo.SndCardnum1
                ' Same parsing, checking and rebuilding as interface 1, but using the
                ' PSKSoundCardNum2 key and SndCardnum2.
                Case 2
                    DigitalMMTYIo.SndCardnum2 = GetCYRETECSetting("PSKSoundCardNum2", "0,0")
                    DigitalMMTYIo.SndCardnum2 = Replace(DigitalMMTYIo.SndCardnum2, ":", "")
                    DigitalMMTYIo.SndCardnum2 = Replace(DigitalMMTYIo.SndCardnum2, "+", ",")

                    Dim totalWaveOutDevices2 As ULong = SafeNativeMethods.waveOutGetNumDevs()
                    Dim devicesAvailable2 As ULong = SafeNativeMethods.waveInGetNumDevs()

                    Dim parts2 = Split(DigitalMMTYIo.SndCardnum2, ",")
                    Dim waveout2 As Integer = Val(parts2(0))
                    Dim Wavein2 As Integer
                    If parts2.Length > 1 Then
                        Wavein2 = Val(parts2(1))
                    Else
                        Wavein2 = 0
                    End If

                    If waveout2 > 0 AndAlso totalWaveOutDevices2 <= waveout2 Then
                        MsgBox("Soundcard number " & CStr(waveout2) & " is not available on this computer." & vbCrLf & " Please check your settings in Digital Setup.", MsgBoxStyle.Critical, "Soundcard Error")
                        waveout2 = 0
                    End If

                    If Wavein2 > 0 AndAlso devicesAvailable2 <= Wavein2 Then
                        MsgBox("Soundcard number " & CStr(Wavein2) & " is not available on this computer." & vbCrLf & " Please check your settings in Digital Setup.", MsgBoxStyle.Critical, "Soundcard Error")
                        Wavein2 = 0
                    End If

                    DigitalMMTYIo.SndCardnum2 = Trim(Str(waveout2) & "," & Str(Wavein2) & "")
                    MMVARI.strSoundID = DigitalMMTYIo.SndCardnum2
            End Select

            ' The sound channel is stored per interface and defaults to 0.
            MMVARI.wSoundCH = Val(GetCYRETECSetting("PSKwSoundCH" & CStr(MyInterfaceNr), 0))
            ' The two ATC menu entries act as a pair: when ATC0 is restored unchecked, ATC1 is
            ' checked. When ATC0 is checked, ATC1 is left unchanged.
            mnuATC0.Checked = GetCYRETECSetting("MMVARIbATC", False)
            If mnuATC0.Checked = False Then mnuATC1.Checked = True

            MMVARI.wSQLevel(0) = Val(GetCYRETECSetting("PSKSquelchlevel", 200))
            MMVARI.wModGain = Val(GetCYRETECSetting("PSKDigitalOutput", 16384))
            MMVARI.wAFCWidth = Val(GetCYRETECSetting("PSKAFCSearch", 50))
            MMVARI.wAFCLevel = Val(GetCYRETECSetting("PSKAFCLevel", 12))
            CWIDString = GetCYRETECSetting("PSKCWIDString", "None")
            If CWIDString = "None" Then CWIDString = ""

            ' Any nonzero stored value turns the high-pass filter on.
            MMVARI.bHPF = (Val(GetCYRETECSetting("PSKSHPFStatus", 0)) <> 0)
            MMVARI.bTreatCenterMFSK = GetCYRETECSetting("PSKMFSKHandelCenter", False)

            ' Exactly one of AFCoff or AFCon runs, and the default of True leads to AFCon.
            Dim AFCstatus As Boolean = GetCYRETECSetting("PSKAfcState" & CStr(MyInterfaceNr), True)
            If AFCstatus = False Then AFCoff()
            If AFCstatus = True Then AFCon()

            ' The net switch is restored per interface and defaults to on.
            NetTriggerswitch(GetCYRETECSetting("PSKNetState" & CStr(MyInterfaceNr), True))
            mnuSetChannelmarkerDisplay.Checked = GetCYRETECSetting("PSKShowChannelmarkerDisplay", True)
            ShowChannelmarkerDisplay = mnuSetChannelmarkerDisplay.Checked

            ' The same key is read twice, once for the menu check and once for the field, so both
            ' start out equal.
            mnuShowAudioFreqOnly.Checked = GetCYRETECSetting("PSKShowAudioFreqOnly" & CStr(MyInterfaceNr), False)
            ShowAudioFreqOnly = GetCYRETECSetting("PSKShowAudioFreqOnly" & CStr(MyInterfaceNr), False)
            ' Runs after ShowAudioFreqOnly is set, so the display width uses the restored choice.
            SetDisplayWidth()

            Dim FFTType As Integer = Val(GetCYRETECSetting("PSKFFTType", 0))
            ' FFTType is split into a view type and a collect type. For example, 2 gives view 2
            ' with collect 1, and 3 gives view 2 with collect 2, while 0, 1 or any other number is
            ' used directly as the view type with collect 0.
            Select Case FFTType
                Case 2 'Lfft Flexfft Lfft
                    XMMVView.wType = 2
                    MMVARI.wCollectType = 1
                Case 3 'LFFT FFFT LFFTincl. averaging Flexfft
                    XMMVView.wType = 2 'LFFT
                    MMVARI.wCollectType = 2 'FFFT
                Case Else
                    XMMVView.wType = FFTType
                    MMVARI.wCollectType = 0
            End Select

            mnuFFTType0.Checked = False
            mnuFFTType1.Checked = False
            mnuFFTType2.Checked = False
            mnuFFTType3.Checked = False
            ' All four entries are cleared first, so at most one is checked. A type outside 0..3
            ' leaves them all unchecked.
            Select Case FFTType
                Case 0
                    mnuFFTType0.Checked = True 'standard FFT
                Case 1
                    mnuFFTType1.Checked = True 'Rx Collect
                Case 2
                    mnuFFTType2.Checked = True 'Rx Collect Hamming Window
                Case 3
                    mnuFFTType3.Checked = True 'Rx Collect Blackman Window
            End Select

            ' The FFT width is applied through SetFFTWidth and defaults to 4.
            SetFFTWidth(Val(GetCYRETECSetting("MMVARIFFTWidth", 4)))
            DisplayCaptionFreq = GetCYRETECSetting("MMVARIDisplayCaptionFreq", "Exact")

            'Rx Collect FFT Settings
            mnuWaterfallAGC.Checked = GetCYRETECSetting("MMVARIWaterfallAGC", False)
            ' High quality is always switched on. Only the waterfall AGC comes from settings, and
            ' its menu check and view flag read the same key.
            XMMVView.bHighQuality = True
            XMMVView.bWaterAGC = GetCYRETECSetting("MMVARIWaterfallAGC", False)

            TNCControl = GetCYRETECSetting("PSKTNCSoftwareControl", False)
            ' Colours are stored as decimal integer strings, and Val turns each into the numeric
            ' value put into the view.
            XMMVView.ColorWater(0) = Val(GetCYRETECSetting("PSKWaterfallColor0", "0"))
            XMMVView.ColorWater(1) = Val(GetCYRETECSetting("PSKWaterfallColor1", "16776960"))
            XMMVView.ColorWater(2) = Val(GetCYRETECSetting("PSKWaterfallColor2", "16777215"))
            XMMVView.ColorWater(3) = Val(GetCYRETECSetting("PSKWaterfallColor3", "255"))
            XMMVView.ColorWater(4) = Val(GetCYRETECSetting("PSKWaterfallColor4", "16776960"))
            XMMVView.ColorWater(5) = Val(GetCYRETECSetting("PSKWaterfallColor5", "16711680"))
            XMMVView.ColorWater(6) = Val(GetCYRETECSetting("PSKWaterfallColor6", "65535"))
            XMMVView.ColorWater(7) = Val(GetCYRETECSetting("PSKWaterfallColor7", "33023"))
            XMMVView.ColorWater(8) = Val(GetCYRETECSetting("PSKWaterfallColor8", "8388863"))
            XMMVView.ColorWater(9) = Val(GetCYRETECSetting("PSKWaterfallColor9", "255"))
            XMMVView.ColorWater(10) = Val(GetCYRETECSetting("PSKWaterfallColor10", "255"))
            XMMVView.ColorWater(11) = Val(GetCYRETECSetting("PSKWaterfallColor11", "255"))

            For i = 0 To 5
                ' The spectrum colours continue the key numbering of the waterfall colours, so
                ' keys 12 to 17 fill ColorFFT 0 to 5.
                XMMVView.ColorFFT(0) = Val(GetCYRETECSetting("PSKWaterfallColor12", "0"))
                XMMVView.ColorFFT(1) = Val(GetCYRETECSetting("PSKWaterfallColor13", "65280"))
                XMMVView.ColorFFT(2) = Val(GetCYRETECSetting("PSKWaterfallColor14", "16777215"))
                XMMVView.ColorFFT(3) = Val(GetCYRETECSetting("PSKWaterfallColor15", "8421504"))
                XMMVView.ColorFFT(4) = Val(GetCYRETECSetting("PSKWaterfallColor16", "16776960"))
                XMMVView.ColorFFT(5) = Val(GetCYRETECSetting("PSKWaterfallColor17", "16711680"))
            Next
            'standard setting at start is [A10,A60,A134,A192,A220,A240]
            Dim parts3 = Split(GetCYRETECSetting("PSKWaterLevelSettings", "A10A60A134A192A220A240"), "A")
            ' Because the stored string starts with 'A', Split leaves an element before the first
            ' 'A', so the six levels are read from indices 1 to 6. A string with fewer than six
            ' 'A'-prefixed values raises an exception and goes to HandleError.
            XMMVView.wWaterLevel(0) = parts3(1)
            XMMVView.wWaterLevel(1) = parts3(2)
            XMMVView.wWaterLevel(2) = parts3(3)
            XMMVView.wWaterLevel(3) = parts3(4)
            XMMVView.wWaterLevel(4) = parts3(5)
            XMMVView.wWaterLevel(5) = parts3(6)

            'Global User Settings Spectrum Boundry
            RTTYSpectrumUBoundry = Val(GetCYRETECSetting("PSKRTTYSpectrumSearchUpperFrq", 2700))
            RTTYSpectrumLBoundry = Val(GetCYRETECSetting("PSKRTTYSpectrumSearchLowerFrq", 250))
            OtherSpectrumUBoundry = Val(GetCYRETECSetting("PSKOtherSpectrumSearchUpperFrq", 2700))
            OtherSpectrumLBoundry = Val(GetCYRETECSetting("PSKOtherSpectrumSearchLowerFrq", 250))

            ' The align-after-left-click choice is stored per interface, and the field and its
            ' menu check are set to the same value.
            AlignafterLeftClick = GetCYRETECSetting("PSKAlignafterLeftClick" & CStr(MyInterfaceNr), False)
            mnuAlignafterLeftClick.Checked = AlignafterLeftClick

            ' Cleared only after every setting above has been applied. If an exception ends the
            ' restore early, control jumps to the handler and Starting keeps its earlier value.
            Starting = False

        Catch ex As Exception
            ' Any failure stops the restore at that point, so settings after the failing step keep
            ' their earlier values.
            HandleError(ex, "", "", "")
        End Try

    End Sub
End Class
End Namespace
