' Adjusts the configuration form's controls to the current port and radio setup. SetControlsFrom
' copies each port's settings into the per-port controls and then calls EnableControls, which
' first rebuilds the SO2R menu through SetUpSO2RMenus and then applies the per-port enable rules.
' The mode drop-down rebuilds its digital entries from what the selected radio accepts. The
' terminal-unit selectors switch the serial and decoder-program controls for each RTTY port, and a
' keycode box captures raw key codes. Several handlers do nothing until formload is True, and
' SettingPortControls stays True while SetControlsFrom fills the port controls.
#Region "Imports"

Imports System.Data.SQLite
Imports Microsoft.VisualBasic.ApplicationServices

#End Region

Namespace AlleRel.Net
Partial Friend Class Configurer
    Inherits Form

    ''' <summary>
    ''' Each time the list opens, the six digital entries are stripped and rebuilt for the chosen
    ''' radio. Only entries whose code the station's radio accepts are put back. If the port lookup
    ''' finds nothing, the method exits with those entries removed.
    ''' </summary>
    Private Sub RadioModeCombo4_DropDown(eventSender As Object, eventArgs As EventArgs) Handles RadioModeCombo4.DropDown
        Dim i As Object
        ' Walks backwards so that RemoveAt never shifts an item the loop has not visited yet, and
        ' stops at index 3 so the first three entries are never removed. With nine items, i runs
        ' 8, 7, 6, 5, 4, 3.
        For i = RadioModeCombo4.Items.Count - 1 To 3 Step -1
            If RadioModeCombo4.Items(i).ToString = "RTTY" Then
                RadioModeCombo4.Items.RemoveAt(i)
            ElseIf RadioModeCombo4.Items(i).ToString = "RTTY-R" Then
                RadioModeCombo4.Items.RemoveAt(i)
            ElseIf RadioModeCombo4.Items(i).ToString = "PSK" Then
                RadioModeCombo4.Items.RemoveAt(i)
            ElseIf RadioModeCombo4.Items(i).ToString = "PSK-R" Then
                RadioModeCombo4.Items.RemoveAt(i)
            ElseIf RadioModeCombo4.Items(i).ToString = "AFSK" Then
                RadioModeCombo4.Items.RemoveAt(i)
            ElseIf RadioModeCombo4.Items(i).ToString = "AFSK-R" Then
                RadioModeCombo4.Items.RemoveAt(i)
            End If
        Next i
        Dim bandmode As Short

        ' With _so2r_1 checked, the port for radio 2 is used, and only if it is associated with
        ' radio 2. Otherwise the radio 1 port from RadioPortNumber(1) is used. bandmode then
        ' selects the per-radio slot in the RadioCodes lookups below.
        If _so2r_1.Checked Then          'right or left radio
            Dim port = newCYRETECPorts.RadioPortFor(2)
            If AlleRelCommon.IsNotObject(port) Then Exit Sub
            If port.AssociatedRadioNr <> 2 Then Exit Sub
            ' Runs with this port's radio type for slot 2 before the RadioCodes values indexed by
            ' bandmode are read below.
            RadioCodes.SetUpRadioCodes(port.RadioType, 2)
            bandmode = 2
        Else
            Dim port = newCYRETECPorts.RadioPortNumber(1)
            If AlleRelCommon.IsNotObject(port) Then Exit Sub
            RadioCodes.SetUpRadioCodes(port.RadioType, 1)
            bandmode = 1
        End If

        ' Re-adds the entries in a fixed order at positions 3 to 8 before filtering. Insert at
        ' index 3 needs at least three items left after the strip above.
        RadioModeCombo4.Items.Insert(3, "RTTY")
        RadioModeCombo4.Items.Insert(4, "RTTY-R")
        RadioModeCombo4.Items.Insert(5, "PSK")
        RadioModeCombo4.Items.Insert(6, "PSK-R")
        RadioModeCombo4.Items.Insert(7, "AFSK")
        RadioModeCombo4.Items.Insert(8, "AFSK-R")

        ' Each of the six blocks below removes the first matching entry when the radio does not
        ' accept the mode code. Exit For is required because the For bound is evaluated only once,
        ' so continuing after RemoveAt would index past the shortened list.
        If Not AlleRelCommon.Station.RadioFor(bandmode).IsRadioCode(RadioCodes.sRTTYMode(bandmode)) Then
            For i = 0 To RadioModeCombo4.Items.Count - 1
                If RadioModeCombo4.Items(i).ToString = "RTTY" Then
                    RadioModeCombo4.Items.RemoveAt(i)
                    Exit For
                End If
            Next i
        End If

        If Not AlleRelCommon.Station.RadioFor(bandmode).IsRadioCode(RadioCodes.sRTTYrMode(bandmode)) Then
            For i = 0 To RadioModeCombo4.Items.Count - 1
                If RadioModeCombo4.Items(i).ToString = "RTTY-R" Then
                    RadioModeCombo4.Items.RemoveAt(i)
                    Exit For
                End If
            Next i
        End If

        If Not AlleRelCommon.Station.RadioFor(bandmode).IsRadioCode(RadioCodes.sPSKMode(bandmode)) Then
            For i = 0 To RadioModeCombo4.Items.Count - 1
                If RadioModeCombo4.Items(i).ToString = "PSK" Then
                    RadioModeCombo4.Items.RemoveAt(i)
                    Exit For
                End If
            Next i
        End If

        If Not AlleRelCommon.Station.RadioFor(bandmode).IsRadioCode(RadioCodes.sPSKrMode(bandmode)) Then
            For i = 0 To RadioModeCombo4.Items.Count - 1
                If RadioModeCombo4.Items(i).ToString = "PSK-R" Then
                    RadioModeCombo4.Items.RemoveAt(i)
                    Exit For
                End If
            Next i
        End If

        If Not AlleRelCommon.Station.RadioFor(bandmode).IsRadioCode(RadioCodes.sAFSKMode(bandmode)) Then
            For i = 0 To RadioModeCombo4.Items.Count - 1
                If RadioModeCombo4.Items(i).ToString = "AFSK" Then
                    RadioModeCombo4.Items.RemoveAt(i)
                    Exit For
                End If
            Next i
        End If

        If Not AlleRelCommon.Station.RadioFor(bandmode).IsRadioCode(RadioCodes.sAFSKrMode(bandmode)) Then
            For i = 0 To RadioModeCombo4.Items.Count - 1
                If RadioModeCombo4.Items(i).ToString = "AFSK-R" Then
                    RadioModeCombo4.Items.RemoveAt(i)
                    Exit For
                End If
            Next i
        End If

        ' Leaves RadioCodes set up from the station radio's type for bandmode, not from the port's
        ' radio type used at the start.
        RadioCodes.SetUpRadioCodes(AlleRelCommon.Station.RadioFor(bandmode).RadioType, bandmode)

    End Sub

    Private Sub RxDeviceCombo_SelectedIndexChanged(eventSender As Object, eventArgs As EventArgs)
        If formload = False Then Exit Sub
    End Sub

    ''' <summary>
    ''' Reapplies the SO2R-dependent state whenever the tab strip is clicked. _so2r_2 disables both
    ''' mode combos, and RevCWModeRadio2 is shown only while _so2r_1 is checked.
    ''' </summary>
    Private Sub SSTab1_MouseDown(eventSender As Object, eventArgs As MouseEventArgs) Handles SSTab1.MouseDown
        ' MouseButtons values are multiples of &H100000, so Left (&H100000) gives 1 and Right
        ' (&H200000) gives 2.
        Dim Button As Short = eventArgs.Button \ &H100000
        ' Modifier flags start at &H10000, so Shift gives 1, Control gives 2, and Shift+Control
        ' (&H30000) gives 3.
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000

        If _so2r_2.Checked = True Then
            RadioModeCombo3.Enabled = False
            RadioModeCombo4.Enabled = False
        Else
            RadioModeCombo3.Enabled = True
            RadioModeCombo4.Enabled = True
        End If

        If _so2r_1.Checked = True Then
            RevCWModeRadio2.Visible = True
        Else
            RevCWModeRadio2.Visible = False

        End If

    End Sub

    ''' <summary>
    ''' Writes the numeric key code into the box, so F1 shows "112" and the main-row 0 key shows
    ''' "48". KeyPress then suppresses the typed character.
    ''' </summary>
    Private Sub TULogKeycodeText_KeyDown(eventSender As Object, eventArgs As KeyEventArgs) Handles TULogKeycodeText.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        TULogKeycodeText.Text = KeyCode
        KeyCode = 0

    End Sub

    ''' <summary>
    ''' Every character is cancelled by setting KeyChar to Chr(0) and Handled, so only the code
    ''' written in KeyDown stays visible. The 0 key is the exception: its "48" from KeyDown is
    ''' overwritten with the text "0".
    ''' </summary>
    Private Sub TULogKeycodeText_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles TULogKeycodeText.KeyPress
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))

        If CStr(Chr(KeyAscii)) = "0" Then 'Special handling for 0 key instead of O 
            TULogKeycodeText.Text = "0"
        End If

        KeyAscii = 0
        eventArgs.KeyChar = Chr(KeyAscii)
        If (KeyAscii = 0) Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Serial settings for port 1 are enabled unless the type is Soundcard, None or Winkey. The
    ''' MMTTY, Fldigi and MMVARI controls are enabled only for Soundcard, TinyFSK, Winkey, nanoIO
    ''' and Mortty2R. For example, TinyFSK enables both groups, Soundcard only the decoder group,
    ''' and None neither.
    ''' </summary>
    Private Sub Rtty1TuType_SelectedIndexChanged(eventSender As Object, eventArgs As EventArgs) Handles Rtty1TuType.SelectedIndexChanged
        If formload = False Then Exit Sub

        If Rtty1TuType.Text = "Soundcard" Or Rtty1TuType.Text = "None" Or Rtty1TuType.Text = "Winkey" Then
            EnableRttyPort1Cfg(False)
        Else
            EnableRttyPort1Cfg(True)
        End If


        If Rtty1TuType.Text = "Soundcard" Or Rtty1TuType.Text = "TinyFSK" Or Rtty1TuType.Text = "Winkey" Or Rtty1TuType.Text = "nanoIO" Or Rtty1TuType.Text = "Mortty2R" Then
            Mmtty1PathFrame0.Enabled = True
            txtMmtty1Path0.Enabled = True
            lblMMTTYMode0.Enabled = True
            lblMMTTYPath0.Enabled = True
            MMTTY1Mode0.Enabled = True
            MMTTY1Mode1.Enabled = True
            cbMMTTY1Path0.Enabled = True
            FraFldigiSetup0.Enabled = True
            txtFldigiPath0.Enabled = True
            cbFldigiPath1.Enabled = True
            lblFldigiPath0.Enabled = True
            MMVARI1SetupFrame.Enabled = True
            lblMMVARIMode.Enabled = True
            MMVARI1Mode0.Enabled = True
            MMVARI1Mode1.Enabled = True
            cmbMMVARI1FSKPortType.Enabled = True
            Label5.Enabled = True
        Else
            Mmtty1PathFrame0.Enabled = False
            txtMmtty1Path0.Enabled = False
            lblMMTTYMode0.Enabled = False
            lblMMTTYPath0.Enabled = False
            MMTTY1Mode0.Enabled = False
            MMTTY1Mode1.Enabled = False
            cbMMTTY1Path0.Enabled = False
            FraFldigiSetup0.Enabled = False
            txtFldigiPath0.Enabled = False
            cbFldigiPath1.Enabled = False
            lblFldigiPath0.Enabled = False
            MMVARI1SetupFrame.Enabled = False
            lblMMVARIMode.Enabled = False
            MMVARI1Mode0.Enabled = False
            MMVARI1Mode1.Enabled = False
            cmbMMVARI1FSKPortType.Enabled = False
            Label5.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Same rules as port 1, except that Mortty2R is not in the decoder list. Port 2's serial
    ''' settings also stay off when port 1 is Mortty2R and port 2 is TinyFSK. That pairing is
    ''' checked only when Rtty2TuType changes, not when Rtty1TuType changes.
    ''' </summary>
    Private Sub Rtty2TuType_SelectedIndexChanged(eventSender As Object, eventArgs As EventArgs) Handles Rtty2TuType.SelectedIndexChanged
        If formload = False Then Exit Sub

        If Rtty2TuType.Text = "Soundcard" Or Rtty2TuType.Text = "None" Or Rtty2TuType.Text = "Winkey" Then
            EnableRttyPort2Cfg(False)
        Else
            ' Evaluated only when port 2's type is not Soundcard, None or Winkey.
            If Rtty1TuType.Text = "Mortty2R" And Rtty2TuType.Text = "TinyFSK" Then
                EnableRttyPort2Cfg(False)
            Else
                EnableRttyPort2Cfg(True)
            End If
        End If

        If Rtty2TuType.Text = "Soundcard" Or Rtty2TuType.Text = "TinyFSK" Or Rtty2TuType.Text = "Winkey" Or Rtty2TuType.Text = "nanoIO" Then

            Mmtty1PathFrame1.Enabled = True
            txtMmtty1Path1.Enabled = True
            lblMMTTYMode1.Enabled = True
            lblMMTTYPath1.Enabled = True
            MMTTY2Mode0.Enabled = True
            MMTTY2Mode1.Enabled = True
            cbMMTTY1Path1.Enabled = True
            FraFldigiSetup1.Enabled = True
            txtFldigiPath1.Enabled = True
            cbFldigiPath2.Enabled = True
            lblFldigiPath1.Enabled = True
            Frame26.Enabled = True
            Label4.Enabled = True
            MMVARI2Mode0.Enabled = True
            MMVARI2Mode1.Enabled = True
            cmbMMVARI2FSKPortType.Enabled = True
            Label14.Enabled = True
        Else
            Mmtty1PathFrame1.Enabled = False
            txtMmtty1Path1.Enabled = False
            lblMMTTYMode1.Enabled = False
            lblMMTTYPath1.Enabled = False
            MMTTY2Mode0.Enabled = False
            MMTTY2Mode1.Enabled = False
            cbMMTTY1Path1.Enabled = False
            FraFldigiSetup1.Enabled = False
            txtFldigiPath1.Enabled = False
            cbFldigiPath2.Enabled = False
            lblFldigiPath1.Enabled = False
            Frame26.Enabled = False
            Label4.Enabled = False
            MMVARI2Mode0.Enabled = False
            MMVARI2Mode1.Enabled = False
            cmbMMVARI2FSKPortType.Enabled = False
            Label14.Enabled = False
        End If


    End Sub

    ''' <summary>
    ''' Clears all five serial fields whether enabling or disabling, so every TU type change after
    ''' form load blanks the port 1 serial settings.
    ''' </summary>
    Private Sub EnableRttyPort1Cfg(ByRef bEnabled As Boolean)

        Rtty1BaudRate.Text = ""
        Rtty1BaudRate.Enabled = bEnabled
        Rtty1Parity.Text = ""
        Rtty1Parity.Enabled = bEnabled
        Rtty1DataBits.Text = ""
        Rtty1DataBits.Enabled = bEnabled
        Rtty1StopBits.Text = ""
        Rtty1StopBits.Enabled = bEnabled
        Rtty1FlowCtrl.Text = ""
        Rtty1FlowCtrl.Enabled = bEnabled

    End Sub

    ''' <summary>
    ''' Port 2 counterpart of EnableRttyPort1Cfg, with the same clearing on every call.
    ''' </summary>
    Private Sub EnableRttyPort2Cfg(ByRef bEnabled As Boolean)

        Rtty2BaudRate.Text = ""
        Rtty2BaudRate.Enabled = bEnabled
        Rtty2Parity.Text = ""
        Rtty2Parity.Enabled = bEnabled
        Rtty2DataBits.Text = ""
        Rtty2DataBits.Enabled = bEnabled
        Rtty2StopBits.Text = ""
        Rtty2StopBits.Enabled = bEnabled
        Rtty2FlowCtrl.Text = ""
        Rtty2FlowCtrl.Enabled = bEnabled

    End Sub

    ''' <summary>
    ''' Stores the box state as the text "True" or "False" under aRegString, then copies Checked
    ''' into the caller's variable through ByRef.
    ''' </summary>
    Private Sub SetCheckBoxVar(ByRef aCheckBoxControl As CheckBox, ByRef aVariable As Boolean, ByRef aRegString As String)

        If aCheckBoxControl.Checked = True Then
            CommonWithPost.SaveCYRETECSetting(aRegString, "True")
        Else
            CommonWithPost.SaveCYRETECSetting(aRegString, "False")
        End If

        aVariable = aCheckBoxControl.Checked

    End Sub

    ''' <summary>
    ''' Rebuilds ComInUse from the ports' COM numbers between 1 and 999 while loading each port's
    ''' radio, COM, digital, TCP and CW controls. It finishes by setting the SO2R option buttons and
    ''' running EnableControls.
    ''' </summary>
    Private Sub SetControlsFrom(ByRef aCYRETECPortManager As CYRETECPortManager)

        Dim ComPortExists As Boolean = False
        SettingPortControls = True
        ComInUse.Clear()
        ' Holds the ports' SyncRoot for the whole loop, so other code taking the same lock cannot
        ' change the list during enumeration.
        SyncLock aCYRETECPortManager.Ports.SyncRoot
            For Each Port As CYRETECPort In aCYRETECPortManager.Ports
                With Port

                    ComPortExists = False

                    If Port.IsComport = True Then

                        ' Setup the radio part
                        For Z As Integer = 0 To RadioCombo(Port.PortNumber).Items.Count - 1
                            ' Selects the radio entry whose ItemData equals RadioType. If none
                            ' matches, the previous selection is kept.
                            If RadioCombo(Port.PortNumber).Items(Z).ItemData = Port.RadioType Then
                                RadioCombo(Port.PortNumber).SelectedIndex = Z
                                Exit For
                            End If
                        Next

                        ' Setup the COMPort part
                        For Z As Integer = 0 To ComPortCombo(Port.PortNumber).Items.Count - 1
                            ' Any number of 1000 or more maps to the entry with ItemData 1000, so
                            ' 1003 selects that entry. This branch has no Exit For and never adds
                            ' to ComInUse.
                            If Port.ComPortNum >= 1000 Then
                                If ComPortCombo(Port.PortNumber).Items(Z).ItemData = 1000 Then
                                    ComPortCombo(Port.PortNumber).SelectedIndex = Z
                                    ComPortExists = True
                                End If
                            Else
                                If ComPortCombo(Port.PortNumber).Items(Z).ItemData = Port.ComPortNum Then
                                    ComPortCombo(Port.PortNumber).SelectedIndex = Z
                                    ' Port 0 can still be selected but is not recorded in
                                    ' ComInUse. A port on COM 5 adds 5.
                                    If Port.ComPortNum <> 0 AndAlso Port.ComPortNum < 1000 Then
                                        ComInUse.Add(Port.ComPortNum)
                                    End If
                                    ComPortExists = True
                                    Exit For
                                End If
                            End If
                        Next

                        ' A COM number with no matching entry is appended as "COM<n>*" and
                        ' selected. COM 12 becomes "COM12*" with ItemData 12 at index Count.
                        If ComPortExists = False Then
                            Dim index As Short = ComPortCombo(Port.PortNumber).Items.Count
                            ComboBoxAddChange(index, ComPortCombo(Port.PortNumber), "COM" & Port.ComPortNum & "*", Port.ComPortNum)
                            ComPortCombo(Port.PortNumber).SelectedIndex = index
                        End If


                        ' The digital checkbox and TCP address are set only for COM ports, while
                        ' the CW checkbox below is set for every port.
                        DigitalCheckBox(Port.PortNumber).CheckState = BoolToInt(.IsDigitalPort)
                        TCPAddress(Port.PortNumber).Text = .TCPAddress

                    End If

                    CWCheckBox(Port.PortNumber).CheckState = BoolToInt(.IsOtherPort)

                End With

            Next
        End SyncLock

        ' IsNeverShow2ndWindow takes precedence: it checks _so2r_2 and clears the other two.
        ' Otherwise IsSO2R picks _so2r_1 over _so2r_0.
        _so2r_0.Checked = (Not IsSO2R) And (Not IsNeverShow2ndWindow)
        _so2r_1.Enabled = False
        _so2r_1.Checked = (IsSO2R) And (Not IsNeverShow2ndWindow)
        _so2r_1.Enabled = True
        _so2r_2.Enabled = True
        _so2r_2.Checked = IsNeverShow2ndWindow
        ' Runs while SettingPortControls is still True.
        EnableControls()
        SettingPortControls = False

    End Sub

    ''' <summary>
    ''' SetUpSO2RMenus runs first and may invoke SO2R menu click handlers. The per-port rules are
    ''' then applied in order, and later rules override earlier ones for the same control.
    ''' </summary>
    Sub EnableControls()

        SetUpSO2RMenus()
        SyncLock newCYRETECPorts.Ports.SyncRoot
            For Each Port As CYRETECPort In newCYRETECPorts.Ports
                With Port
                    If Port.IsComport = True Then
                        ' A digital port cannot choose a radio, and a radio port cannot be marked
                        ' digital.
                        RadioCombo(Port.PortNumber).Enabled = (Not .IsDigitalPort)
                        DigitalCheckBox(Port.PortNumber).Enabled = (Not .IsRadioPort)

                        ' Once two radio ports exist, every other COM port has its radio combo
                        ' locked, even if it is neither radio nor digital.
                        If newCYRETECPorts.RadioCount >= 2 Then
                            If Not .IsRadioPort Then
                                RadioCombo(Port.PortNumber).Enabled = False
                            End If
                        End If

                        ' The digital checkbox locks on non-digital ports at two digital ports.
                        ' With _so2r_2 checked, it locks at one.
                        If newCYRETECPorts.DigitalCount >= 2 Or (_so2r_2.Checked = True And newCYRETECPorts.DigitalCount = 1) Then
                            If Not .IsDigitalPort Then
                                DigitalCheckBox(Port.PortNumber).Enabled = False
                            End If
                        End If
                    End If

                    DescriptionLabel(Port.PortNumber).Text = Port.ShortDescription
                    DialogCommandButton(Port.PortNumber).Enabled = Port.IsActivePort

                    ' Applies to every port, COM or not, and comes last, so a number of 1000 or
                    ' more always disables the digital and CW boxes set above.
                    If .ComPortNum >= 1000 Then
                        DigitalCheckBox(Port.PortNumber).Enabled = False
                        CWCheckBox(Port.PortNumber).Enabled = False
                    Else
                        CWCheckBox(Port.PortNumber).Enabled = True
                    End If

                End With

            Next
        End SyncLock

    End Sub

    ''' <summary>
    ''' Alt+H opens help with -1, but only after form load. HelpBtn passes 13 instead.
    ''' </summary>
    Sub Configurer_KeyDown(eventSender As Object, eventArgs As KeyEventArgs) Handles Me.KeyDown

        If formload = False Then Exit Sub
        If eventArgs.KeyCode = Keys.H AndAlso eventArgs.Alt Then
            AlleRelCommon.ShowHelp(-1)
        End If

    End Sub

    Private Sub HelpBtn_Click(eventSender As Object, eventArgs As EventArgs) Handles HelpBtn.Click
        AlleRelCommon.ShowHelp(13)
    End Sub

    ''' <summary>
    ''' Disables all five SO2R entries, then the first true case re-enables some and runs one
    ''' entry's click handler. With neither radio port, only manual-manual is offered. With only the
    ''' left port, the two left/manual entries are offered. Whenever the right port exists, the two
    ''' auto/auto entries are offered. In the last two cases, AssociatedRadioNr 1 on the left port
    ''' chooses which handler runs.
    ''' </summary>
    Private Sub SetUpSO2RMenus()

        Dim leftport = newCYRETECPorts.RadioPortNumber(1)
        Dim rightport = newCYRETECPorts.RadioPortNumber(2)
        mnu_SO2RManualManual.Enabled = False
        mnu_SO2RLeftManualRightAuto.Enabled = False
        mnu_SO2RLeftAutoRightManual.Enabled = False
        mnu_SO2RLeftAuto1RightAuto2.Enabled = False
        mnu_SO2RLeftAuto2RightAuto1.Enabled = False

        Select Case True
            Case AlleRelCommon.IsNotObject(leftport) And AlleRelCommon.IsNotObject(rightport)
                mnu_SO2RManualManual.Enabled = True
                mnu_SO2RManualManual_Click(mnu_SO2RManualManual, New System.EventArgs())

            Case AlleRelCommon.IsNotObject(rightport)
                mnu_SO2RManualManual.Checked = False
                'left is a radioport
                mnu_SO2RLeftManualRightAuto.Enabled = True
                mnu_SO2RLeftAutoRightManual.Enabled = True
                ' Menu text shows the COM number as PortNumber + 1, so a port with PortNumber 2
                ' reads "COM3".
                mnu_SO2RLeftManualRightAuto.Text = "SO2R - Left Manual, Right " & leftport.RadioName & " - COM" & (leftport.PortNumber + 1)
                mnu_SO2RLeftAutoRightManual.Text = "SO2R - Left " & leftport.RadioName & " - COM" & (leftport.PortNumber + 1) & ", Right Manual"
                mnu_SO2RLeftAuto1RightAuto2.Text = "SO2R - Left " & leftport.RadioName & " - COM" & (leftport.PortNumber + 1) & ", Right N/A"
                mnu_SO2RLeftAuto2RightAuto1.Text = "SO2R - Left N/A, Right " & leftport.RadioName & " - COM" & (leftport.PortNumber + 1)
                mnu_SO2RManualManual.Checked = False
                If leftport.AssociatedRadioNr = 1 Then
                    mnu_SO2RLeftAutoRightManual_Click(mnu_SO2RLeftAutoRightManual, New System.EventArgs())
                Else
                    mnu_SO2RLeftManualRightAuto_Click(mnu_SO2RLeftManualRightAuto, New System.EventArgs())
                End If

                mnu_SO2RLeftAuto1RightAuto2.Checked = False
                mnu_SO2RLeftAuto2RightAuto1.Checked = False

            Case Else
                'right is a radioport
                mnu_SO2RLeftAuto1RightAuto2.Enabled = True
                mnu_SO2RLeftAuto2RightAuto1.Enabled = True
                mnu_SO2RLeftManualRightAuto.Text = "SO2R - Left Manual, Right " & leftport.RadioName & " - COM" & (leftport.PortNumber + 1)
                mnu_SO2RLeftAutoRightManual.Text = "SO2R - Left " & leftport.RadioName & " - COM" & (leftport.PortNumber + 1) & ", Right Manual"
                ' In this case the texts read RadioName and PortNumber from both ports.
                mnu_SO2RLeftAuto1RightAuto2.Text = "SO2R - Left " & leftport.RadioName & " - COM" & (leftport.PortNumber + 1) & ", Right " & rightport.RadioName & " - COM" & (rightport.PortNumber + 1)
                mnu_SO2RLeftAuto2RightAuto1.Text = "SO2R - Left " & rightport.RadioName & " - COM" & (rightport.PortNumber + 1) & ", Right " & leftport.RadioName & " - COM" & (leftport.PortNumber + 1)
                mnu_SO2RManualManual.Checked = False
                mnu_SO2RLeftManualRightAuto.Checked = False
                mnu_SO2RLeftAutoRightManual.Checked = False
                If leftport.AssociatedRadioNr = 1 Then
                    mnu_SO2RLeftAuto1RightAuto2_Click(mnu_SO2RLeftAuto1RightAuto2, New System.EventArgs())
                Else
                    mnu_SO2RLeftAuto2RightAuto1_Click(mnu_SO2RLeftAuto2RightAuto1, New System.EventArgs())
                End If

        End Select

    End Sub

End Class
End Namespace
