' Handles the per-channel receive settings of the PSK engine form: it opens the multi-channel
' receive browser and spreads its sub-channels across the spectrum, fills and applies the speed
' combos, swaps a secondary channel with the main channel, and sends a CW ID when transmission
' stops. Channel 0 is the main channel, and its mode and speed are the template copied into every
' multi-RX sub-channel, both when the browser is set up and again whenever the main speed changes.
' The Starting flag is raised while the MMVARI arrays are rewritten in bulk and lowered
' afterwards. Errors in every routine are passed to HandleError instead of propagating to the
' caller.
Option Strict Off
Option Explicit On


Namespace AlleRel.Net
Partial Public Class PSKEngine
    Inherits System.Windows.Forms.Form
#Region "MultiRX"
    ''' <summary>
    ''' Builds or rebuilds the multi-RX browser for the current interface (1 or 2), then assigns
    ''' each sub-channel an equal slice of the spectrum with its carrier at the slice centre. Any
    ''' other MyInterfaceNr skips the browser entirely but still runs the channel setup below.
    ''' </summary>
    Public Sub SetupMultiRXWindows()
        Try

            Dim i As Integer
            Dim iMMVThreh As Integer


            ' UpdateFreq stays disabled and Starting stays True until every channel has been
            ' configured, and both are restored at the end.
            UpdateFreq.Enabled = False
            Starting = True
            mnuMultiChanRX.Text = "Close MultiRX Browser"
            Select Case ShowChannelmarkerDisplay
                Case True
                    XMMVView.bShowSubChannelMarkers = True
                Case False
                    XMMVView.bShowSubChannelMarkers = False
            End Select

            Select Case MyInterfaceNr
                Case 1
                    mnuMultiChanRX.Text = "Close MultiRX Browser"
                    ' An existing browser for this interface is closed and its old channels are
                    ' switched off before the new one is created, so channels left over from a
                    ' previous, larger count do not keep receiving.
                    If Not (frmMultiRXBrowser1 Is Nothing) Then
                        If frmMultiRXBrowser1.MyInterfaceNumber = 1 Then
                            frmMultiRXBrowser1.close()
                            For i = 1 To TotalMultiRxChannels
                                MMVARI.bRxEnabled(i) = False
                            Next
                        End If
                    End If
                    ' The squelch level is stored per interface (default 200), while the channel
                    ' count (default 10) is one setting shared by both interfaces.
                    iMMVThreh = Val(CommonWithPost.GetCYRETECSetting("PSKMultiRXSquelchlevel" & CStr(MyInterfaceNr), 200))
                    TotalMultiRxChannels = Val(CommonWithPost.GetCYRETECSetting("PSKMultiRXNumofChannels", 10))
                    Select Case ModeSelect0.Text
                        Case "rtty-U", "rtty-L"
                            ' The spacing is the spectrum span divided by the channel count. For
                            ' example, boundaries of 500 and 2500 with 10 channels give a spacing
                            ' of 200.
                            ChannelSpacing = (RTTYSpectrumUBoundry - RTTYSpectrumLBoundry) / TotalMultiRxChannels
                        Case Else
                            ChannelSpacing = (OtherSpectrumUBoundry - OtherSpectrumLBoundry) / TotalMultiRxChannels
                    End Select
                    frmMultiRXBrowser1 = New MMVARIRXBrowser
                    frmMultiRXBrowser1.InitializeHostForm(Me, 1, "frmMultiRXBrowser1")
                    frmMultiRXBrowser1.Show()
                    ' Polls until a window whose title contains the browser caption is found. The
                    ' search runs only when MultiRXhWnd is still 0, so a handle kept from an
                    ' earlier setup is reused as it is.
                    While MultiRXhWnd = 0
                        MultiRXhWnd = FindWindowContaining("MMVARI Multi-RX Browser-" & MyInterfaceNr, False)
                    End While
                    MultiRXFormLoaded = True
                Case 2
                    mnuMultiChanRX.Text = "Close MultiRX Browser"
                    If Not (frmMultiRXBrowser2 Is Nothing) Then
                        If frmMultiRXBrowser2.MyInterfaceNumber = 2 Then
                            frmMultiRXBrowser2.Close()
                            For i = 1 To TotalMultiRxChannels
                                MMVARI.bRxEnabled(i) = False
                            Next
                        End If
                    End If
                    iMMVThreh = Val(CommonWithPost.GetCYRETECSetting("PSKMultiRXSquelchlevel" & CStr(MyInterfaceNr), 200))
                    TotalMultiRxChannels = Val(CommonWithPost.GetCYRETECSetting("PSKMultiRXNumofChannels", 10))
                    Select Case ModeSelect0.Text
                        Case "rtty-U", "rtty-L"
                            ChannelSpacing = (RTTYSpectrumUBoundry - RTTYSpectrumLBoundry) / TotalMultiRxChannels
                        Case Else
                            ChannelSpacing = (OtherSpectrumUBoundry - OtherSpectrumLBoundry) / TotalMultiRxChannels
                    End Select
                    ' Same sequence as interface 1, but it uses the second browser instance and
                    ' registers it with interface number 2.
                    frmMultiRXBrowser2 = New MMVARIRXBrowser
                    frmMultiRXBrowser2.InitializeHostForm(Me, 2, "frmMultiRXBrowser2")
                    frmMultiRXBrowser2.Show()
                    While MultiRXhWnd = 0
                        MultiRXhWnd = FindWindowContaining("MMVARI Multi-RX Browser-" & MyInterfaceNr, False)
                    End While
                    MultiRXFormLoaded = True
            End Select
            With MMVARI
                ' Walks all 24 sub-channel slots. Slots up to the configured count are enabled and
                ' given channel 0's mode and speed, and the remaining slots are disabled, so
                ' lowering the count turns off higher channels.
                For i = 1 To 24
                    If i <= TotalMultiRxChannels Then
                        .bRxEnabled(i) = True
                        .strMode(i) = MMVARI.strMode(0)
                        .dblSpeed(i) = MMVARI.dblSpeed(0)
                        .wSQLevel(i) = iMMVThreh
                        .bAFC(i) = True
                        ' Channel 1 is anchored at the lower spectrum boundary. With a boundary of
                        ' 500 and a spacing of 200 its low, centre and high edges are 500, 600 and
                        ' 700.
                        If i = 1 Then
                            Select Case ModeSelect0.Text
                                Case "rtty-U", "rtty-L"
                                    FreqAry(1, 1) = RTTYSpectrumLBoundry 'Lower Boundry
                                    FreqAry(1, 2) = RTTYSpectrumLBoundry + ChannelSpacing / 2 ' Center Frequency
                                    FreqAry(1, 3) = RTTYSpectrumLBoundry + ChannelSpacing ' high boundry
                                    .wRxCarrier(i) = FreqAry(1, 2)
                                Case Else
                                    FreqAry(1, 1) = OtherSpectrumLBoundry 'Lower Boundry
                                    FreqAry(1, 2) = OtherSpectrumLBoundry + ChannelSpacing / 2 ' Center Frequency
                                    FreqAry(1, 3) = OtherSpectrumLBoundry + ChannelSpacing ' high boundry
                                    .wRxCarrier(i) = FreqAry(1, 2)
                            End Select
                        Else
                            ' Each later channel is the previous one shifted up by one spacing, so
                            ' channel 2 becomes 700, 800 and 900 in the example above. This relies
                            ' on the slots being filled in ascending order.
                            FreqAry(i, 1) = FreqAry(i - 1, 1) + ChannelSpacing
                            FreqAry(i, 2) = FreqAry(i - 1, 2) + ChannelSpacing
                            FreqAry(i, 3) = FreqAry(i - 1, 3) + ChannelSpacing
                            .wRxCarrier(i) = FreqAry(i, 2)
                        End If
                    Else
                        .bRxEnabled(i) = False
                    End If
                Next
                ' The AFC search width (default 250) and AFC level (default 12) apply to all
                ' sub-channels together, not per channel.
                .wAFCWidth = Val(CommonWithPost.GetCYRETECSetting("PSKMultiRXAFCSearch", 250))
                .wAFCLevel = Val(CommonWithPost.GetCYRETECSetting("PSKMultiRXAFCLevel", 12))

            End With
            UpdateFreq.Enabled = True
            ' The main AFC button is forced on and then disabled, so it cannot be switched off
            ' while multi-RX is active.
            BtnAFC0.CtlState = True
            BtnAFC0.Enabled = False
            ' The decoder is activated only outside the loading phase. During loading, activation
            ' is left to whatever runs after loading finishes.
            If LOADING = False Then
                MMVARI.bActive = True
            End If
            Starting = False
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

#End Region
    ''' <summary>
    ''' Copies the chosen combo's text into the speed of channel Index. With Option Strict Off the
    ''' string is converted implicitly, so text that is not numeric raises an exception, which
    ''' HandleError receives. Index values outside 0 to 3 do nothing.
    ''' </summary>
    Private Sub Speed_Change(ByVal Index As Integer)
        Try

            Select Case Index
                Case 0
                    MMVARI.dblSpeed(Index) = Speed0.Text
                Case 1
                    MMVARI.dblSpeed(Index) = Speed1.Text
                Case 2
                    MMVARI.dblSpeed(Index) = Speed2.Text
                Case 3
                    MMVARI.dblSpeed(Index) = Speed3.Text
            End Select
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Refills the speed combo of channel Index with the rates allowed for that channel's current
    ''' mode. Any Index above 2 falls through to channel 3. Fractional rates are built with
    ''' DecimalSeparator so the entries parse as numbers under the current regional format.
    ''' </summary>
    Private Sub SpeedTextChange(ByVal Index As Integer)
        Dim cb As ComboBox
        Dim CurrentMode As String = ""
        Try

            Select Case Index
                Case 0
                    cb = Speed0
                    CurrentMode = ModeSelect0.Text
                Case 1
                    cb = Speed1
                    CurrentMode = ModeSelect1.Text
                Case 2
                    cb = Speed2
                    CurrentMode = ModeSelect2.Text
                Case Else
                    cb = Speed3
                    CurrentMode = ModeSelect3.Text
            End Select

            Select Case CurrentMode
                ' The listed PSK and FSK family modes share the same four rates, from 31.25 up to
                ' 250.
                Case "GMSK", "FSK", "FSK-W", "BPSK", "bpsk", "qpsk-L", "qpsk-U"
                    cb.Items.Clear()
                    cb.Items.Add("31" & DecimalSeparator() & "25")
                    cb.Items.Add("62" & DecimalSeparator() & "5")
                    cb.Items.Add("125")
                    cb.Items.Add("250")
                    cb.Enabled = True

                Case "rtty-L", "rtty-U"
                    ' The FSK port type is consulted only when MMVARIType is "FSK". Any other type
                    ' yields an empty string and takes the Case Else list.
                    Select Case If(MMVARIType = "FSK", FSKPortType, vbNullString)
                        ' EXTFSK offers a single rate, so the combo is disabled to stop it from
                        ' being changed.
                        Case "EXTFSK"
                            cb.Items.Clear()
                            cb.Items.Add("45" & DecimalSeparator() & "45")
                            cb.Enabled = False
                        Case "EXTFSK64"
                            cb.Items.Clear()
                            cb.Items.Add("45" & DecimalSeparator() & "45")
                            cb.Items.Add("75")
                            cb.Enabled = True

                        Case "FSK8250"
                            cb.Items.Clear()
                            cb.Items.Add("45" & DecimalSeparator() & "45")
                            cb.Items.Add("50")
                            cb.Items.Add("56")
                            cb.Items.Add("75")
                            cb.Items.Add("100")
                            cb.Items.Add("110")
                            cb.Items.Add("150")
                            cb.Items.Add("200")
                            cb.Enabled = True

                        Case Else
                            cb.Items.Clear()
                            cb.Items.Add("45" & DecimalSeparator() & "45")
                            cb.Items.Add("50")
                            cb.Items.Add("56")
                            cb.Items.Add("75")
                            cb.Items.Add("100")
                            cb.Items.Add("110")
                            cb.Items.Add("150")
                            cb.Items.Add("200")
                            cb.Enabled = True

                    End Select

                ' A mode not matched by any case here leaves the combo's existing items and
                ' enabled state untouched.
                Case "mfsk-L", "mfsk-U"
                    cb.Items.Clear()
                    cb.Items.Add("15" & DecimalSeparator() & "625")
                    cb.Items.Add("31" & DecimalSeparator() & "25")
                    cb.Enabled = True


            End Select
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Asks the engine to return to receive. For every mode except RTTY, and only when a CW ID
    ''' string is set, it queues that ID and then calls SetTX with 3.
    ''' </summary>
    Public Sub StopTX()
        Try
            MMVARI.bReqRX = True
            If Strings.Left(ModeSelect0.Text, 4) <> "rtty" Then ' only send if not rtty.  rtty sends CWID automatically
                If Len(CWIDString) > 0 Then
                    MMVARI.SendCWID((CWIDString))
                    MMVARI.SetTX(3)
                End If
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Applies the speed shown in channel Index's combo. When the text is not numeric, the list is
    ''' rebuilt for the current mode and the item at position Index is selected, which raises
    ''' SelectedIndexChanged again and re-enters this routine.
    ''' </summary>
    Public Sub Speed_Click(ByVal Index As Integer)
        Try
            Dim i As Integer
            Select Case Index
                Case 0
                    If IsNumeric(Speed0.Text) Then
                        MMVARI.dblSpeed(Index) = Speed0.Text
                    Else
                        SpeedTextChange(Index)
                        Speed0.SelectedIndex = Index
                    End If
                Case 1
                    If IsNumeric(Speed1.Text) Then
                        MMVARI.dblSpeed(Index) = Speed1.Text
                    Else
                        SpeedTextChange(Index)
                        Speed1.SelectedIndex = Index
                    End If
                Case 2
                    If IsNumeric(Speed2.Text) Then
                        MMVARI.dblSpeed(Index) = Speed2.Text
                    Else
                        SpeedTextChange(Index)
                        Speed2.SelectedIndex = Index
                    End If
                Case 3
                    If IsNumeric(Speed3.Text) Then
                        MMVARI.dblSpeed(Index) = Speed3.Text
                    Else
                        SpeedTextChange(Index)
                        Speed3.SelectedIndex = Index
                    End If
            End Select

            ' In multi-RX mode, channel 0's speed is copied to every active sub-channel, so a
            ' speed change on any channel resyncs them all to the main channel. Nothing is copied
            ' while loading.
            If UseMultiRX = True Then
                If LOADING Then Exit Sub
                Starting = True
                For i = 1 To TotalMultiRxChannels
                    MMVARI.dblSpeed(i) = Speed0.Text
                Next i
                Starting = False
                ' The form's resize handler is called directly so the layout is redrawn for the
                ' new speed.
                PSKEngine_Resize(Me, New System.EventArgs())
            End If

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Public Sub Speed_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Speed0.SelectedIndexChanged, Speed1.SelectedIndexChanged, Speed2.SelectedIndexChanged, Speed3.SelectedIndexChanged
        Try
            ' Senders that are not ComboBoxes are ignored.
            If TypeOf sender Is ComboBox Then
                ' Each combo's Tag must hold its channel index as a value convertible to Integer.
                Speed_Click(CType(CType(sender, ComboBox).Tag, Integer))
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' The handler is empty, so key presses in speed combos 1 to 3 are not filtered. Speed0 is not
    ''' attached to it.
    ''' </summary>
    Private Sub Speed_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Speed1.KeyPress, Speed2.KeyPress, Speed3.KeyPress
    End Sub

    ''' <summary>
    ''' Exchanges everything belonging to the main channel (received text, carrier, mode, combo
    ''' text, Mselect entry, speed and AFC button state) with secondary channel Index + 1. Channel
    ''' 0's values are saved into the Temp variables first, because they are overwritten before the
    ''' secondary channel is given them.
    ''' </summary>
    Private Sub Swap_OnLButtonClick(sender As Object, e As EventArgs)
        Try
            Dim Index As Integer
            Dim TempRTF As String
            Dim SwapRTF As String
            Dim TempCarrier As Integer
            Dim TempMode As String
            Dim TempCurrent As String
            Dim TempDBLSpeed As Double
            Dim TempBTN As Boolean
            Dim TempForeColor As Color
            Dim TempMselect As Integer

            ' The swap button's Tag supplies Index. If the sender is some other type, Index stays
            ' 0 and the swap uses channel 1.
            If (TypeOf sender Is AxMMVARILib.AxXMMVBtn) Then
                Index = CType(CType(sender, AxMMVARILib.AxXMMVBtn).Tag, Integer)
            End If
            TempCarrier = MMVARI.wRxCarrier(0)
            TempRTF = Hostform.rtfRX(0).RTF
            TempMode = MMVARI.strMode(0)
            TempCurrent = ModeSelect0.Text
            TempDBLSpeed = MMVARI.dblSpeed(0)
            TempBTN = BtnAFC0.CtlState
            TempForeColor = BtnAFC0.TextColor
            TempMselect = Mselect(0)
            Select Case Index
                Case 0
                    ' The secondary channel's text is read from the stored rtfRX1RTF value rather
                    ' than from its display box. Each box is cleared and then filled through
                    ' SelectedRtf, which inserts the RTF at the caret of the now-empty box.
                    SwapRTF = rtfRX1RTF
                    Hostform.rtfRX(0).Text = ""
                    Hostform.rtfRX(0).SelectedRtf = SwapRTF
                    Hostform.rtfRX(Index + 1).Text = ""
                    Hostform.rtfRX(Index + 1).SelectedRtf = TempRTF
                    MMVARI.wRxCarrier(0) = MMVARI.wRxCarrier(1)
                    MMVARI.strMode(0) = MMVARI.strMode(1)
                    ModeSelect0.Text = ModeSelect1.Text
                    Mselect(0) = Mselect(1)
                    MMVARI.dblSpeed(0) = MMVARI.dblSpeed(1)

                    BtnAFC0.CtlState = BtnAFC1.CtlState
                    BtnAFC0.TextColor = BtnAFC1.TextColor
                    MMVARI.wRxCarrier(1) = TempCarrier
                    MMVARI.strMode(1) = TempMode
                    ModeSelect1.Text = TempCurrent
                    Mselect(1) = TempMselect
                    MMVARI.dblSpeed(1) = TempDBLSpeed
                    BtnAFC1.CtlState = TempBTN
                    BtnAFC1.TextColor = TempForeColor
                    ' The pressed swap button is reset, so it behaves like a momentary button and
                    ' not a toggle.
                    Swap0.CtlState = False
                Case 1
                    SwapRTF = rtfRX2RTF
                    Hostform.rtfRX(0).Text = ""
                    Hostform.rtfRX(0).SelectedRtf = SwapRTF
                    Hostform.rtfRX(Index + 1).Text = ""
                    Hostform.rtfRX(Index + 1).SelectedRtf = TempRTF
                    MMVARI.wRxCarrier(0) = MMVARI.wRxCarrier(2)
                    MMVARI.strMode(0) = MMVARI.strMode(2)
                    ModeSelect0.Text = ModeSelect2.Text
                    Mselect(0) = Mselect(2)
                    MMVARI.dblSpeed(0) = MMVARI.dblSpeed(2)
                    BtnAFC0.CtlState = BtnAFC2.CtlState
                    BtnAFC0.TextColor = BtnAFC2.TextColor
                    MMVARI.wRxCarrier(2) = TempCarrier
                    MMVARI.strMode(2) = TempMode
                    ModeSelect2.Text = TempCurrent
                    Mselect(2) = TempMselect
                    MMVARI.dblSpeed(2) = TempDBLSpeed
                    BtnAFC2.CtlState = TempBTN
                    BtnAFC2.TextColor = TempForeColor
                    Swap1.CtlState = False
                Case 2
                    SwapRTF = rtfRX3RTF
                    Hostform.rtfRX(0).Text = ""
                    Hostform.rtfRX(0).SelectedRtf = SwapRTF
                    Hostform.rtfRX(Index + 1).Text = ""
                    Hostform.rtfRX(Index + 1).SelectedRtf = TempRTF
                    MMVARI.wRxCarrier(0) = MMVARI.wRxCarrier(3)
                    MMVARI.strMode(0) = MMVARI.strMode(3)
                    ModeSelect0.Text = ModeSelect3.Text
                    Mselect(0) = Mselect(3)
                    MMVARI.dblSpeed(0) = MMVARI.dblSpeed(3)
                    BtnAFC0.CtlState = BtnAFC3.CtlState
                    BtnAFC0.TextColor = BtnAFC3.TextColor
                    MMVARI.wRxCarrier(3) = TempCarrier
                    MMVARI.strMode(3) = TempMode
                    ModeSelect3.Text = TempCurrent
                    Mselect(3) = TempMselect
                    MMVARI.dblSpeed(3) = TempDBLSpeed
                    BtnAFC3.CtlState = TempBTN
                    BtnAFC3.TextColor = TempForeColor
                    Swap2.CtlState = False
            End Select
            ' Focus goes back to the main window even when Index matched no case and nothing was
            ' swapped.
            SetFocusMain(True)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Runs once per enable: it refocuses the main window and then switches its own timer off.
    ''' </summary>
    Private Sub Timer1_Timer()
        SetFocusMain(True)
        Timer1.Enabled = False
    End Sub


End Class
End Namespace
