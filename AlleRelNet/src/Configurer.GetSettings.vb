' Fills the settings form's controls from two sources: the shared AlleRelCommon properties, and
' named stored settings read through GetCYRETECSetting with a string default for each. After
' loading, it enables, disables or hides the controls that depend on the loaded values. Several
' later blocks write Enabled on the same second-radio controls: the TU-type checks, then the mode
' radio blocks, then the station-mode block. Whichever writes last decides what the user sees, so
' moving a block changes the result. The only settings value written back is ScoreReportInterval.
' Any exception stops the load part way and goes to HandleError.
Imports My.Resources
Imports AlleRel.Common
Imports NorveNix.AlleRel

Namespace AlleRel.Net
Partial Friend Class Configurer
    Inherits Form

    ''' <summary>
    ''' Every combo box must already hold its item list before this runs, because stored numbers are
    ''' applied as SelectedIndex positions.
    ''' </summary>
    Public Sub GetCurrentSettings()
        ' One Try covers the whole load. The first exception skips every later line, so the
        ' controls below it keep their designer or previous values.
        Try
            LettersFilePathText.Text = AlleRelCommon.LettersFilePath
            ' In VB, CInt(True) is -1, so Math.Abs turns True into 1, which is CheckState.Checked;
            ' False gives 0, Unchecked. Every CheckState line below uses the same pattern.
            SendCorrectedCallCheckBox.CheckState = Math.Abs(CInt(AlleRelCommon.IsSendCorrectedCall))
            SendPartialCalls.CheckState = Math.Abs(CInt(AlleRelCommon.IsSendPartialCalls))
            SendLeadingZeros.CheckState = Math.Abs(CInt(AlleRelCommon.IsLeadingZeroFilled))
            StopSendingCQ.CheckState = Math.Abs(CInt(AlleRelCommon.IsStopSendingCQ))

            ' Stored numbers are used directly as list positions. -1 clears the selection, while a
            ' value at or above the item count throws ArgumentOutOfRangeException and ends the
            ' load through the Catch.
            CQKeyBox.SelectedIndex = AlleRelCommon.CQButton
            ExchangeKeyBox.SelectedIndex = AlleRelCommon.ExchangeButton
            EndofQSOKeyBox.SelectedIndex = AlleRelCommon.TUButton
            HisCallKeyBox.SelectedIndex = AlleRelCommon.HisCallButton
            MyCallKeyBox.SelectedIndex = AlleRelCommon.MyCallButton
            AgainKeyBox.SelectedIndex = AlleRelCommon.AgainButton
            QSOB4KeyBox.SelectedIndex = AlleRelCommon.DupeButton
            NextCallKeyBox.SelectedIndex = AlleRelCommon.NextCallButton

            CallExchSeparatorText.Text = AlleRelCommon.CallExchSeparator
            InsKeycodeText.Text = AlleRelCommon.InsKeycode
            TULogKeycodeText.Text = AlleRelCommon.TULogKeycode

            WinkeyKeyingMode.SelectedIndex = AlleRelCommon.KeyingMode
            CutNumberStyle.SelectedIndex = AlleRelCommon.CutNumbersStyle
            Winkey2PinPot.CheckState = Math.Abs(CInt(AlleRelCommon.IsWinkeyTwoLeadPot))
            WinkeyAutospace.CheckState = Math.Abs(CInt(AlleRelCommon.IsWinkeyAutospace))
            WinkeyPin5Function.SelectedIndex = AlleRelCommon.WinkeyPin5Func
            WinkeyToneFrequency.SelectedIndex = AlleRelCommon.WinkeyToneFreq
            ReversePaddles.CheckState = Math.Abs(CInt(AlleRelCommon.IsReversePaddles))
            WinkeySidetone.CheckState = Math.Abs(CInt(AlleRelCommon.IsWinkeySidetone))
            WinkeyUse2ndOutput.CheckState = Math.Abs(CInt(AlleRelCommon.IsWinkeyUse2ndOutput))
            WinkeyPaddleOnlySidetone.CheckState = Math.Abs(CInt(AlleRelCommon.IsWinkeyPaddleOnlySidetone))
            ' Numeric settings assigned to Text are converted to strings implicitly.
            WinkeyLeadTimeText.Text = AlleRelCommon.WinkeyLeadTime
            WinkeyTailTimeText.Text = AlleRelCommon.WinkeyTailTime
            WinkeyCharExtensionText.Text = AlleRelCommon.WinkeyCharExtension
            WinkeyKeyComp.Text = AlleRelCommon.WinkeyKeyCompensation
            HangTime.SelectedIndex = AlleRelCommon.WinkeyHangTime

            IgnoreSpeedPot.Checked = AlleRelCommon.IgnoreWinkeyPot
            UseSpeedPot.Checked = AlleRelCommon.UseWinkeyPot
            IndependentPot.Checked = AlleRelCommon.UseIndependentPot

            ' Hidden whatever the stored value is, yet its Checked state is still loaded below and
            ' drives the port 2 label and box.
            EnableWinkeyRTTY2.Visible = False ' Seems impossible to turn this thing on
            ' Since the enabled/visible lies AFTER the port selection, it looks goofy
            EnableWinkeyRTTY2.Checked = GetCYRETECSetting("Winkey2RTTYEnabled", "False")
            ' The label and port box follow the check box for both Enabled and Visible, so an
            ' unchecked setting hides them entirely.
            Winkeylbl2.Enabled = EnableWinkeyRTTY2.Checked
            Winkeylbl2.Visible = EnableWinkeyRTTY2.Checked
            WinkeyRttyKeyPort2.Visible = EnableWinkeyRTTY2.Checked
            WinkeyRttyKeyPort2.Enabled = EnableWinkeyRTTY2.Checked
            WinkeyRttyKeyPort2.Text = GetCYRETECSetting("Winkey2RTTYPort", "KEY2 (SO1R/SO2V only)")

            ' The same pattern for port 1, except this check box stays visible, so the user can
            ' turn it on.
            EnableWinkeyRTTY1.Checked = GetCYRETECSetting("Winkey1RTTYEnabled", "False")
            Winkeylbl1.Enabled = EnableWinkeyRTTY1.Checked
            WinkeyRttyKeyPort1.Enabled = EnableWinkeyRTTY1.Checked
            Winkeylbl1.Visible = EnableWinkeyRTTY1.Checked
            WinkeyRttyKeyPort1.Visible = EnableWinkeyRTTY1.Checked
            WinkeyRttyKeyPort1.Text = GetCYRETECSetting("Winkey1RTTYPort", "KEY1 (SO1R/SO2V only)")

            DisplayMyRotors.CheckState = Math.Abs(CInt(AlleRelCommon.IsDisplayMyRotors))
            DisplayNetworkRotors.CheckState = Math.Abs(CInt(AlleRelCommon.IsDisplayNetworkRotors))

            ScoreReportingServer.Text = AlleRelCommon.ScoreReportServer
            ScoreUsername.Text = AlleRelCommon.ScoreReportUserName
            ScorePassword.Text = AlleRelCommon.ScoreReportPassword
            ' For example, a stored 0 with a Minimum of 1 is replaced by 5. Assigning Value
            ' outside Minimum..Maximum would throw, and the reset is written back to the shared
            ' setting, not only to the control.
            If AlleRelCommon.ScoreReportInterval < ScoreInterval.Minimum Or AlleRelCommon.ScoreReportInterval > ScoreInterval.Maximum Then
                AlleRelCommon.ScoreReportInterval = 5
            End If

            ScoreInterval.Value = AlleRelCommon.ScoreReportInterval

            Dim sTmp As String

            ' A legacy stored value is shown as "Soundcard" in the control only. The stored
            ' setting is not changed here, so the mapping repeats on every load until the settings
            ' are saved.
            sTmp = GetCYRETECSetting("DigitalType1", "None")
            ' Fix one-time those that had set MMTTY/PSK before
            If sTmp = "MMTTY/PSK" Then
                sTmp = "Soundcard"
            End If
            ' The checks below read Rtty1TuType.Text back instead of sTmp, so they act on whatever
            ' value the combo box accepted.
            Rtty1TuType.Text = sTmp
            ' Serial parameters are loaded only for these types; any other type leaves the baud,
            ' parity, bits and flow boxes as they were. Within this branch the Mmtty1 path and
            ' mode controls start out disabled.
            If Rtty1TuType.Text = "Other" Or Rtty1TuType.Text = "Dxp38" Or Rtty1TuType.Text = "TinyFSK" Or Rtty1TuType.Text = "nanoIO" Or Rtty1TuType.Text = "Mortty2R" Then
                Rtty1BaudRate.Text = GetCYRETECSetting("DigitalBaud Rate1", "9600")
                Rtty1Parity.Text = GetCYRETECSetting("DigitalParity1", "N")
                Rtty1DataBits.Text = GetCYRETECSetting("DigitalDataBits1", CStr(8))
                Rtty1StopBits.Text = GetCYRETECSetting("DigitalStopBits1", CStr(1))
                Rtty1FlowCtrl.Text = GetCYRETECSetting("DigitalFlowControl1", "None")
                Mmtty1PathFrame0.Enabled = False
                txtMmtty1Path0.Enabled = False
                lblMMTTYMode0.Enabled = False
                lblMMTTYPath0.Enabled = False
                MMTTY1Mode0.Enabled = False
                MMTTY1Mode1.Enabled = False
                cbMMTTY1Path0.Enabled = False
                ' Re-enables the path and mode controls for TinyFSK, nanoIO and Mortty2R. Among
                ' the outer types, only Other and Dxp38 end with the Mmtty1 controls disabled, and
                ' they leave the Fldigi path controls untouched.
                If Rtty1TuType.Text = "TinyFSK" Or Rtty1TuType.Text = "Winkey" Or
                    Rtty1TuType.Text = "nanoIO" Or Rtty1TuType.Text = "Mortty2R" Then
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
                End If
            End If
            ' "None" disables every port 1 decoder control, and EnableRttyPort1Cfg(False) disables
            ' the serial settings. The MMVARI1 block further down may still re-enable
            ' cmbMMVARI1FSKPortType and Label5.
            If Rtty1TuType.Text = "None" Then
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
                EnableRttyPort1Cfg(False)
            End If

            Rtty2TuType.Visible = True 'ticket 595 - MMTTY 2 support
            ' Port 2 maps a different legacy string, "MMTTY", to "Soundcard".
            sTmp = GetCYRETECSetting("DigitalType2", "None")
            ' Fix one-time those that had set MMTTY before
            If sTmp = "MMTTY" Then
                sTmp = "Soundcard"
            End If
            Rtty2TuType.Text = sTmp
            ' This list has no Mortty2R, so that type on port 2 gets no serial values loaded here
            ' and skips the EnableRttyPort2Cfg choice below.
            If Rtty2TuType.Text = "Other" Or Rtty2TuType.Text = "Dxp38" Or Rtty2TuType.Text = "TinyFSK" Or Rtty2TuType.Text = "nanoIO" Then
                Rtty2BaudRate.Text = GetCYRETECSetting("DigitalBaud Rate2", "9600")
                Rtty2Parity.Text = GetCYRETECSetting("DigitalParity2", "N")
                Rtty2DataBits.Text = GetCYRETECSetting("DigitalDataBits2", CStr(8))
                Rtty2StopBits.Text = GetCYRETECSetting("DigitalStopBits2", CStr(1))
                Rtty2FlowCtrl.Text = GetCYRETECSetting("DigitalFlowControl2", "None")
                Mmtty1PathFrame1.Enabled = False
                txtMmtty1Path1.Enabled = False
                lblMMTTYMode1.Enabled = False
                lblMMTTYPath1.Enabled = False
                MMTTY2Mode0.Enabled = False
                MMTTY2Mode1.Enabled = False
                cbMMTTY1Path1.Enabled = False
                If Rtty2TuType.Text = "TinyFSK" Or Rtty2TuType.Text = "Winkey" Or Rtty2TuType.Text = "nanoIO" Then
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
                End If
                ' Inside the serial branch only: Mortty2R on port 1 together with TinyFSK on port
                ' 2 disables the port 2 serial settings, and any other pairing enables them.
                If Rtty1TuType.Text = "Mortty2R" And Rtty2TuType.Text = "TinyFSK" Then
                    EnableRttyPort2Cfg(False)
                Else
                    EnableRttyPort2Cfg(True)
                End If
            End If
            ' "None" disables the port 2 controls, but the SO2R branch below runs later and turns
            ' them all back on. In SO2R, therefore, a "None" port 2 still shows enabled controls.
            If Rtty2TuType.Text = "None" Then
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
            End If

            ' The stored mode string checks one of the two radio buttons. A value other than
            ' "AFSK" or "FSK" matches no Case, and both buttons keep their current state. The
            ' value is also kept in the shared DigitalMMTYIo.MMTTY1Type.
            DigitalMMTYIo.MMTTY1Type = GetCYRETECSetting("MMTTYType1", "AFSK")
            ' mark as selected
            Select Case DigitalMMTYIo.MMTTY1Type

                Case "AFSK"
                    MMTTY1Mode0.Checked = True
                    MMTTY1Mode1.Checked = False

                Case "FSK"

                    MMTTY1Mode1.Checked = True
                    MMTTY1Mode0.Checked = False

            End Select

            DigitalMMTYIo.MMTTY2Type = GetCYRETECSetting("MMTTYType2", "AFSK")
            ' mark as selected
            Select Case DigitalMMTYIo.MMTTY2Type

                Case "AFSK"
                    MMTTY2Mode0.Checked = True
                    MMTTY2Mode1.Checked = False

                Case "FSK"

                    MMTTY2Mode1.Checked = True
                    MMTTY2Mode0.Checked = False

            End Select

            ' Here "FSK" also enables the FSK port type combo and its label. Because this runs
            ' after the "None" block, it overrides that block's disabling.
            DigitalMMTYIo.MMVARI1Type = GetCYRETECSetting("MMVARI1Type", "AFSK")
            ' mark as selected
            Select Case DigitalMMTYIo.MMVARI1Type

                Case "AFSK"
                    MMVARI1Mode0.Checked = True
                    MMVARI1Mode1.Checked = False
                    cmbMMVARI1FSKPortType.Enabled = False
                    Label5.Enabled = False

                Case "FSK"
                    MMVARI1Mode1.Checked = True
                    MMVARI1Mode0.Checked = False
                    cmbMMVARI1FSKPortType.Enabled = True
                    Label5.Enabled = True
            End Select

            DigitalMMTYIo.MMVARI2Type = GetCYRETECSetting("MMVARI2Type", "AFSK")
            ' mark as selected
            Select Case DigitalMMTYIo.MMVARI2Type

                Case "AFSK"
                    MMVARI2Mode0.Checked = True
                    MMVARI2Mode1.Checked = False
                    cmbMMVARI2FSKPortType.Enabled = False
                    Label14.Enabled = False


                Case "FSK"

                    MMVARI2Mode1.Checked = True
                    MMVARI2Mode0.Checked = False
                    cmbMMVARI2FSKPortType.Enabled = True
                    Label14.Enabled = True
            End Select

            ' "Select" is the placeholder shown when no port type has been stored.
            cmbMMVARI1FSKPortType.Text = GetCYRETECSetting("MMVARIFSKPortType1", "Select")
            cmbMMVARI2FSKPortType.Text = GetCYRETECSetting("MMVARIFSKPortType2", "Select")

            'Read MMTTY, Fldigi, JTDX, WSJTX datapath settings
            txtMmtty1Path0.Text = GetCYRETECSetting("MMTTYPath1", "Not Set")
            ' Path boxes are filled whether or not they are currently enabled; "Not Set" marks a
            ' missing setting.
            txtMmtty1Path1.Text = GetCYRETECSetting("MMTTYPath2", "Not Set")
            txtFldigiPath0.Text = GetCYRETECSetting("FldigiPath1", "Not Set")
            txtFldigiPath1.Text = GetCYRETECSetting("FldigiPath2", "Not Set")
            ' The port 1 path is always loaded. The port 2 path is loaded only in the SO2R branch;
            ' otherwise that box keeps its previous text.
            txtWSJTJTDXPath1.Text = GetCYRETECSetting("WSJTJTDXPath1", "Not Set")
            ' The station mode makes the final Enabled decision for the second-radio controls.
            ' SO2R enables everything for port 2, SO1V disables it, and SO2V disables only the
            ' second network and path group. With none of the three flags set, the states left by
            ' the TU-type blocks stand. SO2R is tested first, so it wins if several flags are
            ' true.
            If AlleRelCommon.IsSO2R Then
                txtWSJTJTDXPath2.Enabled = True
                lblWSJTJTDXPath2.Enabled = True
                cbWSJTJTDXPath2.Enabled = True
                WSJTJTDXCommandLineParams2.Enabled = True
                txtWSJTJTDXPath2.Text = GetCYRETECSetting("WSJTJTDXPath2", "Not Set")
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
                Frame26.Enabled = True '  added 20200506 '
                Label4.Enabled = True ' added 20200506 '
                MMVARI2Mode0.Enabled = True
                MMVARI2Mode1.Enabled = True
                cmbMMVARI2FSKPortType.Enabled = True '  added 20200506 '
                Label14.Enabled = True
                EnableRttyPort2Cfg(True)
                Rtty2TuType.Enabled = True
            Else
                ' SO1V and SO2V share the disabling of the second path, UDP, TCP logging and
                ' auto-open controls.
                If AlleRelCommon.IsSO1V Or AlleRelCommon.IsSO2V Then
                    txtWSJTJTDXPath2.Enabled = False
                    lblWSJTJTDXPath2.Enabled = False
                    cbWSJTJTDXPath2.Enabled = False
                    WSJTJTDXCommandLineParams2.Enabled = False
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
                    ' SO1V is tested before SO2V, so if both are true, the port 2 decoder controls
                    ' end disabled.
                    If AlleRelCommon.IsSO1V Then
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
                        Frame26.Enabled = False ' added 20200506 '
                        Label4.Enabled = False ' added 20200506 '
                        MMVARI2Mode0.Enabled = False
                        MMVARI2Mode1.Enabled = False
                        cmbMMVARI2FSKPortType.Enabled = False ' added 20200506 '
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
                        Frame26.Enabled = True ' added 20200506 '
                        Label4.Enabled = True ' added 20200506 '
                        MMVARI2Mode0.Enabled = True
                        MMVARI2Mode1.Enabled = True
                        cmbMMVARI2FSKPortType.Enabled = True ' added 20200506 '
                        Label14.Enabled = True
                        EnableRttyPort2Cfg(True)
                        Rtty2TuType.Enabled = True
                    End If

                End If
            End If

            ' Command lines and auto-open flags are loaded even for controls that were just
            ' disabled, so their values survive while the controls are inactive.
            WSJTJTDXCommandLineParams1.Text = GetCYRETECSetting("WSJTJTDXCmdline1", "Not Set")
            WSJTJTDXCommandLineParams2.Text = GetCYRETECSetting("WSJTJTDXCmdline2", "Not Set")
            ' CStr(False) gives "False", which CBool parses back. Stored text that is not a
            ' Boolean throws InvalidCastException.
            chkWSJTAutoLodBL1.Checked = CBool(GetCYRETECSetting("WSJTJTDXAutoOpenBL1", CStr(False)))
            chkWSJTAutoLodBL2.Checked = CBool(GetCYRETECSetting("WSJTJTDXAutoOpenBL2", CStr(False)))

            DefaultNrSpotsText.Text = AlleRelCommon.DefaultNrSpots
            CWWeightText.Text = AlleRelCommon.CWWeight
            MorseRunnerMode.CheckState = Math.Abs(CInt(AlleRelCommon.IsMorseRunnerMode))
            PaintFakeCaretMode.CheckState = Math.Abs(CInt(AlleRelCommon.IsPaintFakeCaretMode))
            OverwriteSN.CheckState = Math.Abs(CInt(AlleRelCommon.IsOverwriteSN))
            PerOperatorFKeyMessages.CheckState = Math.Abs(CInt(AlleRelCommon.IsPerOperatorFKeyMessages))
            RevCWModeRadio1.CheckState = Math.Abs(CInt(AlleRelCommon.IsReverseCw(1)))
            RevCWModeRadio2.CheckState = Math.Abs(CInt(AlleRelCommon.IsReverseCw(2)))
            cbEWFreqTuningIndicator.CheckState = Math.Abs(CInt(AlleRelCommon.EWFreqTuningIndicator))
            MuteMic.CheckState = Math.Abs(CInt(AlleRelCommon.IsMuteMic))
            ClearPopulatedExch.CheckState = Math.Abs(CInt(AlleRelCommon.IsClearPopulatedExch))
            IsStartReportingApp.CheckState = Math.Abs(CInt(AlleRelCommon.N1MMIF.IsBroadcastScore))

            ScoreSumTotalsOnly.CheckState = Math.Abs(CInt(AlleRelCommon.IsScoreSumTotalsOnly))

            RealTimeScoringCheckBox.CheckState = Math.Abs(CInt(AlleRelCommon.N1MMIF.IsRealTimeScoring))
            FillExchange.CheckState = Math.Abs(CInt(AlleRelCommon.IsFillExchange))
            WorkDupes.CheckState = Math.Abs(CInt(AlleRelCommon.IsWorkDupes))
            ContestSpacing.CheckState = Math.Abs(CInt(AlleRelCommon.IsContestWordSpacing))
            StartStopAHK.CheckState = Math.Abs(CInt(AlleRelCommon.IsStartStopAHK))
            CutNumbers.CheckState = Math.Abs(CInt(AlleRelCommon.IsCutNumbers))

            ' Tolerances are stored at one thousandth of the displayed value, so 0.5 shows as 500.
            ' CShort rounds halves to even (12.5 becomes 12) and throws OverflowException above
            ' 32767.
            SSBTuningToleranceText.Text = CStr(CShort(AlleRelCommon.SSBTuningTolerance * 1000))
            CWTuningToleranceText.Text = CStr(CShort(AlleRelCommon.CWTuningTolerance * 1000))
            RTTYTuningToleranceText.Text = CStr(CShort(AlleRelCommon.RTTYTuningTolerance * 1000))
            ' F2 always shows two decimals using the current culture, so 0.1 appears as 0.10, or
            ' 0,10 where a comma is the separator.
            SSBUpDownIncrementText.Text = String.Format("{0:F2}", AlleRelCommon.SSBUpDownIncrement)
            CWUpDownIncrementText.Text = String.Format("{0:F2}", AlleRelCommon.CWUpDownIncrement)
            PgUpPgDnIncrementText.Text = String.Format("{0:F2}", AlleRelCommon.PgUpPgDnIncrement)
            CwSpeedKeyIncrement.Text = AlleRelCommon.CwSpeedKeyIncr
            CwSpeedKeyIncrement2.Text = AlleRelCommon.CwSpeedKeyIncr2

            CheckForUpdates.Checked = AlleRelCommon.IsCheckForUpdates
            DisableStereoKey.Checked = AlleRelCommon.IsDisableStereoKey

            Ahk_file.Text = AlleRelCommon.AHK_File_Name

            chkEmailCabrilloFile.Checked = GetEmailCabrilloToSuperCheckPartialSetting()

            ' Both endpoints default to loopback. The second instance defaults to ports 52006 and
            ' 2239, different from the first's 52001 and 2237, so enabling both with defaults does
            ' not put them on the same port.
            ExternalLoggingTCPIP1.Text = GetCYRETECSetting("ExternalLoggingTCPIP", "127.0.0.1")
            ExternalLoggingTCPPort1.Text = GetCYRETECSetting("ExternalLoggingTCPPort", "52001")
            ' Checked is taken from the returned string through implicit Boolean conversion, as
            ' with the RTTY enable boxes above.
            EnableExternalLoggingTCP1.Checked = GetCYRETECSetting("EnableExternalLoggingTCP", "False")

            ExternalLoggingTCPIP2.Text = GetCYRETECSetting("ExternalLoggingTCPIP2", "127.0.0.1")
            ExternalLoggingTCPPort2.Text = GetCYRETECSetting("ExternalLoggingTCPPort2", "52006")
            EnableExternalLoggingTCP2.Checked = GetCYRETECSetting("EnableExternalLoggingTCP2", "False")

            WSJTJTDXUDPIP1.Text = GetCYRETECSetting("WSJTJTDXUDPIP", "127.0.0.1")
            WSJTJTDXUDPIP2.Text = GetCYRETECSetting("WSJTJTDXUDPIP2", "127.0.0.1")
            WSJTJTDXUDPPort1.Text = GetCYRETECSetting("WSJTJTDXUDPPort", "2237")
            WSJTJTDXUDPPort2.Text = GetCYRETECSetting("WSJTJTDXUDPPort2", "2239")
            EnableWSJTJTDXUDP1.Checked = GetCYRETECSetting("EnableWSJTJTDXUDPReader", "False")
            EnableWSJTJTDXUDP2.Checked = GetCYRETECSetting("EnableWSJTJTDXUDPReader2", "False")
        Catch ex As Exception
            ' After HandleError the method returns normally, leaving the form loaded only up to
            ' the line that failed.
            HandleError(ex)
        End Try
    End Sub

End Class
End Namespace
