' Handles option changes on the configuration form. Text-change handlers pass address strings to
' IPValidString and show the result in a matching error label. Checkbox handlers show or hide
' related controls and save the choice at once with SaveCYRETECSetting. The two-radio option
' buttons enable or disable the second-radio integration and RTTY controls, the Morse Runner
' button stops running instances, and antenna-grid clicks warn about extended rows. IsMK2RorOTRSP
' decides that warning by scanning the shared CYRETECPorts list under its SyncRoot lock, and
' Option Strict Off lets handlers read sender and port objects through late binding.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports AlleRel

Namespace AlleRel.Net
Partial Friend Class Configurer
    Inherits System.Windows.Forms.Form

    Public WithEvents RealTimeScoringCheckBox As System.Windows.Forms.CheckBox


    Private Sub TCPAddress_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        ' The validator's text goes straight into ErrorLabel, and the port is updated only when
        ' that label ends up blank, so an invalid address never reaches the port list.
        ErrorLabel.Text = IPValidString(sender.text, True)

        If (ErrorLabel.Text = "") Then
            ' Writes happen only while the formload flag is set; otherwise the typed text is
            ' validated but not stored.
            If (formload) Then
                ' Tag holds a 1-based port number, so Tag 3 updates Ports(2). Controls with no Tag
                ' are skipped.
                If Not sender.Tag = Nothing Then
                    ' Guards against a Tag of 0 or less, which would give a negative index.
                    If (CInt(sender.Tag - 1) >= 0) Then
                        ' This writes to newCYRETECPorts, not to the CYRETECPorts list that
                        ' IsMK2RorOTRSP reads.
                        CType(newCYRETECPorts.Ports(sender.Tag - 1), CYRETECPort).TCPAddress = sender.Text
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each broadcast address box uses this pattern: the validator's message goes to its own error
    ''' label, and nothing is saved or blocked here.
    ''' </summary>
    Private Sub BroadcastContactTextbox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BroadcastContactTextbox.TextChanged

        ContactError.Text = IPValidString(sender.text, True)

    End Sub

    Private Sub BroadcastExternalLookupTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BroadcastExternalLookupTextBox.TextChanged
        ExternalLookupError.Text = IPValidString(sender.text, True)
    End Sub

    Private Sub BroadcastSpotsTextbox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BroadcastSpotsTextbox.TextChanged
        SpotsError.Text = IPValidString(sender.text, True)
    End Sub

    Private Sub BroadcastScoreTextbox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BroadcastScoreTextbox.TextChanged
        ScoreError.Text = IPValidString(sender.text, True)
    End Sub

    Private Sub BroadcastRotorTextbox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BroadcastRotorTextbox.TextChanged
        RotorError.Text = IPValidString(sender.text, True)

    End Sub

    Private Sub WinkeyUse2ndOutput_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles WinkeyUse2ndOutput.CheckedChanged

    End Sub


    ''' <summary>
    ''' The label and the port selector are shown and enabled together, so the port can only be
    ''' picked while RTTY keying is on.
    ''' </summary>
    Private Sub EnableWinkeyRTTY1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles EnableWinkeyRTTY1.CheckedChanged

        If EnableWinkeyRTTY1.Checked Then
            Winkeylbl1.Visible = True
            WinkeyRttyKeyPort1.Visible = True
            Winkeylbl1.Enabled = True
            WinkeyRttyKeyPort1.Enabled = True
        Else
            Winkeylbl1.Visible = False
            WinkeyRttyKeyPort1.Visible = False
            Winkeylbl1.Enabled = False
            WinkeyRttyKeyPort1.Enabled = False
        End If
        ' The setting is saved after either branch, so unchecking is saved as well.
        SaveCYRETECSetting("Winkey1RTTYEnabled", EnableWinkeyRTTY1.Checked)
    End Sub

    ''' <summary>
    ''' Same as the first Winkey handler, but for the second label, port and setting key.
    ''' </summary>
    Private Sub EnableWinkeyRTTY2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles EnableWinkeyRTTY2.CheckedChanged

        If EnableWinkeyRTTY2.Checked Then
            Winkeylbl2.Visible = True
            Winkeylbl2.Enabled = True
            WinkeyRttyKeyPort2.Visible = True
            WinkeyRttyKeyPort2.Enabled = True
        Else
            Winkeylbl2.Visible = False
            Winkeylbl2.Enabled = False
            WinkeyRttyKeyPort2.Visible = False
            WinkeyRttyKeyPort2.Enabled = False
        End If
        SaveCYRETECSetting("Winkey2RTTYEnabled", EnableWinkeyRTTY2.Checked)

    End Sub

    ''' <summary>
    ''' Only marks the language choice as changed; this handler does not apply the language.
    ''' </summary>
    Private Sub cbo_Languages_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbo_Languages.SelectedValueChanged
        LanguagesDirty = True
    End Sub

    ''' <summary>
    ''' Shared by all three buttons. The first block depends on options 0 and 2, the second only on
    ''' option 2. For example, with only _so2r_1 checked everything is enabled; with _so2r_0 the
    ''' second-radio UDP and logging controls are disabled but the RTTY controls stay enabled.
    ''' </summary>
    Private Sub _so2r_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _so2r_0.Click, _so2r_2.Click, _so2r_1.Click

        If _so2r_0.Checked Or _so2r_2.Checked Then
            WSJTJTDXUDPIP2.Enabled = False
            WSJTJTDXUDPPort2.Enabled = False
            EnableWSJTJTDXUDP2.Enabled = False
            Label49.Enabled = False
            GroupBox11.Enabled = False
            ExternalLoggingTCPIP2.Enabled = False
            ExternalLoggingTCPPort2.Enabled = False
            EnableExternalLoggingTCP2.Enabled = False
            GroupBox14.Enabled = False
            Label51.Enabled = False
            Label52.Enabled = False
            chkWSJTAutoLodBL2.Enabled = False
        Else
            WSJTJTDXUDPIP2.Enabled = True
            WSJTJTDXUDPPort2.Enabled = True
            EnableWSJTJTDXUDP2.Enabled = True
            Label49.Enabled = True
            GroupBox11.Enabled = True
            ExternalLoggingTCPIP2.Enabled = True
            ExternalLoggingTCPPort2.Enabled = True
            EnableExternalLoggingTCP2.Enabled = True
            GroupBox14.Enabled = True
            Label51.Enabled = True
            Label52.Enabled = True
            chkWSJTAutoLodBL2.Enabled = True
        End If

        ' Only option 2 disables the second RTTY/MMTTY/Fldigi/MMVARI setup, including the port
        ' configuration set through EnableRttyPort2Cfg.
        If _so2r_2.Checked = True Then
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
            EnableRttyPort2Cfg(False)
            Rtty2TuType.Enabled = False

        Else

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
            EnableRttyPort2Cfg(True)
            Rtty2TuType.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' The choice is saved as soon as it changes.
    ''' </summary>
    Private Sub chkWSJTAutoLodBL1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkWSJTAutoLodBL1.CheckedChanged
        SaveCYRETECSetting("WSJTJTDXAutoOpenBL1", chkWSJTAutoLodBL1.Checked)
    End Sub

    ''' <summary>
    ''' Same as the first WSJT/JTDX auto-open box, but for the second key.
    ''' </summary>
    Private Sub chkWSJTAutoLodBL2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkWSJTAutoLodBL2.CheckedChanged
        SaveCYRETECSetting("WSJTJTDXAutoOpenBL2", chkWSJTAutoLodBL2.Checked)
    End Sub

    Private Sub MorseRunnerMode_Click(sender As Object, e As EventArgs) Handles MorseRunnerMode.Click

        ' Acts only if Morse Runner mode is already on when the button is clicked. Timeouts are
        ' reloaded from settings with a default of 14; Val turns non-numeric stored text into 0.
        If AlleRelCommon.IsMorseRunnerMode Then
            AlleRelCommon.Transceiver1Timeout = Val(GetCYRETECSetting("Transceiver 1 Timeout", CStr(14)))
            AlleRelCommon.Transceiver2Timeout = Val(GetCYRETECSetting("Transceiver 2 Timeout", CStr(14)))
            ' Instance 2 is stopped before instance 1. Each running process gets StopContest,
            ' SetEnd and its own stop event, so the event can be raised twice.
            If Not (morseRunnerProcess(2) Is Nothing) Then
                MRInstance(2).StopContest()
                MRInstance(2).SetEnd()

                Station.RaiseStopMorseRunner()
            End If

            If Not (morseRunnerProcess(1) Is Nothing) Then
                MRInstance(1).StopContest()
                MRInstance(1).SetEnd()
                Station.RaiseStopMorseRunner()
            End If


        End If
    End Sub

    Private Sub AntennaDataGridView_Click(sender As Object, e As EventArgs) Handles AntennaDataGridView.Click
        ' Column 0 holds the antenna code and is rejected before any row checks.
        If AntennaDataGridView.CurrentCell.ColumnIndex = 0 Then
            MsgBox("Antenna code cannot be edited!")
            Exit Sub
        End If

        ' The warning applies to row index 16 and up when the driver check equals Nothing or an
        ' MK2R/OTRSP port exists. For example, row 20 with an OTRSP port warns, and row 10 never
        ' does. And/Or do not short-circuit, so both checks run on every click.
        If (IsInpOutDriverOpen() = Nothing Or IsMK2RorOTRSP()) And (AntennaDataGridView.CurrentRow.Index > 15) Then
            ' After one Yes, IsSilentExtendedAntennas suppresses the prompt for later clicks.
            If Not IsSilentExtendedAntennas Then
                Dim msgResult As New CustomMessageBox("Extended Antennas table", "You are trying to add/edit extended Antennas table rows.", "Yes", "No, Exit", "More Info", Me)

                Select Case CType(msgResult.ShowDialog(), MsgBoxResult)
                    Case MsgBoxResult.No
                        Exit Select
                    Case MsgBoxResult.Yes
                        IsSilentExtendedAntennas = True
                    ' Any result other than Yes or No shows the compatibility note. The flag stays
                    ' False, so the prompt comes back on the next click.
                    Case Else
                        MsgBox("Antenna codes > 15 (rows 16 - 64) are only compatible with Internet/UDP Antenna Decoders. If you use LPT, MK2R or OTRSP AUX outputs, only the first 16 codes (rows 0 - 15) will be sent to your Antenna Decoder.")
                        Exit Select
                End Select

            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns True if any port is an MK2R port or uses the OTRSP two-radio protocol. Returns False
    ''' when CYRETECPorts is Nothing or has no ports.
    ''' </summary>
    Private Function IsMK2RorOTRSP() As Boolean

        'identify if there is running instance that will send data via MK2R or OTRSP protocol
        IsMK2RorOTRSP = False
        If Not CYRETECPorts Is Nothing Then

            ' Iterates while holding the collection's SyncRoot, so code that locks the same object
            ' cannot change the list mid-scan.
            SyncLock CYRETECPorts.Ports.SyncRoot
                ' Pr is typed Object, so IsMK2RPort and TwoRadioProtocol are resolved at run time.
                ' The loop does not stop early, and the result stays True once any port matches.
                For Each Pr As Object In CYRETECPorts.Ports
                    If Pr.IsMK2RPort Or (Pr.TwoRadioProtocol = "OTRSP") Then
                        IsMK2RorOTRSP = True
                    End If
                Next
            End SyncLock

        End If
    End Function
    Private Sub RealTimeScoringCheckBox_CheckedChanged(sender As Object, e As EventArgs)
        ' Copies the checkbox state into N1MMIF.IsRealTimeScoring. Checking also forces
        ' IsStartReportingApp on, but unchecking leaves it as it is.
        N1MMIF.IsRealTimeScoring = RealTimeScoringCheckBox.Checked
        If RealTimeScoringCheckBox.Checked = True Then
            IsStartReportingApp.Checked = True
        End If

        ' GroupBox5 is shown only while real-time scoring is on.
        GroupBox5.Visible = N1MMIF.IsRealTimeScoring

    End Sub

    Private Sub ScorePassword_Leave(sender As Object, e As EventArgs) Handles ScorePassword.Leave
        ' Requires exactly six characters that IsNumeric accepts. For example, "12345" fails the
        ' length test and "12a456" fails IsNumeric. Only a message is shown; the text is kept and
        ' focus still moves on.
        If ScorePassword.Text.Length <> 6 OrElse Not IsNumeric(ScorePassword.Text) Then
            MsgBox("RTC PIN must be 6 numeric digits - 000000-999999")
        End If
    End Sub
End Class
End Namespace
