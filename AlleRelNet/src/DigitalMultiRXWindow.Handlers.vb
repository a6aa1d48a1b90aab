Imports System.IO.Ports
Imports AlleRel.Net.DigitalMMTYIo

Namespace AlleRel.Net
Partial Public Class DigitalMultiRXWindow
    Inherits System.Windows.Forms.Form

#Region "Form"

    Private Sub DigitalMultiRXWindow_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            LOADING = True
            RestoreFormPosition(Me, MyRXid)
            RestoreFormSize(Me, MyRXid)
            ReadSettings()
            RXWindowSettings.Visible = False
            CWReaderSettings.Visible = False
            TNCCmdWnd.Visible = False
            TNCCmdWndClr.Visible = False
            Tuningind.Visible = False
            mnuTNC.Visible = False
            mnuTNCSendInitString.Visible = False
            mnuClrTNCWnd.Visible = Not ReaderMode
            FontSizer.Visible = IsShowFontSizers
            rtfRX0.Font = AppStyles.AdjustedFont(Name & MyRXid, AppStyles.FixedFont)
            rtfRX0.BackColor = AppStyles.DiRxBackColor
            rtfRX6.Visible = False
            Text = If(ReaderMode, "CW Reader " & MyRXWindowNumber, "RX Window " & MyRXid)
            FormLoadoccured = True
            Form_Resize()
            ' The engine starts a moment after the window shows, so the window is drawn first.
            LoadTimer.Enabled = True
        Catch ex As Exception
            HandleError(ex)
        Finally
            LOADING = False
        End Try
    End Sub

    Private Sub LoadTimer_Tick(sender As Object, e As EventArgs) Handles LoadTimer.Tick
        LoadTimer.Enabled = False
        StartEngine()
    End Sub

    Private Sub DigitalMultiRXWindow_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        FontSizer.Visible = IsShowFontSizers
    End Sub

    ''' <summary>
    ''' Stops the engine, keeps the window's place and frees its slot, so the interface or the
    ''' entry window can open it again.
    ''' </summary>
    Private Sub DigitalMultiRXWindow_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Unloaded = True
        LoadTimer.Enabled = False
        StopEngine()
        SaveFormPosition(Me, MyRXid)
        SaveFormSize(Me, MyRXid)
        If oDigi IsNot Nothing Then oDigi.CloseHostForm()
        If ReaderMode Then
            If MyRXWindowNumber = 2 Then
                If CWReader2 Is Me Then CWReader2 = Nothing
            Else
                If CWReader1 Is Me Then CWReader1 = Nothing
            End If
            Exit Sub
        End If
        If MyParentNumber = 2 Then Dig2RXWindowsNumber(MyRXWindowNumber - 1) = 0 Else Dig1RXWindowsNumber(MyRXWindowNumber - 1) = 0
        Select Case CInt(MyRXid)
            Case 11 : If frmRXWindow11 Is Me Then frmRXWindow11 = Nothing
            Case 12 : If frmRXWindow12 Is Me Then frmRXWindow12 = Nothing
            Case 13 : If frmRXWindow13 Is Me Then frmRXWindow13 = Nothing
            Case 14 : If frmRXWindow14 Is Me Then frmRXWindow14 = Nothing
            Case 21 : If frmRXWindow21 Is Me Then frmRXWindow21 = Nothing
            Case 22 : If frmRXWindow22 Is Me Then frmRXWindow22 = Nothing
            Case 23 : If frmRXWindow23 Is Me Then frmRXWindow23 = Nothing
            Case 24 : If frmRXWindow24 Is Me Then frmRXWindow24 = Nothing
        End Select
    End Sub

    ''' <summary>
    ''' Keys pressed in this window work the entry window of its radio, as there; typing in the
    ''' TNC command line or a setup box stays here.
    ''' </summary>
    Private Sub DigitalMultiRXWindow_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            If TNCCmdWnd.Focused OrElse RXWindowSettings.Visible OrElse CWReaderSettings.Visible Then Exit Sub
            Dim ew As EntryWindow = Station.EntryWindowFor(If(MyParentNumber = 2, 2, 1))
            If ew Is Nothing Then Exit Sub
            Station.FocusWindowNr = If(MyParentNumber = 2, 2S, 1S)
            ew.HandleKey(CShort(e.KeyCode), e.Shift, e.Control, e.Alt, True)
            e.Handled = True
            e.SuppressKeyPress = True
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Sub DigitalMultiRXWindow_Move(sender As Object, e As EventArgs) Handles Me.Move
        If FormLoadoccured Then SnapWindowToScreen(Me)
    End Sub

    Private Sub DigitalMultiRXWindow_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Form_Resize()
    End Sub

    Private Sub MenuStrip_KeyDown(sender As Object, e As KeyEventArgs) Handles MenuStrip.KeyDown
        DigitalMultiRXWindow_KeyDown(sender, e)
    End Sub

    Private Sub MenuStrip_MouseEnter(sender As Object, e As EventArgs) Handles MenuStrip.MouseEnter
        ' An inactive window would spend the first click on activation; this makes it the menu's.
        If Not ContainsFocus Then Activate()
    End Sub

    Private Sub FontSizer_ValueChanged(sender As Object, e As EventArgs) Handles FontSizer.ValueChanged
        If LOADING Then Exit Sub
        AppStyles.SetAdjustedFont(Name & MyRXid, CInt(FontSizer.Value))
        rtfRX0.Font = AppStyles.AdjustedFont(Name & MyRXid, AppStyles.FixedFont)
        rtfRX6.Font = rtfRX0.Font
    End Sub

    ''' <summary>
    ''' Scrolling away from the bottom pauses the channel; scrolling back down resumes it.
    ''' </summary>
    Private Sub rtfRX_VScroll(sender As Object, e As EventArgs) Handles rtfRX0.VScroll, rtfRX6.VScroll
        If WindowScroll = "NonScrolling" OrElse Unloaded Then Exit Sub
        Dim rtb As RichTextBox = CType(sender, RichTextBox)
        Dim atBottom As Boolean = rtb.TextLength = 0 OrElse rtb.GetPositionFromCharIndex(rtb.TextLength - 1).Y < rtb.ClientSize.Height
        SetPaused(Not atBottom)
    End Sub

#End Region

#Region "Menus"

    Private Sub mnuSetup_Click(sender As Object, e As EventArgs) Handles mnuSetup.Click
        Dim box As GroupBox = If(ReaderMode, CWReaderSettings, RXWindowSettings)
        If box.Visible Then
            box.Visible = False
            Exit Sub
        End If
        LoadSetupBox()
        box.Visible = True
        box.BringToFront()
        Form_Resize()
    End Sub

    Private Sub mnuClearRXWnd_Click(sender As Object, e As EventArgs) Handles mnuClearRXWnd.Click
        rtfRX0.Clear()
        rtfRX6.Clear()
        SetPaused(False)
    End Sub

    Private Sub mnuClrTNCWnd_Click(sender As Object, e As EventArgs) Handles mnuClrTNCWnd.Click
        TNCCmdWnd.Text = ""
    End Sub

    Private Sub mnuTNCSendInitString_Click(sender As Object, e As EventArgs) Handles mnuTNCSendInitString.Click
        SendInitString(If(ReaderMode, "DICWTNCInitString" & MyRXWindowNumber, "DIRXWindowTNCInitString" & MyRXid))
    End Sub

    ' The TNC menu choices: stored, ticked and sent by the one routine the digital interface's menu uses.
    Private Sub mnuTNCTuningInd_Click(sender As Object, e As EventArgs) Handles mnuTNCTuningInd0.Click, mnuTNCTuningInd1.Click
        DigitalInterface.ChooseTNCSetting("DXP38TuningInd", {mnuTNCTuningInd0, mnuTNCTuningInd1}, sender, DXP38, Sub(t) t.SetTuningInd())
    End Sub

    Private Sub mnuTNCEchoControl_Click(sender As Object, e As EventArgs) Handles mnuTNCEchoControl0.Click, mnuTNCEchoControl1.Click
        DigitalInterface.ChooseTNCSetting("DXP38Echo", {mnuTNCEchoControl0, mnuTNCEchoControl1}, sender, DXP38, Sub(t) t.SetEcho())
    End Sub

    Private Sub mnuTNCTonesControl_Click(sender As Object, e As EventArgs) Handles mnuTNCTonesControl0.Click, mnuTNCTonesControl1.Click
        DigitalInterface.ChooseTNCSetting("DXP38NorInvTones", {mnuTNCTonesControl0, mnuTNCTonesControl1}, sender, DXP38, Sub(t) t.SetToneSense())
    End Sub

    Private Sub mnuTNCRFGain_Click(sender As Object, e As EventArgs) Handles mnuTNCRFGain0.Click, mnuTNCRFGain1.Click, mnuTNCRFGain2.Click
        DigitalInterface.ChooseTNCSetting("DXP38RFGain", {mnuTNCRFGain0, mnuTNCRFGain1, mnuTNCRFGain2}, sender, DXP38, Sub(t) t.SetRFGain())
    End Sub

    Private Sub mnuTNCSetFilterWidth_Click(sender As Object, e As EventArgs) Handles mnuTNCSetFilterWidth0.Click, mnuTNCSetFilterWidth1.Click, mnuTNCSetFilterWidth2.Click
        DigitalInterface.ChooseTNCSetting("DXP38FilterWidth", {mnuTNCSetFilterWidth0, mnuTNCSetFilterWidth1, mnuTNCSetFilterWidth2}, sender, DXP38, Sub(t) t.SetFilterWidth())
    End Sub

    Private Sub mnuTNCReset_Click(sender As Object, e As EventArgs) Handles mnuTNCReset.Click
        If DXP38 IsNot Nothing Then DXP38.HardwareReset()
    End Sub

    ''' <summary>
    ''' Sends the stored Dxp38 settings to the TNC again.
    ''' </summary>
    Private Sub mnuTNCSetup_Click(sender As Object, e As EventArgs) Handles mnuTNCSetup.Click
        If DXP38 IsNot Nothing Then DXP38.InitializeDXP38()
    End Sub

#End Region

#Region "Engines"

    ''' <summary>
    ''' Text from the TNC port arrives on the port's thread and is handed to the form's thread.
    ''' </summary>
    Private Sub MSComm1_DataReceived(sender As Object, e As SerialDataReceivedEventArgs) Handles MSComm1.DataReceived
        Try
            Dim data As String = MSComm1.ReadExisting()
            If Len(data) = 0 OrElse Unloaded Then Exit Sub
            BeginInvoke(New MethodInvoker(Sub()
                                              If oDigi IsNot Nothing Then oDigi.RxComData(data, CInt(MyRXid))
                                          End Sub))
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Sub TNCCmdWnd_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TNCCmdWnd.KeyPress
        If e.KeyChar <> vbCr Then Exit Sub
        e.Handled = True
        Try
            If MSComm1.IsOpen Then MSComm1.Write(TNCCmdWnd.Text & vbCr)
            TNCCmdWnd.Text = ""
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Sub TNCCmdWndClr_Click(sender As Object, e As EventArgs) Handles TNCCmdWndClr.Click
        TNCCmdWnd.Text = ""
        TNCCmdWnd.Focus()
    End Sub

    Private Sub XMMR_OnCharRcvd(sender As Object, e As AxXMMTLib._DXMMREvents_OnCharRcvdEvent) Handles XMMR.OnCharRcvd
        If oDigi IsNot Nothing AndAlso e.status > 0 Then oDigi.RxComData(ChrW(e.status), CInt(MyRXid))
    End Sub

    Private Sub XMMR_OnComNameChanged(sender As Object, e As AxXMMTLib._DXMMREvents_OnComNameChangedEvent) Handles XMMR.OnComNameChanged
        ToolStripLetFigs.Text = "MMTTY port: " & XMMR.ComName
    End Sub

    Private Sub XMMR_OnConnected(sender As Object, e As EventArgs) Handles XMMR.OnConnected
        MMTTYConnected = True
        Text = "RX Window " & MyRXid & " - " & WindowType & " connected"
    End Sub

    ''' <summary>
    ''' MMTTY left, showed or hid itself. A hide while starting means it did not come up: the
    ''' window asks it to start again, up to ten times when help is on.
    ''' </summary>
    Private Sub XMMR_OnDisconnected(sender As Object, e As AxXMMTLib._DXMMREvents_OnDisconnectedEvent) Handles XMMR.OnDisconnected
        MMTTYConnected = False
        Select Case e.status
            Case XMMR.sOnExit
                Text = "RX Window " & MyRXid & " - MMTTY closed"
            Case XMMR.sOnHide
                If Unloaded Then Exit Select
                If GiveMMTTYHelp AndAlso MMTTYRetryCount < 10 Then
                    MMTTYRetryCount += 1
                    Text = "RX Window " & MyRXid & " - MMTTY retrying #" & MMTTYRetryCount
                    XMMR.bActive = True
                    XMMR.PostMmttyMessage(XMMR.kickHello, 0, XMMR.hwnd)
                ElseIf Not GiveMMTTYHelp Then
                    Text = "RX Window " & MyRXid & " - MMTTY failed to initialize"
                End If
        End Select
    End Sub

    ''' <summary>
    ''' MMTTY's switch word changed; bit 256 is reverse, shown on the REV button.
    ''' </summary>
    Private Sub XMMR_OnSwitchChanged(sender As Object, e As AxXMMTLib._DXMMREvents_OnSwitchChangedEvent) Handles XMMR.OnSwitchChanged
        OldSwitch = MtySwitch
        MtySwitch = e.status
        ReverseOn = (MtySwitch And &H100) <> 0
        FldigiRevCtrl.BackColor = If(ReverseOn, System.Drawing.Color.ForestGreen, System.Drawing.Color.Transparent)
    End Sub

#End Region

#Region "Setup boxes"

    Private Sub SetWindowType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SetWindowType.SelectedIndexChanged
        ShowTypeFrames()
    End Sub

    Private Sub MMTTYSize_Click(sender As Object, e As EventArgs) Handles MMTTYNormal.Click, MMTTYSmall.Click, MMTTYMedium1.Click, MMTTYMedium2.Click
        ' The four sizes exclude each other.
        For Each box As CheckBox In {MMTTYNormal, MMTTYSmall, MMTTYMedium1, MMTTYMedium2}
            box.Checked = (box Is sender)
        Next
    End Sub

    Private Sub MMTTYOnTop_Click(sender As Object, e As EventArgs) Handles MMTTYOnTop.Click
        OnTop = MMTTYOnTop.Checked
    End Sub

    Private Sub cmdMMTTYPath_Click(sender As Object, e As EventArgs) Handles cmdMMTTYPath.Click
        Dim p As String = BrowseExe("Path to MMTTY.exe or 2Tone.exe")
        If Len(p) > 0 Then txtMMTTYPath.Text = p
    End Sub

    Private Sub cmdFldigiPath_Click(sender As Object, e As EventArgs) Handles cmdFldigiPath.Click
        Dim p As String = BrowseExe("Path to Fldigi.exe")
        If Len(p) > 0 Then txtFldigiPath2.Text = p
    End Sub

    Private Sub cmdGRITTYPath_Click(sender As Object, e As EventArgs) Handles cmdGRITTYPath.Click
        Dim p As String = BrowseExe("Path to GRITTY.exe")
        If Len(p) > 0 Then txtGRITTYPath.Text = p
    End Sub

    ''' <summary>
    ''' Opens the digital setup window, where the Dxp38's own settings are kept.
    ''' </summary>
    Private Sub cmdSetupDxp38_Click(sender As Object, e As EventArgs) Handles cmdSetupDxp38.Click
        Dim setup As New DigitalSetupWindow
        setup.Show()
    End Sub

    ''' <summary>
    ''' The reader's CW engines exclude each other: Fldigi, CWGet or a TNC.
    ''' </summary>
    Private Sub EnableEngine_Click(sender As Object, e As EventArgs) Handles EnableEngine1.Click, EnableEngine2.Click, EnableEngine3.Click
        For Each box As CheckBox In {EnableEngine1, EnableEngine2, EnableEngine3}
            box.Checked = (box Is sender)
        Next
    End Sub

    ''' <summary>
    ''' Save (Tag 0) and Cancel (Tag 1) of the RX window box, Save (2) and Cancel (3) of the CW
    ''' reader box. Saving restarts the engine with the new settings.
    ''' </summary>
    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave0.Click, cmdSave1.Click, cmdSave2.Click, cmdSave3.Click
        Try
            Select Case CInt(Val(CType(sender, Control).Tag))
                Case 0
                    SaveSetting("Type", SetWindowType.Text)
                    SaveSetting("MMTTYPath", txtMMTTYPath.Text)
                    Dim size As String = "Small"
                    If MMTTYNormal.Checked Then size = "Normal"
                    If MMTTYMedium1.Checked Then size = "Medium1"
                    If MMTTYMedium2.Checked Then size = "Medium2"
                    SaveSetting("Size", size)
                    SaveSetting("OnTop", MMTTYOnTop.Checked)
                    SaveSetting("GRITTYPath", txtGRITTYPath.Text)
                    SaveCYRETECSetting("FldigiPath" & Trim(MyRXid), txtFldigiPath2.Text)
                    SavePortBoxes("DIRXWindowTNC", MyRXid, TNCComPort, TNCBaudRate, TNCDataBits, TNCParity, TNCStopBits, TNCFlowCtrl, TNCDTRControl, TNCRTSControl, TNCInitString)
                    RXWindowSettings.Visible = False
                    RestartEngine()
                Case 1
                    RXWindowSettings.Visible = False
                Case 2
                    Dim engine As String = "Fldigi"
                    If EnableEngine2.Checked Then engine = "CWGet"
                    If EnableEngine3.Checked Then engine = "TNC"
                    SaveCYRETECSetting("DILastUsedCWInterface" & MyRXWindowNumber, engine)
                    SaveCYRETECSetting("FldigiPath" & Trim(MyRXid), txtFldigiPath.Text)
                    SaveCYRETECSetting("DICWGetPath" & MyRXWindowNumber, txtCWGetPath.Text)
                    SaveCYRETECSetting("DICWFldigiAlignFreq" & MyRXWindowNumber, FldigiAlignFreq.Text)
                    SaveCYRETECSetting("DICWFldigiAlignCWMode" & MyRXWindowNumber, If(rbFldigiAlignCWMode2.Checked, "LSB", "USB"))
                    SavePortBoxes("DICWTNC", CStr(MyRXWindowNumber), CWTNCComPort, CWTNCBaudRate, CWTNCDataBits, CWTNCParity, CWTNCStopBits, CWTNCFlowCtrl, CWTNCDTRControl, CWTNCRTSControl, CWTNCInitString)
                    CWReaderSettings.Visible = False
                    RestartEngine()
                Case 3
                    CWReaderSettings.Visible = False
            End Select
            Form_Resize()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Sub RestartEngine()
        StopEngine()
        ReadSettings()
        StartEngine()
    End Sub

#End Region

End Class
End Namespace
