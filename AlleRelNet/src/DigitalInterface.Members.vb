Imports System.IO
Imports System.Text
Imports AlleRel.Net.DigitalMMTYIo
Imports AlleRel.Net.DigitalLoggerIf

Namespace AlleRel.Net
Partial Public Class DigitalInterface
    Inherits System.Windows.Forms.Form

    Private Hostform As Form
    ''' <summary>
    ''' The word under the mouse in a receive pane, as GetWordUnderMouse finds it.
    ''' </summary>
    Private Txt As String = ""
    ''' <summary>
    ''' The call that hover mode put into the entry window, or "" when there is none.
    ''' </summary>
    Private HoverCall As String = ""
    ''' <summary>
    ''' The frames of the attached RX windows: slots 11 to 14 for interface 1, 21 to 24 for 2.
    ''' </summary>
    Public FraRX() As Panel
    Private Winkey1RTTYPort As String
    Private Debugging As Boolean
    ''' <summary>
    ''' Set by Escape in the TX box; SendTextfile stops between lines when it is set.
    ''' </summary>
    Private EscapePressed As Boolean
    Private SendingFile As Boolean
    Private FldigiModeName As String = ""

    ''' <summary>
    ''' The control arrays are sized before InitializeComponent: Macro 0 to 26, rtfRX and
    ''' Channelpause 0 to 24 (0 to 6 on the form, 11 to 14 and 21 to 24 for the attached RX
    ''' windows). The resize handler is held off until the arrays hold the designer's controls.
    ''' </summary>
    Public Sub New()
        Macro = New System.Windows.Forms.Button(26) {}
        macrocapstr = New String(26) {}
        rtfRX = New RichTextBox(24) {}
        Channelpause = New Label(24) {}
        FraRX = New Panel(24) {}
        fNormal8 = New Font("Microsoft Sans Serif", 8.25!, FontStyle.Regular)
        fBold8 = New Font("Microsoft Sans Serif", 8.25!, FontStyle.Bold)
        RemoveHandler Me.Resize, AddressOf FrmDigital_Resize
        InitializeComponent()
        SetControlArray()
        AddHandler Me.Resize, AddressOf FrmDigital_Resize
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ''' <summary>
    ''' Ties this window to its entry window and interface number (1 or 2) before it is shown.
    ''' The engine itself is started by the load handler.
    ''' </summary>
    Public Sub InitializeHostform(ByVal aHostForm As Form, ByVal Interfacenr As Short)
        Try
            Hostform = aHostForm
            MyInterfacenr = Interfacenr
            RadioNr = Interfacenr
            myName = "DigitalInterface" & Interfacenr
            Name = myName
            AppStyler = AppStyles
            Debugging = CBool(GetCYRETECSetting("DigitalDebugging", "False"))
            sType(Interfacenr) = GetCYRETECSetting("DigitalType" & Interfacenr, "None")
            Dim port As CYRETECPort = CYRETECPorts.DigitalPortForDigitalInterface(Interfacenr)
            If port IsNot Nothing Then
                If Interfacenr = 2 Then DigitalPort2 = port Else DigitalPort = port
            End If
            oDigi = New DigitalProcessing
            oDigi.InitHostForm(Me, Interfacenr, 0, GetCYRETECSetting("DILastUsedInterface" & Interfacenr, "MMVARI"))
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Friend Function MyRadio() As RadioInterface
        If RadioNr = 2 Then Return Station.rightRadio
        Return Station.leftRadio
    End Function

    Friend Function OtherRadio() As RadioInterface
        If RadioNr = 2 Then Return Station.leftRadio
        Return Station.rightRadio
    End Function

    Private Function MyEntryWindow() As EntryWindow
        If MyInterfacenr = 2 Then Return SO2RWindow
        Return MainEntryWindow
    End Function

    ''' <summary>
    ''' The loaded flag of this interface's MMTTY (1 loaded, 0 not), as EndMMTTY sets it.
    ''' </summary>
    Public Property MMTTYLoaded As Short
        Get
            If MyInterfacenr = 2 Then Return MMTTYLoaded2
            Return MMTTYLoaded1
        End Get
        Set(value As Short)
            If MyInterfacenr = 2 Then MMTTYLoaded2 = value Else MMTTYLoaded1 = value
        End Set
    End Property

    Private Shared Function IsKeyer(ByVal intface As String) As Boolean
        Return intface = "TinyFSK" OrElse intface = "Winkey" OrElse intface = "nanoIO" OrElse intface = "Mortty2R"
    End Function

    ''' <summary>
    ''' Starts the engine last used on this interface: MMVARI through its own engine window, all
    ''' others through InitRTTYInterface, then lays the window out for it.
    ''' </summary>
    Private Sub LoadInterface()
        If GetCYRETECSetting("DILastUsedInterface" & MyInterfacenr, "MMVARI") = "MMVARI" Then
            InterfaceType = "MMVARI"
            LoadPSKEngine()
        Else
            InitRTTYInterface()
            If InterfaceType <> "MMVARI" AndAlso InterfaceType <> "Dxp38" Then LoadRTTYini()
        End If
        If oDigi IsNot Nothing Then oDigi.InitHostForm(Me, MyInterfacenr, 0, InterfaceType)
        Form_Resize()
    End Sub

    Private Sub LoadPSKEngine()
        LOADING = True
        XMMRStatus.Enabled = False
        XMMR.Visible = False
        NumberChannels = 1
        TwoTone = False
        SetupInterfaceMenu()
        Select Case MyInterfacenr
            Case 2
                StartPSKEngine(PSKEngine2, 2)
                PSKLoaded2 = True
            Case Else
                StartPSKEngine(PSKEngine1, 1)
                PSKLoaded1 = True
        End Select
        LoadPSKini()
        Text = "DI" & MyInterfacenr & " - MMVARI"
        LOADING = False
    End Sub

    ''' <summary>
    ''' Makes the MMVARI engine window of interface nr into engine (the module's PSKEngine1 or
    ''' PSKEngine2, set before the window starts) and shows it, named "PSKEngine" and the number.
    ''' </summary>
    Private Sub StartPSKEngine(ByRef engine As PSKEngine, ByVal nr As Short)
        engine = New PSKEngine()
        engine.InitHostForm(Me, nr, nr)
        engine.Show()
        engine.myName = "PSKEngine" & nr
        engine.Name = "PSKEngine" & nr
    End Sub

    ''' <summary>
    ''' Stops whichever engine runs on this interface: MMTTY, the MMVARI window, Fldigi or the
    ''' Dxp38 TNC. Ports stay as they are; the next engine's setup opens what it needs.
    ''' </summary>
    Private Sub UnloadEngines()
        If MMTTYLoaded = 1 Then EndMMTTY(Me)
        MMTTYLoaded = 0
        XMMR.bActive = False
        XMMRStatus.Enabled = False
        Select Case MyInterfacenr
            Case 2
                If PSKLoaded2 AndAlso PSKEngine2 IsNot Nothing Then PSKEngine2.Close()
                PSKLoaded2 = False
            Case Else
                If PSKLoaded1 AndAlso PSKEngine1 IsNot Nothing Then PSKEngine1.Close()
                PSKLoaded1 = False
        End Select
        If FldigiLoaded Then UnloadFldigi()
        FldigiRXTextTimer.Enabled = False
        FldigiStatusTimer.Enabled = False
        FldigiTRXStatus.Enabled = False
        DXP38 = Nothing
    End Sub

    ''' <summary>
    ''' Switches this window to another engine: Index 0 MMTTY, 1 MMVARI, 2 Fldigi, 3 the serial
    ''' interface (the last one saved, else the configured DigitalType). For the keyers (TinyFSK,
    ''' Winkey, nanoIO, Mortty2R) Reciever 1 with Index 0 to 2 changes only the receive engine and
    ''' keeps the keyer. Fldigi (Index 2) already running here keeps running and takes the mode the
    ''' caller saved as FldigiLastUsedMode.
    ''' </summary>
    Public Sub PSKRTTYSwap(ByVal Index As Short, Optional ByVal Reciever As Short = 0)
        Try
            If Reciever = 1 AndAlso IsKeyer(InterfaceType) AndAlso Index <= 2 Then
                UnloadEngines()
                LoadTinyFSKReciever(Index)
                Exit Sub
            End If
            If Index = 2 AndAlso FldigiLoaded AndAlso InterfaceType = "Fldigi" Then
                Fldigi1.sSetModembyName(GetCYRETECSetting("FldigiLastUsedMode" & MyInterfacenr, "RTTY"))
                GetFldigiMode()
                Exit Sub
            End If
            UnloadEngines()
            Dim newType As String
            Select Case Index
                Case 0
                    newType = "MMTTY"
                Case 1
                    newType = "MMVARI"
                Case 2
                    newType = "Fldigi"
                Case Else
                    newType = GetCYRETECSetting("DILastUsedInterface" & MyInterfacenr, "Other")
                    If newType = "MMTTY" OrElse newType = "MMVARI" OrElse newType = "Fldigi" Then
                        newType = GetCYRETECSetting("DigitalType" & MyInterfacenr, "Other")
                    End If
                    If newType = "None" OrElse newType = "Soundcard" Then newType = "MMTTY"
            End Select
            SaveCYRETECSetting("DILastUsedInterface" & MyInterfacenr, newType)
            SwitchRXTXButtons("Soundcard")
            InterfaceType = newType
            LoadInterface()
            Timer2.Enabled = True
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Pauses (State "True" or "") or resumes (State "False") one receive channel. A paused
    ''' channel keeps its text still; DigitalProcessing holds new text back until it resumes.
    ''' </summary>
    Public Sub ChannelpauseRtn(ByVal Index As Integer, ByVal State As String)
        Try
            If Index < 0 OrElse Index > UBound(rtfRX) Then Exit Sub
            Dim pause As Boolean = (State <> "False")
            If MyInterfacenr = 2 Then DI2Pause(Index) = pause Else DI1Pause(Index) = pause
            If oDigi IsNot Nothing Then oDigi.pausevar(pause, Index, MyInterfacenr)
            If Channelpause(Index) IsNot Nothing Then Channelpause(Index).BackColor = If(pause, Color.Red, Color.Lime)
            If Not pause AndAlso rtfRX(Index) IsNot Nothing Then
                rtfRX(Index).SelectionStart = rtfRX(Index).TextLength
                rtfRX(Index).ScrollToCaret()
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' The number a control or menu item carries in its Tag: a receive pane's or pause strip's
    ''' channel, a menu item's choice; 0 for anything else.
    ''' </summary>
    Private Function RXIndex(ByVal sender As Object) As Integer
        Dim tag As Object = Nothing
        If TypeOf sender Is Control Then tag = CType(sender, Control).Tag
        If TypeOf sender Is ToolStripItem Then tag = CType(sender, ToolStripItem).Tag
        If tag Is Nothing Then Return 0
        Return CInt(Val(tag))
    End Function

    ''' <summary>
    ''' Where a receive pane is scrolled to, worked out from the text positions alone.
    ''' </summary>
    Private NotInheritable Class ScrollBarInfo
        ''' <summary>True when the last character lies inside the visible area.</summary>
        Public Shared Function IsAtBottom(ByVal rtb As RichTextBox) As Boolean
            If rtb Is Nothing OrElse rtb.TextLength = 0 Then Return True
            Return rtb.GetPositionFromCharIndex(rtb.TextLength - 1).Y < rtb.ClientSize.Height
        End Function

        ''' <summary>True when the bottom line shown is the last line of the text.</summary>
        Public Shared Function ReachedBottom(ByVal rtb As RichTextBox) As Boolean
            If rtb Is Nothing OrElse rtb.TextLength = 0 Then Return True
            Dim lastShown As Integer = rtb.GetCharIndexFromPosition(New Point(1, Math.Max(0, rtb.ClientSize.Height - 1)))
            Return rtb.GetLineFromCharIndex(lastShown) >= rtb.GetLineFromCharIndex(rtb.TextLength - 1)
        End Function
    End Class

    ''' <summary>
    ''' Lays the form out again, as the resize handler does; the Dxp38 TNC calls it after it shows
    ''' or hides the tuning indicator.
    ''' </summary>
    Public Sub Form_Resize()
        FrmDigital_Resize(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Builds the frames of the attached RX windows in FraContainer, one per window in use, each
    ''' with its pause strip and receive pane, side by side.
    ''' </summary>
    Private Sub SetupRXWindowcontrols()
        Dim used As Integer = If(MyInterfacenr = 2, Dig2RXWindowsUsed, Dig1RXWindowsUsed)
        used = Math.Min(used, MaxRXWindowsOpen)
        Dim w As Integer = FraContainer.Width \ Math.Max(1, used)
        For k As Integer = 0 To MaxRXWindowsOpen - 1
            Dim i As Integer = MyInterfacenr * 10 + 1 + k
            If k >= used Then
                If FraRX(i) IsNot Nothing Then FraRX(i).Visible = False
                Continue For
            End If
            If FraRX(i) Is Nothing Then
                FraRX(i) = New Panel With {.Tag = CStr(i), .BorderStyle = BorderStyle.FixedSingle}
                Channelpause(i) = New Label With {.Tag = CStr(i), .BackColor = Color.Lime}
                rtfRX(i) = New RichTextBox With {.Tag = CStr(i), .HideSelection = False, .Font = rtfRX(4).Font, .BackColor = rtfRX(4).BackColor}
                AddHandler Channelpause(i).MouseDown, AddressOf Channelpause_MouseDown
                AddHandler rtfRX(i).MouseDown, AddressOf rtfRX_MouseDown
                AddHandler rtfRX(i).MouseMove, AddressOf rtfRX_MouseMove
                AddHandler rtfRX(i).MouseUp, AddressOf rtfRX_MouseUp
                AddHandler rtfRX(i).MouseEnter, AddressOf rtfRX_MouseEnter
                AddHandler rtfRX(i).MouseLeave, AddressOf rtfRX_MouseLeave
                AddHandler rtfRX(i).DoubleClick, AddressOf rtfRX_DoubleClick
                AddHandler rtfRX(i).VScroll, AddressOf rtfRX_VScroll
                FraRX(i).Controls.Add(Channelpause(i))
                FraRX(i).Controls.Add(rtfRX(i))
                FraContainer.Controls.Add(FraRX(i))
            End If
            FraRX(i).SetBounds(k * w, 0, Math.Max(20, w - 2), Math.Max(20, FraContainer.Height - 2))
            FraRX(i).Visible = True
        Next
    End Sub

    ''' <summary>
    ''' Sends a message through this window's engine. "{TX}" in the text keys the transmitter
    ''' first and "{RX}" returns to receive after the text; both are taken out of what is sent.
    ''' msg is the caption passed to Station.SetXmit.
    ''' </summary>
    Public Sub XmitMsg(ByVal sData As String, ByVal msg As String, ByVal Index As Integer)
        Try
            Dim txOn As Boolean = InStr(1, sData, "{TX}", CompareMethod.Text) > 0
            Dim rxOff As Boolean = InStr(1, sData, "{RX}", CompareMethod.Text) > 0
            Dim text As String = Replace(Replace(sData, "{TX}", "", 1, -1, CompareMethod.Text), "{RX}", "", 1, -1, CompareMethod.Text)
            Dim port As CYRETECPort = If(MyInterfacenr = 2, DigitalPort2, DigitalPort)

            Select Case InterfaceType
                Case "MMVARI"
                    Dim engine As PSKEngine = If(MyInterfacenr = 2, PSKEngine2, PSKEngine1)
                    If engine Is Nothing Then Exit Select
                    If txOn Then
                        Station.SetXmit(True, msg)
                        xmit = True
                        engine.cmbTX_Click(msg, True)
                    End If
                    If Len(text) > 0 Then engine.SendTXString(text)
                    If rxOff Then engine.StopTX()
                Case "MMTTY"
                    If txOn Then XmitOn(msg)
                    If Len(text) > 0 Then XMMR.SendString(text)
                    If rxOff Then XmitOff()
                Case "Fldigi"
                    If Fldigi1 Is Nothing Then Exit Select
                    If txOn Then XmitOn(msg)
                    ' Fldigi wants a line feed alone at each line end.
                    If Len(text) > 0 Then Fldigi1.sAddStringtoTXBuffer(Replace(Replace(text, vbCrLf, vbLf), vbCr, vbLf))
                    If rxOff Then XmitOff()
                Case "Winkey"
                    If txOn Then XmitOn(msg)
                    If Len(text) > 0 Then
                        SetCWToSend(text)
                        CW.CWPort.sendstr(text, "RTTY", Station.ActiveRadio.PTTDelay)
                    End If
                    If rxOff Then XmitOff()
                Case "Other", "TinyFSK", "nanoIO", "Mortty2R"
                    If txOn Then XmitOn(msg)
                    If port IsNot Nothing AndAlso Len(text) > 0 Then port.CYRETECCommPort.Output = text
                    If rxOff Then XmitOff()
                Case "Dxp38"
                    If txOn Then XmitOn(msg)
                    If port IsNot Nothing AndAlso Len(text) > 0 Then port.CYRETECCommPort.Output = Encoding.ASCII.GetBytes(text)
                    If rxOff Then XmitOff()
                Case "WSJTX-JTTY"
                    If txOn Then XmitOn(msg)
                    Dim link As WSJTRadio = If(MyInterfacenr = 2, WSJTRadio2, WSJTRadio1)
                    If link IsNot Nothing AndAlso Len(text) > 0 Then link.JTTYTCPOutput(text)
                    If rxOff Then XmitOff()
            End Select
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Takes the selected call of the grab list (the top one when none is selected) into the
    ''' entry window's call field, or onto the call stack when altdown is set, and drops it from
    ''' the list.
    ''' </summary>
    Public Sub GrabCallsign(ByVal insertPressed As Boolean, Optional ByVal altdown As Boolean = False)
        Try
            Dim ew As EntryWindow = MyEntryWindow()
            If ew Is Nothing OrElse Calltext.Items.Count = 0 Then
                SetFocusMain(True)
                Exit Sub
            End If
            Dim idx As Integer = Math.Max(0, Calltext.SelectedIndex)
            Dim theCall As String = UCase(Trim(CStr(Calltext.Items(idx))))
            Calltext.Items.RemoveAt(idx)
            Calltext.SelectedIndex = ListReposition(Calltext, idx, Me)
            clicked = True
            Station.FocusWindowNr = MyInterfacenr
            If altdown Then
                ew.DigitalCallStack(theCall)
            Else
                ew.CallSign.Focus()
                ew.CallSign.Text = theCall
                If GrabSpace Then ew.CallSign_KeyPress(ew.CallSign, New KeyPressEventArgs(ChrW(Keys.Space)))
            End If
            If Not insertPressed Then SetFocusMain(True)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Public Sub TurnMTYAFCOff()
        Dim theData As Long = 4
        Dim receiver As String = InterfaceType
        If IsKeyer(InterfaceType) Then receiver = TinyFSKReciever
        Select Case receiver
            Case "MMTTY"
                If MyInterfacenr = 2 Then
                    MMTTYSwitch(1, DigitalMMTYIo.Mtyswitch2, theData)
                Else
                    MMTTYSwitch(1, DigitalMMTYIo.MTYSwitch1, theData)
                End If
            Case "Fldigi"
                If Fldigi1 IsNot Nothing Then Fldigi1.bSetAFCStatus(False)
        End Select
        AFCStatus = False
    End Sub

    ''' <summary>
    ''' Starts the wait before the next CQ of a {SCQ} cycle; the interval is the digital repeat
    ''' time in ms.
    ''' </summary>
    Public Sub SCQStart()
        SCQTimer.Interval = Math.Max(100, CInt(Val(GetCYRETECSetting("Repeat time Digi", 1800))))
        SCQTimer.Enabled = True
    End Sub

    ''' <summary>
    ''' Sets the grab list's order: 0 newest call on top, 1 newest at the bottom.
    ''' </summary>
    Public Sub mnuSortOrder_Click(ByVal Index As Short)
        GrabWindSortOrder = Index
        mnuSortOrder0.Checked = (Index = 0)
        mnuSortOrder1.Checked = (Index = 1)
        SaveCYRETECSetting("DIGrabWindSortOrder" & MyInterfacenr, Index)
    End Sub

    ''' <summary>
    ''' Turns the copy of received text into a file on or off. The file is named by interface
    ''' and UTC date in the user folder and changes at midnight UTC.
    ''' </summary>
    Private Sub mnuTextOutput1_Click()
        mnuTextOutput.Checked = Not mnuTextOutput.Checked
        SaveCYRETECSetting("DITextOutput" & MyInterfacenr, mnuTextOutput.Checked)
        If mnuTextOutput.Checked Then SetTextOutputFile()
        TextOutputDateTimer.Enabled = mnuTextOutput.Checked
    End Sub

    Private Sub SetTextOutputFile()
        Dim today As String = Format(GMTNow(), "yyyyMMdd")
        Dim fileName As String = Path.Combine(FilePathMgr.FolderPathUser, "DI" & MyInterfacenr & "_RX_" & today & ".txt")
        If MyInterfacenr = 2 Then
            DI2TextOutputDate = today
            DI2TextOutputFilename = fileName
        Else
            DI1TextOutputDate = today
            DI1TextOutputFilename = fileName
        End If
    End Sub

    ''' <summary>
    ''' Opens the digital setup window, on its macro page when a macro button was right-clicked.
    ''' </summary>
    Private Sub mnuSettings_Click()
        Try
            If SetupWindow Is Nothing OrElse SetupWindow.IsDisposed Then SetupWindow = New DigitalSetupWindow
            SetupWindow.Show()
            SetupWindow.BringToFront()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub
    Private Shared SetupWindow As DigitalSetupWindow

    Private Sub cmdTX_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdTX.MouseClick
        Try
            DIO_InterfaceVariable(MyInterfacenr)
            TXBufAlreadySent = True
            XmitMsg("{TX}" & rtfTX.Text, "", 24)
            rtfTX.Focus()
            rtfTX.SelectionStart = Len(rtfTX.Text)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub cmdAbort_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAbort.MouseClick
        Try
            DIO_InterfaceVariable(MyInterfacenr)
            XmitOff()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Public Sub ClearRx_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ClearRx.MouseDown
        mnuClrRXBuffer_Click()
        If rtfRX(6) IsNot Nothing Then rtfRX(6).Text = ""
        Timer2.Enabled = True
        SetFocusMain(True)
    End Sub

    Private Sub AppStyler_FontsChanged() Handles AppStyler.FontsChanged
        Try
            Dim f As Font = AppStyler.AdjustedFont(Name & MyInterfacenr, AppStyler.FixedFont)
            For Each box As RichTextBox In rtfRX
                If box IsNot Nothing Then box.Font = f
            Next
            rtfTX.Font = f
            normalFont = f
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Moves Fldigi's new receive text into the main pane.
    ''' </summary>
    Private Sub GetFldigiRXText()
        If Fldigi1 Is Nothing OrElse oDigi Is Nothing Then Exit Sub
        Dim rxText As String = Fldigi1.sGetRXText()
        ' Fldigi answers with this text when nothing new has arrived.
        If rxText Is Nothing OrElse rxText = "empty rx buffer!" Then Exit Sub
        For i As Integer = 1 To Len(rxText)
            oDigi.RxComData(Mid(rxText, i, 1), 4)
        Next
    End Sub

    ''' <summary>
    ''' Reads Fldigi's modem and keeps DigitalMode in step: 1 for RTTY, 2 to 5 for BPSK31 to
    ''' BPSK250; other modems leave it as it is.
    ''' </summary>
    Private Sub GetFldigiMode()
        If Fldigi1 Is Nothing Then Exit Sub
        FldigiModeName = Fldigi1.sGetModemName()
        Dim mode As Short = 0
        Select Case UCase(FldigiModeName)
            Case "RTTY"
                mode = 1
            Case "BPSK31"
                mode = 2
            Case "BPSK63"
                mode = 3
            Case "BPSK125"
                mode = 4
            Case "BPSK250"
                mode = 5
        End Select
        If mode = 0 Then Exit Sub
        If MyInterfacenr = 2 Then DigitalMode2 = mode Else DigitalMode = mode
    End Sub

    ''' <summary>
    ''' Watches Fldigi's transmit state: when it is back on receive after a transmission this
    ''' window started, the transmission is finished here.
    ''' </summary>
    Private Sub GetFldigiTRXStatus()
        If Fldigi1 Is Nothing Then Exit Sub
        If Fldigi1.sGetTRXStatus() = "rx" AndAlso XmitOnTriggered Then
            XmitOnTriggered = False
            cmdTX.BackColor = SystemColors.Control
            cmdAbort.BackColor = ColorTranslator.FromWin32(&HC000)
            If xmit Then FinishXmitOff()
        End If
    End Sub

    ''' <summary>
    ''' Stores Fldigi's window as "left/top/width/height", read back by SetFldigiWindowInformation.
    ''' </summary>
    Private Sub SaveFldigiWindowInformation()
        Dim rct As New SafeNativeMethods.RECT()
        Try
            If FldigiHwnd = 0 Then Exit Sub
            SafeNativeMethods.GetWindowRect(FldigiHwnd, rct)
            SaveCYRETECSetting("FldigiWindowInformation" & MyInterfacenr, rct.Left & "/" & rct.Top & "/" & rct.Right - rct.Left & "/" & rct.Bottom - rct.Top)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Shows in the status label whether MMTTY is connected.
    ''' </summary>
    Private Sub ShowMMTTYStatus()
        Dim state As String
        If MMTTYConnected Then
            state = "MMTTY connected"
        ElseIf XMMR.bActive Then
            state = "MMTTY starting"
        Else
            state = "MMTTY stopped"
        End If
        FigsText.Text = state
    End Sub

    ''' <summary>
    ''' Ends a Dxp38 transmission on the logger's side: the text waiting in the TX box is dropped
    ''' and the sending flags are cleared.
    ''' </summary>
    Private Sub DXP38Abort()
        rtfTX.Text = ""
        RTTYIsSending = False
        IsSending = False
        If intnum = 2 Then RTTY2isSending = False Else RTTY1isSending = False
    End Sub

    ''' <summary>
    ''' Text decoded by this interface's MMVARI engine, for one channel.
    ''' </summary>
    Public Sub PSKTextHandler(ByVal strChar As String, ByVal nIndex As Integer)
        If oDigi IsNot Nothing Then oDigi.RxComData(strChar, nIndex)
    End Sub

End Class
End Namespace
