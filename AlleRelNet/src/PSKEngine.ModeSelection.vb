' Handles the mode, speed, NET, spectrum-width and persistence controls of the PSK engine form,
' and passes the user's choices to the MMVARI control and the XMMVView spectrum view. Mode combo
' changes go through ModeSelect_SelectedIndexChanged to ModeSelect_Click, which sets the channel's
' mode string, calls SpeedTextChange and resets that channel's speed combo. In multi-RX mode it
' also copies channel 0's mode to every receive channel and refreshes the layout. SavePSKSettings
' and NetTriggerswitch write state through SaveCYRETECSetting, with keys suffixed by MyInterfaceNr
' so that each interface keeps its own values.
Imports AxMMVARILib
Imports MMVARILib

Namespace AlleRel.Net
Partial Public Class PSKEngine
    Inherits System.Windows.Forms.Form

    '*************************************
    '* Truns NET on and off
    '*************************************

    Public Sub NetTriggerswitch(Optional ByVal NetTriggerswitch As Boolean = True)

        ' Matched by Case TurnOn below, so a True argument turns NET on and False turns it off.
        Dim TurnOn As Boolean = True

        ' On an FSK channel whose interface has DigitalMode (or DigitalMode2) equal to 1, the sub
        ' exits before anything changes: the button, the saved setting and MMVARI.bNET all keep
        ' their old values. Interface numbers other than 1 and 2 skip this guard.
        Try
            'dont start Net on a fsk channel when Digital is started.
            Select Case MyInterfaceNr
                Case 1
                    If MMVARIType = "FSK" And DigitalMMTYIo.DigitalMode = 1 Then Exit Sub
                Case 2
                    If MMVARIType = "FSK" And DigitalMMTYIo.DigitalMode2 = 1 Then Exit Sub
            End Select

            Select Case NetTriggerswitch
                Case TurnOn
                    BtnNET.CtlState = True
                    BtnNET.TextColor = Color.Red
                Case Else
                    BtnNET.CtlState = False
                    BtnNET.TextColor = Color.Black
            End Select

            ' The state is saved per interface (for example "PSKNetState2") and then pushed to
            ' MMVARI, so the stored value and the engine stay in step with the button.
            SaveCYRETECSetting("PSKNetState" & CStr(MyInterfaceNr), BtnNET.CtlState)
            MMVARI.bNET = BtnNET.CtlState

        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        End Try

    End Sub

    ''' <summary>
    ''' Channels 0 to 3 are wired here, and each combo's Tag must hold its channel index.
    ''' </summary>
    Private Sub ModeSelect_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModeSelect0.SelectedIndexChanged, ModeSelect1.SelectedIndexChanged, ModeSelect2.SelectedIndexChanged, ModeSelect3.SelectedIndexChanged

        Try

            ' Only ComboBox senders carry a channel index in Tag, so any other sender is ignored.
            If Not (TypeOf (sender) Is ComboBox) Then
                Return
            End If

            ' CInt fails on a Tag that is not numeric, and the error is routed to HandleError
            ' below.
            ModeSelect_Click(CInt(CType(sender, ComboBox).Tag))
        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")

        End Try


    End Sub

    Private Sub ModeSelect_Click(ByVal index As Integer)

        Dim MMMODE As String = ""

        Try
            ' Pending window messages are processed before the combo text is read.
            Application.DoEvents()

            Select Case index
                Case 0
                    MMMODE = ModeSelect0.Text
                Case 1
                    MMMODE = ModeSelect1.Text
                Case 2
                    MMMODE = ModeSelect2.Text
                Case 3
                    MMMODE = ModeSelect3.Text
            End Select

            ' A recognised mode is written to that channel's strMode before SpeedTextChange runs.
            ' Text that matches no case leaves strMode unchanged, but the speed reset and multi-RX
            ' copy below still run.
            Select Case MMMODE
                Case "GMSK"
                    MMVARI.strMode(index) = "GMSK"
                    SpeedTextChange(index)
                Case "FSK"
                    MMVARI.strMode(index) = "FSK"
                    SpeedTextChange(index)
                Case "FSK-W"
                    MMVARI.strMode(index) = "FSK-W"
                    SpeedTextChange(index)
                Case "BPSK"
                    MMVARI.strMode(index) = "BPSK"
                    SpeedTextChange(index)
                Case "bpsk"
                    MMVARI.strMode(index) = "bpsk"
                    SpeedTextChange(index)
                Case "rtty-L"
                    MMVARI.strMode(index) = "rtty-L"
                    SpeedTextChange(index)
                    ' Only the two rtty modes also set bUOS for the channel. Other modes leave
                    ' whatever value it already had.
                    MMVARI.bUOS(index) = 1
                Case "rtty-U"
                    MMVARI.strMode(index) = "rtty-U"
                    SpeedTextChange(index)
                    MMVARI.bUOS(index) = 1
                Case "mfsk-L"
                    MMVARI.strMode(index) = "mfsk-L"
                    SpeedTextChange(index)
                Case "mfsk-U"
                    MMVARI.strMode(index) = "mfsk-U"
                    SpeedTextChange(index)
                Case "qpsk-L"
                    MMVARI.strMode(index) = "qpsk-L"
                    SpeedTextChange(index)
                Case "qpsk-U"
                    MMVARI.strMode(index) = "qpsk-U"
                    SpeedTextChange(index)
            End Select

            ' After a mode change, the channel's speed always returns to the first entry of its
            ' combo.
            Select Case index
                Case 0
                    Speed0.SelectedIndex = 0
                Case 1
                    Speed1.SelectedIndex = 0
                Case 2
                    Speed2.SelectedIndex = 0
                Case 3
                    Speed3.SelectedIndex = 0

            End Select

            ' In multi-RX, channel 0's mode is copied to channels 1 through TotalMultiRxChannels,
            ' whichever combo changed. The copy is skipped while LOADING, and Starting is raised
            ' around it before the form is re-laid out.
            If UseMultiRX = True Then
                If LOADING = False Then
                    Starting = True
                    For i% = 1 To TotalMultiRxChannels
                        MMVARI.strMode(i%) = MMVARI.strMode(0)
                    Next
                    Starting = False
                    Call PSKEngine_Resize(Me, New System.EventArgs)
                End If


            End If

        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        End Try


    End Sub

    Public Sub SavePSKSettings()

        Try

            ' Mode and speed keys number channels from 1, but RX frequency keys number them from
            ' 0. For example, channel 3 on interface 2 is saved as "PSKMODE23"/"PSKSpeed23" with
            ' carrier key "PSKRXFreq22". A value of 5 (multi-RX) saves only the first channel, as
            ' 1 does. Any other count saves no channel data but still saves the states below.
            Select Case DigitalMMTYIo.NumberChannels
                Case 1, 5 ' 5 for Multi RX
                    SaveCYRETECSetting("PSKMODE" & CStr(MyInterfaceNr) & CStr(1), ModeSelect0.SelectedIndex)
                    SaveCYRETECSetting("PSKSpeed" & CStr(MyInterfaceNr) & CStr(1), Speed0.SelectedIndex)
                    SaveCYRETECSetting("PSKRXFreq" & CStr(MyInterfaceNr) & CStr(0), MMVARI.wRxCarrier(0))
                Case 2
                    SaveCYRETECSetting("PSKMODE" & CStr(MyInterfaceNr) & CStr(1), ModeSelect0.SelectedIndex)
                    SaveCYRETECSetting("PSKSpeed" & CStr(MyInterfaceNr) & CStr(1), Speed0.SelectedIndex)
                    SaveCYRETECSetting("PSKMODE" & CStr(MyInterfaceNr) & CStr(2), ModeSelect1.SelectedIndex)
                    SaveCYRETECSetting("PSKSpeed" & CStr(MyInterfaceNr) & CStr(2), Speed1.SelectedIndex)
                    SaveCYRETECSetting("PSKRXFreq" & CStr(MyInterfaceNr) & CStr(0), MMVARI.wRxCarrier(0))
                    SaveCYRETECSetting("PSKRXFreq" & CStr(MyInterfaceNr) & CStr(1), MMVARI.wRxCarrier(1))
                Case 3
                    SaveCYRETECSetting("PSKMODE" & CStr(MyInterfaceNr) & CStr(1), ModeSelect0.SelectedIndex)
                    SaveCYRETECSetting("PSKSpeed" & CStr(MyInterfaceNr) & CStr(1), Speed0.SelectedIndex)
                    SaveCYRETECSetting("PSKMODE" & CStr(MyInterfaceNr) & CStr(2), ModeSelect1.SelectedIndex)
                    SaveCYRETECSetting("PSKSpeed" & CStr(MyInterfaceNr) & CStr(2), Speed1.SelectedIndex)
                    SaveCYRETECSetting("PSKMODE" & CStr(MyInterfaceNr) & CStr(3), ModeSelect2.SelectedIndex)
                    SaveCYRETECSetting("PSKSpeed" & CStr(MyInterfaceNr) & CStr(3), Speed2.SelectedIndex)
                    SaveCYRETECSetting("PSKRXFreq" & CStr(MyInterfaceNr) & CStr(0), MMVARI.wRxCarrier(0))
                    SaveCYRETECSetting("PSKRXFreq" & CStr(MyInterfaceNr) & CStr(1), MMVARI.wRxCarrier(1))
                    SaveCYRETECSetting("PSKRXFreq" & CStr(MyInterfaceNr) & CStr(2), MMVARI.wRxCarrier(2))
                Case 4
                    SaveCYRETECSetting("PSKMODE" & CStr(MyInterfaceNr) & CStr(1), ModeSelect0.SelectedIndex)
                    SaveCYRETECSetting("PSKSpeed" & CStr(MyInterfaceNr) & CStr(1), Speed0.SelectedIndex)
                    SaveCYRETECSetting("PSKMODE" & CStr(MyInterfaceNr) & CStr(2), ModeSelect1.SelectedIndex)
                    SaveCYRETECSetting("PSKSpeed" & CStr(MyInterfaceNr) & CStr(2), Speed1.SelectedIndex)
                    SaveCYRETECSetting("PSKMODE" & CStr(MyInterfaceNr) & CStr(3), ModeSelect2.SelectedIndex)
                    SaveCYRETECSetting("PSKSpeed" & CStr(MyInterfaceNr) & CStr(3), Speed2.SelectedIndex)
                    SaveCYRETECSetting("PSKMODE" & CStr(MyInterfaceNr) & CStr(4), ModeSelect3.SelectedIndex)
                    SaveCYRETECSetting("PSKSpeed" & CStr(MyInterfaceNr) & CStr(4), Speed3.SelectedIndex)
                    SaveCYRETECSetting("PSKRXFreq" & CStr(MyInterfaceNr) & CStr(0), MMVARI.wRxCarrier(0))
                    SaveCYRETECSetting("PSKRXFreq" & CStr(MyInterfaceNr) & CStr(1), MMVARI.wRxCarrier(1))
                    SaveCYRETECSetting("PSKRXFreq" & CStr(MyInterfaceNr) & CStr(2), MMVARI.wRxCarrier(2))
                    SaveCYRETECSetting("PSKRXFreq" & CStr(MyInterfaceNr) & CStr(3), MMVARI.wRxCarrier(3))


            End Select

            SaveCYRETECSetting("PSKAfcState" & CStr(MyInterfaceNr), BtnAFC0.CtlState)
            SaveCYRETECSetting("PSKNetState" & CStr(MyInterfaceNr), BtnNET.CtlState)

            ' The first checked FFT-type menu item wins. If none is checked, "PSKFFTType" is not
            ' written.
            Select Case True
                Case mnuFFTType0.Checked
                    SaveCYRETECSetting("PSKFFTType", 0)
                Case mnuFFTType1.Checked
                    SaveCYRETECSetting("PSKFFTType", 1)
                Case mnuFFTType2.Checked
                    SaveCYRETECSetting("PSKFFTType", 2)
                Case mnuFFTType3.Checked
                    SaveCYRETECSetting("PSKFFTType", 3)
            End Select

        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        End Try


    End Sub

    Public Sub SendTXChar(ByVal wChar As Integer)
        ' CShort raises an OverflowException for values outside the Short range, and this sub does
        ' not catch it.
        MMVARI.SendChar(CShort(wChar))
    End Sub

    Public Sub SendTXString(ByVal strRxData As String)
        MMVARI.SendText(strRxData)
    End Sub

    Private Sub SetDisplayWidth()
        Try


            Dim StartFrq As Integer
            Dim StopFrq As Integer
            Dim WidthFreq As Integer

            ' rtty modes read their own saved spectrum range, and every other mode shares a second
            ' one. With the defaults, the view starts at 250 Hz with a width of 2700 - 250 = 2450
            ' Hz.
            Select Case ModeSelect0.Text

                Case "rtty-U", "rtty-L"
                    StartFrq = Val(GetCYRETECSetting("PSKRTTYSpectrumLowerFrq", 250))
                    StopFrq = Val(GetCYRETECSetting("PSKRTTYSpectrumUpperFrq", 2700))
                Case Else
                    StartFrq = Val(GetCYRETECSetting("PSKOtherSpectrumLowerFrq", 250))
                    StopFrq = Val(GetCYRETECSetting("PSKOtherSpectrumUpperFrq", 2700))
            End Select

            WidthFreq = StopFrq - StartFrq
            XMMVView.wWidthFreq = CShort(WidthFreq)
            XMMVView.wBaseFreq = StartFrq

        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        End Try

    End Sub

    Private Sub SetFFTWidth(Index As Integer)

        Try

            ' All width items are cleared first so that only the chosen one ends up checked.
            mnuFFTWidth0.Checked = False
            mnuFFTWidth1.Checked = False
            mnuFFTWidth2.Checked = False
            mnuFFTWidth3.Checked = False
            mnuFFTWidth4.Checked = False
            mnuFFTWidth5.Checked = False

            Dim StartFrq As Integer
            Dim StopFrq As Integer
            Dim WidthFreq As Integer

            ' Cases 0 to 3 centre the view on Alignfreq at plus or minus 125, 250, 500 or 1000 Hz,
            ' and clamp only the top edge at 3000. For example, Alignfreq 2900 with index 1 gives
            ' start 2650, stop 3150 clamped to 3000, width 350 and base 2650.
            Select Case Index

                Case 0
                    StartFrq = Alignfreq - 125
                    StopFrq = Alignfreq + 125

                    If StopFrq > 3000 Then StopFrq = 3000

                    WidthFreq = StopFrq - StartFrq
                    XMMVView.wWidthFreq = CShort(WidthFreq)
                    XMMVView.wBaseFreq = CShort(StartFrq)
                    mnuFFTWidth0.Checked = True
                Case 1
                    StartFrq = Alignfreq - 250
                    StopFrq = Alignfreq + 250

                    If StopFrq > 3000 Then StopFrq = 3000

                    WidthFreq = StopFrq - StartFrq
                    XMMVView.wWidthFreq = CShort(WidthFreq)
                    XMMVView.wBaseFreq = CShort(StartFrq)
                    mnuFFTWidth1.Checked = True
                Case 2
                    StartFrq = Alignfreq - 500
                    StopFrq = Alignfreq + 500

                    If StopFrq > 3000 Then StopFrq = 3000

                    WidthFreq = StopFrq - StartFrq
                    XMMVView.wWidthFreq = CShort(WidthFreq)
                    XMMVView.wBaseFreq = CShort(StartFrq)
                    mnuFFTWidth2.Checked = True
                Case 3
                    StartFrq = Alignfreq - 1000
                    StopFrq = Alignfreq + 1000

                    If StopFrq > 3000 Then StopFrq = 3000

                    WidthFreq = StopFrq - StartFrq
                    XMMVView.wWidthFreq = CShort(WidthFreq)
                    XMMVView.wBaseFreq = CShort(StartFrq)
                    mnuFFTWidth3.Checked = True
                ' Index 4 shows the full 0 to 3000 Hz range, and index 5 uses the saved per-mode
                ' range from SetDisplayWidth.
                Case 4
                    XMMVView.wWidthFreq = 3000
                    XMMVView.wBaseFreq = 0
                    mnuFFTWidth4.Checked = True
                Case 5
                    SetDisplayWidth()
                    mnuFFTWidth5.Checked = True
            End Select

            ' The index is saved even when it matches no case, in which case the view and the menu
            ' checks are left cleared.
            SaveCYRETECSetting("MMVARIFFTWidth", Index)

        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        End Try

    End Sub


    Public Sub setHW()
        Try


            ' The form grows by the heights of the panels for channels 2 onward plus one pixel.
            ' For example, 3 channels adds Channel1Panel.Height + Channel2Panel.Height + 1 to the
            ' current height. Counts outside 2 to 4 leave the height unchanged.
            Select Case DigitalMMTYIo.NumberChannels
                Case 1
                    Me.Height = Me.Height
                Case 2
                    Me.Height = Me.Height + Channel1Panel.Height + 1
                Case 3
                    Me.Height = Me.Height + Channel1Panel.Height + Channel2Panel.Height + 1
                Case 4
                    Me.Height = Me.Height + Channel1Panel.Height + Channel2Panel.Height + Channel3Panel.Height + 1
            End Select

        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        End Try

    End Sub

    Public Sub SetMode(ByVal Index As Integer, ByVal Mode As Integer)
        ' Mode is taken as 1-based and stored 0-based as a Short, so Mode 1 is stored as 0.
        Mselect(Index) = CShort(Mode - 1)
    End Sub


End Class
End Namespace
