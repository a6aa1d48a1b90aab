' Sets up one digital interface window, numbered 1 or 2 by MyInterfacenr, for RTTY work: it reads
' stored settings, picks the last-used engine or device and brings it online. InterfaceType is
' read from settings and may be remapped for soundcard setups; it then picks one branch, which
' either launches the MMTTY/2Tone engine, loads Fldigi, reopens the serial port for a TNC or FSK
' keyer (Dxp38, Other, TinyFSK, nanoIO, Mortty2R), configures Winkey FSK or starts the WSJT-X/JTDX
' helpers. Most branches write the chosen type back to DILastUsedInterface<n>, set the window
' title and mode fields, and leave a macro set name in Str. After the branch, that name picks the
' macros to load and focus goes back to the main window; branches that leave with Exit Sub skip
' both steps. Per-interface state lives in paired fields (DigitalPort/DigitalPort2,
' MMTTYLoaded1/2, DigitalMode/DigitalMode2), so each interface 2 path must touch the second member
' of each pair.
Imports System.Text.Encoding
Imports System.IO
Imports System.IO.Ports
Imports System.Net.Sockets
Imports AlleRel.Net.DigitalMMTYIo
Imports Microsoft.VisualBasic.Interaction


Namespace AlleRel.Net
Partial Public Class DigitalInterface

    ''' <summary>
    ''' Takes no parameters and works entirely from fields and stored settings. MyInterfacenr must
    ''' be 1 or 2 before the call, because any other value matches none of the per-interface cases
    ''' and leaves InterfaceType as an earlier call left it. Any exception is caught at the end and
    ''' passed to HandleError, so a failure part way through keeps the steps already applied.
    ''' </summary>
    Public Sub InitRTTYInterface()
        ' Macro set name for this interface. It stays empty unless a branch sets it, and an empty
        ' value makes the final step skip LoadMacros.
        Dim Str As String = ""
        Dim sflowcontroltemp As String = ""
        ' Counters for the loop that waits for the engine window. Both are locals that start at 0
        ' on every call, so each wait gets its full 300 tries.
        Dim HookValue As Integer = 0
        Dim HookWaitCount As Integer = 0
        ' Reused for every small numeric setting passed to the FSK and Winkey setters, not only
        ' polarity. Values reach it through CShort, so they must fit in -32768..32767.
        Dim Polarity As Int16 = 0
        Dim BaudRate As Int16

        Try
            ' A WAE contest overrides the stored scroll choice. Strings.Left returns the whole
            ' name when it is shorter than three characters, so a short name never matches.
            WindowScroll = GetCYRETECSetting("DigitalWindowScroll", "NonScrolling")
            If Strings.Left(Station.CurrentContest.Name, 3) = "WAE" Then
                WindowScroll = "Scrolling"
            End If

            TextHighlight = GetCYRETECSetting("DigitalTextHighlighting", "Foreground")
            ' Runs before any branch is chosen, so the menu is rebuilt even on paths that later
            ' return early.
            SetupInterfaceMenu()

            ' Reads this interface's device class and last-used engine, with defaults "None" and
            ' "MMVARI". No case below handles "MMVARI", so with nothing stored no engine is
            ' started, Str stays empty and no macros load.
            Select Case MyInterfacenr
                Case 1
                    sType(1) = GetCYRETECSetting("DigitalType" & MyInterfacenr, "None")
                    InterfaceType = GetCYRETECSetting("DILastUsedInterface" & MyInterfacenr, "MMVARI")

                    ' For a soundcard setup, hardware-only types fall back to MMTTY. Example:
                    ' DigitalType1 = "Soundcard" with DILastUsedInterface1 = "TinyFSK" gives
                    ' InterfaceType = "MMTTY".
                    If sType(1) = "Soundcard" Then
                        If InterfaceType = "Dxp38" Or InterfaceType = "Other" Or InterfaceType = "TinyFSK" Or InterfaceType = "nanoIO" Or InterfaceType = "Winkey" Or InterfaceType = "Mortty2R" Then
                            InterfaceType = "MMTTY"
                        End If
                    End If

                    ' Saves the current mode before any branch changes it; branches that set
                    ' DigitalMode save it again. The JTTY flag is cleared on every call, and only
                    ' the WSJTX-JTTY branch sets it back to True.
                    SaveCYRETECSetting("DigitalMode1", DigitalMode)
                    isWSJTJTTYMode1 = False
                Case 2
                    sType(2) = GetCYRETECSetting("DigitalType" & MyInterfacenr, "None")
                    InterfaceType = GetCYRETECSetting("DILastUsedInterface" & MyInterfacenr, "MMVARI")

                    If sType(2) = "Soundcard" Then
                        ' This list has no "Mortty2R", so on interface 2 a stored Mortty2R value
                        ' is kept rather than remapped to MMTTY.
                        If InterfaceType = "Dxp38" Or InterfaceType = "Other" Or InterfaceType = "TinyFSK" Or InterfaceType = "nanoIO" Or InterfaceType = "Winkey" Then
                            InterfaceType = "MMTTY"
                        End If
                    End If

                    SaveCYRETECSetting("DigitalMode2", DigitalMode2)
                    isWSJTJTTYMode2 = False
            End Select

            ' Each case starts one engine or device. An InterfaceType that matches no case goes
            ' straight to the macro step with Str still empty.
            Select Case InterfaceType
                Case "MMTTY"
                    ' ComName is cleared so a PTT port from an earlier call does not carry over.
                    ' It is filled again below only when GetMMTTYPTTPort returns a non-empty name.
                    XMMR.Visible = True
                    XMMR.VisibleMmtty = True
                    XMMR.ComName = ""

                    ' Engine-based RTTY runs in mode 1, which is saved at once for this interface.
                    Select Case MyInterfacenr
                        Case 1
                            DigitalMode = 1
                            SaveCYRETECSetting("DigitalMode1", DigitalMode)
                        Case 2
                            DigitalMode2 = 1
                            SaveCYRETECSetting("DigitalMode2", DigitalMode2)
                    End Select

                    Select Case MyInterfacenr
                        Case 1
                            MmttyPath1 = GetCYRETECSetting("MMTTYPath1", "Not Set")
                            ' If Dir returns "" (no such file) or the path was never set, MMTTY is
                            ' abandoned: the user is told, PSKRTTYSwap(1, 0) is called and the
                            ' routine returns. It then never saves an interface type, loads macros
                            ' or returns focus.
                            If (Dir(MmttyPath1) = "") Or MmttyPath1 = "Not Set" Then
                                MsgBox("MMTTY Or 2Tone could Not be found In this path: " + vbCrLf + MmttyPath1 + vbCrLf + "Please set the correct path in the Main Config Area on the Digital Tab." + vbCrLf + "MMVARI will be used in it's place.")
                                PSKRTTYSwap(1, 0)
                                Exit Sub
                            End If


                            ' Builds the target name TinyFSK.fsk on the path returned by
                            ' File_ParsePath for the configured executable.
                            Dim MMTTYPath As String = File_ParsePath(MmttyPath1)
                            MMTTYPath &= "TinyFSK.fsk"
                            ' The copy from TinyFSK1.fsk in the program's own folder runs only
                            ' when the target is missing, the path does not contain "Program
                            ' Files" and the process is elevated. A failed copy throws into the
                            ' Catch block and ends setup there.
                            If File.Exists(MMTTYPath) = False And InStr(MMTTYPath, "Program Files") = 0 And SharedCode.IsRunningAsAdmin = True Then
                                File.Copy((File_ParsePath(Application.ExecutablePath) & "TinyFSK1.fsk"), MMTTYPath)
                            End If

                            ' Appending "" turns a Nothing path into "" and leaves any other
                            ' string unchanged.
                            MmttyPath1 = MmttyPath1 & ""
                            ' CompareMethod.Text makes the 2tone.exe test ignore case. This
                            ' routine only ever sets TwoTone to True and never clears it.
                            If InStr(MmttyPath1, "2tone.exe", CompareMethod.Text) > 0 Then
                                TwoTone = True
                            End If
                            ' The PTT port name is kept for XMMR.ComName below.
                            MMTTYPTTPort1 = GetMMTTYPTTPort(1)
                            ' TypeName returns "Nothing" for a null reference, so this is a null
                            ' test on the configured port. The open serial port is closed because
                            ' the soundcard engine takes over.
                            If TypeName(CYRETECPorts.DigitalPortForDigitalInterface(1)) <> "Nothing" Then
                                If Not DigitalPort Is Nothing Then
                                    DigitalPort.ClosePort()
                                End If
                            End If
                        Case 2
                            ' Same checks as interface 1, using the interface 2 path setting.
                            MmttyPath2 = GetCYRETECSetting("MMTTYPath2", "Not Set")
                            If (Dir(MmttyPath2) = "") Or MmttyPath2 = "Not Set" Then
                                MsgBox("MMTTY or 2Tone could not be found in this path: " + vbCrLf + MmttyPath2 + vbCrLf + "Please set the correct path in the Main Config Area on the Digital Tab." + vbCrLf + "MMVARI will be used in it's place.")
                                PSKRTTYSwap(1, 0)
                                Exit Sub
                            End If

                            ' Interface 2 copies TinyFSK2.fsk as its source, but the target is
                            ' still named TinyFSK.fsk beside its own executable.
                            Dim MMTTYPath As String = File_ParsePath(MmttyPath2)
                            MMTTYPath &= "TinyFSK.fsk"
                            If File.Exists(MMTTYPath) = False And InStr(MMTTYPath, "Program Files") = 0 And SharedCode.IsRunningAsAdmin = True Then
                                File.Copy((File_ParsePath(Application.ExecutablePath) & "TinyFSK2.fsk"), MMTTYPath)
                            End If

                            MmttyPath2 = MmttyPath2 & ""
                            If InStr(MmttyPath2, "2tone.exe", CompareMethod.Text) > 0 Then
                                TwoTone = True
                            End If

                            ' Interface 2 closes DigitalPort2, not DigitalPort.
                            MMTTYPTTPort2 = GetMMTTYPTTPort(2)
                            If TypeName(CYRETECPorts.DigitalPortForDigitalInterface(2)) <> "Nothing" Then
                                If Not DigitalPort2 Is Nothing Then
                                    DigitalPort2.ClosePort()
                                End If
                            End If

                    End Select

                    ' CBool throws on a stored value that is not a boolean string, which sends
                    ' control to HandleError before the engine starts.
                    MMTTYWindow = GetCYRETECSetting("MMTTY Window Size", "Normal")
                    MMTTYOnTop = CBool(GetCYRETECSetting("MMTTY On Top", "True"))
                    GiveMMTTYHelp = CBool(GetCYRETECSetting("GiveMMTTYHelp", False))

                    ' Turns the window size setting into a command-line switch. A size that
                    ' matches no case leaves WindowType as it already was.
                    Select Case MMTTYWindow
                        Case "Normal"
                            WindowType = " -r"
                        Case "Small"
                            WindowType = " -t"
                        Case "Medium1"
                            WindowType = " -s"
                        Case "Medium2"
                            WindowType = " -u"
                    End Select

                    ' Switch added when the window is not kept on top. Example: "Small" with
                    ' MMTTYOnTop False gives " -t -a".
                    If MMTTYOnTop = False Then
                        WindowType &= " -a"
                    End If

                    Select Case MyInterfacenr
                        Case 1
                            MMTTY1Type = GetCYRETECSetting("MMTTYType1", "AFSK")


                            ' The path is wrapped in quote characters (Chr(34)) so spaces in it
                            ' survive. " -Z" is added only when the path names mmtty.exe, so a
                            ' 2Tone path gets just the window switches. Example: a Normal, on-top
                            ' mmtty.exe gives the quoted path followed by " -r -Z".
                            If InStr(MmttyPath1, "mmtty.exe", CompareMethod.Text) > 0 Then
                                XMMR.InvokeCommand = Chr(34) & MmttyPath1 & Chr(34) & WindowType & " -Z"
                            Else
                                XMMR.InvokeCommand = Chr(34) & MmttyPath1 & Chr(34) & WindowType
                            End If

                            ' An empty PTT port name leaves ComName as the "" set above.
                            If MMTTYPTTPort1 <> "" Then
                                XMMR.ComName = MMTTYPTTPort1
                            End If

                            ' MMTTYConnected is reset for the new engine. The title "RTTY Engine
                            ' 1" is the text the reverse wait loop below searches for, so the two
                            ' strings must change together.
                            MMTTYConnected = False
                            XMMR.Title = "RTTY Engine 1"
                        Case 2
                            MMTTY2Type = GetCYRETECSetting("MMTTYType2", "AFSK")
                            If InStr(MmttyPath2, "mmtty.exe", CompareMethod.Text) > 0 Then
                                XMMR.InvokeCommand = Chr(34) & MmttyPath2 & Chr(34) & WindowType & " -Z"
                            Else
                                XMMR.InvokeCommand = Chr(34) & MmttyPath2 & Chr(34) & WindowType
                            End If


                            If MMTTYPTTPort2 <> "" Then
                                XMMR.ComName = MMTTYPTTPort2
                            End If

                            MMTTYConnected = False
                            ' Must match the "RTTY Engine 2" text searched for in the interface 2
                            ' wait loop.
                            XMMR.Title = "RTTY Engine 2"

                    End Select


                    ' Activates the host control, refreshes the status display, resets the retry
                    ' count and posts message 0 with the control's own window handle.
                    XMMR.bActive = True

                    ShowMMTTYStatus()
                    MMTTYRetryCount = 0
                    XMMR.PostMmttyMessage(0, XMMR.hwnd)

                    Select Case MyInterfacenr
                        Case 1
                            ' Marks the engine as loaded for this interface. AFC setup runs only
                            ' for mmtty.exe, so 2Tone skips it.
                            MMTTYLoaded1 = 1
                            If InStr(MmttyPath1, "mmtty.exe", CompareMethod.Text) > 0 Then
                                MMTTYAFCSetup(MyInterfacenr)
                            End If
                        Case 2
                            MMTTYLoaded2 = 1
                            If InStr(MmttyPath2, "mmtty.exe", CompareMethod.Text) > 0 Then
                                MMTTYAFCSetup(MyInterfacenr)
                            End If
                    End Select

                    ' With help turned on, the same message is posted a second time.
                    If GiveMMTTYHelp = True Then
                        XMMR.PostMmttyMessage(0, XMMR.hwnd)
                    End If

                    ' Storing "MMTTY" here makes the next call start the engine again.
                    InterfaceType = "MMTTY"
                    SaveCYRETECSetting("DILastUsedInterface" & MyInterfacenr, InterfaceType)

                    Str = "SoundcardRTTY"

                    ' The reverse setting is applied only when ReverseOn<n> is set: the code waits
                    ' for the engine window, then turns reverse off, pauses 2 s and turns it back
                    ' on.
                    Select Case MyInterfacenr
                        Case 1
                            If InterfaceType = "MMTTY" Then
                                ' InterfaceType was set to "MMTTY" just above, so only ReverseOn1
                                ' decides whether this block runs.
                                If ReverseOn1 = True Then
                                    ' This loop runs until a window whose title contains the
                                    ' searched text exists, for up to about 30 seconds. HookValue
                                    ' starts at 0, so it always searches at least once.
                                    ' Application.DoEvents keeps the form responsive while it waits.
                                    Do While HookValue = 0 AndAlso HookWaitCount < 300
                                        ' A 2Tone engine is found by a different title text than
                                        ' an MMTTY engine.
                                        If TwoTone = True Then
                                            HookValue = FindWindowContaining("DI1 XX1XX 2Tone", False)
                                        Else
                                            HookValue = FindWindowContaining("RTTY Engine 1", False)
                                        End If
                                        Application.DoEvents()
                                        sSleep(100)
                                        HookWaitCount += 1
                                    Loop
                                    ' Runs once the loop ends, whether the window turned up or the
                                    ' 300 tries of 100 ms ran out.
                                    TurnMTYRevOff()
                                    sSleep(2000)
                                    TurnMTYRevOn()
                                End If
                            End If
                        Case 2
                            If InterfaceType = "MMTTY" Then
                                If ReverseOn2 = True Then
                                    ' Same wait as for interface 1, searching for the DI2 2Tone
                                    ' title or "RTTY Engine 2". Only one interface case runs per
                                    ' call, so the counters still start at 0 here.
                                    Do While HookValue = 0 AndAlso HookWaitCount < 300
                                        If TwoTone = True Then
                                            HookValue = FindWindowContaining("DI2 XX1XX 2Tone", False)
                                        Else
                                            HookValue = FindWindowContaining("RTTY Engine 2", False)
                                        End If
                                        Application.DoEvents()
                                        sSleep(100)
                                        HookWaitCount += 1
                                    Loop
                                    TurnMTYRevOff()
                                    sSleep(2000)
                                    TurnMTYRevOn()
                                End If
                            End If
                    End Select
                    ' Gives a title such as "DI1 RTTY Mode - MMTTY".
                    Me.Text = "DI" & MyInterfacenr & " RTTY Mode - " & InterfaceType
                    ' The status timer ticks every 10000 ms, that is every 10 s.
                    XMMRStatus.Interval = 10000
                    XMMRStatus.Enabled = True
                    Timer2.Enabled = True
                Case "Fldigi"
                    ' A second call while Fldigi is already loaded returns at once, leaving the
                    ' macro set, title and focus as they were.
                    If FldigiLoaded Then
                        Exit Sub
                    End If

                    ' Closes this interface's serial port and marks MMTTY as not loaded before
                    ' Fldigi is started.
                    Select Case MyInterfacenr
                        Case 1
                            If TypeName(CYRETECPorts.DigitalPortForDigitalInterface(1)) <> "Nothing" Then
                                If Not DigitalPort Is Nothing Then
                                    DigitalPort.ClosePort()
                                End If
                            End If
                            MMTTYLoaded1 = 0

                        Case 2
                            If TypeName(CYRETECPorts.DigitalPortForDigitalInterface(2)) <> "Nothing" Then
                                If Not DigitalPort2 Is Nothing Then
                                    DigitalPort2.ClosePort()
                                End If
                            End If

                            MMTTYLoaded2 = 0
                    End Select

                    LoadFldigi()

                    Me.Text = "DI" & MyInterfacenr & " RTTY Mode - " & InterfaceType
                    Str = "SoundcardRTTY"

                    FldigiRevCtrl.Visible = True
                    FldigiRevCtrl.Text = "Rev"

                    ' The reverse state is one setting shared by both interfaces. It is pushed to
                    ' Fldigi1 only when that object exists, and the button color (ForestGreen for
                    ' on, the system control color for off) follows the stored flag.
                    FldigiRev = CBool(GetCYRETECSetting("FldigiRevStatus", False))
                    If Not Fldigi1 Is Nothing Then
                        If FldigiRev = False Then
                            FldigiRevCtrl.BackColor = SystemColors.Control
                            Fldigi1.bSetReverseStatus(False)
                        Else
                            FldigiRevCtrl.BackColor = Color.ForestGreen
                            Fldigi1.bSetReverseStatus(True)
                        End If
                    End If

                    ToolTip.SetToolTip((FldigiRevCtrl), "Turns Reverse Off and On in Fldigi")

                    ' After the window information is set, two timers poll Fldigi for received
                    ' text and status.
                    SetFldigiWindowInformation()

                    FldigiRXTextTimer.Enabled = True
                    FldigiStatusTimer.Enabled = True

                Case "Dxp38"
                    ' A new Dxp38TNC is created and bound to this form before the port check, so
                    ' it exists even when setup stops for a missing port.
                    DXP38 = New Dxp38TNC
                    DXP38.InitHostForm(Me, MyInterfacenr)
                    If MyInterfacenr = 1 Then
                        ' Exit Select leaves only the interface Select, so the macro step still
                        ' runs. Str is still "" at this point, so no macros load, but focus is
                        ' still returned.
                        If TypeName(CYRETECPorts.DigitalPortForDigitalInterface(1)) = "Nothing" Then
                            MsgBox("You need a Digital port configured for use with a TNC", MsgBoxStyle.Critical)
                            Exit Select
                        End If
                    End If

                    If MyInterfacenr = 2 Then
                        If TypeName(CYRETECPorts.DigitalPortForDigitalInterface(2)) = "Nothing" Then
                            MsgBox("You need a Digital port configured for use with a TNC", MsgBoxStyle.Critical)
                            Exit Select
                        End If
                    End If

                    ' The port is closed, reconfigured and reopened, and opening comes last so
                    ' every setting is in place first.
                    Select Case MyInterfacenr
                        Case 1
                            If TypeName(CYRETECPorts.DigitalPortForDigitalInterface(1)) <> "Nothing" Then
                                If Not DigitalPort Is Nothing Then
                                    DigitalPort.ClosePort()

                                    With DigitalPort
                                        ' The settings string is built from four per-interface
                                        ' values. With every default it is "9600,N,8,1".
                                        .CYRETECCommPort.Settings = GetCYRETECSetting("DigitalBaud Rate" & MyInterfacenr, "9600") + "," + GetCYRETECSetting("DigitalParity" & MyInterfacenr, "N") + "," + GetCYRETECSetting("DigitalDataBits" & MyInterfacenr, "8") + "," + GetCYRETECSetting("DigitalStopBits" & MyInterfacenr, "1")
                                        .CYRETECCommPort.RThreshold = 1
                                        ' This device reads in binary input mode; the Other,
                                        ' TinyFSK, nanoIO and Mortty2R paths use text mode.
                                        .CYRETECCommPort.InputMode = InputModeEnum.comInputModeBinary
                                        ' The flow control name maps to a handshaking code from 0
                                        ' to 3. A name not listed leaves the port's previous
                                        ' handshaking value in place.
                                        sflowcontroltemp = GetCYRETECSetting("DigitalFlowControl" & MyInterfacenr, "None")
                                        Select Case sflowcontroltemp
                                            Case "None"
                                                .CYRETECCommPort.Handshaking = 0
                                            Case "Xon/Xoff"
                                                .CYRETECCommPort.Handshaking = 1
                                            Case "RTS"
                                                .CYRETECCommPort.Handshaking = 2
                                            Case "Xon/RTS"
                                                .CYRETECCommPort.Handshaking = 3
                                        End Select

                                        .CYRETECCommPort.PortOpen = True
                                    End With
                                End If
                            End If

                            ' Device-keyed RTTY also uses mode 1, and MMTTY is marked not loaded
                            ' for this interface.
                            MMTTYLoaded1 = 0
                            DigitalMode = 1
                            SaveCYRETECSetting("DigitalMode1", DigitalMode)

                        Case 2
                            ' Interface 2 uses DigitalPort2 and, because MyInterfacenr is 2, the
                            ' "2"-suffixed port settings.
                            If TypeName(CYRETECPorts.DigitalPortForDigitalInterface(2)) <> "Nothing" Then
                                If Not DigitalPort2 Is Nothing Then
                                    DigitalPort2.ClosePort()
                                    With DigitalPort2
                                        .CYRETECCommPort.Settings = GetCYRETECSetting("DigitalBaud Rate" & MyInterfacenr, "9600") + "," + GetCYRETECSetting("DigitalParity" & MyInterfacenr, "N") + "," + GetCYRETECSetting("DigitalDataBits" & MyInterfacenr, "8") + "," + GetCYRETECSetting("DigitalStopBits" & MyInterfacenr, "1")
                                        .CYRETECCommPort.RThreshold = 1
                                        .CYRETECCommPort.InputMode = InputModeEnum.comInputModeBinary

                                        sflowcontroltemp = GetCYRETECSetting("DigitalFlowControl" & MyInterfacenr, "None")
                                        Select Case sflowcontroltemp
                                            Case "None"
                                                .CYRETECCommPort.Handshaking = 0
                                            Case "Xon/Xoff"
                                                .CYRETECCommPort.Handshaking = 1
                                            Case "RTS"
                                                .CYRETECCommPort.Handshaking = 2
                                            Case "Xon/RTS"
                                                .CYRETECCommPort.Handshaking = 3
                                        End Select

                                        .CYRETECCommPort.PortOpen = True

                                    End With
                                End If
                            End If

                            MMTTYLoaded2 = 0
                            DigitalMode2 = 1
                            SaveCYRETECSetting("DigitalMode2", DigitalMode2)
                    End Select

                    ' The type is saved before the device is initialised, so the choice is kept
                    ' even if InitializeDXP38 or LoadRTTYini throws. Str "Dxp38" selects the macro
                    ' set.
                    InterfaceType = "Dxp38"
                    SaveCYRETECSetting("DILastUsedInterface" & MyInterfacenr, InterfaceType)
                    Me.Text = "DI" & MyInterfacenr & " RTTY Mode - " & InterfaceType
                    Str = "Dxp38"
                    DXP38.InitializeDXP38()
                    LoadRTTYini()

                Case "Other"
                    ' Unlike Dxp38, a missing port still records "Other", sets the title and sets
                    ' Str, so macros still load after the Exit Select.
                    If MyInterfacenr = 1 Then
                        If TypeName(CYRETECPorts.DigitalPortForDigitalInterface(1)) = "Nothing" Then
                            MsgBox("You need a Digital port configured for use with a TNC", MsgBoxStyle.Critical)
                            MMTTYLoaded1 = 0
                            InterfaceType = "Other"
                            SaveCYRETECSetting("DILastUsedInterface" & MyInterfacenr, InterfaceType)
                            ' This title shows the device class from sType rather than
                            ' InterfaceType.
                            Me.Text = "DI" & MyInterfacenr & " RTTY Mode - " & sType(MyInterfacenr)
                            Str = "Other"
                            Exit Select
                        End If
                    End If

                    If MyInterfacenr = 2 Then
                        If TypeName(CYRETECPorts.DigitalPortForDigitalInterface(2)) = "Nothing" Then
                            MsgBox("You need a Digital port configured for use with a TNC", MsgBoxStyle.Critical)
                            MMTTYLoaded2 = 0
                            InterfaceType = "Other"
                            SaveCYRETECSetting("DILastUsedInterface" & MyInterfacenr, InterfaceType)
                            Me.Text = "DI" & MyInterfacenr & " RTTY Mode - " & sType(MyInterfacenr)
                            Str = "Other"
                            Exit Select
                        End If
                    End If

                    Select Case MyInterfacenr
                        Case 1
                            If TypeName(CYRETECPorts.DigitalPortForDigitalInterface(1)) <> "Nothing" Then
                                If Not DigitalPort Is Nothing Then
                                    DigitalPort.ClosePort()
                                    With DigitalPort
                                        .CYRETECCommPort.Settings = GetCYRETECSetting("DigitalBaud Rate" & MyInterfacenr, "9600") + "," + GetCYRETECSetting("DigitalParity" & MyInterfacenr, "N") + "," + GetCYRETECSetting("DigitalDataBits" & MyInterfacenr, "8") + "," + GetCYRETECSetting("DigitalStopBits" & MyInterfacenr, "1")
                                        .CYRETECCommPort.RThreshold = 1
                                        ' Same port setup as Dxp38, but in text input mode.
                                        .CYRETECCommPort.InputMode = InputModeEnum.comInputModeText

                                        sflowcontroltemp = GetCYRETECSetting("DigitalFlowControl" & MyInterfacenr, "None")
                                        Select Case sflowcontroltemp
                                            Case "None"
                                                .CYRETECCommPort.Handshaking = 0
                                            Case "Xon/Xoff"
                                                .CYRETECCommPort.Handshaking = 1
                                            Case "RTS"
                                                .CYRETECCommPort.Handshaking = 2
                                            Case "Xon/RTS"
                                                .CYRETECCommPort.Handshaking = 3
                                        End Select

                                        .CYRETECCommPort.PortOpen = True

                                    End With
                                End If
                            End If

                            MMTTYLoaded1 = 0

                            DigitalMode = 1
                            SaveCYRETECSetting("DigitalMode1", DigitalMode)

                        Case 2
                            If TypeName(CYRETECPorts.DigitalPortForDigitalInterface(2)) <> "Nothing" Then
                                If Not DigitalPort2 Is Nothing Then
                                    DigitalPort2.ClosePort()
                                    With DigitalPort2
                                        .CYRETECCommPort.Settings = GetCYRETECSetting("DigitalBaud Rate" & MyInterfacenr, "9600") + "," + GetCYRETECSetting("DigitalParity" & MyInterfacenr, "N") + "," + GetCYRETECSetting("DigitalDataBits" & MyInterfacenr, "8") + "," + GetCYRETECSetting("DigitalStopBits" & MyInterfacenr, "1")
                                        .CYRETECCommPort.RThreshold = 1
                                        .CYRETECCommPort.InputMode = InputModeEnum.comInputModeText

                                        sflowcontroltemp = GetCYRETECSetting("DigitalFlowControl" & MyInterfacenr, "None")
                                        Select Case sflowcontroltemp
                                            Case "None"
                                                .CYRETECCommPort.Handshaking = 0
                                            Case "Xon/Xoff"
                                                .CYRETECCommPort.Handshaking = 1
                                            Case "RTS"
                                                .CYRETECCommPort.Handshaking = 2
                                            Case "Xon/RTS"
                                                .CYRETECCommPort.Handshaking = 3

                                        End Select

                                        .CYRETECCommPort.PortOpen = True
                                    End With
                                End If
                            End If

                            MMTTYLoaded2 = 0


                            DigitalMode2 = 1
                            SaveCYRETECSetting("DigitalMode2", DigitalMode2)
                    End Select

                    InterfaceType = "Other"
                    SaveCYRETECSetting("DILastUsedInterface" & MyInterfacenr, InterfaceType)
                    Me.Text = "DI" & MyInterfacenr & " RTTY Mode - " & sType(MyInterfacenr)
                    Str = "Other"

                Case "TinyFSK"

                    ' The receiving engine comes from the TinyFSKReciever setting: index 0 for
                    ' MMTTY, 1 for MMVARI, 2 for Fldigi. An unlisted value loads none and keeps
                    ' the earlier TinyFSKReciever. TinyFSK, nanoIO, Winkey and Mortty2R all read
                    ' this same key.
                    Select Case GetCYRETECSetting("TinyFSKReciever", "MMTTY")
                        Case "MMTTY"
                            TinyFSKReciever = "MMTTY"
                            LoadTinyFSKReciever(0)
                        Case "MMVARI"
                            TinyFSKReciever = "MMVARI"
                            LoadTinyFSKReciever(1)
                        Case "Fldigi"
                            TinyFSKReciever = "Fldigi"
                            LoadTinyFSKReciever(2)
                    End Select
                    ' Timer2 is enabled before the port check, so it runs even when setup stops
                    ' for a missing port.
                    Timer2.Enabled = True
                    If MyInterfacenr = 1 Then
                        ' With no port, the interface is still marked loaded and the main entry
                        ' window's dots are reset. Exit Select also jumps past the polarity and
                        ' baud rate settings.
                        If TypeName(CYRETECPorts.DigitalPortForDigitalInterface(1)) = "Nothing" Then
                            MsgBox("You need a Digital port configured for use with a TNC", MsgBoxStyle.Critical)
                            MMTTYLoaded1 = 1
                            InterfaceType = "TinyFSK"
                            SaveCYRETECSetting("DILastUsedInterface" & MyInterfacenr, InterfaceType)
                            Me.Text = "DI" & MyInterfacenr & " RTTY Mode - " & sType(MyInterfacenr)
                            Str = "Other"
                            MainEntryWindow.SetDotColors(False)
                            Exit Select
                        End If
                    End If

                    ' In SO2R with interface 1 on Mortty2R and interface 2 on TinyFSK, interface 2
                    ' opens no port of its own. It only records its type, title and Str and resets
                    ' the SO2R window's dots.
                    If MyInterfacenr = 2 And sType(1) = "Mortty2R" And sType(2) = "TinyFSK" And IsSO2R Then
                        InterfaceType = "TinyFSK"
                        SaveCYRETECSetting("DILastUsedInterface" & MyInterfacenr, InterfaceType)
                        Me.Text = "DI" & MyInterfacenr & " RTTY Mode - " & sType(MyInterfacenr)
                        Str = "Other"
                        SO2RWindow.SetDotColors(False)
                        Exit Select
                    End If

                    If MyInterfacenr = 2 Then
                        ' In SO2V, interface 2 needs no port of its own, so the missing-port error
                        ' is shown only outside SO2V.
                        If TypeName(CYRETECPorts.DigitalPortForDigitalInterface(2)) = "Nothing" And IsSO2V = False Then
                            MsgBox("You need a Digital port configured for use with a TNC", MsgBoxStyle.Critical)
                            MMTTYLoaded2 = 1
                            InterfaceType = "TinyFSK"
                            SaveCYRETECSetting("DILastUsedInterface" & MyInterfacenr, InterfaceType)
                            Me.Text = "DI" & MyInterfacenr & " RTTY Mode - " & sType(MyInterfacenr)
                            Str = "Other"
                            SO2RWindow.SetDotColors(False)
                            Exit Select
                        End If
                    End If

                    ' With a port present, the interface is marked loaded and switched to mode 1
                    ' after the port is reopened.
                    Select Case MyInterfacenr
                        Case 1
                            If TypeName(CYRETECPorts.DigitalPortForDigitalInterface(1)) <> "Nothing" Then
                                If Not DigitalPort Is Nothing Then
                                    DigitalPort.ClosePort()
                                    With DigitalPort
                                        .CYRETECCommPort.Settings = GetCYRETECSetting("DigitalBaud Rate" & MyInterfacenr, "9600") + "," + GetCYRETECSetting("DigitalParity" & MyInterfacenr, "N") + "," + GetCYRETECSetting("DigitalDataBits" & MyInterfacenr, "8") + "," + GetCYRETECSetting("DigitalStopBits" & MyInterfacenr, "1")
                                        .CYRETECCommPort.RThreshold = 1
                                        .CYRETECCommPort.InputMode = InputModeEnum.comInputModeText

                                        sflowcontroltemp = GetCYRETECSetting("DigitalFlowControl" & MyInterfacenr, "None")
                                        Select Case sflowcontroltemp
                                            Case "None"
                                                .CYRETECCommPort.Handshaking = 0
                                            Case "Xon/Xoff"
                                                .CYRETECCommPort.Handshaking = 1
                                            Case "RTS"
                                                .CYRETECCommPort.Handshaking = 2
                                            Case "Xon/RTS"
                                                .CYRETECCommPort.Handshaking = 3
                                        End Select

                                        .CYRETECCommPort.PortOpen = True
                                    End With
                                End If
                            End If

                            MMTTYLoaded1 = 1

                            DigitalMode = 1
                            SaveCYRETECSetting("DigitalMode1", DigitalMode)

                        Case 2
                            ' In SO2V, interface 2 depends on interface 1's port: it is marked
                            ' loaded only when that port is configured, and DigitalPort2 is left
                            ' alone.
                            If IsSO2V Then
                                If IsSO2V Then
                                    If TypeName(CYRETECPorts.DigitalPortForDigitalInterface(1)) <> "Nothing" Then
                                        MMTTYLoaded2 = 1
                                        DigitalMode2 = 1
                                        SaveCYRETECSetting("DigitalMode2", DigitalMode2)
                                    End If
                                End If

                            Else
                                If TypeName(CYRETECPorts.DigitalPortForDigitalInterface(2)) <> "Nothing" Then
                                    If Not DigitalPort2 Is Nothing Then
                                        DigitalPort2.ClosePort()
                                        With DigitalPort2
                                            .CYRETECCommPort.Settings = GetCYRETECSetting("DigitalBaud Rate" & MyInterfacenr, "9600") + "," + GetCYRETECSetting("DigitalParity" & MyInterfacenr, "N") + "," + GetCYRETECSetting("DigitalDataBits" & MyInterfacenr, "8") + "," + GetCYRETECSetting("DigitalStopBits" & MyInterfacenr, "1")
                                            .CYRETECCommPort.RThreshold = 1
                                            .CYRETECCommPort.InputMode = InputModeEnum.comInputModeText

                                            sflowcontroltemp = GetCYRETECSetting("DigitalFlowControl" & MyInterfacenr, "None")
                                            Select Case sflowcontroltemp
                                                Case "None"
                                                    .CYRETECCommPort.Handshaking = 0
                                                Case "Xon/Xoff"
                                                    .CYRETECCommPort.Handshaking = 1
                                                Case "RTS"
                                                    .CYRETECCommPort.Handshaking = 2
                                                Case "Xon/RTS"
                                                    .CYRETECCommPort.Handshaking = 3
                                            End Select

                                            .CYRETECCommPort.PortOpen = True
                                        End With
                                    End If
                                End If

                                MMTTYLoaded2 = 1
                                DigitalMode2 = 1
                                SaveCYRETECSetting("DigitalMode2", DigitalMode2)
                            End If
                    End Select

                    ' Val reads the leading number and CShort rounds it to Int16. Examples: "1"
                    ' gives 1, text gives 0, "45.45" gives 45, and "40000" overflows into
                    ' HandleError. InterfaceType goes with each value so the setter knows which
                    ' device it is for.
                    Polarity = CShort(Val(GetCYRETECSetting("TinyFSKPolarity" & MyInterfacenr, 0)))
                    SetFSKPolarity(InterfaceType, Polarity)

                    BaudRate = CShort(Val(GetCYRETECSetting("TinyFSKBaudRate" & MyInterfacenr, 0)))
                    SetFSKBaudRate(InterfaceType, BaudRate)

                    ' This point is reached only on the full setup path; the early exits saved the
                    ' same type themselves.
                    InterfaceType = "TinyFSK"
                    SaveCYRETECSetting("DILastUsedInterface" & MyInterfacenr, InterfaceType)
                    Me.Text = "DI" & MyInterfacenr & " RTTY Mode - " & sType(MyInterfacenr)
                    Str = "Other"

                Case "nanoIO"

                    ' Same receiver choice as TinyFSK. nanoIO has no SO2R special case and does
                    ' not reset any dots.
                    Select Case GetCYRETECSetting("TinyFSKReciever", "MMTTY")
                        Case "MMTTY"
                            TinyFSKReciever = "MMTTY"
                            LoadTinyFSKReciever(0)
                        Case "MMVARI"
                            TinyFSKReciever = "MMVARI"
                            LoadTinyFSKReciever(1)
                        Case "Fldigi"
                            TinyFSKReciever = "Fldigi"
                            LoadTinyFSKReciever(2)
                    End Select

                    Timer2.Enabled = True
                    If MyInterfacenr = 1 Then
                        If TypeName(CYRETECPorts.DigitalPortForDigitalInterface(1)) = "Nothing" Then
                            MsgBox("You need a Digital port configured for use with a TNC", MsgBoxStyle.Critical)
                            MMTTYLoaded1 = 1
                            InterfaceType = "nanoIO"
                            SaveCYRETECSetting("DILastUsedInterface" & MyInterfacenr, InterfaceType)
                            Me.Text = "DI" & MyInterfacenr & " RTTY Mode - " & sType(MyInterfacenr)
                            Str = "Other"
                            Exit Select
                        End If
                    End If

                    If MyInterfacenr = 2 Then
                        ' The same SO2V exemption applies to the missing-port check for interface
                        ' 2.
                        If TypeName(CYRETECPorts.DigitalPortForDigitalInterface(2)) = "Nothing" And IsSO2V = False Then
                            MsgBox("You need a Digital port configured for use with a TNC", MsgBoxStyle.Critical)
                            MMTTYLoaded2 = 1
                            InterfaceType = "nanoIO"
                            SaveCYRETECSetting("DILastUsedInterface" & MyInterfacenr, InterfaceType)
                            Me.Text = "DI" & MyInterfacenr & " RTTY Mode - " & sType(MyInterfacenr)
                            Str = "Other"
                            Exit Select
                        End If
                    End If

                    Select Case MyInterfacenr
                        Case 1
                            If TypeName(CYRETECPorts.DigitalPortForDigitalInterface(1)) <> "Nothing" Then
                                If Not DigitalPort Is Nothing Then
                                    DigitalPort.ClosePort()
                                    With DigitalPort
                                        .CYRETECCommPort.Settings = GetCYRETECSetting("DigitalBaud Rate" & MyInterfacenr, "9600") + "," + GetCYRETECSetting("DigitalParity" & MyInterfacenr, "N") + "," + GetCYRETECSetting("DigitalDataBits" & MyInterfacenr, "8") + "," + GetCYRETECSetting("DigitalStopBits" & MyInterfacenr, "1")
                                        .CYRETECCommPort.RThreshold = 1
                                        .CYRETECCommPort.InputMode = InputModeEnum.comInputModeText

                                        sflowcontroltemp = GetCYRETECSetting("DigitalFlowControl" & MyInterfacenr, "None")
                                        Select Case sflowcontroltemp
                                            Case "None"
                                                .CYRETECCommPort.Handshaking = 0
                                            Case "Xon/Xoff"
                                                .CYRETECCommPort.Handshaking = 1
                                            Case "RTS"
                                                .CYRETECCommPort.Handshaking = 2
                                            Case "Xon/RTS"
                                                .CYRETECCommPort.Handshaking = 3
                                        End Select

                                        .CYRETECCommPort.PortOpen = True
                                    End With
                                End If
                            End If

                            ' Once the port is configured, the fixed command "~F" followed by a
                            ' carriage return is written to the device.
                            DigitalPort.CYRETECCommPort.Output = "~F" + vbCr

                            MMTTYLoaded1 = 1
                            DigitalMode = 1
                            SaveCYRETECSetting("DigitalMode1", DigitalMode)

                        Case 2
                            If IsSO2V Then
                                If IsSO2V Then
                                    If TypeName(CYRETECPorts.DigitalPortForDigitalInterface(1)) <> "Nothing" Then
                                        MMTTYLoaded2 = 1
                                        DigitalMode2 = 1
                                        SaveCYRETECSetting("DigitalMode2", DigitalMode2)
                                    End If
                                End If
                            Else
                                If TypeName(CYRETECPorts.DigitalPortForDigitalInterface(2)) <> "Nothing" Then
                                    If Not DigitalPort2 Is Nothing Then
                                        DigitalPort2.ClosePort()
                                        With DigitalPort2
                                            .CYRETECCommPort.Settings = GetCYRETECSetting("DigitalBaud Rate" & MyInterfacenr, "9600") + "," + GetCYRETECSetting("DigitalParity" & MyInterfacenr, "N") + "," + GetCYRETECSetting("DigitalDataBits" & MyInterfacenr, "8") + "," + GetCYRETECSetting("DigitalStopBits" & MyInterfacenr, "1")
                                            .CYRETECCommPort.RThreshold = 1
                                            .CYRETECCommPort.InputMode = InputModeEnum.comInputModeText

                                            sflowcontroltemp = GetCYRETECSetting("DigitalFlowControl" & MyInterfacenr, "None")
                                            Select Case sflowcontroltemp
                                                Case "None"
                                                    .CYRETECCommPort.Handshaking = 0
                                                Case "Xon/Xoff"
                                                    .CYRETECCommPort.Handshaking = 1
                                                Case "RTS"
                                                    .CYRETECCommPort.Handshaking = 2
                                                Case "Xon/RTS"
                                                    .CYRETECCommPort.Handshaking = 3
                                            End Select

                                            .CYRETECCommPort.PortOpen = True
                                        End With
                                    End If
                                End If

                                ' The interface 2 port receives the same command.
                                DigitalPort2.CYRETECCommPort.Output = "~F" + vbCr

                                MMTTYLoaded2 = 1

                                DigitalMode2 = 1
                                SaveCYRETECSetting("DigitalMode2", DigitalMode2)
                            End If
                    End Select

                    Polarity = CShort(Val(GetCYRETECSetting("TinyFSKPolarity" & MyInterfacenr, 0)))
                    SetFSKPolarity(InterfaceType, Polarity)

                    BaudRate = CShort(Val(GetCYRETECSetting("TinyFSKBaudRate" & MyInterfacenr, 0)))
                    SetFSKBaudRate(InterfaceType, BaudRate)

                    InterfaceType = "nanoIO"
                    SaveCYRETECSetting("DILastUsedInterface" & MyInterfacenr, InterfaceType)
                    Me.Text = "DI" & MyInterfacenr & " RTTY Mode - " & sType(MyInterfacenr)
                    Str = "Other"

                Case "Winkey"
                    ' Both keyers' RTTY flags are read whichever interface is being set up. If
                    ' both are off, the user is told and the routine returns with no macro change.
                    Winkey1RTTYEnabled = CBool(GetCYRETECSetting("Winkey1RTTYEnabled", False))
                    Winkey2RTTYEnabled = CBool(GetCYRETECSetting("Winkey2RTTYEnabled", False))

                    If Winkey1RTTYEnabled = False And Winkey2RTTYEnabled = False Then
                        MsgBox("You do not have Winkey RTTY enabled on the Winkey configuration tab of the Main Config area.", , "Error mesage")
                        Exit Sub

                    End If

                    ' The flags are stored by keyer number for use elsewhere.
                    UsingWinkeyRTTY(1) = Winkey1RTTYEnabled
                    UsingWinkeyRTTY(2) = Winkey2RTTYEnabled

                    Select Case GetCYRETECSetting("TinyFSKReciever", "MMTTY")
                        Case "MMTTY"
                            TinyFSKReciever = "MMTTY"
                            LoadTinyFSKReciever(0)
                        Case "MMVARI"
                            TinyFSKReciever = "MMVARI"
                            LoadTinyFSKReciever(1)
                        Case "Fldigi"
                            TinyFSKReciever = "Fldigi"
                            LoadTinyFSKReciever(2)
                    End Select

                    ' Set before the per-interface block, so the polarity and baud rate setters
                    ' below receive "Winkey".
                    InterfaceType = "Winkey"

                    Timer2.Enabled = True
                    Select Case MyInterfacenr
                        Case 1
                            ' Takes the first four characters of the stored port name, default
                            ' "KEY1". Interface 1 matches on the three-letter prefix, so "KEY1"
                            ' and "KEY2" both set IsWinkeyFSKToPTT False, and "PTT" names set it
                            ' True. Any other prefix leaves it unchanged.
                            Winkey1RTTYPort = Strings.Left(GetCYRETECSetting("Winkey1RTTYPort", "KEY1"), 4)
                            If Winkey1RTTYEnabled = True Then
                                CWPort.IsWinkeyRTTYEnabled = False  'to clear out the Winkey buffer
                                If Strings.Left(Winkey1RTTYPort, 3) = "KEY" Then
                                    CWPort.IsWinkeyFSKToPTT = False
                                ElseIf Strings.Left(Winkey1RTTYPort, 3) = "PTT" Then
                                    CWPort.IsWinkeyFSKToPTT = True
                                End If
                                ' The TX monitor is turned on before RTTY is enabled again and the
                                ' port is assigned.
                                CWPort.IsWinkeyTxMonitorEnabled = True
                                CWPort.IsWinkeyRTTYEnabled = True
                                CWPort.WinkeyRTTYPort = Winkey1RTTYPort
                            End If

                            MMTTYLoaded1 = 1
                            DigitalMode = 1
                            SaveCYRETECSetting("DigitalMode1", DigitalMode)
                        Case 2
                            ' Interface 2 needs the whole name "KEY2" or "PTT2". The default
                            ' "KEY1" matches neither, so IsWinkeyFSKToPTT stays as it was.
                            Winkey2RTTYPort = Strings.Left(GetCYRETECSetting("Winkey2RTTYPort", "KEY1"), 4)
                            If Winkey2RTTYEnabled = True Then
                                CWPort.IsWinkeyRTTYEnabled = False  'to clear out the Winkey buffer
                                If Winkey2RTTYPort = "KEY2" Then
                                    CWPort.IsWinkeyFSKToPTT = False
                                ElseIf Winkey2RTTYPort = "PTT2" Then
                                    CWPort.IsWinkeyFSKToPTT = True
                                End If
                                CWPort.IsWinkeyTxMonitorEnabled = True
                                CWPort.IsWinkeyRTTYEnabled = True
                                CWPort.WinkeyRTTYPort = Winkey2RTTYPort
                            End If

                            MMTTYLoaded2 = 1

                            DigitalMode2 = 1
                            SaveCYRETECSetting("DigitalMode2", DigitalMode2)
                    End Select

                    ' The Polarity local is reused for four settings in turn: diddle, UOS, auto CR
                    ' and FSK polarity. Each is read with default 0 and sent to its own setter.
                    Polarity = CShort(Val(GetCYRETECSetting("WinkeyDiddle" & MyInterfacenr, 0)))
                    SetWinkeyDiddle(Polarity)


                    Polarity = CShort(Val(GetCYRETECSetting("WinkeyUOS" & MyInterfacenr, 0)))
                    SetWinkeyUOS(Polarity)

                    Polarity = CShort(Val(GetCYRETECSetting("WinkeyAutoCR" & MyInterfacenr, 0)))
                    SetWinkeyAutoCR(Polarity)

                    Polarity = CShort(Val(GetCYRETECSetting("WinkeyFSKPolarity" & MyInterfacenr, 0)))
                    SetFSKPolarity(InterfaceType, Polarity)

                    ' The baud rate uses the Winkey-specific key instead of the TinyFSK one.
                    BaudRate = CShort(Val(GetCYRETECSetting("WinkeyFSKBaudRate" & MyInterfacenr, 0)))
                    SetFSKBaudRate(InterfaceType, BaudRate)

                    SaveCYRETECSetting("DILastUsedInterface" & MyInterfacenr, InterfaceType)
                    Me.Text = "DI" & MyInterfacenr & " RTTY Mode - " & sType(MyInterfacenr)
                    Str = "Other"

                Case "Mortty2R"

                    ' Same receiver choice as TinyFSK.
                    Select Case GetCYRETECSetting("TinyFSKReciever", "MMTTY")
                        Case "MMTTY"
                            TinyFSKReciever = "MMTTY"
                            LoadTinyFSKReciever(0)
                        Case "MMVARI"
                            TinyFSKReciever = "MMVARI"
                            LoadTinyFSKReciever(1)
                        Case "Fldigi"
                            TinyFSKReciever = "Fldigi"
                            LoadTinyFSKReciever(2)
                    End Select

                    Timer2.Enabled = True
                    If MyInterfacenr = 1 Then
                        If TypeName(CYRETECPorts.DigitalPortForDigitalInterface(1)) = "Nothing" Then
                            MsgBox("You need a Digital port configured for use with a TNC", MsgBoxStyle.Critical)
                            MMTTYLoaded1 = 1
                            InterfaceType = "Mortty2R"
                            SaveCYRETECSetting("DILastUsedInterface" & MyInterfacenr, InterfaceType)
                            Me.Text = "DI" & MyInterfacenr & " RTTY Mode - " & sType(MyInterfacenr)
                            Str = "Other"
                            MainEntryWindow.SetDotColors(False)
                            Exit Select
                        End If
                    End If

                    ' Only case 1 exists, so on interface 2 no port is opened and no mode is saved
                    ' here.
                    Select Case MyInterfacenr
                        Case 1
                            If TypeName(CYRETECPorts.DigitalPortForDigitalInterface(1)) <> "Nothing" Then
                                If Not DigitalPort Is Nothing Then
                                    DigitalPort.ClosePort()
                                    With DigitalPort
                                        .CYRETECCommPort.Settings = GetCYRETECSetting("DigitalBaud Rate" & MyInterfacenr, "9600") + "," + GetCYRETECSetting("DigitalParity" & MyInterfacenr, "N") + "," + GetCYRETECSetting("DigitalDataBits" & MyInterfacenr, "8") + "," + GetCYRETECSetting("DigitalStopBits" & MyInterfacenr, "1")
                                        .CYRETECCommPort.RThreshold = 1
                                        .CYRETECCommPort.InputMode = InputModeEnum.comInputModeText

                                        sflowcontroltemp = GetCYRETECSetting("DigitalFlowControl" & MyInterfacenr, "None")
                                        Select Case sflowcontroltemp
                                            Case "None"
                                                .CYRETECCommPort.Handshaking = 0
                                            Case "Xon/Xoff"
                                                .CYRETECCommPort.Handshaking = 1
                                            Case "RTS"
                                                .CYRETECCommPort.Handshaking = 2
                                            Case "Xon/RTS"
                                                .CYRETECCommPort.Handshaking = 3
                                        End Select

                                        .CYRETECCommPort.PortOpen = True
                                    End With
                                End If
                            End If

                            MMTTYLoaded1 = 1
                            DigitalMode = 1
                            SaveCYRETECSetting("DigitalMode1", DigitalMode)
                    End Select

                    ' Polarity and baud rate reuse the TinyFSK setting keys for this device.
                    Polarity = CShort(Val(GetCYRETECSetting("TinyFSKPolarity" & MyInterfacenr, 0)))
                    SetFSKPolarity(InterfaceType, Polarity)

                    BaudRate = CShort(Val(GetCYRETECSetting("TinyFSKBaudRate" & MyInterfacenr, 0)))
                    SetFSKBaudRate(InterfaceType, BaudRate)

                    ' The command "~2" followed by a carriage return is written to DigitalPort,
                    ' the interface 1 port, for either interface number. Calling ToString on a
                    ' string returns that same string.
                    Dim s As String = "~2" + vbCr
                    DigitalPort.CYRETECCommPort.Output = s.ToString

                    InterfaceType = "Mortty2R"

                    SaveCYRETECSetting("DILastUsedInterface" & MyInterfacenr, InterfaceType)

                    Me.Text = "DI" & MyInterfacenr & " RTTY Mode - " & sType(MyInterfacenr)
                    Str = "Other"

                Case "WSJTX-JTTY"

                    Dim WSJTLocation As String = ""
                    If Debugging Then DebugLog("DigitalInterface_initRTTY- Start of Routinefor WSJT_JTTY ")
                    ' Select Case True runs the first case whose condition is True. SO1V and SO2V
                    ' both use path 1 and radio 1; SO2R chooses by RadioNr. If none holds, nothing
                    ' is started and Str stays "".
                    Select Case True
                        Case IsSO1V, IsSO2V
                            WSJTLocation = GetCYRETECSetting("WSJTJTDXPath1", "Not Set")
                            ' The JTTY flag is set before the path check, so it stays True even
                            ' when a missing path makes the routine return.
                            isWSJTJTTYMode1 = True
                            If WSJTLocation = "Not Set" Or Dir(WSJTLocation) = "" Then
                                ' The window is restored before the message so the user can see
                                ' which interface failed. The return skips the macros and the
                                ' focus change.
                                WindowState = FormWindowState.Normal
                                MsgBox("The path to WSJT/JTDX is not configured.  Open the Configurer and select the WSJTX/JTDX Tab. The path to WSJT/JTDX can be set there")
                                Exit Sub
                            End If
                            InterfaceType = "WSJTX-JTTY"
                            SaveCYRETECSetting("DILastUsedInterface" & MyInterfacenr, InterfaceType)
                            Me.Text = "DI" & MyInterfacenr & " JTTY Mode - " & sType(MyInterfacenr)
                            ' JTTY runs in mode 26 instead of the mode 1 the RTTY engines use.
                            DigitalMode = 26
                            Str = "SoundcardRTTY"

                            If Debugging Then DebugLog("DigitalInterface_initRTTYInterface- Load WSJTRadio ")
                            ' The radio window is created only once. On later calls the existing
                            ' one is reused, and in this case SetMode is not repeated.
                            If WSJTRadio1 Is Nothing Then
                                WSJTRadio1 = New WSJTRadio
                                WSJTRadio1.InitializeHostForm(Me, 1)
                                WSJTRadio1.Show()
                                MyRadio.SetMode(ModeClass.RadioModeFor("JTTY", 1, -1), False, True)
                                ' Blocks the UI thread for 5 s after the mode change, before the
                                ' UDP reader and TCP logging flags are read.
                                sSleep(5000)
                                EnableWSJTJTDXUDPReader1 = CBool(GetCYRETECSetting("EnableWSJTJTDXUDPReader", "False"))
                                EnableExternaLogginglTCP1 = CBool(GetCYRETECSetting("EnableExternalLoggingTCP", "False"))
                                If (EnableWSJTJTDXUDPReader1 Or EnableExternaLogginglTCP1) Then
                                    ' The helper form exists only if one of the two flags is on.
                                    ' It is shown and then hidden at once.
                                    If WSJTCode1 Is Nothing Then
                                        WSJTCode1 = New WSJTCode
                                        WSJTCode1.Initialize(1)
                                        WSJTCode1.Show()
                                        WSJTCode1.Visible = False
                                    End If
                                End If
                            End If
                        Case IsSO2R
                            Select Case RadioNr
                                Case 1
                                    isWSJTJTTYMode1 = True
                                    WSJTLocation = GetCYRETECSetting("WSJTJTDXPath1", "Not Set")
                                    If WSJTLocation = "Not Set" Or Dir(WSJTLocation) = "" Then
                                        WindowState = FormWindowState.Normal
                                        MsgBox("The path to WSJT/JTDX is not configured.  Open the Configurer and select the WSJTX/JTDX Tab. The path to WSJT/JTDX can be set there")
                                        Exit Sub
                                    End If
                                    InterfaceType = "WSJTX-JTTY"
                                    SaveCYRETECSetting("DILastUsedInterface" & MyInterfacenr, InterfaceType)
                                    Me.Text = "DI" & MyInterfacenr & " JTTY Mode - " & sType(MyInterfacenr)
                                    Str = "SoundcardRTTY"
                                    DigitalMode = 26

                                    ' For SO2R radio 1, SetMode runs on every call, outside the
                                    ' creation block.
                                    MyRadio.SetMode(ModeClass.RadioModeFor("JTTY", 1, -1), False, True)

                                    If Debugging Then DebugLog("DigitalInterface_initRTTYInterface- Load WSJTRadio ")
                                    If WSJTRadio1 Is Nothing Then
                                        WSJTRadio1 = New WSJTRadio
                                        WSJTRadio1.InitializeHostForm(Me, 1)
                                        WSJTRadio1.Show()
                                        sSleep(5000)
                                        EnableWSJTJTDXUDPReader1 = CBool(GetCYRETECSetting("EnableWSJTJTDXUDPReader", "False"))
                                        EnableExternaLogginglTCP1 = CBool(GetCYRETECSetting("EnableExternalLoggingTCP", "False"))
                                        If (EnableWSJTJTDXUDPReader1 Or EnableExternaLogginglTCP1) Then
                                            If WSJTCode1 Is Nothing Then
                                                WSJTCode1 = New WSJTCode
                                                WSJTCode1.Initialize(1)
                                                WSJTCode1.Show()
                                                WSJTCode1.Visible = False
                                            End If
                                        End If
                                    End If
                                Case 2
                                    isWSJTJTTYMode2 = True
                                    ' Radio 2 uses the "2"-suffixed path and flag settings.
                                    WSJTLocation = GetCYRETECSetting("WSJTJTDXPath2", "Not Set")
                                    If WSJTLocation = "Not Set" Or Dir(WSJTLocation) = "" Then
                                        WindowState = FormWindowState.Normal
                                        MsgBox("The path to WSJT/JTDX is not configured.  Open the Configurer and select the WSJTX/JTDX Tab. The path to WSJT/JTDX can be set there")
                                        Exit Sub
                                    End If
                                    If WSJTRadio2 Is Nothing Then
                                        WSJTRadio2 = New WSJTRadio
                                        WSJTRadio2.InitializeHostForm(Me, 2)
                                        WSJTRadio2.Show()
                                        MyRadio.SetMode(ModeClass.RadioModeFor("JTTY", 2, -1), False, True)
                                        sSleep(5000)
                                        EnableWSJTJTDXUDPReader2 = CBool(GetCYRETECSetting("EnableWSJTJTDXUDPReader2", "False"))
                                        EnableExternaLogginglTCP2 = CBool(GetCYRETECSetting("EnableExternalLoggingTCP2", "False"))
                                        ' The type save, title, Str and DigitalMode2 sit inside
                                        ' the WSJTRadio2 creation block. When the radio window
                                        ' already exists, Str stays "" and no macros load.
                                        InterfaceType = "WSJTX-JTTY"
                                        SaveCYRETECSetting("DILastUsedInterface" & MyInterfacenr, InterfaceType)
                                        Me.Text = "DI" & MyInterfacenr & " JTTY Mode - " & sType(MyInterfacenr)
                                        Str = "SoundcardRTTY"
                                        DigitalMode2 = 26

                                        If (EnableWSJTJTDXUDPReader2 Or EnableExternaLogginglTCP2) Then
                                            If WSJTCode2 Is Nothing Then
                                                WSJTCode2 = New WSJTCode
                                                WSJTCode2.Initialize(2)
                                                WSJTCode2.Show()
                                                WSJTCode2.Visible = False
                                            End If
                                        End If
                                    End If

                            End Select
                    End Select
            End Select

            ' Str picks the macro set: "SoundcardRTTY" for MMTTY, Fldigi and JTTY, "Dxp38" for
            ' Dxp38, and "Other" for the serial and keyer devices. An empty value skips
            ' LoadMacros.
            Select Case MyInterfacenr
                Case 1
                    MacroSetName1 = Str
                    If MacroSetName1 <> "" Then
                        LoadMacros(MacroSetName1)
                    End If
                Case 2
                    MacroSetName2 = Str
                    If MacroSetName2 <> "" Then
                        LoadMacros(MacroSetName2)
                    End If
            End Select

            ' Reached on every path that does not use Exit Sub, including the Exit Select early
            ' exits.
            SetFocusMain(True)
        Catch ex As Exception
            ' Any exception from any step lands here: bad CBool or CShort input, a failed
            ' File.Copy, or a port that will not open. It goes to HandleError with empty context
            ' strings, and the remaining steps are skipped.
            HandleError(ex, "", "", "")
        End Try

    End Sub

End Class
End Namespace
