Imports System.ComponentModel
Imports AlleRel.Net.DigitalMMTYIo

Namespace AlleRel.Net
Partial Public Class DigitalInterface
    Inherits System.Windows.Forms.Form

    Private Sub DigitalInterface_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            AddHandler Me.Closing, AddressOf DigitalInterface_Closing
            RestoreFormPosition(Me, CStr(MyInterfacenr))
            RestoreFormSize(Me, CStr(MyInterfacenr))
            Select Case MyInterfacenr
                Case 2
                    EnableAttachedRXWins2 = CBool(GetCYRETECSetting("EnableAttachedRXWins2", False))
                    mnuEnableAttachedRXWins.Checked = EnableAttachedRXWins2
                Case Else
                    EnableAttachedRXWins1 = CBool(GetCYRETECSetting("EnableAttachedRXWins1", False))
                    mnuEnableAttachedRXWins.Checked = EnableAttachedRXWins1
            End Select
            mnuEnableRXWinCallPause.Checked = EnableRXWinCallPause
            mnuTextOutput.Checked = False
            LoadInterface()
            CallTimer.Enabled = True
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Stops the engine and the timers, keeps the window's place, lets go of the control arrays
    ''' and clears the interface's slot so the entry window can open it again.
    ''' </summary>
    Private Sub DigitalInterface_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        UnLoading = True
        Try
            SCQTimer.Enabled = False
            Timer2.Enabled = False
            CallTimer.Enabled = False
            TextOutputDateTimer.Enabled = False
            UnloadEngines()
            SaveFormPosition(Me, CStr(MyInterfacenr))
            SaveFormSize(Me, CStr(MyInterfacenr))
            CloseControlArray()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
        If MyInterfacenr = 2 Then
            If DigitalInterface2 Is Me Then DigitalInterface2 = Nothing
        Else
            If DigitalInterface1 Is Me Then DigitalInterface1 = Nothing
        End If
    End Sub

#Region "Receive panes"

    Private Sub Channelpause_MouseDown(sender As Object, e As MouseEventArgs) Handles Channelpause0.MouseDown, Channelpause1.MouseDown, Channelpause2.MouseDown, Channelpause3.MouseDown, Channelpause4.MouseDown
        Dim index As Integer = RXIndex(sender)
        Dim paused As Boolean = If(MyInterfacenr = 2, DI2Pause(index), DI1Pause(index))
        ChannelpauseRtn(index, If(paused, "False", "True"))
    End Sub

    Private Sub rtfRX_MouseDown(sender As Object, e As MouseEventArgs) Handles rtfRX0.MouseDown, rtfRX1.MouseDown, rtfRX2.MouseDown, rtfRX3.MouseDown, rtfRX4.MouseDown, rtfRX6.MouseDown
        Try
            Dim index As Integer = RXIndex(sender)
            Dim rtb As RichTextBox = TryCast(sender, RichTextBox)
            MouseIndex = index
            If rtb IsNot Nothing AndAlso oDigi IsNot Nothing Then Txt = oDigi.GetWordUnderMouse(rtb, e.X, e.Y)
            rtfradio_MouseDown(sender, e, index)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the word under the mouse in Txt and the mouse-over label. In hover mode a valid
    ''' call under the mouse goes into the empty call field until a click takes it.
    ''' </summary>
    Private Sub rtfRX_MouseMove(sender As Object, e As MouseEventArgs) Handles rtfRX0.MouseMove, rtfRX1.MouseMove, rtfRX2.MouseMove, rtfRX3.MouseMove, rtfRX4.MouseMove, rtfRX6.MouseMove
        Try
            Dim rtb As RichTextBox = TryCast(sender, RichTextBox)
            If rtb Is Nothing OrElse oDigi Is Nothing Then Exit Sub
            MouseIndex = RXIndex(sender)
            Dim word As String = oDigi.GetWordUnderMouse(rtb, e.X, e.Y)
            If word Is Nothing Then word = ""
            If word = Txt Then Exit Sub
            Txt = word
            MouseOver.Text = word
            If Not HoverMode Then Exit Sub
            Dim ew As EntryWindow = MyEntryWindow()
            If ew Is Nothing OrElse clicked Then Exit Sub
            Dim theCall As String = UCase(Trim(word))
            If IsValidCall(theCall) AndAlso InStr(theCall, Station.MyCall) = 0 Then
                If Len(ew.CallSign.Text) = 0 OrElse ew.CallSign.Text = HoverCall Then
                    HoverCall = theCall
                    ew.CallSign.Text = theCall
                End If
            ElseIf Len(HoverCall) > 0 AndAlso ew.CallSign.Text = HoverCall Then
                ew.CallSign.Text = ""
                HoverCall = ""
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub rtfRX_MouseEnter(sender As Object, e As EventArgs) Handles rtfRX0.MouseEnter, rtfRX1.MouseEnter, rtfRX2.MouseEnter, rtfRX3.MouseEnter, rtfRX4.MouseEnter, rtfRX6.MouseEnter
        MouseIndex = RXIndex(sender)
        Txt = ""
    End Sub

    ''' <summary>
    ''' Leaving a pane takes back a call hover mode put in the call field and that no click took.
    ''' </summary>
    Private Sub rtfRX_MouseLeave(sender As Object, e As EventArgs) Handles rtfRX0.MouseLeave, rtfRX1.MouseLeave, rtfRX2.MouseLeave, rtfRX3.MouseLeave, rtfRX4.MouseLeave, rtfRX6.MouseLeave
        Try
            MouseOver.Text = ""
            Txt = ""
            Dim ew As EntryWindow = MyEntryWindow()
            If HoverMode AndAlso Not clicked AndAlso Len(HoverCall) > 0 AndAlso ew IsNot Nothing Then
                If ew.CallSign.Text = HoverCall Then ew.CallSign.Text = ""
            End If
            HoverCall = ""
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' A right button, or a left button that leaves a selection, goes to rtfRX_MouseClick: the
    ''' right button sends the call or opens the clear menu, a selection pauses the channel.
    ''' </summary>
    Private Sub rtfRX_MouseUp(sender As Object, e As MouseEventArgs) Handles rtfRX0.MouseUp, rtfRX1.MouseUp, rtfRX2.MouseUp, rtfRX3.MouseUp, rtfRX4.MouseUp, rtfRX6.MouseUp
        Try
            Dim rtb As RichTextBox = TryCast(sender, RichTextBox)
            If rtb Is Nothing Then Exit Sub
            Dim withSelection As Boolean = (e.Button = MouseButtons.Left AndAlso rtb.SelectionLength > 0)
            If e.Button <> MouseButtons.Right AndAlso Not withSelection Then Exit Sub
            Dim shift As Boolean = (ModifierKeys And Keys.Shift) <> 0
            Dim copyText As String = If(rtb.SelectionLength > 0, rtb.SelectedText, Txt)
            rtfRX_MouseClick(sender, e, shift, (ModifierKeys And Keys.Control) <> 0, (ModifierKeys And Keys.Alt) <> 0, If(copyText, ""))
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' A double click selects the word and pauses the channel so the selection stays put.
    ''' </summary>
    Private Sub rtfRX_DoubleClick(sender As Object, e As EventArgs) Handles rtfRX0.DoubleClick, rtfRX1.DoubleClick, rtfRX2.DoubleClick, rtfRX3.DoubleClick, rtfRX4.DoubleClick, rtfRX6.DoubleClick
        Try
            Dim p As Point = CType(sender, Control).PointToClient(Control.MousePosition)
            rtfRX_MouseClick(sender, New MouseEventArgs(MouseButtons.Left, 2, p.X, p.Y, 0), False, False, False, If(Txt, ""))
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub cmdClear_MouseClick(sender As Object, e As MouseEventArgs) Handles cmdClear.MouseClick
        CallTextClear()
    End Sub

#End Region

#Region "Transmit box"

    Private Sub rtfTX_GotFocus(sender As Object, e As EventArgs) Handles rtfTX.GotFocus
        TXhasFocus = True
        Timer2.Enabled = False
    End Sub

    ''' <summary>
    ''' Escape aborts the transmission (and a text file being sent). While transmitting, each
    ''' typed character goes out at once; otherwise the text waits for TX.
    ''' </summary>
    Private Sub rtfTX_KeyPress(sender As Object, e As KeyPressEventArgs) Handles rtfTX.KeyPress
        Try
            If e.KeyChar = ChrW(Keys.Escape) Then
                EscapePressed = True
                e.Handled = True
                If xmit Then AbortXmit()
                Exit Sub
            End If
            EscapePressed = False
            If xmit AndAlso Not Char.IsControl(e.KeyChar) OrElse xmit AndAlso e.KeyChar = vbCr Then
                XmitMsg(CStr(e.KeyChar), "", 24)
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub rtfTX_MouseDown(sender As Object, e As MouseEventArgs) Handles rtfTX.MouseDown
        If e.Button = MouseButtons.Right Then rtfTXContextMenu.Show(rtfTX, e.Location)
        ' Under Mono a click into the box of a window it did not activate leaves the keyboard
        ' with the control focused before (the entry window's): the click takes it here.
        If e.Button = MouseButtons.Left AndAlso Not rtfTX.Focused Then rtfTX.Focus()
    End Sub

    Private Sub rtfTX_MouseMove(sender As Object, e As MouseEventArgs) Handles rtfTX.MouseMove
        ' The window keeps the focus while the mouse works in the TX box.
        Timer2.Enabled = False
    End Sub

    Private Sub mnuPasteText_Click(sender As Object, e As EventArgs) Handles mnuPasteText.Click
        If Clipboard.ContainsText() Then rtfTX.SelectedText = Clipboard.GetText()
        rtfTX.Focus()
    End Sub

#End Region

#Region "Timers"

    Private Sub SCQTimer_Tick(sender As Object, e As EventArgs) Handles SCQTimer.Tick
        Try
            SCQTimer.Enabled = False
            If Not SCQ OrElse xmit Then Exit Sub
            Dim ew As EntryWindow = MyEntryWindow()
            If ew IsNot Nothing Then ew.SendInfo(CShort(CQButton))
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub TextOutputDateTimer_Tick(sender As Object, e As EventArgs) Handles TextOutputDateTimer.Tick
        If Not mnuTextOutput.Checked Then Exit Sub
        Dim current As String = If(MyInterfacenr = 2, DigitalLoggerIf.DI2TextOutputDate, DigitalLoggerIf.DI1TextOutputDate)
        If current <> Format(GMTNow(), "yyyyMMdd") Then SetTextOutputFile()
    End Sub

    ''' <summary>
    ''' Hands the focus back to the entry window a while after this window took it, unless the
    ''' operator works in the TX box.
    ''' </summary>
    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer2.Tick
        Timer2.Enabled = False
        If TXhasFocus OrElse Not ContainsFocus Then Exit Sub
        SetFocusMain(True)
    End Sub

#End Region

#Region "Menus"

    Private Sub mnuSettings_Click(sender As Object, e As EventArgs) Handles mnuSettings.Click
        MacroEdit = False
        mnuSettings_Click()
    End Sub

    Private Sub mnuSetupMMTTY_Click(sender As Object, e As EventArgs) Handles mnuSetupMMTTY.Click
        XMMR.PostMmttyMessage(RXM_SHOWSETUP, 0)
    End Sub

    ''' <summary>
    ''' Opens the system's sound mixer: recording for the RX mixer (Tag 0), playback for TX.
    ''' </summary>
    Private Sub mnuShowMixer_MouseDown(sender As Object, e As MouseEventArgs) Handles mnuShowRXMixer.MouseDown, mnuShowTXMixer.MouseDown
        Dim page As String = If(CStr(CType(sender, ToolStripItem).Tag) = "0", "1", "0")
        Try
            Process.Start("control.exe", "mmsys.cpl,," & page)
        Catch ex As Exception
            MsgBox("The sound mixer could not be opened: " & ex.Message, MsgBoxStyle.Information, Text)
        End Try
    End Sub

    Private Sub mnuEnableAttachedRXWins_Click(sender As Object, e As EventArgs) Handles mnuEnableAttachedRXWins.Click
        EnableAttachedRXWinsSettings(Not mnuEnableAttachedRXWins.Checked)
    End Sub

    Private Sub mnuNetOnOffwithRun_Click(sender As Object, e As EventArgs) Handles mnuNetOnOffwithRun.Click
        mnuNetOnOffwithRun.Checked = Not mnuNetOnOffwithRun.Checked
        SaveCYRETECSetting("Net Toggle w/ Run" & MyInterfacenr, mnuNetOnOffwithRun.Checked)
        Timer2.Enabled = True
    End Sub

    ''' <summary>
    ''' Opens up to four RX windows for this interface; they attach to the window when attached
    ''' windows are enabled.
    ''' </summary>
    Private Sub mnuOpenRXWindows_Click(sender As Object, e As EventArgs) Handles mnuOpenRXWindows.Click
        Try
            Dim used As Short = If(MyInterfacenr = 2, Dig2RXWindowsUsed, Dig1RXWindowsUsed)
            Dim answer As String = InputBox("How many RX windows (1 to " & MaxRXWindowsOpen & ")?", "Open RX Windows", CStr(Math.Max(1, CInt(used))))
            If Len(Trim(answer)) = 0 Then Exit Sub
            Dim count As Integer = CInt(Math.Min(MaxRXWindowsOpen, Math.Max(1, Val(answer))))
            For k As Short = 1 To CShort(count)
                Dim open As Boolean = If(MyInterfacenr = 2, Dig2RXWindowsNumber(k - 1), Dig1RXWindowsNumber(k - 1)) = 1
                If open Then Continue For
                Dim rxWindow As New DigitalMultiRXWindow
                rxWindow.InitializeHostForm(Me, k)
                SetRXWindow(k, rxWindow)
                rxWindow.Show()
            Next
            If MyInterfacenr = 2 Then Dig2RXWindowsUsed = CShort(count) Else Dig1RXWindowsUsed = CShort(count)
            SetupRXWindowcontrols()
            Form_Resize()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub SetRXWindow(ByVal k As Short, ByVal rxWindow As DigitalMultiRXWindow)
        Select Case MyInterfacenr * 10 + k
            Case 11 : frmRXWindow11 = rxWindow
            Case 12 : frmRXWindow12 = rxWindow
            Case 13 : frmRXWindow13 = rxWindow
            Case 14 : frmRXWindow14 = rxWindow
            Case 21 : frmRXWindow21 = rxWindow
            Case 22 : frmRXWindow22 = rxWindow
            Case 23 : frmRXWindow23 = rxWindow
            Case 24 : frmRXWindow24 = rxWindow
        End Select
        If MyInterfacenr = 2 Then Dig2RXWindowsNumber(k - 1) = 1 Else Dig1RXWindowsNumber(k - 1) = 1
    End Sub

    Private Sub mnuRtClick_Click(sender As Object, e As EventArgs) Handles mnuRtClick.Click
        mnuRtClick.Checked = Not mnuRtClick.Checked
        RtClicked = mnuRtClick.Checked
        SaveCYRETECSetting("DigitalRightClick" & MyInterfacenr, RtClicked)
        Timer2.Enabled = True
    End Sub

    Private Sub mnuSendTextFile_Click(sender As Object, e As EventArgs) Handles mnuSendTextFile.Click
        Try
            With openFileDialog
                .Title = "Text file to send"
                .Filter = "Text Files (*.txt)|*.txt|All files (*.*)|*.*"
                .FileName = ""
                If .ShowDialog() <> DialogResult.OK OrElse Len(.FileName) = 0 Then Exit Sub
                EscapePressed = False
                SendTextfile(.FileName)
            End With
        Catch ex As Exception
            HandleError(ex, "", "", "")
        Finally
            SendingFile = False
        End Try
    End Sub

    Private Sub mnuSortOrder0_Click(sender As Object, e As EventArgs) Handles mnuSortOrder0.Click, mnuSortOrder1.Click
        mnuSortOrder_Click(CShort(RXIndex(sender)))
        Timer2.Enabled = True
    End Sub

    Private Sub mnuTextOutput_Click(sender As Object, e As EventArgs) Handles mnuTextOutput.Click
        mnuTextOutput1_Click()
    End Sub

    Private Sub mnumodedisplay0_Click(sender As Object, e As EventArgs) Handles mnumodedisplay0.Click
        PSKRTTYSwap(1, If(IsKeyer(InterfaceType), 1S, 0S))
    End Sub

    Private Sub mnumodedisplay3_Click(sender As Object, e As EventArgs) Handles mnumodedisplay3.Click
        PSKRTTYSwap(3, 0)
    End Sub

#End Region

#Region "TNC menu"

    ''' <summary>
    ''' Shows the TNC settings as ticks when the menu opens.
    ''' </summary>
    Private Sub mnuTNC_Click(sender As Object, e As EventArgs) Handles mnuTNC.Click
        TickOne({mnuTNCTuningInd0, mnuTNCTuningInd1}, CInt(Val(GetCYRETECSetting("DXP38TuningInd", "1"))))
        TickOne({mnuTNCEchoControl0, mnuTNCEchoControl1}, CInt(Val(GetCYRETECSetting("DXP38Echo", "0"))))
        TickOne({mnuTNCTonesControl0, mnuTNCTonesControl1}, CInt(Val(GetCYRETECSetting("DXP38NorInvTones", "0"))))
        TickOne({mnuTNCRFGain0, mnuTNCRFGain1, mnuTNCRFGain2}, CInt(Val(GetCYRETECSetting("DXP38RFGain", "0"))))
        TickOne({mnuTNCSetFilterWidth0, mnuTNCSetFilterWidth1, mnuTNCSetFilterWidth2}, CInt(Val(GetCYRETECSetting("DXP38FilterWidth", "2"))))
    End Sub

    Private Shared Sub TickOne(ByVal items() As ToolStripMenuItem, ByVal index As Integer)
        For i As Integer = 0 To items.Length - 1
            items(i).Checked = (i = index)
        Next
    End Sub

    ''' <summary>
    ''' A TNC menu choice (the number in the item's Tag): stored under settingName, ticked among its
    ''' items and sent to the TNC when one is open. The multi-RX window's TNC menu uses it too.
    ''' </summary>
    Friend Shared Sub ChooseTNCSetting(ByVal settingName As String, ByVal items() As ToolStripMenuItem, ByVal sender As Object, ByVal tnc As Dxp38TNC, ByVal send As Action(Of Dxp38TNC))
        Dim index As Integer = CInt(Val(CType(sender, ToolStripItem).Tag))
        SaveCYRETECSetting(settingName, index)
        TickOne(items, index)
        If tnc IsNot Nothing Then send(tnc)
    End Sub

    Private Sub mnuTNCTuningInd_Click(sender As Object, e As EventArgs) Handles mnuTNCTuningInd0.Click, mnuTNCTuningInd1.Click
        ChooseTNCSetting("DXP38TuningInd", {mnuTNCTuningInd0, mnuTNCTuningInd1}, sender, DXP38, Sub(t) t.SetTuningInd())
    End Sub

    Private Sub mnuTNCEchoControl_Click(sender As Object, e As EventArgs) Handles mnuTNCEchoControl0.Click, mnuTNCEchoControl1.Click
        ChooseTNCSetting("DXP38Echo", {mnuTNCEchoControl0, mnuTNCEchoControl1}, sender, DXP38, Sub(t) t.SetEcho())
    End Sub

    Private Sub mnuTNCTonesControl_Click(sender As Object, e As EventArgs) Handles mnuTNCTonesControl0.Click, mnuTNCTonesControl1.Click
        ChooseTNCSetting("DXP38NorInvTones", {mnuTNCTonesControl0, mnuTNCTonesControl1}, sender, DXP38, Sub(t) t.SetToneSense())
    End Sub

    Private Sub mnuTNCRFGain_Click(sender As Object, e As EventArgs) Handles mnuTNCRFGain0.Click, mnuTNCRFGain1.Click, mnuTNCRFGain2.Click
        ChooseTNCSetting("DXP38RFGain", {mnuTNCRFGain0, mnuTNCRFGain1, mnuTNCRFGain2}, sender, DXP38, Sub(t) t.SetRFGain())
    End Sub

    Private Sub mnuTNCSetFilterWidth_Click(sender As Object, e As EventArgs) Handles mnuTNCSetFilterWidth0.Click, mnuTNCSetFilterWidth1.Click, mnuTNCSetFilterWidth2.Click
        ChooseTNCSetting("DXP38FilterWidth", {mnuTNCSetFilterWidth0, mnuTNCSetFilterWidth1, mnuTNCSetFilterWidth2}, sender, DXP38, Sub(t) t.SetFilterWidth())
    End Sub

    Private Sub mnuTNCTX_Click(sender As Object, e As EventArgs) Handles mnuTNCTX.Click
        XmitOn("")
    End Sub

    Private Sub mnuTNCRX_Click(sender As Object, e As EventArgs) Handles mnuTNCRX.Click
        XmitOff()
    End Sub

    Private Sub mnuTNCAbort_Click(sender As Object, e As EventArgs) Handles mnuTNCAbort.Click
        AbortXmit()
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

End Class
End Namespace
