Imports System.IO
Imports System.IO.Ports
Imports AlleRel.Net.DigitalMMTYIo

Namespace AlleRel.Net
Partial Public Class DigitalMultiRXWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Ties the window to its host before it is shown. Hosted by a DigitalInterface it is that
    ''' interface's RX window number nr (channel 10 * interface + nr, e.g. 12); hosted by an entry
    ''' window it is the CW reader of radio nr (channel nr). The channel's slots in rtfRX and
    ''' ChannelPause point at this form's pane and pause strip.
    ''' </summary>
    Public Sub InitializeHostForm(ByVal aHostForm As Object, ByVal nr As Short)
        Try
            Hostform = aHostForm
            MyRXWindowNumber = nr
            Dim parent As DigitalInterface = TryCast(aHostForm, DigitalInterface)
            If parent IsNot Nothing Then
                ReaderMode = False
                MyParentNumber = parent.MyInterfacenr
                MyRXid = CStr(MyParentNumber * 10 + nr)
                myName = "RXWindow" & MyRXid
            Else
                ReaderMode = True
                MyParentNumber = nr
                MyRXid = CStr(nr)
            End If
            Dim channel As Integer = CInt(MyRXid)
            rtfRX(channel) = rtfRX0
            rtfRX(6) = rtfRX6
            ChannelPause(channel) = ChannelpauseStrip
            rtfRX0.Tag = MyRXid
            ChannelpauseStrip.Tag = MyRXid
            AppStyler = AppStyles
            oDigi = New DigitalProcessing
            oDigi.InitHostForm(Me, MyRXWindowNumber, MyParentNumber, "")
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Function MyRadio() As RadioInterface
        Return Station.RadioFor(CInt(If(MyParentNumber = 2, 2, 1)))
    End Function

    Private Function Setting(ByVal key As String, ByVal defaultValue As String) As String
        Return GetCYRETECSetting("DIRXWindow" & key & MyRXid, defaultValue)
    End Function

    Private Sub SaveSetting(ByVal key As String, ByVal value As Object)
        SaveCYRETECSetting("DIRXWindow" & key & MyRXid, value)
    End Sub

    ''' <summary>
    ''' Reads what this window runs: the CW engine of a reader, or the window type, MMTTY path,
    ''' size and on-top choice of an RX window.
    ''' </summary>
    Private Sub ReadSettings()
        If ReaderMode Then
            CWInterfacetype = GetCYRETECSetting("DILastUsedCWInterface" & MyRXWindowNumber, "Fldigi")
            FldigiAlignCWMode = GetCYRETECSetting("DICWFldigiAlignCWMode" & MyRXWindowNumber, "USB")
        Else
            WindowType = Setting("Type", "None")
            ' Not set for this window: the MMTTY path of its Digital Interface.
            MMTTYPath = Setting("MMTTYPath", "Not Set")
            If MMTTYPath = "Not Set" Then MMTTYPath = GetCYRETECSetting("MMTTYPath" & MyParentNumber, "Not Set")
            WindowSize = Setting("Size", "Small")
            OnTop = CBool(Setting("OnTop", "False"))
            GRITTYPath = Setting("GRITTYPath", "Not Set")
        End If
        GiveMMTTYHelp = CBool(GetCYRETECSetting("GiveMMTTYHelp", False))
    End Sub

    ''' <summary>
    ''' Starts the engine this window is set for. Nothing starts for type None; the Setup menu
    ''' then shows what to choose.
    ''' </summary>
    Private Sub StartEngine()
        Try
            If ReaderMode Then
                Text = "CW Reader " & MyRXWindowNumber & " - " & CWInterfacetype
                If CWInterfacetype = "TNC" Then OpenTNCPort(True)
                LoadCWEngine()
                Exit Sub
            End If
            Text = "RX Window " & MyRXid & " - " & WindowType
            TNCCmdWnd.Visible = False
            TNCCmdWndClr.Visible = False
            Select Case WindowType
                Case "MMTTY", "2Tone"
                    StartMMTTY()
                Case "TNC"
                    OpenTNCPort(False)
                    TNCCmdWnd.Visible = True
                    TNCCmdWndClr.Visible = True
                Case "Dxp38"
                    If OpenTNCPort(False) Then
                        DXP38 = New Dxp38TNC
                        DXP38.InitHostForm(Me, CShort(MyRXid))
                        DXP38.InitializeDXP38()
                        DXPLoaded = True
                    End If
                Case "Fldigi"
                    LoadFldigi()
                Case "GRITTY"
                    If File.Exists(GRITTYPath) Then
                        Process.Start(New ProcessStartInfo(GRITTYPath) With {.WorkingDirectory = Path.GetDirectoryName(GRITTYPath)})
                        GRITTYLoaded = True
                        mnuGrittyinfo.Visible = True
                    Else
                        MsgBox("The path to GRITTY is not set. Please select Setup and set it.", MsgBoxStyle.Exclamation, Text)
                    End If
            End Select
            mnuTNC.Visible = (WindowType = "Dxp38")
            mnuTNCSendInitString.Visible = (WindowType = "TNC" OrElse WindowType = "Dxp38")
            Form_Resize()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Starts MMTTY (or 2Tone) as this window's decoder, with the window size and on-top flags
    ''' the interface window uses: -r normal, -t small, -s menus, -u buttons, -a not on top.
    ''' </summary>
    Private Sub StartMMTTY()
        If MMTTYPath = "Not Set" OrElse Not File.Exists(MMTTYPath) Then
            MsgBox("MMTTY or 2Tone could not be found in this path: " & vbCrLf & MMTTYPath & vbCrLf & "Please select Setup and set the path.", MsgBoxStyle.Exclamation, Text)
            Exit Sub
        End If
        Dim flags As String
        Select Case WindowSize
            Case "Normal"
                flags = " -r"
            Case "Medium1"
                flags = " -s"
            Case "Medium2"
                flags = " -u"
            Case Else
                flags = " -t"
        End Select
        If Not OnTop Then flags &= " -a"
        If InStr(MMTTYPath, "mmtty.exe", CompareMethod.Text) > 0 Then flags &= " -Z"
        XMMR.InvokeCommand = Chr(34) & MMTTYPath & Chr(34) & flags
        XMMR.Title = "RX Engine " & MyRXid
        MMTTYConnected = False
        MMTTYRetryCount = 0
        XMMR.bActive = True
        XMMR.PostMmttyMessage(RXM_HANDLE, XMMR.hwnd)
    End Sub

    ''' <summary>
    ''' Opens the serial port of the TNC (RX window) or of the CW reader's TNC with the settings
    ''' of its setup box, raises DTR/RTS as chosen and sends the initialization string.
    ''' </summary>
    Private Function OpenTNCPort(ByVal reader As Boolean) As Boolean
        Try
            Dim pre As String = If(reader, "DICWTNC", "DIRXWindowTNC")
            Dim id As String = If(reader, CStr(MyRXWindowNumber), MyRXid)
            Dim portName As String = GetCYRETECSetting(pre & "ComPort" & id, "")
            If portName = "" OrElse portName = "None" Then
                MsgBox("No com port is set for the TNC. Please select Setup and set it.", MsgBoxStyle.Exclamation, Text)
                Return False
            End If
            If MSComm1.IsOpen Then MSComm1.Close()
            MSComm1.PortName = portName
            MSComm1.BaudRate = CInt(Val(GetCYRETECSetting(pre & "BaudRate" & id, "9600")))
            MSComm1.DataBits = CInt(Val(GetCYRETECSetting(pre & "DataBits" & id, "8")))
            MSComm1.Parity = CType([Enum].Parse(GetType(Parity), GetCYRETECSetting(pre & "Parity" & id, "None")), Parity)
            Select Case GetCYRETECSetting(pre & "StopBits" & id, "1")
                Case "1.5"
                    MSComm1.StopBits = StopBits.OnePointFive
                Case "2"
                    MSComm1.StopBits = StopBits.Two
                Case Else
                    MSComm1.StopBits = StopBits.One
            End Select
            Select Case GetCYRETECSetting(pre & "FlowCtrl" & id, "None")
                Case "Xon/Xoff"
                    MSComm1.Handshake = Handshake.XOnXOff
                Case "RTS"
                    MSComm1.Handshake = Handshake.RequestToSend
                Case "Xon/RTS"
                    MSComm1.Handshake = Handshake.RequestToSendXOnXOff
                Case Else
                    MSComm1.Handshake = Handshake.None
            End Select
            MSComm1.Open()
            ' Mono raises no DataReceived: there the port is read as the logger's port threads
            ' read theirs, by asking it for what has arrived.
            If Type.GetType("Mono.Runtime") IsNot Nothing Then
                Dim port As SerialPort = MSComm1
                Dim portReader As New Threading.Thread(Sub()
                                                           Try
                                                               Do While port.IsOpen AndAlso Not Unloaded
                                                                   If port.BytesToRead > 0 Then MSComm1_DataReceived(port, Nothing) Else Threading.Thread.Sleep(10)
                                                               Loop
                                                           Catch ex As InvalidOperationException
                                                               ' the port was closed
                                                           Catch ex As IO.IOException
                                                               ' its device went away
                                                           End Try
                                                       End Sub) With {.IsBackground = True, .Name = "TNC reader"}
                portReader.Start()
            End If
            MSComm1.DtrEnable = (GetCYRETECSetting(pre & "DTR" & id, "Always On") <> "Always Off")
            If MSComm1.Handshake = Handshake.None OrElse MSComm1.Handshake = Handshake.XOnXOff Then
                MSComm1.RtsEnable = (GetCYRETECSetting(pre & "RTS" & id, "Always On") <> "Always Off")
            End If
            SendInitString(pre & "InitString" & id)
            Return True
        Catch ex As Exception
            HandleError(ex)
            Return False
        End Try
    End Function

    Private Sub SendInitString(ByVal key As String)
        Dim init As String = GetCYRETECSetting(key, "None")
        If init = "None" OrElse init = "" OrElse Not MSComm1.IsOpen Then Exit Sub
        MSComm1.Write(init & vbCr)
    End Sub

    ''' <summary>
    ''' Writes a Dxp38 command, given as comma-separated byte values, to the TNC port.
    ''' </summary>
    Public Sub SendCommand1(ByRef CmdStr As String)
        If Not MSComm1.IsOpen Then Exit Sub
        Dim parts() As String = Split(CmdStr, ",")
        Dim bytes(parts.Length - 1) As Byte
        For i As Integer = 0 To parts.Length - 1
            bytes(i) = CByte(Val(parts(i)))
        Next
        MSComm1.Write(bytes, 0, bytes.Length)
    End Sub

    ''' <summary>
    ''' Asks the Dxp38 for its transmit frequency; the same four bytes the interface window sends.
    ''' </summary>
    Public Sub SendCommand(ByVal CmdStr As String, ByVal substr As String)
        SendCommand1("128,235,128,0")
    End Sub

    ''' <summary>
    ''' The late-bound entry of GRITTY's decoded text.
    ''' </summary>
    Public Sub GrittyRxCharacter(ByVal theRTTY As String)
        If oDigi IsNot Nothing Then oDigi.RxComData(theRTTY, CInt(MyRXid))
    End Sub

    ''' <summary>
    ''' Adds text to a pane that does not scroll: the oldest text goes once it holds 2000
    ''' characters, so the newest stays in view.
    ''' </summary>
    Public Sub AddText(ByVal smsg As String, ByVal Index As Short)
        Dim box As RichTextBox = rtfRX(Index)
        If box Is Nothing OrElse box.IsDisposed Then Exit Sub
        If box.TextLength > 2000 Then
            box.ReadOnly = False
            box.Select(0, box.TextLength - 1500)
            box.SelectedText = ""
            box.ReadOnly = True
        End If
        box.AppendText(smsg)
        box.SelectionStart = box.TextLength
        box.ScrollToCaret()
    End Sub

    ''' <summary>
    ''' Keeps Fldigi on the radio's frequency and sideband and shows the frequency in the title.
    ''' </summary>
    Public Sub FldigiUpdateFreq()
        Try
            If Fldigi1 Is Nothing OrElse xmit Then Exit Sub
            Dim rig As RadioInterface = MyRadio()
            If rig Is Nothing Then Exit Sub
            Dim mode As String = rig.Mode
            If FldigiWaterFallMode <> mode Then
                Select Case mode
                    Case "USB", "PSK", "AFSK-R", "CW-R"
                        Fldigi1.sSetRigMode("USB")
                    Case "LSB", "PSK-R", "AFSK", "CW"
                        Fldigi1.sSetRigMode("LSB")
                    Case "RTTY"
                        Fldigi1.sSetRigMode("RTTY")
                    Case "RTTY-R"
                        Fldigi1.sSetRigMode("RTTYR")
                End Select
                FldigiWaterFallMode = mode
            End If
            Dim freq As String = Format(rig.Frequency, "0.000")
            If freq <> OldRadioFreq Then
                Fldigi1.dSetRigRFCarrierFrequency(rig.Frequency * 1000)
                OldRadioFreq = freq
            End If
            Text = freq & "  " & If(ReaderMode, "CW Reader " & MyRXWindowNumber, "RX " & MyRXid) & " - " & Fldigi1.sGetModemName
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Stops this window's Fldigi: its place and mode are kept, rig control is released and the
    ''' program is told to end.
    ''' </summary>
    Public Sub UnloadFldigi()
        If Fldigi1 Is Nothing Then Exit Sub
        FldigiStatusTimer.Enabled = False
        FldigiRXTextTimer.Enabled = False
        FldigiTRXStatus.Enabled = False
        Try
            If FldigiHwnd <> 0 Then SaveFldigiWindowInformation()
            Fldigi1.nReleaseRigControl()
            SaveCYRETECSetting("FldigiLastUsedMode" & Trim(MyRXid), Fldigi1.sGetModemName)
            Fldigi1.FldigiTerminate()
            fldigiProcess?.WaitForExit(30000)
        Catch ex As Exception
            HandleError(ex)
        End Try
        FldigiHwnd = 0
        FldigiLoaded = False
        Fldigi1 = Nothing
        m_Fldigi = Nothing
    End Sub

    ''' <summary>
    ''' Stops whatever engine runs in this window and closes its port.
    ''' </summary>
    Private Sub StopEngine()
        CWGetTimer.Enabled = False
        If XMMR.bActive Then XMMR.PostMmttyMessage(RXM_EXIT, 0)
        XMMR.bActive = False
        MMTTYConnected = False
        UnloadFldigi()
        DXP38 = Nothing
        DXPLoaded = False
        Try
            If MSComm1.IsOpen Then MSComm1.Close()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Lays out the pane with its pause strip between the menu and the status bar, the TNC
    ''' command line and tuning indicator under it when shown, and the setup boxes on top.
    ''' </summary>
    Public Sub Form_Resize()
        If Not FormLoadoccured Then Exit Sub
        Dim top As Integer = MenuStrip.Bottom + 2
        Dim h As Integer = StatusStrip.Top - top - 2
        If TNCCmdWnd.Visible Then h -= TNCCmdWnd.Height + 4
        If Tuningind.Visible Then h -= Tuningind.Height + 2
        h = Math.Max(20, h)
        ChannelpauseStrip.SetBounds(2, top, 15, h)
        rtfRX0.SetBounds(19, top, Math.Max(20, ClientSize.Width - 21), h)
        rtfRX6.Bounds = rtfRX0.Bounds
        Dim y As Integer = top + h + 2
        If TNCCmdWnd.Visible Then
            TNCCmdWndClr.SetBounds(2, y, TNCCmdWndClr.Width, TNCCmdWnd.Height + 2)
            TNCCmdWnd.SetBounds(TNCCmdWndClr.Right + 3, y, Math.Max(20, ClientSize.Width - TNCCmdWndClr.Right - 5), TNCCmdWnd.Height)
            y += TNCCmdWnd.Height + 4
        End If
        If Tuningind.Visible Then Tuningind.SetBounds(2, y, Math.Max(20, ClientSize.Width - 4), Tuningind.Height)
        For Each box As GroupBox In {RXWindowSettings, CWReaderSettings}
            box.Location = New Point(Math.Max(0, (ClientSize.Width - box.Width) \ 2), top)
        Next
    End Sub

    Private Sub SetPaused(ByVal pause As Boolean)
        Dim channel As Integer = CInt(MyRXid)
        paused(channel) = pause
        If oDigi IsNot Nothing Then oDigi.pausevar(pause, channel)
        ChannelpauseStrip.BackColor = If(pause, System.Drawing.Color.Red, System.Drawing.Color.Lime)
    End Sub

    ''' <summary>
    ''' Fills the setup box of this window's mode from the settings.
    ''' </summary>
    Private Sub LoadSetupBox()
        SetupLoaded = False
        Dim ports() As String = SafeSerialPort.GetPortNames()
        If ReaderMode Then
            EnableEngine1.Checked = (CWInterfacetype = "Fldigi")
            EnableEngine2.Checked = (CWInterfacetype = "CWGet")
            EnableEngine3.Checked = (CWInterfacetype = "TNC")
            txtFldigiPath.Text = GetCYRETECSetting("FldigiPath" & Trim(MyRXid), "Not Set")
            txtCWGetPath.Text = GetCYRETECSetting("DICWGetPath" & MyRXWindowNumber, "Not Set")
            FldigiAlignFreq.Text = GetCYRETECSetting("DICWFldigiAlignFreq" & MyRXWindowNumber, "700")
            rbFldigiAlignCWMode1.Checked = (FldigiAlignCWMode = "USB")
            rbFldigiAlignCWMode2.Checked = (FldigiAlignCWMode <> "USB")
            FillPortBoxes("DICWTNC", CStr(MyRXWindowNumber), ports, CWTNCComPort, CWTNCBaudRate, CWTNCDataBits, CWTNCParity, CWTNCStopBits, CWTNCFlowCtrl, CWTNCDTRControl, CWTNCRTSControl, CWTNCInitString)
        Else
            SetWindowType.Text = WindowType
            txtMMTTYPath.Text = MMTTYPath
            MMTTYNormal.Checked = (WindowSize = "Normal")
            MMTTYSmall.Checked = (WindowSize = "Small")
            MMTTYMedium1.Checked = (WindowSize = "Medium1")
            MMTTYMedium2.Checked = (WindowSize = "Medium2")
            MMTTYOnTop.Checked = OnTop
            txtFldigiPath2.Text = GetCYRETECSetting("FldigiPath" & Trim(MyRXid), "Not Set")
            txtGRITTYPath.Text = GRITTYPath
            FillPortBoxes("DIRXWindowTNC", MyRXid, ports, TNCComPort, TNCBaudRate, TNCDataBits, TNCParity, TNCStopBits, TNCFlowCtrl, TNCDTRControl, TNCRTSControl, TNCInitString)
            ShowTypeFrames()
        End If
        SetupLoaded = True
    End Sub

    Private Sub FillPortBoxes(ByVal pre As String, ByVal id As String, ByVal ports() As String, ByVal comPort As ComboBox, ByVal baud As ComboBox, ByVal dataBits As ComboBox, ByVal parityBox As ComboBox, ByVal stopBox As ComboBox, ByVal flow As ComboBox, ByVal dtr As ComboBox, ByVal rts As ComboBox, ByVal init As TextBox)
        comPort.Items.Clear()
        comPort.Items.AddRange(ports)
        comPort.Text = GetCYRETECSetting(pre & "ComPort" & id, "")
        baud.Text = GetCYRETECSetting(pre & "BaudRate" & id, "9600")
        dataBits.Text = GetCYRETECSetting(pre & "DataBits" & id, "8")
        parityBox.Text = GetCYRETECSetting(pre & "Parity" & id, "None")
        stopBox.Text = GetCYRETECSetting(pre & "StopBits" & id, "1")
        flow.Text = GetCYRETECSetting(pre & "FlowCtrl" & id, "None")
        dtr.Text = GetCYRETECSetting(pre & "DTR" & id, "Always On")
        rts.Text = GetCYRETECSetting(pre & "RTS" & id, "Always On")
        init.Text = GetCYRETECSetting(pre & "InitString" & id, "None")
    End Sub

    Private Sub SavePortBoxes(ByVal pre As String, ByVal id As String, ByVal comPort As ComboBox, ByVal baud As ComboBox, ByVal dataBits As ComboBox, ByVal parityBox As ComboBox, ByVal stopBox As ComboBox, ByVal flow As ComboBox, ByVal dtr As ComboBox, ByVal rts As ComboBox, ByVal init As TextBox)
        SaveCYRETECSetting(pre & "ComPort" & id, comPort.Text)
        SaveCYRETECSetting(pre & "BaudRate" & id, baud.Text)
        SaveCYRETECSetting(pre & "DataBits" & id, dataBits.Text)
        SaveCYRETECSetting(pre & "Parity" & id, parityBox.Text)
        SaveCYRETECSetting(pre & "StopBits" & id, stopBox.Text)
        SaveCYRETECSetting(pre & "FlowCtrl" & id, flow.Text)
        SaveCYRETECSetting(pre & "DTR" & id, dtr.Text)
        SaveCYRETECSetting(pre & "RTS" & id, rts.Text)
        SaveCYRETECSetting(pre & "InitString" & id, init.Text)
    End Sub

    ''' <summary>
    ''' Shows only the setup frames the chosen window type uses.
    ''' </summary>
    Private Sub ShowTypeFrames()
        Dim t As String = SetWindowType.Text
        MMTTYPathFrame.Visible = (t = "MMTTY" OrElse t = "2Tone")
        Frame15.Visible = (t = "TNC" OrElse t = "Dxp38")
        cmdSetupDxp38.Visible = (t = "Dxp38")
        FldigiSetup.Visible = (t = "Fldigi")
        GRITTYSetup.Visible = (t = "GRITTY")
    End Sub

    Private Function BrowseExe(ByVal title As String) As String
        With OpenFileDialog
            .Title = title
            .Filter = ".exe Files (*.exe)|*.exe|All files (*.*)|*.*"
            .FileName = ""
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then Return .FileName
        End With
        Return ""
    End Function

End Class
End Namespace
