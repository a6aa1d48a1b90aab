' Handles the Fldigi and MMTTY controls of the digital interface form: showing or minimizing the
' attached receive windows, toggling lock/AFC and reverse on the active decoder, passing received
' text to a DigitalProcessing object, and polling Fldigi with three timers. Most branches choose
' by MyInterfacenr (1 or 2) and InterfaceType. For the keying devices TinyFSK, Winkey, nanoIO and
' Mortty2R, they choose by TinyFSKReciever instead. FldigiLock and FldigiRev mirror what was last
' sent to Fldigi1 and are kept in step with their button colours. Each timer turns itself off
' while it works and back on afterwards.
Option Strict Off


Imports System.Threading
Imports AlleRel.Fldigi
Namespace AlleRel.Net
Partial Public Class DigitalInterface
    Inherits System.Windows.Forms.Form

#Region "Declarations"

    ''' <summary>
    ''' Window handle set by the status timer from FindWindowContaining. A value of 0 means no
    ''' Fldigi engine window was found, and the status timer's Catch reads it to decide whether to
    ''' resume polling.
    ''' </summary>
    Private FldigiHwnd As Integer
    ''' <summary>
    ''' Lock state last sent to Fldigi1, starting as False, so the first click locks. Only
    ''' FldigiLockCtrl_Click changes it, and unlike FldigiRev it is never saved as a setting.
    ''' </summary>
    Private FldigiLock As Boolean
    ''' <summary>
    ''' Reverse state last sent to Fldigi1. Every change is also saved under "FldigiRevStatus".
    ''' </summary>
    Private FldigiRev As Boolean
    Private Index As Short
    ''' <summary>
    ''' Receiver of incoming text through FillIntRXWindow. It must be assigned before that call;
    ''' calling through Nothing raises a NullReferenceException, which the Catch hands to
    ''' HandleError.
    ''' </summary>
    Private oDigi As DigitalProcessing
    ''' <summary>
    ''' Channel index used by FigsTxt_MouseMove both to read the DI1Pause or DI2Pause entry and as
    ''' the channel passed to ChannelpauseRtn.
    ''' </summary>
    Public MouseIndex As Integer
    ''' <summary>
    ''' Decoder paired with a keying-device interface. The lock and reverse handlers compare it with
    ''' "Fldigi" and "MMTTY"; any other value makes those clicks do nothing.
    ''' </summary>
    Private TinyFSKReciever As String

#End Region

    ''' <summary>
    ''' State True minimizes each receive window whose slot in Dig1RXWindowsNumber or
    ''' Dig2RXWindowsNumber equals 1; False restores those windows to Normal. Example: on interface
    ''' 1 with Dig1RXWindowsNumber = {1,0,1,0} and State True, only frmRXWindow11 and frmRXWindow13
    ''' are minimized. Both branches check the menu item and save the matching setting.
    ''' </summary>
    Public Sub EnableAttachedRXWinsSettings(State As Boolean)

        Try
            Dim k As Integer
            Select Case MyInterfacenr
                Case 1
                    With mnuEnableAttachedRXWins
                        If State Then
                            .Checked = True
                            SaveCYRETECSetting("EnableAttachedRXWins1", True)
                            EnableAttachedRXWins1 = True
                            For k = 0 To 3
                                ' Slots holding any value other than 1 are skipped, so their
                                ' windows keep whatever state they already had.
                                If Dig1RXWindowsNumber(k) = 1 Then
                                    Select Case k
                                        Case 0
                                            frmRXWindow11.WindowState = FormWindowState.Minimized
                                        Case 1
                                            frmRXWindow12.WindowState = FormWindowState.Minimized
                                        Case 2
                                            frmRXWindow13.WindowState = FormWindowState.Minimized
                                        Case 3
                                            frmRXWindow14.WindowState = FormWindowState.Minimized
                                    End Select
                                End If
                            Next
                            ' Only the enabling branch touches mnuOpenRXWindows. Turning the
                            ' setting off leaves the menu item as it was.
                            mnuOpenRXWindows.Enabled = True
                        Else
                            .Checked = False
                            SaveCYRETECSetting("EnableAttachedRXWins1", False)
                            EnableAttachedRXWins1 = False
                            For k = 0 To 3
                                If Dig1RXWindowsNumber(k) = 1 Then
                                    Select Case k
                                        Case 0
                                            frmRXWindow11.WindowState = FormWindowState.Normal
                                        Case 1
                                            frmRXWindow12.WindowState = FormWindowState.Normal
                                        Case 2
                                            frmRXWindow13.WindowState = FormWindowState.Normal
                                        Case 3
                                            frmRXWindow14.WindowState = FormWindowState.Normal
                                    End Select
                                End If
                            Next
                        End If
                        ' The resize handler is called directly so the form lays itself out again
                        ' for the new window state without waiting for a real resize.
                        Call FrmDigital_Resize(Me, New EventArgs)
                    End With

                Case 2
                    With mnuEnableAttachedRXWins
                        If State Then
                            .Checked = True
                            SaveCYRETECSetting("EnableAttachedRXWins2", True)
                            EnableAttachedRXWins2 = True
                            For k = 0 To 3
                                If Dig2RXWindowsNumber(k) = 1 Then
                                    Select Case k
                                        Case 0
                                            frmRXWindow21.WindowState = FormWindowState.Minimized
                                        Case 1
                                            frmRXWindow22.WindowState = FormWindowState.Minimized
                                        Case 2
                                            frmRXWindow23.WindowState = FormWindowState.Minimized
                                        Case 3
                                            frmRXWindow24.WindowState = FormWindowState.Minimized
                                    End Select
                                End If
                            Next
                            mnuOpenRXWindows.Enabled = True
                        Else
                            .Checked = False
                            SaveCYRETECSetting("EnableAttachedRXWins2", False)
                            EnableAttachedRXWins2 = False
                            For k = 0 To 3
                                If Dig2RXWindowsNumber(k) = 1 Then
                                    Select Case k
                                        Case 0
                                            frmRXWindow21.WindowState = FormWindowState.Normal
                                        Case 1
                                            frmRXWindow22.WindowState = FormWindowState.Normal
                                        Case 2
                                            frmRXWindow23.WindowState = FormWindowState.Normal
                                        Case 3
                                            frmRXWindow24.WindowState = FormWindowState.Normal
                                    End Select
                                End If
                            Next
                        End If
                        Call FrmDigital_Resize(Me, New EventArgs)
                    End With

                ' Interface numbers other than 1 or 2 change no menu, setting or window, but still
                ' reach the refresh and Timer2 steps below.
                Case Else

            End Select

            ' The form is refreshed, sSleep(500) is called, and the form is refreshed again before
            ' Timer2 starts. This runs on every path unless an earlier step threw.
            Me.Refresh()
            Call sSleep(500)
            Me.Refresh()
            Timer2.Enabled = True

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub FigsTxt_MouseDown(sender As Object, e As MouseEventArgs) Handles FigsTxt.MouseDown

    End Sub

    Private Sub FigsTxt_MouseMove(sender As Object, e As MouseEventArgs) Handles FigsTxt.MouseMove

        ' This acts only when the channel under the mouse is paused on this interface, QTCMode is "QSO"
        ' and WindowScroll is "Scrolling". The state goes to ChannelpauseRtn as the string
        ' "False", not a Boolean.
        If If(MyInterfacenr = 2, DI2Pause(MouseIndex), DI1Pause(MouseIndex)) = True Then
            If AlleRelCommon.QTCMode = "QSO" Then
                If WindowScroll = "Scrolling" Then
                    Call ChannelpauseRtn(MouseIndex, "False")
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' The parameter Index hides the field of the same name, so this passes the caller's window
    ''' index to oDigi.RxComData and leaves the field untouched.
    ''' </summary>
    Public Sub FillIntRXWindow(sMsg As String, Index As Integer)
        Try
            oDigi.RxComData(sMsg, Index)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Wired to MouseDown rather than Click, so the toggle fires when any mouse button is pressed.
    ''' For Fldigi, ForestGreen on the button means locked. A click while Fldigi1 is Nothing changes
    ''' neither the colour nor FldigiLock.
    ''' </summary>
    Private Sub FldigiLockCtrl_Click(sender As Object, e As EventArgs) Handles FldigiLockCtrl.MouseDown
        Try
            Select Case InterfaceType
                Case "Fldigi"
                    If Fldigi1 IsNot Nothing Then
                        If FldigiLock = True Then
                            FldigiLockCtrl.BackColor = Color.FromKnownColor(KnownColor.Control)
                            Fldigi1.bSetLockStatus(False)
                            FldigiLock = False
                        Else
                            FldigiLockCtrl.BackColor = Color.ForestGreen
                            Fldigi1.bSetLockStatus(True)
                            FldigiLock = True
                        End If
                    End If
                ' For MMTTY the control acts as an AFC toggle. The per-interface flag MMTTYAFCOn1
                ' or MMTTYAFCOn2 decides whether TurnMTYAFCOff or TurnMTYAFCOn is called.
                Case "MMTTY"
                    Select Case MyInterfacenr
                        Case 1
                            If MMTTYAFCOn1 = True Then
                                Call TurnMTYAFCOff()
                            Else
                                Call TurnMTYAFCOn()
                            End If
                        Case 2
                            If MMTTYAFCOn2 = True Then
                                Call TurnMTYAFCOff()
                            Else
                                Call TurnMTYAFCOn()
                            End If
                        Case Else

                    End Select

                ' Keying devices run the same Fldigi or MMTTY branch as above, chosen by
                ' TinyFSKReciever rather than InterfaceType.
                Case "TinyFSK", "Winkey", "nanoIO", "Mortty2R"
                    Select Case TinyFSKReciever
                        Case "Fldigi"
                            If Fldigi1 IsNot Nothing Then
                                If FldigiLock = True Then
                                    FldigiLockCtrl.BackColor = Color.FromKnownColor(KnownColor.Control)
                                    Fldigi1.bSetLockStatus(False)
                                    FldigiLock = False
                                Else
                                    FldigiLockCtrl.BackColor = Color.ForestGreen
                                    Fldigi1.bSetLockStatus(True)
                                    FldigiLock = True
                                End If
                            End If
                        Case "MMTTY"
                            Select Case MyInterfacenr
                                Case 1
                                    If MMTTYAFCOn1 = True Then
                                        Call TurnMTYAFCOff()
                                    Else
                                        Call TurnMTYAFCOn()
                                    End If
                                Case 2
                                    If MMTTYAFCOn2 = True Then
                                        Call TurnMTYAFCOff()
                                    Else
                                        Call TurnMTYAFCOn()
                                    End If
                                Case Else
                            End Select
                        Case Else

                    End Select
            End Select
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Toggles reverse the same way the lock handler toggles lock, but also saves each new state.
    ''' Example: with FldigiRev False, a click turns the button ForestGreen, calls
    ''' bSetReverseStatus(True), sets FldigiRev to True and saves "FldigiRevStatus" as True.
    ''' </summary>
    Private Sub FldigiRevCtrl_Click(sender As Object, e As EventArgs) Handles FldigiRevCtrl.Click
        Try
            Select Case InterfaceType
                Case "Fldigi"
                    If Fldigi1 IsNot Nothing Then
                        If FldigiRev = True Then
                            FldigiRevCtrl.BackColor = Color.FromKnownColor(KnownColor.Control)
                            Fldigi1.bSetReverseStatus(False)
                            FldigiRev = False
                            SaveCYRETECSetting("FldigiRevStatus", False)
                        Else
                            FldigiRevCtrl.BackColor = Color.ForestGreen
                            Fldigi1.bSetReverseStatus(True)
                            FldigiRev = True
                            SaveCYRETECSetting("FldigiRevStatus", True)
                        End If

                    End If

                ' For MMTTY, ReverseOn1 or ReverseOn2 (by interface) decides between TurnMTYRevOff
                ' and TurnMTYRevOn. FldigiRev and the button colour are left unchanged.
                Case "MMTTY"
                    Select Case MyInterfacenr
                        Case 1
                            If ReverseOn1 = True Then
                                Call TurnMTYRevOff()
                            Else
                                Call TurnMTYRevOn()
                            End If
                        Case 2
                            If ReverseOn2 = True Then
                                Call TurnMTYRevOff()
                            Else
                                Call TurnMTYRevOn()
                            End If
                        Case Else
                    End Select

                ' The keying-device cases are listed in a different order from the lock handler,
                ' but each decoder gets the same action as when it is the InterfaceType.
                Case "TinyFSK", "Winkey", "nanoIO", "Mortty2R"
                    Select Case TinyFSKReciever
                        Case "MMTTY"
                            Select Case MyInterfacenr
                                Case 1
                                    If ReverseOn1 = True Then
                                        Call TurnMTYRevOff()
                                    Else
                                        Call TurnMTYRevOn()
                                    End If
                                Case 2
                                    If ReverseOn2 = True Then
                                        Call TurnMTYRevOff()
                                    Else
                                        Call TurnMTYRevOn()
                                    End If
                                Case Else
                            End Select
                        Case "Fldigi"
                            If Fldigi1 IsNot Nothing Then

                                If FldigiRev = True Then
                                    FldigiRevCtrl.BackColor = Color.FromKnownColor(KnownColor.Control)
                                    Fldigi1.bSetReverseStatus(False)
                                    FldigiRev = False
                                    SaveCYRETECSetting("FldigiRevStatus", False)
                                Else
                                    FldigiRevCtrl.BackColor = Color.ForestGreen
                                    Fldigi1.bSetReverseStatus(True)
                                    FldigiRev = True
                                    SaveCYRETECSetting("FldigiRevStatus", True)
                                End If

                            End If

                        Case Else
                    End Select
            End Select
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    Private Sub FldigiRXTextTimer_Tick(sender As Object, e As EventArgs) Handles FldigiRXTextTimer.Tick
        Try
            Dim PresentTime As Int32
            PresentTime = TimeGetTime
            ' The timer is off while GetFldigiRXText runs, so ticks do not pile up during a slow
            ' poll. Restarting it afterwards makes the interval count from the end of each poll.
            ' If the poll throws, the Catch restarts the timer so text polling continues.
            FldigiRXTextTimer.Enabled = False
            Call GetFldigiRXText()
            FldigiRXTextTimer.Enabled = True
        Catch ex As Exception
            HandleError(ex, "", "", "")
            FldigiRXTextTimer.Enabled = True
        End Try

    End Sub

    ''' <summary>
    ''' Each tick looks for a window whose title contains "Fldigi Engine " plus the interface
    ''' number, for example "Fldigi Engine 2" on interface 2. If none is found, Fldigi is unloaded,
    ''' a message is shown and the form closes. The timer is left off, so status polling stops for
    ''' good.
    ''' </summary>
    Private Sub FldigiStatusTimer_Tick(sender As Object, e As EventArgs) Handles FldigiStatusTimer.Tick
        Try
            FldigiStatusTimer.Enabled = False
            FldigiHwnd = FindWindowContaining("Fldigi Engine " & MyInterfacenr, False)
            If FldigiHwnd = 0 Then
                Call UnloadFldigi()
                If MsgBox("Fldigi Is no longer responding. The Digital Interface Window " & MyInterfacenr & vbCr & "Will now close!", MsgBoxStyle.Exclamation, Me.Text) = MsgBoxResult.Ok Then
                    Me.Close()
                End If
                Exit Sub
            End If
            ' Frequency is read before mode on each tick. Both run only once the window handle is
            ' known to be nonzero.
            Call FldigiUpdateFreq()
            Call GetFldigiMode()
            ' The timer is restarted before SaveFldigiWindowInformation, so a failure while saving
            ' still leaves status polling running. A failure in the frequency or mode read
            ' restarts it in the Catch.
            FldigiStatusTimer.Enabled = True
            Call SaveFldigiWindowInformation()
        Catch ex As Exception
            HandleError(ex, "", "", "")
            ' An exception from FindWindowContaining itself leaves FldigiHwnd holding the previous
            ' tick's handle, so polling resumes. An exception after the handle came back 0, in
            ' UnloadFldigi or the close, keeps polling off.
            If FldigiHwnd <> 0 Then FldigiStatusTimer.Enabled = True
        End Try
    End Sub

    Private Sub FldigiTRXStatus_Tick(sender As Object, e As EventArgs) Handles FldigiTRXStatus.Tick

        Try
            ' This follows the same pattern as the text timer: off during the call and on after
            ' it. After a thrown exception the Catch restarts TRX polling.
            FldigiTRXStatus.Enabled = False
            ' Unlike the status timer, this handler never checks FldigiHwnd, so it restarts after
            ' every failure even once the Fldigi window is gone.
            Call GetFldigiTRXStatus()
            FldigiTRXStatus.Enabled = True
        Catch ex As Exception
            HandleError(ex, "", "", "")
            FldigiTRXStatus.Enabled = True
        End Try
    End Sub


End Class
End Namespace
