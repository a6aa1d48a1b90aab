' Copies the configuration dialog's controls into named settings and the shared AlleRelCommon
' state, fills the broadcast destination fields from AlleRelCommon.N1MMIF, and detaches handlers
' and runtime-added controls when the form closes. SaveCurrentSettings reads each control in turn.
' It often parses a value into an AlleRelCommon field and passes that same field to
' SaveCYRETECSetting, so the stored and in-memory values match. It ends by rebuilding the antenna
' data and calling N1MMIF.Initialize after every broadcast flag and address has been handled.
' InitializeBroadcast works the other way, turning stored address arrays into space-separated
' host:port text through the two port helpers. WinForms raises FormClosing before FormClosed, so
' handlers and controls are removed before the window position is saved and the station events are
' raised.
Imports System.Text

Namespace AlleRel.Net
Partial Friend Class Configurer
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Persists the dialog's options and updates the matching AlleRelCommon values. Settings are
    ''' written one by one, so an exception partway leaves only the earlier ones saved.
    ''' </summary>
    Public Sub SaveCurrentSettings()

        ' Stored as the raw text of the box, with no parsing or range check.
        SaveCYRETECSetting("Default NR Spots", DefaultNrSpotsText.Text)

        ' Val reads only a leading number and returns 0 rather than throwing, so "abc" saves 0,
        ' "12x" saves 12 and "-5" saves 5 once Math.Abs is applied.
        SaveCYRETECSetting("CW Weight", Math.Abs(Val(CWWeightText.Text)))
        ' This separator only updates AlleRelCommon here; this method has no SaveCYRETECSetting
        ' call for it.
        AlleRelCommon.CallExchSeparator = CallExchSeparatorText.Text

        ' The parsed value goes into AlleRelCommon first and is then saved from that field, so an
        ' empty box gives 0 in both places.
        AlleRelCommon.InsKeycode = Val(InsKeycodeText.Text)
        SaveCYRETECSetting("InsKeycode", AlleRelCommon.InsKeycode)
        AlleRelCommon.TULogKeycode = Val(TULogKeycodeText.Text)
        SaveCYRETECSetting("TULogKeycode", AlleRelCommon.TULogKeycode)

        SaveCYRETECSetting("DigitalType1", Rtty1TuType.Text)
        ' TypeName returns "Nothing" for a null reference, so this branch tests whether digital
        ' slot 1 has a port object; a port with ComPortNum 3 is saved as "COM3", and no port is
        ' saved as "None".
        If TypeName(newCYRETECPorts.DigitalPortFor(CShort(1))) <> "Nothing" Then
            SaveCYRETECSetting("Digital 1 Port", "COM" & newCYRETECPorts.DigitalPortFor(CShort(1)).ComPortNum)
        Else
            SaveCYRETECSetting("Digital 1 Port", "None")
        End If
        ' The serial parameters are saved exactly as the combo or box text shows them, not as
        ' parsed numbers.
        SaveCYRETECSetting("DigitalBaud Rate1", Rtty1BaudRate.Text)
        SaveCYRETECSetting("DigitalParity1", Rtty1Parity.Text)
        SaveCYRETECSetting("DigitalDataBits1", Rtty1DataBits.Text)
        SaveCYRETECSetting("DigitalStopBits1", Rtty1StopBits.Text)
        SaveCYRETECSetting("DigitalFlowControl1", Rtty1FlowCtrl.Text)

        ' Slot 2 repeats the slot 1 steps, with 2 in every key name and DigitalPortFor(2) for the
        ' port.
        SaveCYRETECSetting("DigitalType2", Rtty2TuType.Text)
        If TypeName(newCYRETECPorts.DigitalPortFor(CShort(2))) <> "Nothing" Then
            SaveCYRETECSetting("Digital 2 Port", "COM" & newCYRETECPorts.DigitalPortFor(CShort(2)).ComPortNum)
        Else
            SaveCYRETECSetting("Digital 2 Port", "None")
        End If
        SaveCYRETECSetting("DigitalBaud Rate2", Rtty2BaudRate.Text)
        SaveCYRETECSetting("DigitalParity2", Rtty2Parity.Text)
        SaveCYRETECSetting("DigitalDataBits2", Rtty2DataBits.Text)
        SaveCYRETECSetting("DigitalStopBits2", Rtty2StopBits.Text)
        SaveCYRETECSetting("DigitalFlowControl2", Rtty2FlowCtrl.Text)
        SaveCYRETECSetting("MMTTYPath1", txtMmtty1Path0.Text)
        SaveCYRETECSetting("MMTTYPath2", txtMmtty1Path1.Text)
        ' These types come from DigitalMMTYIo, not from controls on this form.
        SaveCYRETECSetting("MMTTYType1", DigitalMMTYIo.MMTTY1Type)
        SaveCYRETECSetting("MMTTYType2", DigitalMMTYIo.MMTTY2Type)
        SaveCYRETECSetting("MMVARI1Type", DigitalMMTYIo.MMVARI1Type)

        ' With the "AFSK" type, the FSK port type is saved as "Select" whatever the combo shows;
        ' any other type saves the combo text.
        If DigitalMMTYIo.MMVARI1Type = "AFSK" Then
            SaveCYRETECSetting("MMVARIFSKPortType1", "Select")
        Else
            SaveCYRETECSetting("MMVARIFSKPortType1", cmbMMVARI1FSKPortType.Text)
        End If

        SaveCYRETECSetting("MMVARI2Type", DigitalMMTYIo.MMVARI2Type)

        If DigitalMMTYIo.MMVARI2Type = "AFSK" Then
            SaveCYRETECSetting("MMVARIFSKPortType2", "Select")
        Else
            SaveCYRETECSetting("MMVARIFSKPortType2", cmbMMVARI2FSKPortType.Text)
        End If

        SaveCYRETECSetting("FldigiPath1", txtFldigiPath0.Text)
        SaveCYRETECSetting("FldigiPath2", txtFldigiPath1.Text)
        SaveCYRETECSetting("WSJTJTDXPath1", txtWSJTJTDXPath1.Text)
        SaveCYRETECSetting("WSJTJTDXPath2", txtWSJTJTDXPath2.Text)
        SaveCYRETECSetting("WSJTJTDXCmdline1", WSJTJTDXCommandLineParams1.Text)
        SaveCYRETECSetting("WSJTJTDXCmdline2", WSJTJTDXCommandLineParams2.Text)

        ' CDbl, unlike Val above, throws on empty or non-numeric text and follows the current
        ' culture's decimal separator, so "-50" saves 50 but an empty box stops the method here.
        SaveCYRETECSetting("SSB Tuning Tolerance", Math.Abs(CDbl(SSBTuningToleranceText.Text)))
        SaveCYRETECSetting("CW Tuning Tolerance", Math.Abs(CDbl(CWTuningToleranceText.Text)))
        SaveCYRETECSetting("RTTY Tuning Tolerance", Math.Abs(CDbl(RTTYTuningToleranceText.Text)))

        SaveCYRETECSetting("CW Up Down Increment", Math.Abs(CDbl(CWUpDownIncrementText.Text)))
        SaveCYRETECSetting("SSB Up Down Increment", Math.Abs(CDbl(SSBUpDownIncrementText.Text)))
        ' The SSB increment is parsed a second time for AlleRelCommon; the CW and PageUp
        ' increments are only saved, not copied into AlleRelCommon by this method.
        AlleRelCommon.SSBUpDownIncrement = Math.Abs(CDbl(SSBUpDownIncrementText.Text))
        SaveCYRETECSetting("PageUp PageDn Increment", Math.Abs(CDbl(PgUpPgDnIncrementText.Text)))
        SaveCYRETECSetting("CW PgUpDn Keybd Incr", CwSpeedKeyIncrement.Text)
        SaveCYRETECSetting("CW PgUpDn Keybd Incr2", CwSpeedKeyIncrement2.Text)
        ' Each SetCheckBoxVar call pairs a checkbox with its AlleRelCommon flag and a settings key
        ' string; the key strings don't always follow the control names (OverwriteSN uses
        ' "Overwrite SN Mode").
        SetCheckBoxVar(SendCorrectedCallCheckBox, AlleRelCommon.IsSendCorrectedCall, "Send Corrected Call")
        SetCheckBoxVar(SendPartialCalls, AlleRelCommon.IsSendPartialCalls, "Send Partial Calls")
        SetCheckBoxVar(MorseRunnerMode, AlleRelCommon.IsMorseRunnerMode, "MorseRunner Mode")
        SetCheckBoxVar(PaintFakeCaretMode, AlleRelCommon.IsPaintFakeCaretMode, "PaintFakeCaret Mode")
        SetCheckBoxVar(OverwriteSN, AlleRelCommon.IsOverwriteSN, "Overwrite SN Mode")
        SetCheckBoxVar(PerOperatorFKeyMessages, AlleRelCommon.IsPerOperatorFKeyMessages, "Per Operator FKey Messages")
        ' IsReverseCw is indexed by radio number, 1 and 2.
        SetCheckBoxVar(RevCWModeRadio1, AlleRelCommon.IsReverseCw(1), "ReverseCWModeRadio1")
        SetCheckBoxVar(RevCWModeRadio2, AlleRelCommon.IsReverseCw(2), "ReverseCWModeRadio2")
        SetCheckBoxVar(cbEWFreqTuningIndicator, AlleRelCommon.EWFreqTuningIndicator, "EWFreqTuningIndicator")
        SetCheckBoxVar(MuteMic, AlleRelCommon.IsMuteMic, "IsMuteMic")
        SetCheckBoxVar(ClearPopulatedExch, AlleRelCommon.IsClearPopulatedExch, "ClearPopulatedExch")

        ' The broadcast-score flag is set directly from the check state here, before the score
        ' fields below are handled.
        AlleRelCommon.N1MMIF.IsBroadcastScore = IsStartReportingApp.CheckState = CheckState.Checked
        SaveCYRETECSetting("Score Reporting Username", ScoreUsername.Text)
        AlleRelCommon.ScoreReportUserName = ScoreUsername.Text
        AlleRelCommon.ScoreReportPassword = ScorePassword.Text
        ' The password stays as typed in AlleRelCommon, while the saved value is the result of
        ' EncryptData.
        SaveCYRETECSetting("Score Reporting Password", EncryptData(ScorePassword.Text))
        ' The interval is saved as text and held in AlleRelCommon as an Integer.
        SaveCYRETECSetting("Score Reporting Interval", CStr(ScoreInterval.Value))
        AlleRelCommon.ScoreReportInterval = Convert.ToInt32(ScoreInterval.Value)
        SaveCYRETECSetting("Running Score Server", ScoreReportingServer.Text)
        AlleRelCommon.ScoreReportServer = ScoreReportingServer.Text
        ' This must follow the assignments of ScoreReportServer and ScoreReportUserName just
        ' above, since it builds RunningScoreLocation from both of them.
        AlleRelCommon.RunningScoreLocation = AlleRelCommon.SetRunningScoreURL(AlleRelCommon.ScoreReportServer, AlleRelCommon.ScoreReportUserName)

        ' The parentheses around the argument make VB pass a copy even to a ByRef parameter, so
        ' nothing written back by SetCheckBoxVar can reach IsBroadcastScore, which was already set
        ' earlier in this method.
        SetCheckBoxVar(IsStartReportingApp, (AlleRelCommon.N1MMIF.IsBroadcastScore), "IsBroadcastScore")
        SetCheckBoxVar(ScoreSumTotalsOnly, AlleRelCommon.IsScoreSumTotalsOnly, "IsScoreSumTotalsOnly")

        SetCheckBoxVar(SendLeadingZeros, AlleRelCommon.IsLeadingZeroFilled, "Leading Zero Filled")
        SetCheckBoxVar(StopSendingCQ, AlleRelCommon.IsStopSendingCQ, "Stop Sending CQ")
        SetCheckBoxVar(FillExchange, AlleRelCommon.IsFillExchange, "Fill Exchange")
        SetCheckBoxVar(WorkDupes, AlleRelCommon.IsWorkDupes, "Work Dupes")
        SetCheckBoxVar(ContestSpacing, AlleRelCommon.IsContestWordSpacing, "Contest Word Spacing")
        SetCheckBoxVar(StartStopAHK, AlleRelCommon.IsStartStopAHK, "StartStopAHK")
        SetCheckBoxVar(CutNumbers, AlleRelCommon.IsCutNumbers, "Cut Numbers")
        SetCheckBoxVar(CheckForUpdates, AlleRelCommon.IsCheckForUpdates, "Check for updates")
        SetCheckBoxVar(DisableStereoKey, AlleRelCommon.IsDisableStereoKey, "DisableSO1VStereoKey")

        ' The message keys of the Function Keys tab; the operator's settings file keeps them.
        AlleRelCommon.CQButton = CQKeyBox.SelectedIndex
        ' SelectedIndex is -1 when nothing is selected, and that -1 is stored as is; these button
        ' indexes are not passed to SaveCYRETECSetting here.
        AlleRelCommon.ExchangeButton = ExchangeKeyBox.SelectedIndex
        AlleRelCommon.TUButton = EndofQSOKeyBox.SelectedIndex
        AlleRelCommon.HisCallButton = HisCallKeyBox.SelectedIndex
        AlleRelCommon.MyCallButton = MyCallKeyBox.SelectedIndex
        AlleRelCommon.AgainButton = AgainKeyBox.SelectedIndex
        AlleRelCommon.DupeButton = QSOB4KeyBox.SelectedIndex
        AlleRelCommon.NextCallButton = NextCallKeyBox.SelectedIndex
        AlleRelCommon.CutNumbersStyle = CutNumberStyle.SelectedIndex
        ' Of this group, only the cut number style is also saved under a key in this method.
        SaveCYRETECSetting("Cut Number Style", AlleRelCommon.CutNumbersStyle)

        ' The Winkey tab, under the keys the program reads at start.
        AlleRelCommon.KeyingMode = WinkeyKeyingMode.SelectedIndex
        ' The mode is kept as a list index, so reordering the combo's items changes what a stored
        ' index means.
        SaveCYRETECSetting("Winkey Keying Mode", AlleRelCommon.KeyingMode)
        SetCheckBoxVar(Winkey2PinPot, AlleRelCommon.IsWinkeyTwoLeadPot, "Winkey Two Lead Pot")
        SetCheckBoxVar(WinkeyAutospace, AlleRelCommon.IsWinkeyAutospace, "Winkey Autospace")
        AlleRelCommon.WinkeyPin5Func = WinkeyPin5Function.SelectedIndex
        SaveCYRETECSetting("Winkey Pin 5 Function", AlleRelCommon.WinkeyPin5Func)
        AlleRelCommon.WinkeyToneFreq = WinkeyToneFrequency.SelectedIndex
        SaveCYRETECSetting("Winkey Tone Frequency", AlleRelCommon.WinkeyToneFreq)
        SetCheckBoxVar(ReversePaddles, AlleRelCommon.IsReversePaddles, "ReversePaddles")
        SetCheckBoxVar(WinkeySidetone, AlleRelCommon.IsWinkeySidetone, "Winkey SideTone")
        SetCheckBoxVar(WinkeyUse2ndOutput, AlleRelCommon.IsWinkeyUse2ndOutput, "Winkey Use2ndOutput")
        SetCheckBoxVar(WinkeyPaddleOnlySidetone, AlleRelCommon.IsWinkeyPaddleOnlySidetone, "Winkey PaddleOnlySideTone")
        ' The Winkey timing boxes go through Val, so non-numeric text becomes 0 in both
        ' AlleRelCommon and the saved setting.
        AlleRelCommon.WinkeyLeadTime = Val(WinkeyLeadTimeText.Text)
        SaveCYRETECSetting("Winkey LeadTime", AlleRelCommon.WinkeyLeadTime)
        AlleRelCommon.WinkeyTailTime = Val(WinkeyTailTimeText.Text)
        SaveCYRETECSetting("Winkey TailTime", AlleRelCommon.WinkeyTailTime)
        AlleRelCommon.WinkeyCharExtension = Val(WinkeyCharExtensionText.Text)
        SaveCYRETECSetting("Winkey CharExtension", AlleRelCommon.WinkeyCharExtension)
        AlleRelCommon.WinkeyKeyCompensation = Val(WinkeyKeyComp.Text)
        SaveCYRETECSetting("Winkey KeyingCompensation", AlleRelCommon.WinkeyKeyCompensation)
        AlleRelCommon.WinkeyHangTime = HangTime.SelectedIndex
        SaveCYRETECSetting("Winkey HangTime", AlleRelCommon.WinkeyHangTime)
        ' These pot options are saved as Booleans read from the Checked state of each control.
        AlleRelCommon.IgnoreWinkeyPot = IgnoreSpeedPot.Checked
        SaveCYRETECSetting("Winkey IgnorePot", AlleRelCommon.IgnoreWinkeyPot)
        AlleRelCommon.UseWinkeyPot = UseSpeedPot.Checked
        SaveCYRETECSetting("Winkey UsePot", AlleRelCommon.UseWinkeyPot)
        AlleRelCommon.UseIndependentPot = IndependentPot.Checked
        SaveCYRETECSetting("Winkey IndependentPot", AlleRelCommon.UseIndependentPot)
        ' The trimmed path is saved here and copied to AlleRelCommon.AHK_File_Name a few steps
        ' later, so both hold the same text.
        SaveCYRETECSetting("AHKFile", Trim(Ahk_file.Text))
        SaveEmailCabrilloToSuperCheckPartialSetting(chkEmailCabrilloFile.Checked)

        AlleRelCommon.AHK_File_Name = Trim(Ahk_file.Text)

        ' The TCP endpoints are saved as typed, with no address or port validation in this method;
        ' the enable flags are saved as Booleans.
        SaveCYRETECSetting("ExternalLoggingTCPIP", ExternalLoggingTCPIP1.Text)
        SaveCYRETECSetting("ExternalLoggingTCPPort", ExternalLoggingTCPPort1.Text)
        SaveCYRETECSetting("EnableExternalLoggingTCP", EnableExternalLoggingTCP1.Checked)

        SaveCYRETECSetting("ExternalLoggingTCPIP2", ExternalLoggingTCPIP2.Text)
        SaveCYRETECSetting("ExternalLoggingTCPPort2", ExternalLoggingTCPPort2.Text)
        SaveCYRETECSetting("EnableExternalLoggingTCP2", EnableExternalLoggingTCP2.Checked)

        ' The UDP addresses, ports and reader flags come in pairs, with a 2 suffix on the second
        ' key of each pair.
        SaveCYRETECSetting("WSJTJTDXUDPIP", WSJTJTDXUDPIP1.Text)
        SaveCYRETECSetting("WSJTJTDXUDPIP2", WSJTJTDXUDPIP2.Text)

        SaveCYRETECSetting("WSJTJTDXUDPPort", WSJTJTDXUDPPort1.Text)
        SaveCYRETECSetting("WSJTJTDXUDPPort2", WSJTJTDXUDPPort2.Text)

        SaveCYRETECSetting("EnableWSJTJTDXUDPReader", EnableWSJTJTDXUDP1.Checked)
        SaveCYRETECSetting("EnableWSJTJTDXUDPReader2", EnableWSJTJTDXUDP2.Checked)

        ' Inside this block, members with a leading dot belong to N1MMIF, while the rotor display
        ' flags use AlleRelCommon explicitly.
        With AlleRelCommon.N1MMIF
            SetCheckBoxVar(BroadcastAppInfoCheckBox, .IsBroadcastAppInfo, "IsBroadcastAppInfo")
            ' Each destination field is trimmed before saving, so spaces at either end are not
            ' stored.
            SaveCYRETECSetting("BroadcastAppAddr", ApplicationInfoTextbox.Text.Trim)

            SetCheckBoxVar(BroadcastRadioCheckBox, .IsBroadcastRadio, "IsBroadcastRadio")
            SaveCYRETECSetting("BroadcastRadioAddr", BroadcastRadioTextbox.Text.Trim)

            SetCheckBoxVar(BroadcastSpotsCheckBox, .IsBroadcastSpots, "IsBroadcastSpots")
            SaveCYRETECSetting("BroadcastSpotsAddr", BroadcastSpotsTextbox.Text.Trim)

            ' The rotor address is saved before its related flags, unlike the other groups, where
            ' the checkbox comes first.
            SaveCYRETECSetting("BroadcastRotorAddr", BroadcastRotorTextbox.Text.Trim)
            SetCheckBoxVar(StartRotorProgram, .IsStartRotorProgram, "IsStartRotorProgram")
            SetCheckBoxVar(FixedDirectionalAutoSelect, .IsFixedDirectionalAutoSelect, "IsFixedDirectionalAutoSelect")
            SetCheckBoxVar(DisplayMyRotors, AlleRelCommon.IsDisplayMyRotors, "Display My Rotors")
            SetCheckBoxVar(DisplayNetworkRotors, AlleRelCommon.IsDisplayNetworkRotors, "Display All Rotors")
            ' The Antennas grid: its rows, and the antenna map the radios read them through.
            WriteAntCRUD()
            ' init runs after WriteAntCRUD, so the mapper is rebuilt from the rows just written.
            AlleRelCommon.AntennaMapper.init()
            ' Each radio picks its antenna for its current band from the new map, as a band change does.
            AlleRelCommon.Station.RadioFor(1).setLPTPort(True)
            AlleRelCommon.Station.RadioFor(2).setLPTPort(True)

            ' This UDP score flag is a separate N1MMIF field from IsBroadcastScore, which was set
            ' from IsStartReportingApp.
            SetCheckBoxVar(BroadcastScoreCheckBox, .IsBroadcastScoreUDP, "IsBroadcastScoreUDP")
            SaveCYRETECSetting("BroadcastScoreAddr", BroadcastScoreTextbox.Text.Trim)

            SetCheckBoxVar(BroadcastContactCheckBox, .IsBroadcastContact, "IsBroadcastContact")
            SetCheckBoxVar(BroadcastAllQSOsCheckBox, .IsBroadcastAllQsos, "IsBroadcastAllQsos")

            SaveCYRETECSetting("BroadcastContactAddr", BroadcastContactTextbox.Text.Trim)
            SetCheckBoxVar(BroadcastExternalLookupCheckBox, .IsBroadcastExternalLookup, "IsBroadcastExternalLookup")

            SaveCYRETECSetting("BroadcastExternalLookupAddr", BroadcastExternalLookupTextBox.Text.Trim)

            ' Initialize comes last, after every N1MMIF flag and broadcast address in this method
            ' has been handled.
            AlleRelCommon.N1MMIF.Initialize()
        End With
    End Sub

    ''' <summary>
    ''' Cancel only closes the form, so SaveCurrentSettings does not run, though the closing
    ''' handlers below still do.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

        Close()
    End Sub

    Private Sub IsStartReportingApp_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles IsStartReportingApp.CheckStateChanged
        ' Nothing happens unless formload is True. Unchecking disables ScoreSumTotalsOnly and
        ' clears RealTimeScoringCheckBox, while checking re-enables ScoreSumTotalsOnly but leaves
        ' the real-time box unchecked.
        If formload Then

            If IsStartReportingApp.CheckState = CheckState.Unchecked Then
                ScoreSumTotalsOnly.Enabled = False
                RealTimeScoringCheckBox.Checked = False
            Else
                ScoreSumTotalsOnly.Enabled = True
            End If
        End If

    End Sub

    Private Sub Configurer_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' This runs on every close, including Cancel, so the window position is saved and
        ' LanguageChanged is raised even when no settings were saved.
        SaveFormPosition(Me, "", "")

        AlleRelCommon.Station.RaiseLanguageChanged()

        ' This reads IsMorseRunnerMode as it stands at close; after Cancel it keeps whatever value
        ' it had before the dialog opened. The start event is raised only when the mode is on and
        ' the program is not already open.
        If AlleRelCommon.IsMorseRunnerMode Then
            If Not AlleRelCommon.IsMorseRunnerOpen() Then
                AlleRelCommon.Station.RaiseStartMorseRunner()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Each RemoveHandler is guarded by a Nothing check, because removing a handler from a null
    ''' control's event would throw a NullReferenceException; FormClosing calls this before it
    ''' removes controls.
    ''' </summary>
    Private Sub RemoveEventHandlers_autogenerated()

        If AntennaDataGridView IsNot Nothing Then
            RemoveHandler AntennaDataGridView.Click, AddressOf AntennaDataGridView_Click
        End If
        If AppStyler IsNot Nothing Then
            RemoveHandler AppStyler.ColorsChanged, AddressOf AppStyler_ColorsChanged
        End If
        If BroadcastExternalLookupTextBox IsNot Nothing Then
            RemoveHandler BroadcastExternalLookupTextBox.TextChanged, AddressOf BroadcastExternalLookupTextBox_TextChanged
        End If
        If cbo_Languages IsNot Nothing Then
            RemoveHandler cbo_Languages.SelectedValueChanged, AddressOf cbo_Languages_SelectedValueChanged
        End If
        If chkWSJTAutoLodBL1 IsNot Nothing Then
            RemoveHandler chkWSJTAutoLodBL1.CheckedChanged, AddressOf chkWSJTAutoLodBL1_CheckedChanged
        End If
        If chkWSJTAutoLodBL2 IsNot Nothing Then
            RemoveHandler chkWSJTAutoLodBL2.CheckedChanged, AddressOf chkWSJTAutoLodBL2_CheckedChanged
        End If
        If EnableWinkeyRTTY1 IsNot Nothing Then
            RemoveHandler EnableWinkeyRTTY1.CheckedChanged, AddressOf EnableWinkeyRTTY1_CheckedChanged
        End If
        If EnableWinkeyRTTY2 IsNot Nothing Then
            RemoveHandler EnableWinkeyRTTY2.CheckedChanged, AddressOf EnableWinkeyRTTY2_CheckedChanged
        End If
    End Sub

    Private Sub Configurer_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Handlers are detached first, and the runtime-added controls are removed from their
        ' containers after that.
        RemoveEventHandlers_autogenerated()

        Dim i As Byte

        ' Each count is used as the number of entries from index 0 in the matching array, so every
        ' array must be at least that long.
        For i = 0 To nummodebuttons - 1
            Frame14.Controls.Remove(mode_buttons(i))
        Next

        ' RadioCombo, ComPortCombo and DigitalCheckBox share one index here, so all three arrays
        ' need numradioboxes entries.
        For i = 0 To numradioboxes - 1
            Frame1.Controls.Remove(RadioCombo(i))
            Frame1.Controls.Remove(ComPortCombo(i))
            Frame1.Controls.Remove(DigitalCheckBox(i))

        Next

        For i = 0 To numcwboxes - 1
            Frame1.Controls.Remove(CWCheckBox(i))
        Next

        ' Each DialogCommandButton is paired by index with a DescriptionLabel, which lives on the
        ' first tab page rather than on Frame1.
        For i = 0 To numdialogbuttons - 1
            Frame1.Controls.Remove(DialogCommandButton(i))
            _SSTab1_TabPage0.Controls.Remove(DescriptionLabel(i))
        Next
    End Sub

    ''' <summary>
    ''' Fills the broadcast checkboxes and destination fields from AlleRelCommon.N1MMIF. Every
    ''' address shown in a destination field carries an explicit port.
    ''' </summary>
    Private Sub InitializeBroadcast()
        ' This is reused: it first holds the common addresses with DestinationPort added, then is
        ' rebuilt with RotorStartPort for the rotor field.
        Dim commonAddresses As String

        With AlleRelCommon.N1MMIF
            BroadcastRadioCheckBox.Checked = .IsBroadcastRadio
            BroadcastAppInfoCheckBox.Checked = .IsBroadcastAppInfo
            BroadcastContactCheckBox.Checked = .IsBroadcastContact()
            BroadcastExternalLookupCheckBox.Checked = .IsBroadcastExternalLookup
            ' The checkbox is enabled only for assisted contest categories, but its Checked state
            ' is still loaded from N1MMIF either way.
            BroadcastExternalLookupCheckBox.Enabled = AlleRelCommon.Station.CurrentContestInstance.IsAssistedContestCategory()
            BroadcastAllQSOsCheckBox.Checked = .IsBroadcastAllQsos()
            BroadcastSpotsCheckBox.Checked = .IsBroadcastSpots
            BroadcastScoreCheckBox.Checked = .IsBroadcastScoreUDP

            Label45.BackColor = BackColor

            ' These are legacy items
            ' Now we support multiple destinations and the ability to 
            ' route UDP traffic out to one or more radios and at times
            ' even have some traffic being routed out one way while other
            ' traffic is routed somewhere else.
            commonAddresses = ArrayAsSpaceDelimitedString(.DestinationIPs)
            ' The common list gets DestinationPort on each entry that has no colon; with
            ' DestinationIPs {"hostA", "hostB:9000"} and port 5000, it gives "hostA:5000
            ' hostB:9000 ".
            commonAddresses = AddDestinationPorts(commonAddresses)

            ' Only element 0 is tested for "Use_Default", so each address array must hold at least
            ' one element. A default list shows the common addresses; any other list is joined and
            ' given ports on its own.
            If .BroadcastAppAddrs(0) = "Use_Default" Then
                ApplicationInfoTextbox.Text = commonAddresses
                ' The port is appended only when the whole text contains no colon at all.
                If Not ApplicationInfoTextbox.Text.Contains(":") Then
                    ApplicationInfoTextbox.Text &= ":" & .DestinationPort
                End If
            Else
                ApplicationInfoTextbox.Text = AddDestinationPorts(ArrayAsSpaceDelimitedString(.BroadcastAppAddrs))
            End If

            If .BroadcastRadioAddrs(0) = "Use_Default" Then
                BroadcastRadioTextbox.Text = commonAddresses
                If Not BroadcastRadioTextbox.Text.Contains(":") Then
                    BroadcastRadioTextbox.Text &= ":" & .DestinationPort
                End If
            Else
                BroadcastRadioTextbox.Text = AddDestinationPorts(ArrayAsSpaceDelimitedString(.BroadcastRadioAddrs))
            End If

            If .BroadcastContactAddrs(0) = "Use_Default" Then
                BroadcastContactTextbox.Text = commonAddresses
                If Not BroadcastContactTextbox.Text.Contains(":") Then
                    BroadcastContactTextbox.Text &= ":" & .DestinationPort
                End If
            Else
                BroadcastContactTextbox.Text = AddDestinationPorts(ArrayAsSpaceDelimitedString(.BroadcastContactAddrs))
            End If

            If .BroadcastExternalLookupAddrs(0) = "Use_Default" Then
                BroadcastExternalLookupTextBox.Text = commonAddresses
                If Not BroadcastExternalLookupTextBox.Text.Contains(":") Then
                    BroadcastExternalLookupTextBox.Text &= ":" & .DestinationPort
                End If
            Else
                BroadcastExternalLookupTextBox.Text = AddDestinationPorts(ArrayAsSpaceDelimitedString(.BroadcastExternalLookupAddrs))
            End If


            If .BroadcastSpotsAddrs(0) = "Use_Default" Then
                BroadcastSpotsTextbox.Text = commonAddresses
                If Not BroadcastSpotsTextbox.Text.Contains(":") Then
                    BroadcastSpotsTextbox.Text &= ":" & .DestinationPort
                End If
            Else
                BroadcastSpotsTextbox.Text = AddDestinationPorts(ArrayAsSpaceDelimitedString(.BroadcastSpotsAddrs))
            End If

            If .BroadcastScoreAddrs(0) = "Use_Default" Then
                BroadcastScoreTextbox.Text = commonAddresses
                If Not BroadcastScoreTextbox.Text.Contains(":") Then
                    BroadcastScoreTextbox.Text &= ":" & .DestinationPort
                End If
            Else
                BroadcastScoreTextbox.Text = AddDestinationPorts(ArrayAsSpaceDelimitedString(.BroadcastScoreAddrs))
            End If

            ' The rotor field takes RotorStartPort instead of DestinationPort, so the common list
            ' is rebuilt here from DestinationIPs rather than reused.
            If .BroadcastRotorAddrs(0) = "Use_Default" Then
                commonAddresses = ArrayAsSpaceDelimitedString(.DestinationIPs)
                commonAddresses = AddRotorDestinationPorts(commonAddresses)
                BroadcastRotorTextbox.Text = commonAddresses
                If Not BroadcastRotorTextbox.Text.Contains(":") Then
                    BroadcastRotorTextbox.Text &= ":" & .RotorStartPort
                End If
            Else
                BroadcastRotorTextbox.Text = AddRotorDestinationPorts(ArrayAsSpaceDelimitedString(.BroadcastRotorAddrs))
            End If
        End With
    End Sub

    ''' <summary>
    ''' The text is split on single spaces, and every token gets DestinationPort unless it already
    ''' contains a colon. Each token, the last included, is followed by a space, so "hostA hostB"
    ''' becomes "hostA:5000 hostB:5000 " with port 5000. Two spaces in a row give an empty token,
    ''' which becomes ":5000".
    ''' </summary>
    Private Function AddDestinationPorts(aString As String) As String
        Dim sb As New StringBuilder

        For Each s As String In Split(aString, " ")
            sb.Append(s)
            If Not s.Contains(":") Then
                sb.Append(":")
                sb.Append(AlleRelCommon.N1MMIF.DestinationPort)
            End If
            sb.Append(" ")
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' This works the same way as AddDestinationPorts but appends RotorStartPort, so "hostA" with a
    ''' rotor port of 6000 gives "hostA:6000 ".
    ''' </summary>
    Private Function AddRotorDestinationPorts(aString As String) As String
        Dim sb As New StringBuilder

        For Each s As String In Split(aString, " ")
            sb.Append(s)
            If Not s.Contains(":") Then
                sb.Append(":")
                sb.Append(AlleRelCommon.N1MMIF.RotorStartPort)
            End If
            sb.Append(" ")
        Next
        Return sb.ToString()
    End Function

End Class

End Namespace
