' Starts the WSJT/JTDX digital-mode windows for a radio, opens the translation editor on its
' import page, and drives MorseRunner. The form tracks one set of WSJT windows and helpers per
' radio, chosen by RadioNr or the operating mode. A StartMorseRunner event arms a timer, and its
' single tick opens the MorseRunner parameters dialog. Keystrokes for MorseRunner go out on a
' background thread that sets SharedCode.IsSending and mutes listening until the transmit status
' clears. Work that must run on the form's thread is passed back with Invoke.
Imports System.IO.Ports
Imports VB = Microsoft.VisualBasic

Namespace AlleRel.Net
Partial Public Class EntryWindow
    Inherits CYRETECBaseForm

#Region "Control Events"

#Region "Menu Event Handlers"
    ''' <summary>
    ''' Checks the configured program path, then creates the WSJT radio window for the radio in use,
    ''' along with its optional UDP/TCP helper. It returns early with a message when the path is
    ''' unset or missing. After a successful setup, or when the windows already exist, it may
    ''' auto-open the band list.
    ''' </summary>
    Private Sub mnuLoadWSJT_JTDX_Click(sender As Object, e As EventArgs) Handles mnuLoadWSJT_JTDX.Click

        Dim WSJTJTDXPath As String = ""

        ' Select Case True runs the first Case whose expression is True. In SO1V and SO2V, only
        ' radio 1's settings and objects are used.
        Select Case True
            Case AlleRelCommon.IsSO1V, AlleRelCommon.IsSO2V
                WSJTJTDXPath = GetCYRETECSetting("WSJTJTDXPath1", "Not Set")
                ' Dir returns an empty string when the file is not found, so both a never-saved
                ' setting ("Not Set") and a moved executable stop the handler before any window is
                ' created.
                If WSJTJTDXPath = "Not Set" Or Dir(WSJTJTDXPath) = "" Then
                    Me.WindowState = FormWindowState.Normal
                    MsgBox("The path to WSJT/JTDX is not configured.  Open the Configurer and select the WSJTX/JTDX Tab. The path to WSJT/JTDX can be set there")
                    Exit Sub
                End If
                ' The window is created once. A later click finds it non-Nothing and skips the
                ' mode change, the pause and the settings reload.
                If WSJTRadio1 Is Nothing Then
                    WSJTRadio1 = New WSJTRadio
                    WSJTRadio1.InitializeHostForm(Me, 1)
                    WSJTRadio1.Show()
                    Dim ModeString = AlleRelCommon.ModeClass.RadioModeFor("FT8", 1)
                    ' Switches the rig to whatever mode string the mode table maps FT8 to for
                    ' radio 1.
                    MyRadio.SetMode(ModeString, False, True)
                    BandButtonLeftClickEnabled.Checked = False
                    CW.sSleep(5000)
                    ' Settings come back as strings, and CType turns "True"/"False" into Boolean.
                    ' Radio 1's keys have no suffix, while radio 2's keys end in 2.
                    EnableWSJTJTDXUDPReader1 = CType(GetCYRETECSetting("EnableWSJTJTDXUDPReader", "False"), Boolean)
                    EnableExternaLogginglTCP1 = CType(GetCYRETECSetting("EnableExternalLoggingTCP", "False"), Boolean)

                    ' The helper is needed if either the UDP reader or external TCP logging is on.
                    If (EnableWSJTJTDXUDPReader1 = True Or EnableExternaLogginglTCP1 = True) Then
                        If (WSJTCode1 Is Nothing) Then
                            WSJTCode1 = New WSJTCode
                            WSJTCode1.Initialize(1)
                            ' Show runs the helper form's loading, and setting Visible to False
                            ' right after keeps it off screen.
                            WSJTCode1.Show()
                            WSJTCode1.Visible = False
                        End If
                    End If
                End If
            Case AlleRelCommon.IsSO2R
                Select Case RadioNr
                    Case 1

                        WSJTJTDXPath = GetCYRETECSetting("WSJTJTDXPath1", "Not Set")
                        If WSJTJTDXPath = "Not Set" Or Dir(WSJTJTDXPath) = "" Then
                            Me.WindowState = FormWindowState.Normal
                            MsgBox("The path to WSJT/JTDX is not configured.  Open the Configurer and select the WSJTX/JTDX Tab. The path to WSJT/JTDX can be set there")
                            Exit Sub
                        End If

                        If WSJTRadio1 Is Nothing Then
                            WSJTRadio1 = New WSJTRadio
                            WSJTRadio1.InitializeHostForm(Me, 1)
                            WSJTRadio1.Show()
                            Dim ModeString = AlleRelCommon.ModeClass.RadioModeFor("FT8", 1)
                            MyRadio.SetMode(ModeString, False, True)
                            BandButtonLeftClickEnabled.Checked = False
                            CW.sSleep(5000)
                            EnableWSJTJTDXUDPReader1 = CType(GetCYRETECSetting("EnableWSJTJTDXUDPReader", "False"), Boolean)
                            EnableExternaLogginglTCP1 = CType(GetCYRETECSetting("EnableExternalLoggingTCP", "False"), Boolean)

                            If (EnableWSJTJTDXUDPReader1 = True Or EnableExternaLogginglTCP1 = True) Then
                                If (WSJTCode1 Is Nothing) Then
                                    WSJTCode1 = New WSJTCode
                                    WSJTCode1.Initialize(1)
                                    WSJTCode1.Show()
                                    WSJTCode1.Visible = False
                                End If
                            End If
                        End If

                        Exit Select

                    Case 2

                        ' Radio 2 uses its own path setting and its own WSJTRadio2/WSJTCode2
                        ' objects, so both radios can run at once in SO2R.
                        WSJTJTDXPath = GetCYRETECSetting("WSJTJTDXPath2", "Not Set")
                        If WSJTJTDXPath = "Not Set" Or Dir(WSJTJTDXPath) = "" Then
                            Me.WindowState = FormWindowState.Normal
                            MsgBox("The path to WSJT/JTDX is not configured.  Open the Configurer and select the WSJTX/JTDX Tab. The path to WSJT/JTDX can be set there")
                            Exit Sub
                        End If

                        If WSJTRadio2 Is Nothing Then
                            WSJTRadio2 = New WSJTRadio
                            WSJTRadio2.InitializeHostForm(Me, 2)
                            WSJTRadio2.Show()
                            Dim ModeString = AlleRelCommon.ModeClass.RadioModeFor("FT8", 2)
                            MyRadio.SetMode(ModeString, False, True)
                            BandButtonLeftClickEnabled.Checked = False
                            CW.sSleep(5000)
                            EnableWSJTJTDXUDPReader2 = CType(GetCYRETECSetting("EnableWSJTJTDXUDPReader2", "False"), Boolean)
                            EnableExternaLogginglTCP2 = CType(GetCYRETECSetting("EnableExternalLoggingTCP2", "False"), Boolean)

                            If (EnableWSJTJTDXUDPReader2 = True Or EnableExternaLogginglTCP2 = True) Then
                                If (WSJTCode2 Is Nothing) Then
                                    WSJTCode2 = New WSJTCode
                                    WSJTCode2.Initialize(2)
                                    WSJTCode2.Show()
                                    WSJTCode2.Visible = False
                                End If
                            End If
                        End If
                        Exit Select
                End Select
        End Select
        ' Each radio has its own auto-open setting. Radio 1's band list opens from MainEntryWindow
        ' and radio 2's from SO2RWindow.
        Select Case RadioNr
            Case 1
                If CType(GetCYRETECSetting("WSJTJTDXAutoOpenBL1", False), Boolean) = True Then
                    MainEntryWindow.mnu_OpenWSJTBandList_Click(Me, New EventArgs)

                End If
                Return
            Case 2
                If CType(GetCYRETECSetting("WSJTJTDXAutoOpenBL2", False), Boolean) = True Then
                    SO2RWindow.mnu_OpenWSJTBandList_Click(Me, New EventArgs)

                End If
                Return
        End Select
    End Sub
    Private Sub mnu_LanguagePack_Click(sender As Object, e As EventArgs) Handles mnu_LanguagePack.Click
        ' A language pack is a translation file for distribution: the translation editor installs it.
        ControlLabels.Show()
        ' Lands on the import tab with the distribution option selected, ready for installing a
        ' language pack.
        ControlLabels.TabControl1.SelectedTab = ControlLabels.tpImport
        ControlLabels.rbImportDistribution.Checked = True
    End Sub
    ''' <summary>
    ''' Fires once per StartMorseRunner event, because the timer is switched off before anything
    ''' else.
    ''' </summary>
    Public Sub MorseRunnerStartTimer_Timer(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MorseRunnerStartTimer.Tick

        Dim MRParams As MorseRunnerParams
        MRParams = New MorseRunnerParams()
        ' ShowDialog pumps messages while the dialog is open. If the timer stayed enabled, it
        ' would keep ticking and open more dialogs.
        MorseRunnerStartTimer.Enabled = False

        MRParams.ShowDialog()

    End Sub
    ''' <summary>
    ''' Only radio 1 reacts. The 2000 ms interval delays the parameters dialog by two seconds after
    ''' the event.
    ''' </summary>
    Private Sub stn_StartMorseRunner() Handles stn.StartMorseRunner
        If RadioNr = 1 Then
            MorseRunnerStartTimer.Interval = 2000
            MorseRunnerStartTimer.Enabled = True
        End If
    End Sub

#End Region

#End Region

#Region "Main Form Code"

#Region "Multiline Textboxes Code"

    ''' <summary>
    ''' The thread is a background thread, so it does not keep the process alive. Thread.Start
    ''' passes the message as the argument of MorseRunnerThread.
    ''' </summary>
    Public Sub StartMorseRunnerThread(ByVal message As String)

        ' create the instance of the thread and specify the method
        ' that handles data as a new thread.
        Dim Thread As New Threading.Thread(AddressOf MorseRunnerThread)
        Thread.IsBackground = True
        Thread.Name = "MorseRunnerThread"

        ' start the thread and hand data to the new thread.
        Thread.Start(message)

    End Sub
    ''' <summary>
    ''' Each recognised message sets IsSending, mutes listening, sends one key to the MorseRunner
    ''' instance of the current radio, waits for transmission to end, and then clears the flag and
    ''' unmutes. An unrecognised message matches no Case and sends nothing.
    ''' </summary>
    Private Sub MorseRunnerThread(ByVal message As String)

        'This is where all of the keypress sends for MorseRunner get sent. It is done in a Thread
        '  to prevent pauses in the event thread.

        Dim TXDone As Boolean = False
        Dim WaitCount As Integer = 0


        ' Messages map to keys as follows: CQ to F1, F5+F2 to Insert, TU to numpad Add,
        ' ExchangeButton to F2, HisCallButton to F5, AgainButton to F7, DupeButton to F6,
        ' MyCallButton to F4.
        Select Case message
            Case "CQ"

                SharedCode.IsSending = True

                MRInstance(RadioNr).MuteListenMode(True)

                MRInstance(RadioNr).SendKeyDown(Keys.F1)

                While TXDone = False
                    ' The loop counts status checks so it does not stop before sending has
                    ' started. If CheckTXStatus is False from the start, WaitCount goes 0, 1, 2,
                    ' 3, and the fourth check ends the loop. While transmission is on, the loop
                    ' keeps checking.
                    If MRInstance(RadioNr).CheckTXStatus() = False And WaitCount > 2 Then
                        TXDone = True
                        WaitCount = 0

                    Else
                        WaitCount += 1

                    End If

                End While
                ' IsSending is cleared before listening is unmuted, so other code sees sending has
                ' ended by the time audio returns.
                SharedCode.IsSending = False

                MRInstance(RadioNr).MuteListenMode(False)

            Case "F5+F2"

                SharedCode.IsSending = True
                MRInstance(RadioNr).MuteListenMode(True)

                MRInstance(RadioNr).SendKeyDown(Keys.Insert)

                While TXDone = False
                    If MRInstance(RadioNr).CheckTXStatus() = False And WaitCount > 2 Then
                        TXDone = True
                        WaitCount = 0

                    Else
                        WaitCount += 1

                    End If

                End While
                SharedCode.IsSending = False

                MRInstance(RadioNr).MuteListenMode(False)

                ' With MIVEVEX_special set, the space action runs only for the radio that has
                ' focus.
                If MIVEVEX_special = True AndAlso RadioNr <> Station.FocusRadio.RadioNr Then Exit Select

                ' Invoke runs SpacePressed(False) on the thread that owns the form and blocks this
                ' worker until it finishes. This happens only after the Insert key's transmission
                ' has ended.
                Dim SPD As New SpacePressedDelegate(Sub() SpacePressed(False)) 'This is the delegate.  It allows an invoke
                Me.Invoke(SPD)    'invoke because this is not necessary in the UI thread


            Case "TU"

                SharedCode.IsSending = True

                MRInstance(RadioNr).MuteListenMode(True)

                MRInstance(RadioNr).SendKeyDown(Keys.Add)

                While TXDone = False
                    ' TU needs more than five checks, so at least seven status reads happen before
                    ' the loop can end.
                    If MRInstance(RadioNr).CheckTXStatus() = False And WaitCount > 5 Then
                        TXDone = True
                        WaitCount = 0

                    Else
                        WaitCount += 1

                    End If

                End While
                SharedCode.IsSending = False

                MRInstance(RadioNr).MuteListenMode(False)

            Case "ExchangeButton"

                SharedCode.IsSending = True
                MRInstance(RadioNr).MuteListenMode(True)

                MRInstance(RadioNr).SendKeyDown(Keys.F2)

                While TXDone = False
                    If MRInstance(RadioNr).CheckTXStatus() = False And WaitCount > 2 Then
                        TXDone = True
                        WaitCount = 0

                    Else
                        WaitCount += 1

                    End If

                End While
                SharedCode.IsSending = False
                MRInstance(RadioNr).MuteListenMode(False)

            Case "HisCallButton"

                SharedCode.IsSending = True
                MRInstance(RadioNr).MuteListenMode(True)

                MRInstance(RadioNr).SendKeyDown(Keys.F5)

                While TXDone = False
                    If MRInstance(RadioNr).CheckTXStatus() = False And WaitCount > 2 Then
                        TXDone = True
                        WaitCount = 0

                    Else
                        WaitCount += 1

                    End If

                End While
                SharedCode.IsSending = False
                MRInstance(RadioNr).MuteListenMode(False)
            Case "AgainButton"

                SharedCode.IsSending = True
                MRInstance(RadioNr).MuteListenMode(True)

                MRInstance(RadioNr).SendKeyDown(Keys.F7)

                While TXDone = False
                    If MRInstance(RadioNr).CheckTXStatus() = False And WaitCount > 2 Then
                        TXDone = True
                        WaitCount = 0

                    Else
                        WaitCount += 1

                    End If

                End While
                SharedCode.IsSending = False
                MRInstance(RadioNr).MuteListenMode(False)

            Case "DupeButton"

                SharedCode.IsSending = True

                MRInstance(RadioNr).MuteListenMode(True)

                MRInstance(RadioNr).SendKeyDown(Keys.F6)

                While TXDone = False
                    If MRInstance(RadioNr).CheckTXStatus() = False And WaitCount > 2 Then
                        TXDone = True
                        WaitCount = 0

                    Else
                        WaitCount += 1

                    End If

                End While
                SharedCode.IsSending = False

                MRInstance(RadioNr).MuteListenMode(False)

            Case "MyCallButton"

                SharedCode.IsSending = True

                MRInstance(RadioNr).MuteListenMode(True)

                MRInstance(RadioNr).SendKeyDown(Keys.F4)

                While TXDone = False
                    If MRInstance(RadioNr).CheckTXStatus() = False And WaitCount > 2 Then
                        TXDone = True
                        WaitCount = 0

                    Else
                        WaitCount += 1

                    End If

                End While
                SharedCode.IsSending = False

                MRInstance(RadioNr).MuteListenMode(False)

        End Select

    End Sub
    ''' <summary>
    ''' Runs once the form has loaded and been shown, marshalled onto the form's thread when needed.
    ''' All of the work is done only for radio 1's window, so the second entry window does not
    ''' repeat it.
    ''' </summary>
    Protected Overrides Sub DoAdditionalWorkAfterLoadAndShown()
        NorveNix.SharedCode.InvokeIfRequired(Me, Sub()
                                                        If RadioNr = 1 Then
                                                            ' The program's start is told to the listeners of the application info.
                                                            N1MMIF.BroadcastAppInfoIfEnabled()
                                                            If AlleRelCommon.IsSaveSpotsToDatabase Then
                                                                ' Previously saved spots are reloaded only when
                                                                ' spots are being stored in the database.
                                                                AlleRelCommon.PacketManager.ReloadOldSpots()
                                                            End If
                                                            ' WindowNamed yields Nothing when no such window is
                                                            ' open, and CType of Nothing stays Nothing. An open
                                                            ' SuperCheckPartial window is closed and a new one
                                                            ' is opened through ShowAWindow.
                                                            Dim f = CType(SharedCode.WindowNamed("SuperCheckPartial"), SuperCheckPartial)
                                                            If f IsNot Nothing Then
                                                                f.Close()
                                                                SharedCode.ShowAWindow(Of SuperCheckPartial)(Nothing, True)
                                                            End If
                                                        End If
                                                    End Sub)
    End Sub

#End Region


#End Region
End Class
End Namespace
