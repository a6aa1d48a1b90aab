' Starts and configures the decoder engine that this digital interface form hosts. The engine is
' one of three: an external MMTTY or 2Tone program driven through the XMMR control, an in-process
' PSKEngine form, or an external Fldigi process reached over XML-RPC. LoadTinyFSKReciever chooses
' the engine by mode and saves the choice in the TinyFSKReciever setting. It then reads that
' setting back to decide which engine buttons to show and how to label them. MyInterfacenr (1 or
' 2) selects the settings, window titles and XML-RPC port, so two forms can run side by side. The
' remaining members are small lookups, list index clamping, a pause release on mouse move, and
' loading the macro buttons from the admin database.
Imports System.IO
Imports System.Threading
Imports System.Data.SQLite
Imports AlleRel.Net.DigitalMMTYIo
Imports AlleRel.Net.AlleRelCommon
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms.DataVisualization.Charting
Imports CompareMethod = Microsoft.VisualBasic.CompareMethod
Imports AlleRel.Net.SharedCode
Imports AxXMMTLib
Imports TGG_LIB


Namespace AlleRel.Net
Partial Public Class DigitalInterface
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Created by LoadFldigi, given the XML-RPC server address, then handed to Fldigi1.Initialize.
    ''' It is set back to Nothing when the Fldigi path is invalid.
    ''' </summary>
    Public m_Fldigi As TGG_LIB.FLDIGI.FLDIGI
    Public myName As String
    ''' <summary>
    ''' Set when the configured MMTTY path contains "2tone.exe" in any letter case. It decides which
    ''' window title the reverse handling searches for. Loading PSK clears it.
    ''' </summary>
    Public TwoTone As Boolean
    ''' <summary>
    ''' When True, the init message is posted to MMTTY a second time, after the AFC setup.
    ''' </summary>
    Private GiveMMTTYHelp As Boolean
    ''' <summary>
    ''' Reset to 0 each time MMTTY is loaded.
    ''' </summary>
    Private MMTTYRetryCount As Short
    ''' <summary>
    ''' Button captions filled by LoadMacros. Index i here matches macrostr(i) and Macro(i).
    ''' </summary>
    Private macrocapstr() As String
    ''' <summary>
    ''' Set to False just before the init message is posted to a freshly loaded MMTTY.
    ''' </summary>
    Public MMTTYConnected As Boolean
    Private Percentage1 As Single

    ''' <summary>
    ''' Set to True once PSKEngine1 (flag 1) or PSKEngine2 (flag 2) has been created and shown.
    ''' </summary>
    Public PSKLoaded1 As Boolean
    Public PSKLoaded2 As Boolean
    Private t As Long

    ''' <summary>
    ''' True while the PSK engine is being created and its ini loaded.
    ''' </summary>
    Public LOADING As Boolean

    ''' <summary>
    ''' Mode 0 loads MMTTY or 2Tone, mode 1 loads the PSK engine (recorded as "MMVARI"), and mode 2
    ''' loads Fldigi. The early exits (bad MMTTY path, or Fldigi already loaded) also skip the
    ''' button setup at the end.
    ''' </summary>
    Private Sub LoadTinyFSKReciever(mode As Short)
        Dim fhand As Integer
        Dim fhandWaitCount As Integer = 0
        Select Case mode
            Case 0
                ' ComName is cleared first and then set from the PTT port. Because the port is
                ' always set to "NONE" below, ComName ends up as "NONE".
                XMMR.Visible = True
                XMMR.VisibleMmtty = True
                XMMR.ComName = ""
                ' The digital mode for this interface is stored as 1 and written to the settings
                ' file.
                Select Case MyInterfacenr
                    Case 1
                        DigitalMode = 1
                        SaveCYRETECSetting("DigitalMode1", DigitalMode)
                    Case 2
                        DigitalMode2 = 1
                        SaveCYRETECSetting("DigitalMode2", DigitalMode2) ' Save setting to file
                End Select

                Select Case MyInterfacenr
                    Case 1
                        MmttyPath1 = GetCYRETECSetting("MMTTYPath1", "Not Set")
                        ' A missing file, or the "Not Set" default, makes the branch call
                        ' PSKRTTYSwap(1, 0) and leave. The message tells the user MMVARI is used
                        ' instead.
                        If Dir(MmttyPath1, FileAttribute.Normal) = "" Or MmttyPath1 = "Not Set" Then
                            MsgBox("MMTTY or 2Tone could not be found in this path: " & vbCrLf & MmttyPath1 & vbCrLf & "Please set the correct path in the Main Config Area on the Digital Tab." & vbCrLf & "MMVARI will be used in it's place.")
                            PSKRTTYSwap(1, 0)
                            Exit Sub
                        End If
                        MmttyPath1 &= ""
                        ' CompareMethod.Text makes the match case-insensitive, so a path ending in
                        ' "2TONE.EXE" also sets TwoTone.
                        If InStr(MmttyPath1, "2tone.exe", CompareMethod.Text) > 0 Then
                            TwoTone = True
                        End If
                        MMTTYPTTPort1 = "NONE"
                    Case 2
                        MmttyPath2 = GetCYRETECSetting("MMTTYPath2", "Not Set")
                        If Dir(MmttyPath2, FileAttribute.Normal) = "" Or MmttyPath2 = "Not Set" Then
                            MsgBox("MMTTY or 2Tone could not be found in this path: " & vbCrLf & MmttyPath2 & vbCrLf & "Please set the correct path in the Main Config Area on the Digital Tab." & vbCrLf & "MMVARI will be used in it's place.")
                            PSKRTTYSwap(1, 0)
                            Exit Sub
                        End If
                        MmttyPath2 &= ""
                        If InStr(MmttyPath2, "2tone.exe", CompareMethod.Text) > 0 Then
                            TwoTone = True
                        End If
                        MMTTYPTTPort2 = "NONE"
                End Select


                MMTTYWindow = GetCYRETECSetting("MMTTY Window Size", "Normal")
                MMTTYOnTop = CBool(GetCYRETECSetting("MMTTY On Top", "True"))
                GiveMMTTYHelp = CBool(GetCYRETECSetting("GiveMMTTYHelp", False))

                ' Maps the saved window size to a command-line switch. For example, "Small" with
                ' MMTTY On Top set to False gives " -t -a". An unrecognised value leaves
                ' WindowType as it was.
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
                If Not MMTTYOnTop Then
                    WindowType &= " -a"
                End If

                Select Case MyInterfacenr
                    Case 1
                        MMTTY1Type = GetCYRETECSetting("MMTTYType1", "AFSK")
                        ' Only mmtty.exe paths get " -Z". For example, "C:\MMTTY\mmtty.exe" with
                        ' Normal size and on top gives the quoted path followed by " -r -Z". 2Tone
                        ' paths get only the window switches.
                        If InStr(MmttyPath1, "mmtty.exe", CompareMethod.Text) > 0 Then
                            XMMR.InvokeCommand = Chr(34) & MmttyPath1 & Chr(34) & WindowType & " -Z"
                        Else
                            XMMR.InvokeCommand = Chr(34) & MmttyPath1 & Chr(34) & WindowType
                        End If
                        If MMTTYPTTPort1 <> "" Then XMMR.ComName = MMTTYPTTPort1
                        MMTTYConnected = False
                        ' FindWindowContaining later searches for this title to locate the engine
                        ' window for the reverse handling.
                        XMMR.Title = "RTTY Engine 1"
                    Case 2
                        MMTTY2Type = GetCYRETECSetting("MMTTYType2", "AFSK")
                        If InStr(MmttyPath2, "mmtty.exe", CompareMethod.Text) > 0 Then
                            XMMR.InvokeCommand = Chr(34) & MmttyPath2 & Chr(34) & WindowType & " -Z"
                        Else
                            XMMR.InvokeCommand = Chr(34) & MmttyPath2 & Chr(34) & WindowType
                        End If
                        If MMTTYPTTPort2 <> "" Then XMMR.ComName = MMTTYPTTPort2
                        MMTTYConnected = False
                        XMMR.Title = "RTTY Engine 2"

                End Select
                ' InvokeCommand, ComName and Title are all set before the control is activated.
                ' The message with code 0 then asks MMTTY to open the connection.
                XMMR.bActive = True
                ShowMMTTYStatus()
                MMTTYRetryCount = 0
                XMMR.PostMmttyMessage(0, XMMR.hwnd) ' Tell MMTTY to init the connection

                Select Case MyInterfacenr
                    Case 1
                        ' The AFC setup runs only for mmtty.exe, not for 2Tone.
                        MMTTYLoaded1 = 1
                        If InStr(MmttyPath1, "mmtty.exe", CompareMethod.Text) > 0 Then MMTTYAFCSetup(MyInterfacenr)
                    Case 2
                        MMTTYLoaded2 = 1
                        If InStr(MmttyPath2, "mmtty.exe", CompareMethod.Text) > 0 Then MMTTYAFCSetup(MyInterfacenr)
                End Select
                If GiveMMTTYHelp Then
                    XMMR.PostMmttyMessage(0, XMMR.hwnd) ' Tell MMTTY to init the connection
                End If

                ' Set before the checks below, so the inner If tests on "MMTTY" always pass.
                TinyFSKReciever = "MMTTY"
                Select Case MyInterfacenr
                    Case 1
                        If TinyFSKReciever = "MMTTY" Then
                            If ReverseOn1 Then
                                ' fhand starts at 0 and is only set here. The loop repeats, for up to
                                ' about 30 seconds, until a window with the matching title exists. The
                                ' "RTTY Engine N" title is the XMMR.Title set above. 2Tone windows are
                                ' looked up by a different title.
                                Do While fhand = 0 AndAlso fhandWaitCount < 300         ' Get window handle.
                                    If TwoTone Then
                                        fhand = FindWindowContaining("DI1 N0CALL 2Tone", False)
                                    Else
                                        fhand = FindWindowContaining("RTTY Engine 1", False)
                                    End If

                                    Application.DoEvents()                              ' Release the Thread.
                                    sSleep(100)
                                    fhandWaitCount += 1
                                Loop                                                    ' Until you got it.
                                ' The code reaches this point once the window is found or after
                                ' about 300 tries. Reverse is then switched off, held off for 2
                                ' seconds, and switched on, so the engine ends with reverse on.
                                TurnMTYRevOff()
                                sSleep(2000)        ' wait 2 seconds before turning Rev on.
                                TurnMTYRevOn()
                            End If
                        End If
                    Case 2
                        If TinyFSKReciever = "MMTTY" Then
                            ' Same sequence as interface 1, but it searches for the "RTTY Engine
                            ' 2" or "DI2" titles.
                            If ReverseOn2 Then
                                Do While fhand = 0 AndAlso fhandWaitCount < 300         ' Get window handle.
                                    If TwoTone Then
                                        fhand = FindWindowContaining("DI2 N0CALL 2Tone", False)
                                    Else
                                        fhand = FindWindowContaining("RTTY Engine 2", False)
                                    End If

                                    Application.DoEvents()                              ' Release the Thread.
                                    sSleep(100)
                                    fhandWaitCount += 1
                                Loop                                                    ' Until you got it.
                                TurnMTYRevOff()
                                sSleep(2000)        ' wait 2 seconds before turning Rev on.
                                TurnMTYRevOn()
                            End If
                        End If
                End Select
                ' Once MMTTY is loaded the status timer fires every 10 seconds. The PSK branch
                ' disables it.
                XMMRStatus.Interval = 10000
                XMMRStatus.Enabled = True


                TinyFSKReciever = "MMTTY"

                ' The value saved here is read back by the Select at the end of this method.
                SaveCYRETECSetting("TinyFSKReciever", TinyFSKReciever)

                Form_Resize()


            Case 1 ' PSK Stuff here
                ' The XMMR control is hidden and its status timer stopped, because the PSK engine
                ' takes over.
                LOADING = True
                XMMRStatus.Enabled = False
                XMMR.Visible = False
                Percentage1 = 0.5
                NumberChannels = 1
                ' some workarounds
                If NumberChannels > 1 Then
                    WindowScroll = "Scrolling"
                End If
                ' Any contest whose name starts with "WAE" forces the scrolling receive window.
                If Strings.Left(Station.CurrentContest.Name, 3) = "WAE" Then WindowScroll = "Scrolling"

                SetupInterfaceMenu()
                TwoTone = False

                Select Case MyInterfacenr
                    Case 1
                        ' The engine form receives this form and the interface number before it is
                        ' shown. It is then named so it can be told apart from the other
                        ' interface's engine.
                        PSKEngine1 = New PSKEngine()
                        PSKEngine1.InitHostForm(Me, 1, 1)
                        PSKEngine1.Show() ' Let me see this!
                        PSKEngine1.myName = "PSKEngine1"
                        PSKEngine1.Name = "PSKEngine1"
                        PSKLoaded1 = True
                    Case 2
                        PSKEngine2 = New PSKEngine()
                        PSKEngine2.InitHostForm(Me, 2, 2)
                        PSKEngine2.Show() ' Let me see this!
                        PSKEngine2.myName = "PSKEngine2"
                        PSKEngine2.Name = "PSKEngine2"
                        PSKLoaded2 = True
                End Select
                ' Runs only after the engine for this interface exists.
                LoadPSKini()

                LOADING = False

                SetFocusMain(True)
                ' Recorded as "MMVARI". The final Select does nothing for that value, so the
                ' engine buttons keep their current visibility.
                TinyFSKReciever = "MMVARI"

                SaveCYRETECSetting("TinyFSKReciever", TinyFSKReciever)

                Form_Resize()

            Case 2
                ' Stops a second Fldigi from being started while one is already loaded.
                If FldigiLoaded Then Exit Sub
                Select Case MyInterfacenr
                    Case 1
                        ' TypeName returns "Nothing" for a null reference. When this interface has
                        ' a digital port assigned, it is closed and the MMTTY loaded flag is
                        ' cleared before Fldigi starts.
                        If TypeName(CYRETECPorts.DigitalPortForDigitalInterface(1)) <> "Nothing" Then
                            If DigitalPort IsNot Nothing Then DigitalPort.ClosePort()
                        End If
                        MMTTYLoaded1 = 0
                    Case 2
                        If TypeName(CYRETECPorts.DigitalPortForDigitalInterface(2)) <> "Nothing" Then
                            If DigitalPort2 IsNot Nothing Then DigitalPort2.ClosePort()
                        End If
                        MMTTYLoaded2 = 0
                End Select

                ' LoadFldigi can leave Fldigi1 as Nothing, which is why every later Fldigi1 call
                ' is guarded.
                LoadFldigi()
                ' Gives a title such as "DI1 RTTY Mode - Fldigi" once LoadFldigi has set
                ' InterfaceType.
                Text = "DI" & MyInterfacenr & " RTTY Mode - " & InterfaceType

                FldigiRevCtrl.Visible = True
                FldigiRevCtrl.Text = "Rev"
                ' The saved reverse state is pushed to Fldigi. The Rev button turns green when
                ' reverse is on.
                FldigiRev = CBool(GetCYRETECSetting("FldigiRevStatus", False))
                If Fldigi1 IsNot Nothing Then
                    If Not FldigiRev Then
                        FldigiRevCtrl.BackColor = SystemColors.Control
                        Fldigi1.bSetReverseStatus(False)
                    Else
                        FldigiRevCtrl.BackColor = Color.ForestGreen
                        Fldigi1.bSetReverseStatus(True)
                    End If
                End If
                ToolTip.SetToolTip(FldigiRevCtrl, "Turns Reverse Off and On in Fldigi")

                SetFldigiWindowInformation()

                FldigiRXTextTimer.Enabled = True
                FldigiStatusTimer.Enabled = True

                ' This overrides the last-used mode that LoadFldigi restored, forcing RTTY.
                If Fldigi1 IsNot Nothing Then Fldigi1.sSetModembyName("RTTY")
                TinyFSKReciever = "Fldigi"
                SaveCYRETECSetting("TinyFSKReciever", TinyFSKReciever)

                Form_Resize()

        End Select
        'Show the AFSK Pot & Fldigi controls only if an MMTTY or a Fldigi Interface is loaded
        Select Case GetCYRETECSetting("TinyFSKReciever", "MMTTY")
            ' The setting holds the value saved just above, or "MMTTY" if none exists. The same
            ' buttons are reused per engine: for MMTTY the Lock button becomes AFC and HAM resets
            ' the profile, while for Fldigi the HAM button becomes AFC.
            Case "MMTTY"
                Alignbtn.Visible = True
                FldigiLockCtrl.Visible = True
                FldigiLockCtrl.Text = "AFC"
                ToolTip.SetToolTip(FldigiLockCtrl, "Turns the AFC in MMTTY Off and On")
                FldigiRevCtrl.Visible = True
                FldigiRevCtrl.Text = "REV"
                ToolTip.SetToolTip(FldigiRevCtrl, "Turns MMTTY Reverse Off and On")
                MMTTYHamDefault.Visible = True
                MMTTYHamDefault.Text = "HAM"
                ToolTip.SetToolTip(MMTTYHamDefault, "Resets MMTTY to the Ham Default Profile")
            Case "MMVARI"
                ' do nothing
            Case "Fldigi"
                Alignbtn.Visible = True
                FldigiLockCtrl.Visible = True
                FldigiLockCtrl.Text = "Lock"
                ToolTip.SetToolTip(FldigiLockCtrl, "Turns the Frequecy Lock in Fldigi Off and On")
                MMTTYHamDefault.Visible = True
                MMTTYHamDefault.Text = "AFC"
                ToolTip.SetToolTip(MMTTYHamDefault, "Turns the AFC in Fldigi Off and On")
                FldigiRevCtrl.Visible = True
                FldigiRevCtrl.Text = "Rev"
                ToolTip.SetToolTip(FldigiRevCtrl, "Turns the Reverse in Fldigi Off and On")
                ' The saved reverse state is applied again here, as in the mode 2 branch.
                FldigiRev = CBool(GetCYRETECSetting("FldigiRevStatus", False))
                If Fldigi1 IsNot Nothing Then
                    If Not FldigiRev Then
                        FldigiRevCtrl.BackColor = SystemColors.Control
                        Fldigi1.bSetReverseStatus(False)
                    Else
                        FldigiRevCtrl.BackColor = Color.ForestGreen
                        Fldigi1.bSetReverseStatus(True)
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Has no declared return type, so it returns the PacketManager result for the radio's current
    ''' frequency as an Object. Any exception is reported and gives False.
    ''' </summary>
    Private Function IsCQFrequency()
        Try
            IsCQFrequency = False
            IsCQFrequency = PacketManager.IsCQFrequency(MyRadio.Frequency)
            Exit Function
        Catch ex As Exception
            HandleError(ex, "", "", "")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' True only while a second digital interface form exists.
    ''' </summary>
    Private Function IsDIO2() As Boolean
        Try
            IsDIO2 = False
            If DigitalInterface2 IsNot Nothing Then IsDIO2 = True
            Exit Function
        Catch ex As Exception
            HandleError(ex, "", "", "")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' True when the spot lookup at the radio frequency for CallSgn returns an object. Exceptions
    ''' are reported and give False.
    ''' </summary>
    Private Function IsSpotAtFreq(CallSgn As String)
        Try
            IsSpotAtFreq = False
            If Not IsNotObject(PacketManager.TryFindCallSignOrBestSpotAtFrequency(MyRadio.Frequency, CallSgn, True)) Then
                IsSpotAtFreq = True
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Clamps intIndex against Calltext's item count. The lstCtrl and HostForm arguments are not
    ''' read. With 5 items: 3 gives 4, 2 gives 2, and 0 or -3 give 0. An empty list gives -1.
    ''' </summary>
    Public Function ListReposition(lstCtrl As Control, intIndex As Integer, HostForm As Form) As Integer
        Try
            If Calltext.Items.Count = 0 Then
                Return -1
            End If
            ' After the +1, any index at or past the last position returns the last index. For
            ' example, with 5 items, an index of 3 becomes 4 and returns 4.
            intIndex += 1 ' Select the item one down
            If intIndex >= Calltext.Items.Count - 1 Then
                Return Calltext.Items.Count - 1
            End If
            intIndex -= 1 ' Select it again
            If intIndex <= 0 Then
                Return 0
            End If
            Return intIndex
        Catch ex As Exception
            HandleError(ex, "", "", "")
            Return -1
        End Try
    End Function

    Private Sub lblfigs_MouseMove(sender As Object, e As MouseEventArgs) Handles lblfigs.MouseMove
        Try
            ' Acts only when the pause flag for MouseIndex on this interface is set, the form is
            ' in QSO mode and the window is scrolling. In that case ChannelpauseRtn is called with
            ' "False".
            If If(MyInterfacenr = 2, DI2Pause(MouseIndex), DI1Pause(MouseIndex)) = True AndAlso QTCMode = "QSO" Then
                If WindowScroll = "Scrolling" Then ChannelpauseRtn(MouseIndex, "False")
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ' The Fldigi that LoadFldigi started; UnloadFldigi waits for it to end.
    Private fldigiProcess As Process

    ''' <summary>
    ''' Starts a Fldigi process for this interface with its own XML-RPC port (7362 or 7366) and
    ''' window title. It waits until Fldigi answers and its window appears, restores the last used
    ''' mode, and enables the Fldigi timers.
    ''' </summary>
    Public Sub LoadFldigi()
        Dim MyFldig As ProcessStartInfo
        Dim fldigipath As String
        Dim arguments As String
        MyFldig = New ProcessStartInfo
        Try
            m_Fldigi = New FLDIGI.FLDIGI
            Fldigi1 = New clsFldigiXMLRPC
            fldigipath = GetCYRETECSetting("FldigiPath" & MyInterfacenr, "Not Set")
            ' On a bad path, both engine objects are set back to Nothing so that callers' IsNot
            ' Nothing checks skip them.
            If Not File.Exists(fldigipath) Or fldigipath = "Not Set" Then
                MsgBox("The path to Fldigi has not been set or is not set correctly!" + vbCrLf + "Please open the Main config and on the Digital Tab set the correct path to where Fldigi.exe is located.", , "Fldigi Path Error")
                m_Fldigi = Nothing
                Fldigi1 = Nothing
                Exit Sub
            End If

            Select Case MyInterfacenr
                Case 1
                    m_Fldigi.XmlRpcServerName = "http://localhost:7362"
                    Fldigi1.Initialize(7362, m_Fldigi)
                    ' Left(path, Len - 11) drops the last 11 characters, which is the length of
                    ' "\fldigi.exe". For example, "C:\Fldigi\fldigi.exe" gives "C:\Fldigi". A path
                    ' shorter than 11 characters throws, and HandleError reports it.
                    arguments = " --xmlrpc-server-port 7362 --wo --config-dir " & Chr(34) & Strings.Left(fldigipath, Len(fldigipath) - 11) & Chr(34) & "  -title " & Chr(34) & "Fldigi Engine 1" & Chr(34)
                    MyFldig.WorkingDirectory = Strings.Left(fldigipath, Len(fldigipath) - 11)   'This line is required otherwise fldigi defalt mode setting is not saved
                    MyFldig.FileName = fldigipath
                    MyFldig.Arguments = arguments
                    fldigiProcess = Process.Start(MyFldig)
                Case 2
                    m_Fldigi.XmlRpcServerName = "http://localhost:7366"
                    Fldigi1.Initialize(7366, m_Fldigi)
                    arguments = " --xmlrpc-server-port 7366 --wo --config-dir " & Chr(34) & Strings.Left(fldigipath, Len(fldigipath) - 11) & Chr(34) & "  -title " & Chr(34) & "Fldigi Engine 2" & Chr(34)
                    MyFldig.WorkingDirectory = Strings.Left(fldigipath, Len(fldigipath) - 11)   'This line is required otherwise fldigi defalt mode setting is not saved
                    MyFldig.FileName = fldigipath
                    MyFldig.Arguments = arguments
                    fldigiProcess = Process.Start(MyFldig)
            End Select

            ' Set as soon as the process is started, before Fldigi answers. LoadTinyFSKReciever
            ' checks this flag to avoid a second start.
            FldigiLoaded = True
            ' The first XML-RPC request below is made one second after the process is started, and
            ' again while Fldigi runs and does not answer yet (see sGetVersionOnceUp).
            sSleep(1000)

            Fldigi1.sGetVersionOnceUp(fldigiProcess)

            'Get window handle of the Fldigi Engine
            Dim hwndWaitCount As Integer = 0
            ' The search runs only while FldigiHwnd is 0, retrying every 100 ms and giving up
            ' after about 30 seconds.
            While FldigiHwnd = 0 AndAlso hwndWaitCount < 300 'Get window handle first, for up to about 30 seconds
                FldigiHwnd = FindWindowContaining("Fldigi Engine " & MyInterfacenr, False)
                If FldigiHwnd = 0 Then
                    Application.DoEvents()
                    sSleep(100)
                    hwndWaitCount += 1
                End If
            End While
            'Any faster and PTT doesn't toggle.
            FldigiRXTextTimer.Interval = 200
            FldigiStatusTimer.Interval = 400

            ' Restores the mode saved for this interface, with RTTY as the default.
            Fldigi1.sSetModembyName(GetCYRETECSetting("FldigiLastUsedMode" & MyInterfacenr, "RTTY"))

            ' Waits 400 ms before GetFldigiMode reads the mode back.
            sSleep(400)
            GetFldigiMode()
            FldigiTRXStatus.Enabled = True
            FldigiStatusTimer.Enabled = True
            FldigiRXTextTimer.Enabled = True

            SetFldigiTop(CBool(GetCYRETECSetting("FLDIGI On Top", "False")))
            ' InterfaceType is saved only when every step above succeeded.
            InterfaceType = "Fldigi"
            SaveCYRETECSetting("DILastUsedInterface" & MyInterfacenr, InterfaceType)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Picks the macro button set and its last index from setname. If the set has no rows, it seeds
    ''' blank rows. Otherwise it fills the Macro buttons, captions and tooltips in row order.
    ''' </summary>
    Public Sub LoadMacros(setname As String)
        Dim reader As SQLiteDataReader = Nothing
        Dim macroname As String = ""
        Dim i As Short
        Dim loopcount As Integer
        Dim macroKey As String = ""
        Dim abbrev As String = ""

        Try

            Select Case setname
                Case "SoundcardPSK"
                    reader = AdminDb.LookupTable.GetReaderByMacroButtonName("PSKBUTTON") ' Set array for DIGI1
                    macroname = "PSKBUTTON"
                    ' loopcount is the last index, so 0 To 23 writes 24 rows and 0 To 26 writes 27
                    ' rows. The TX, RX and ESC labels therefore appear only in the 27-row set.
                    loopcount = 23
                Case "SoundcardRTTY"
                    reader = AdminDb.LookupTable.GetReaderByMacroButtonName("RTTY1BTN")  ' Set array for DIGI3
                    macroname = "RTTY1BTN"
                    loopcount = 23
                Case "Other", "TinyFSK", "Winkey", "nanoIO"
                    reader = AdminDb.LookupTable.GetReaderByMacroButtonName("RTTY2BTN")   ' Set array for DIGI2
                    macroname = "RTTY2BTN"
                    loopcount = 26
                Case "Dxp38"
                    reader = AdminDb.LookupTable.GetReaderByMacroButtonName("RTTY3BTN")   ' Set array for DIGI2
                    macroname = "RTTY3BTN"
                    loopcount = 23
            End Select


            ' An unrecognised setname leaves reader as Nothing. HasRows then throws, and
            ' HandleError reports it.
            If Not reader.HasRows Then
                For i = 0 To CShort(loopcount)
                    macroKey = "*"
                    abbrev = " "
                    ' MaxDbId() is called again on every pass of the loop.
                    Dim dbid As Integer = MaxDbId() + 1
                    If i = 24 Then abbrev = "TX"
                    If i = 25 Then abbrev = "RX"
                    If i = 26 Then abbrev = "ESC"
                    AdminDb.LookupTable.ReplaceInto(dbid, macroname, abbrev, macroKey, String.Empty)
                Next
                ' After seeding, the buttons are left unfilled. The Finally block still closes the
                ' reader.
                Exit Sub
            End If
            i = 0
            Do While reader.Read

                ' Rows whose abbreviation starts with "#" are skipped without advancing i. For
                ' example, rows A, "#note", B fill Macro(0) with A and Macro(1) with B.
                If Strings.Left(NullsOk(reader.Item("abbreviation")), 1) = "#" Then
                    'skip this record as it is a comment
                Else
                    macrocapstr(i) = CaptionSubstitution(NullsOk(reader.Item("abbreviation")))
                    macrostr(i) = NullsOk(reader.Item("key"))

                    Macro(i).Text = macrocapstr(i)
                    ' A key of "-" shows the tooltip "Empty" instead of the key text.
                    If macrostr(i) = "-" Then
                        ToolTip.SetToolTip(Macro(i), "Empty")
                    Else
                        ToolTip.SetToolTip(Macro(i), macrostr(i))
                    End If

                    ' If there are more rows than Macro elements, the exception is reported and
                    ' the buttons already filled stay as they are.
                    i = CShort(i + 1)
                End If
            Loop
            ' EndSubstitutions is cleared once all rows have been read.
            EndSubstitutions = ""
        Catch ex As Exception
            HandleError(ex, "", "", "")
        Finally
            ' Runs on every path, including the early Exit Sub after seeding.
            DBSupport.CloseSQLiteDataReader(reader)
        End Try
    End Sub

End Class
End Namespace
