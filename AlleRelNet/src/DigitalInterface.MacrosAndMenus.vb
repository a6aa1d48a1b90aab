' Handles the macro buttons and option menus of a digital-mode interface window, which exists as
' interface 1 or 2 according to MyInterfacenr. A macro press loads that interface's macro set and
' applies the single-transmitter lockout when two radios are in use. It then either starts or
' stops transmission, or hands the macro text to the entry window of the radio it should key.
' MMTTYSwitch keeps a bit word of switch states, posts the new word and flips the AFC, net and
' reverse flags whose bits changed. The menu handlers flip a check and persist it through
' SaveCYRETECSetting, and for settings common to both windows they copy the check onto the other
' DigitalInterface instance.
Option Strict On
Option Explicit On
Imports System.Runtime.InteropServices

Namespace AlleRel.Net
Partial Public Class DigitalInterface
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to True by the interface 1 TX path just before transmission starts, whether or not the
    ''' TX box held any text.
    ''' </summary>
    Public TXBufAlreadySent As Boolean

    ''' <summary>
    ''' While True, MMTTYSwitch still records the new switch word and flips its flags but posts no
    ''' message.
    ''' </summary>
    Private UnLoading As Boolean

    ''' <summary>
    ''' One handler serves all 27 macro buttons, and each button's Tag holds its index into macrostr
    ''' and macrocapstr. Index 24 is the TX button, 25 is RX, and every other index sends its macro
    ''' text. Any exception is passed to HandleError, so a bad Tag or index ends the click quietly.
    ''' </summary>
    Public Sub MacroClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Macro5.MouseDown, Macro4.MouseDown, Macro1.MouseDown, Macro0.MouseDown, Macro7.MouseDown, Macro6.MouseDown, Macro2.MouseDown, Macro3.MouseDown, Macro9.MouseDown, Macro10.MouseDown, Macro8.MouseDown, Macro11.MouseDown, Macro12.MouseDown, Macro15.MouseDown, Macro14.MouseDown, Macro13.MouseDown, Macro18.MouseDown, Macro17.MouseDown, Macro16.MouseDown, Macro22.MouseDown, Macro19.MouseDown, Macro20.MouseDown, Macro21.MouseDown, Macro23.MouseDown, Macro26.MouseDown, Macro25.MouseDown, Macro24.MouseDown

        Dim parameter As Integer

        Try

            ' If the sender is not a Button, parameter stays 0 and macro 0 is used.
            If TypeOf sender Is Button Then
                parameter = CInt(DirectCast(sender, Button).Tag)
            End If

            ' A right-click opens the settings for editing instead of sending, and nothing below
            ' runs.
            If e.Button = MouseButtons.Right Then
                MacroEdit = True
                mnuSettings_Click()
                Exit Sub
            End If

            ' Lets see if we can keep an locked out radio from starting
            ' a digital mode QSO.
            If IsSO2R Then
                ' The lockout is only considered while the other radio is transmitting; if it is
                ' receiving, this click proceeds normally.
                If OtherRadio.isRX = False Then
                    Select Case SingleTxLockout
                        ' With FirstOneWins the other radio keeps the transmitter, so the click is
                        ' dropped.
                        Case SingleTxLockoutType.FirstOneWins
                            If Not OtherRadio.isRX Then
                                Exit Sub
                            End If
                        ' With LastOneWins this click takes over: transmission is aborted and the
                        ' message loop keeps running until the sending flag clears, so the UI
                        ' stays live while waiting.
                        Case SingleTxLockoutType.LastOneWins

                            If DigitalInterface1 IsNot Nothing Then
                                AbortXmit()
                                While RTTY1isSending
                                    System.Windows.Forms.Application.DoEvents()
                                End While
                            End If
                            If DigitalInterface2 IsNot Nothing Then
                                AbortXmit()
                                While RTTY2isSending
                                    System.Windows.Forms.Application.DoEvents()
                                End While
                            End If
                    End Select
                End If
            End If

            ' Interfaces 1 and 2 follow the same outline but use different macro sets, sending
            ' flags and rules for choosing the target window.
            Select Case Me.MyInterfacenr
                Case 1
                    DIO_InterfaceVariable(1)
                    LoadMacros(MacroSetName1)

                    Macro1Clicked = True
                    EndSubstitutions = ""

                    ' When a second interface exists, interface 1 is tied to the left radio, so
                    ' that radio is made active before anything is sent.
                    If DigitalInterface2 IsNot Nothing Then
                        ' received a click on the link button so make it the Active Radio.

                        Station.leftRadio.MakeActiveRadio()
                    End If

                    ' A macro whose text is just "-" is a placeholder and sends nothing; this exit
                    ' also skips the resets at the end of the method.
                    If macrostr(parameter) = "-" Then
                        'ignore macro if it is a -
                        Exit Sub
                    End If

                    ' if it was defined as a SPACE, been seen to happen when a 
                    ' saved workspace   ??? should not be able to get a space here
                    If macrostr(parameter) = " " Then
                        ' A single space is turned into an empty macro so that no stray character
                        ' is sent.
                        macrostr(parameter) = ""
                    End If

                    Select Case parameter
                        Case 24 ' TX
                            ' user has clicked the TX button, but needs the text
                            ' of the TX box sent out, this keeps the actual
                            ' transmit initiation code in 1 place.
                            If Len(rtfTX.Text) > 0 Then
                                Dim rttxstr As String
                                ' The flag is set before XmitMsg, so it is already True while the
                                ' message is being started.
                                TXBufAlreadySent = True
                                ' Interface 1 prefixes the TX box text with "{TX}" and passes it
                                ' as one message. For example, typing "CQ" sends "{TX}CQ" with
                                ' parameter 24.
                                rttxstr = "{TX}" & rtfTX.Text
                                XmitMsg(rttxstr, "", parameter)
                                rtfTX.Focus()
                                ' Puts the caret at the end of the TX text so typing continues
                                ' after what was sent.
                                rtfTX.SelectionStart = Len(rtfTX.Text)
                            Else
                                ' With an empty TX box, the transmitter is just keyed with no
                                ' text.
                                TXBufAlreadySent = True
                                rtfTX.Text = ""
                                XmitOn("")
                                rtfTX.Focus()
                            End If

                        ' RX stops transmission: it clears the TX box, turns transmit off,
                        ' restores the TX button colour and marks the RX button with the &HC000
                        ' colour.
                        Case 25 ' RX
                            rtfTX.Text = ""
                            XmitOff()


                            Macro(24).BackColor = SystemColors.Control
                            Macro(25).BackColor = ColorTranslator.FromWin32(&HC000)
                            ' The Reddot indicator is updated on the entry window of the currently
                            ' active radio: window 1 for radio 1, window 2 for radio 2.
                            Select Case Station.ActiveRadio.RadioNr
                                Case 1
                                    MainEntryWindow.Reddot.ForeColor = ColorTranslator.FromOle(&HC000)
                                Case 2
                                    SO2RWindow.Reddot.ForeColor = ColorTranslator.FromOle(&HC000)
                            End Select
                            Station.SetXmit(False, "")

                            ' Both the general flag and this interface's sending flag are cleared,
                            ' which also ends any LastOneWins wait loop watching RTTY1isSending.
                            RTTYIsSending = False
                            RTTY1isSending = False
                        Case Else
                            ' With one interface, the macro goes to the window of whichever radio
                            ' is active. With two, interface 1 always forces focus window 1 and
                            ' the left radio first.
                            If DigitalInterface2 Is Nothing Then
                                Select Case Station.ActiveRadio.RadioNr
                                    Case 1
                                        ' Since there is only 1 interface being used configured for Dig1
                                        ' send the macro using the radio that is active.
                                        MainEntryWindow.SendRTTY(macrostr(parameter), macrocapstr(parameter), 0)
                                    Case 2
                                        SO2RWindow.SendRTTY(macrostr(parameter), macrocapstr(parameter), 0)
                                End Select
                            Else
                                Station.FocusWindowNr = 1
                                Station.leftRadio.MakeActiveRadio()
                                MainEntryWindow.SendRTTY(macrostr(parameter), macrocapstr(parameter), 0)
                            End If
                    End Select

                    ' The macro set is loaded again once the macro has been dispatched.
                    LoadMacros(MacroSetName1)

                Case 2
                    DIO_InterfaceVariable(2)
                    LoadMacros(MacroSetName2)
                    Macro1Clicked = True
                    EndSubstitutions = ""

                    If macrostr(parameter) = "-" Then
                        'ignore macro if it is a -
                        Exit Sub
                    End If

                    ' if it was defined as a SPACE, been seen to happen when a 
                    ' saved workspace   ??? should not be able to get a space here
                    If macrostr(parameter) = " " Then
                        macrostr(parameter) = ""
                    End If

                    ' Unlike interface 1, the TX path here calls XmitOn before XmitMsg and sends
                    ' the TX box text without a "{TX}" prefix. It also leaves TXBufAlreadySent
                    ' unchanged.
                    Select Case parameter
                        Case 24 ' TX
                            ' The text is copied before XmitOn so that what is sent is the TX box
                            ' content as it was at the click.
                            If Len(rtfTX.Text) > 0 Then
                                Dim temptxbuf As String = rtfTX.Text
                                XmitOn("")
                                XmitMsg(temptxbuf, "", parameter)
                                rtfTX.Focus()
                                rtfTX.SelectionStart = Len(rtfTX.Text)
                            Else
                                rtfTX.Text = ""
                                XmitOn("")
                                rtfTX.Focus()
                            End If

                        Case 25 ' RX
                            rtfTX.Text = ""
                            XmitOff()
                            Macro(24).BackColor = SystemColors.Control
                            Macro(25).BackColor = ColorTranslator.FromWin32(&HC000)
                            Select Case Station.ActiveRadio.RadioNr
                                Case 1
                                    MainEntryWindow.Reddot.ForeColor = ColorTranslator.FromOle(&HC000)
                                Case 2
                                    SO2RWindow.Reddot.ForeColor = ColorTranslator.FromOle(&HC000)
                            End Select
                            Station.SetXmit(False, "")
                            RTTYIsSending = False
                            RTTY2isSending = False
                        Case Else
                            ' When IsTwoWindow is False, interface 2 sends through window 1 and
                            ' the left radio, just like a single-window setup.
                            Select Case IsTwoWindow
                                Case False
                                    ' Since there is only 1 interface being used configured for Dig1
                                    ' send the macro using the radio that is active.

                                    Station.FocusWindowNr = 1
                                    Station.leftRadio.MakeActiveRadio()
                                    MainEntryWindow.SendRTTY(macrostr(parameter), macrocapstr(parameter), 0)
                                ' This branch is taken when IsTwoWindow is True. Interface 2 then
                                ' always drives the right radio and window 2.
                                Case True
                                    Station.FocusWindowNr = 2
                                    Station.rightRadio.MakeActiveRadio()
                                    SO2RWindow.SendRTTY(macrostr(parameter), macrocapstr(parameter), 0)
                            End Select
                    End Select


                    LoadMacros(MacroSetName2)
            End Select

            ' Clears the substitution text and click marker after a send; the "-" exits and the
            ' right-click exit return before reaching this.
            EndSubstitutions = ""
            Macro1Clicked = False


        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' i chooses the operation on Mtyswitcha using mask a: 0 sets the mask bits (OR) and 1 clears
    ''' them (AND NOT). The result b is posted as message 11 and stored as this interface's switch
    ''' word. For any other i, b keeps its default of 0, nothing is posted, and every set bit of
    ''' Mtyswitcha counts as changed.
    ''' </summary>
    Public Sub MMTTYSwitch(ByVal i As Integer, ByVal Mtyswitcha As Long, ByVal a As Long)

        Dim b As Long

        ' Handle any error that is encountered in this routine.
        Try
            ' Example: Mtyswitcha = 4 and a = 256. With i = 0, b = 260; with i = 1, b = 4, because
            ' bit 256 was already clear.
            Select Case i
                Case 0

                    ' Bit Is already high; just ensure it stays high
                    b = Mtyswitcha Or a

                    ' set it back high
                    If UnLoading = False Then

                        ' CInt raises OverflowException if b is outside the Integer range, and
                        ' that exception goes to HandleError before any stored state is updated.
                        XMMR.PostMmttyMessage(11, CInt(b))
                    End If


                    ' Toggle bit state Is given in a
                Case 1

                    ' Bit Is already low; just ensure it stays low


                    b = Mtyswitcha And Not a

                    If UnLoading = False Then
                        XMMR.PostMmttyMessage(11, CInt(b))
                    End If
            End Select


            ' The old word and the new word are kept per interface, so each window tracks its own
            ' switch state.
            Select Case (Me.MyInterfacenr)
                Case 1
                    OldSwitch1 = Mtyswitcha
                    MTYSwitch1 = b
                    ' XOR leaves only the bits that differ. From the example, 4 Xor 260 = 256, so
                    ' only the reverse flag flips.
                    Dim changed As Long = OldSwitch1 Xor b
                    ' Bit value 4 drives the AFC flag and the lock control colour. The flag is
                    ' inverted rather than read from b, so it matches the switch word only if it
                    ' already did before the call.
                    If (changed And 4) <> 0 Then
                        If MMTTYAFCOn1 Then
                            MMTTYAFCOn1 = False
                            Me.FldigiLockCtrl.BackColor = SystemColors.Control
                        Else
                            MMTTYAFCOn1 = True
                            Me.FldigiLockCtrl.BackColor = Color.ForestGreen
                        End If
                    End If
                    ' Bit value 8 toggles the net flag, and no control colour is changed for it.
                    If (changed And 8) <> 0 Then
                        If MMTTYNetOn1 Then
                            MMTTYNetOn1 = False
                        Else
                            MMTTYNetOn1 = True
                        End If
                    End If
                    ' Bit value 256 toggles the reverse flag and repaints the reverse control to
                    ' match.
                    If (changed And 256) <> 0 Then
                        If ReverseOn1 Then
                            ReverseOn1 = False
                            Me.FldigiRevCtrl.BackColor = SystemColors.Control
                        Else
                            ReverseOn1 = True
                            Me.FldigiRevCtrl.BackColor = Color.ForestGreen
                        End If
                    End If
                Case 2
                    OldSwitch2 = Mtyswitcha
                    Mtyswitch2 = b
                    Dim changed As Long = OldSwitch2 Xor b
                    If (changed And 4) <> 0 Then
                        If MMTTYAFCOn2 Then
                            MMTTYAFCOn2 = False
                            Me.FldigiLockCtrl.BackColor = SystemColors.Control
                        Else
                            MMTTYAFCOn2 = True
                            Me.FldigiLockCtrl.BackColor = Color.ForestGreen
                        End If
                    End If
                    If (changed And 8) <> 0 Then
                        If MMTTYNetOn2 Then
                            MMTTYNetOn2 = False
                        Else
                            MMTTYNetOn2 = True
                        End If
                    End If
                    If (changed And 256) <> 0 Then
                        If ReverseOn2 Then
                            ReverseOn2 = False
                            Me.FldigiRevCtrl.BackColor = SystemColors.Control
                        Else
                            ReverseOn2 = True
                            Me.FldigiRevCtrl.BackColor = Color.ForestGreen
                        End If
                    End If
            End Select
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    ''' <summary>
    ''' Flips the AFC-with-CQ check and saves it under a key ending in the interface number, so each
    ''' window keeps its own setting.
    ''' </summary>
    Public Sub mnuAFCwithCQ_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuAFCwithCQ.Click

        Try

            Select Case MyInterfacenr
                Case 1
                    With mnuAFCwithCQ

                        If Not (.Checked) Then
                            .Checked = True

                        Else
                            .Checked = False
                        End If
                    End With

                    SaveCYRETECSetting("AFC Toggle w/ CQ1", mnuAFCwithCQ.Checked)

                Case 2
                    With mnuAFCwithCQ

                        If Not (.Checked) Then
                            .Checked = True

                        Else
                            .Checked = False
                        End If
                    End With

                    SaveCYRETECSetting("AFC Toggle w/ CQ2", mnuAFCwithCQ.Checked)

            End Select

            ' Focus goes back to the main entry window, and Timer2 is restarted, as the other menu
            ' handlers here also do after a change.
            SetFocusMain(True)
            Timer2.Enabled = True
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try


    End Sub

    ''' <summary>
    ''' Flips automatic TX offset updating, storing the state in AutoTXOffset for interface 1 or
    ''' AutoTXOffset2 for interface 2, and saves it under a per-interface key.
    ''' </summary>
    Private Sub mnuAutoTRXUpdate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuAutoTRXUpdate.Click
        Try

            Select Case MyInterfacenr
                Case 1
                    With mnuAutoTRXUpdate

                        If Not (.Checked) Then
                            .Checked = True
                            SaveCYRETECSetting("AutoTRXOfsetUpdate1", True)
                            AutoTXOffset = True
                        Else
                            .Checked = False
                            SaveCYRETECSetting("AutoTRXOfsetUpdate1", False)
                            AutoTXOffset = False
                        End If
                    End With
                Case 2
                    With mnuAutoTRXUpdate

                        If Not (.Checked) Then
                            .Checked = True
                            SaveCYRETECSetting("AutoTRXOfsetUpdate2", True)
                            AutoTXOffset2 = True
                        Else
                            .Checked = False
                            SaveCYRETECSetting("AutoTRXOfsetUpdate2", False)
                            AutoTXOffset2 = False
                        End If
                    End With
            End Select


        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Bring-to-foreground uses one shared setting key, so the check is copied onto the other
    ''' window whenever that window exists.
    ''' </summary>
    Private Sub mnuBringToForeground_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuBringToForeground.Click
        Try


            With mnuBringToForeground

                Select Case MyInterfacenr
                    Case 1
                        If Not (.Checked) Then
                            .Checked = True
                            If DigitalInterface2 IsNot Nothing Then DigitalInterface2.mnuBringToForeground.Checked = True
                            SaveCYRETECSetting("DIBringToForground", True)
                        Else
                            .Checked = False
                            If DigitalInterface2 IsNot Nothing Then DigitalInterface2.mnuBringToForeground.Checked = False
                            SaveCYRETECSetting("DIBringToForground", False)
                        End If
                    Case 2
                        If Not (.Checked) Then
                            .Checked = True
                            If DigitalInterface1 IsNot Nothing Then DigitalInterface1.mnuBringToForeground.Checked = True
                            SaveCYRETECSetting("DIBringToForground", True)
                        Else
                            .Checked = False
                            If DigitalInterface1 IsNot Nothing Then DigitalInterface1.mnuBringToForeground.Checked = False
                            SaveCYRETECSetting("DIBringToForground", False)
                        End If
                End Select
            End With
            Timer2.Enabled = True
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Public Sub mnuCallTextCallClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuCallTextCallClear.Click
        Try


            CallTextCallClear()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Public Sub mnuCallTextClear_Click(sender As Object, ByVal e As EventArgs) Handles mnuCallTextClear.Click
        Try
            CallTextClear()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub mnuClearRX_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuClearRX.Click
        Try


            Dim i As Short

            ' For these interface types, rtfRX(0) is left untouched and only indexes 1 to 4 are
            ' cleared. All other types clear indexes 0 to 4.
            If InterfaceType = "Other" Or InterfaceType = "TinyFSK" Or InterfaceType = "Winkey" Or InterfaceType = "nanoIO" Or InterfaceType = "Mortty2R" Then
                For i = 1 To 4
                    rtfRX(i).Text = ""
                Next i
            Else
                For i = 0 To 4
                    rtfRX(i).Text = ""
                Next i
            End If
            Timer2.Enabled = True
            SetFocusMain(True)

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Public Sub mnuClearTXWindow(ByVal sender As Object, ByVal e As EventArgs) Handles mnuClearTXText.Click, mnuClearTX.Click
        Try
            rtfTX.Text = ""
            Timer2.Enabled = True
            SetFocusMain(True)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try


    End Sub

    ''' <summary>
    ''' Performs the same RX clearing as mnuClearRX_Click but without returning focus or restarting
    ''' Timer2.
    ''' </summary>
    Private Sub mnuClrRXBuffer_Click()
        Try


            Dim i As Integer

            If InterfaceType = "Other" Or InterfaceType = "TinyFSK" Or InterfaceType = "Winkey" Or InterfaceType = "nanoIO" Or InterfaceType = "Mortty2R" Then
                For i = 1 To 4
                    rtfRX(i).Text = ""
                Next i
            Else
                For i = 0 To 4
                    rtfRX(i).Text = ""
                Next i
            End If

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Removes the top entry of the call list, and only when an item is selected. ListReposition
    ''' then supplies the selection index to use after the removal.
    ''' </summary>
    Private Sub mnuDelTop()
        Try


            ' An empty list only returns focus to the main window.
            If Calltext.Items.Count = 0 Then
                SetFocusMain(True)
                Exit Sub
            End If

            If Calltext.SelectedIndex > -1 Then
                Calltext.Items.RemoveAt(0)
                Calltext.SelectedIndex = ListReposition(Calltext, Calltext.SelectedIndex, Me)
            End If

            SetFocusMain(True)

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' The four call-stack menu items pass a mode index: 0 is FIFO, 1 is LIFO, 2 is FIFO with mults
    ''' first, and 3 is disabled.
    ''' </summary>
    Private Sub mnuDigCallStackDisabled_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDigCallStackDisabled.Click
        Try
            Call mnuEnableDigCallstack_Click(3)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub mnuDigCallStackEnableFIFO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDigCallStackEnableFIFO.Click
        Try
            Call mnuEnableDigCallstack_Click(0)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub mnuDigCallStackEnableFIFOMults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDigCallStackEnableFIFOMults.Click
        Try
            Call mnuEnableDigCallstack_Click(2)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub mnuDigCallStackEnableLIFO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDigCallStackEnableLIFO.Click
        Try
            Call mnuEnableDigCallstack_Click(1)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Behaves like a radio group across both windows. Every stacking item is unchecked here and in
    ''' each existing DigitalInterface, then the chosen item is checked everywhere.
    ''' </summary>
    Private Sub mnuEnableDigCallstack_Click(ByVal Index As Integer)
        Try


            ' Uncheck all of them
            mnuDigCallStackEnableFIFO.Checked = False
            mnuDigCallStackEnableLIFO.Checked = False
            mnuDigCallStackDisabled.Checked = False
            mnuDigCallStackEnableFIFOMults.Checked = False

            ' Stacking mode is shared, so the other window's menu is kept in step with this one.
            For Each other As DigitalInterface In {DigitalInterface1, DigitalInterface2}
                ' DigitalInterface1 or DigitalInterface2 may be Nothing when only one window is
                ' open, so each one is checked before use.
                If other IsNot Nothing Then
                    other.mnuDigCallStackEnableFIFO.Checked = False
                    other.mnuDigCallStackEnableLIFO.Checked = False
                    other.mnuDigCallStackDisabled.Checked = False
                    other.mnuDigCallStackEnableFIFOMults.Checked = False
                End If
            Next

            ' An Index outside 0 to 3 leaves every item unchecked and DigitalCallStacking
            ' unchanged, yet the index is still saved.
            Select Case Index
                Case 1
                    mnuDigCallStackEnableLIFO.Checked = True
                    DigitalCallStacking = True
                    If DigitalInterface2 IsNot Nothing Then DigitalInterface2.mnuDigCallStackEnableLIFO.Checked = True
                    If DigitalInterface1 IsNot Nothing Then DigitalInterface1.mnuDigCallStackEnableLIFO.Checked = True

                    DigitalCallStackMode = CallStackMode.LIFO
                Case 0
                    mnuDigCallStackEnableFIFO.Checked = True
                    DigitalCallStacking = True
                    If DigitalInterface2 IsNot Nothing Then DigitalInterface2.mnuDigCallStackEnableFIFO.Checked = True
                    If DigitalInterface1 IsNot Nothing Then DigitalInterface1.mnuDigCallStackEnableFIFO.Checked = True

                    DigitalCallStackMode = CallStackMode.FIFO
                Case 3
                    mnuDigCallStackDisabled.Checked = True
                    DigitalCallStacking = False
                    If DigitalInterface2 IsNot Nothing Then DigitalInterface2.mnuDigCallStackDisabled.Checked = True
                    If DigitalInterface1 IsNot Nothing Then DigitalInterface1.mnuDigCallStackDisabled.Checked = True

                    DigitalCallStackMode = CallStackMode.Disabled
                Case 2
                    mnuDigCallStackEnableFIFOMults.Checked = True
                    DigitalCallStacking = True
                    If DigitalInterface2 IsNot Nothing Then DigitalInterface2.mnuDigCallStackEnableFIFOMults.Checked = True
                    If DigitalInterface1 IsNot Nothing Then DigitalInterface1.mnuDigCallStackEnableFIFOMults.Checked = True
                    DigitalCallStackMode = CallStackMode.FIFOWithMultsFirst
            End Select
            ' Both the on/off flag and the mode index are saved; the index goes under the
            ' "DCSLastInFirstOut" key whatever mode it is.
            SaveCYRETECSetting("EnableDigCallstack", DigitalCallStacking)
            SaveCYRETECSetting("DCSLastInFirstOut", Index)
            Timer2.Enabled = True
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    ''' <summary>
    ''' The new value is the opposite of this window's current check. It is then saved and copied to
    ''' the checks in both windows so they agree.
    ''' </summary>
    Public Sub mnuEnableRXWinCallPause_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuEnableRXWinCallPause.Click
        Try


            If (Not mnuEnableRXWinCallPause.Checked) Then
                EnableRXWinCallPause = True
            Else
                EnableRXWinCallPause = False
            End If
            SaveCYRETECSetting("EnableRXWinCallPause", EnableRXWinCallPause)
            If DigitalInterface2 IsNot Nothing Then DigitalInterface2.mnuEnableRXWinCallPause.Checked = EnableRXWinCallPause
            If DigitalInterface1 IsNot Nothing Then DigitalInterface1.mnuEnableRXWinCallPause.Checked = EnableRXWinCallPause
            mnuEnableRXWinCallPause.Checked = EnableRXWinCallPause

            SetFocusMain(True)
            Timer2.Enabled = True
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub


    ''' <summary>
    ''' Toggles HoverMode and saves it under a key for this interface. The variable itself is not
    ''' split per interface, so the last toggle from either window sets it.
    ''' </summary>
    Private Sub mnuHoverMode_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHoverMode.Click
        Try


            Select Case MyInterfacenr
                Case 1
                    With mnuHoverMode

                        If Not (.Checked) Then
                            .Checked = True
                            HoverMode = True
                        Else
                            .Checked = False
                            HoverMode = False
                        End If
                    End With
                    SaveCYRETECSetting("UseHoverMode1", HoverMode)
                Case 2
                    With mnuHoverMode

                        If Not (.Checked) Then
                            .Checked = True
                            HoverMode = True

                        Else
                            .Checked = False
                            HoverMode = False
                        End If
                    End With
                    SaveCYRETECSetting("UseHoverMode2", HoverMode)
            End Select


            SetFocusMain(True)
            Timer2.Enabled = True
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    ''' <summary>
    ''' Selects the Fldigi mode display by calling PSKRTTYSwap with 2. The second argument is 1 for
    ''' the TinyFSK, Winkey, nanoIO and Mortty2R interface types and 0 otherwise.
    ''' </summary>
    Private Sub mnuInterfaceSelectionFldigi_Click(sender As Object, e As EventArgs) Handles mnumodedisplay2.Click
        Try
            If InterfaceType = "TinyFSK" Or _
                InterfaceType = "Winkey" Or _
                InterfaceType = "nanoIO" Or _
                InterfaceType = "Mortty2R" _
            Then
                PSKRTTYSwap(2, 1)
            Else
                PSKRTTYSwap(2, 0)
            End If

        Catch ex As Exception
            HandleError(ex, "", "", "")

        End Try

    End Sub

    ''' <summary>
    ''' Selects the MMTTY mode display by calling PSKRTTYSwap with 0, using the same 1-or-0 second
    ''' argument rule as the Fldigi handler.
    ''' </summary>
    Private Sub mnuInterfaceSelectionMMTTY_Click(sender As Object, e As EventArgs) Handles mnumodedisplay1.Click
        Try

            If InterfaceType = "TinyFSK" Or _
                InterfaceType = "Winkey" Or _
                InterfaceType = "nanoIO" Or _
                InterfaceType = "Mortty2R" _
            Then
                PSKRTTYSwap(0, 1)
            Else
                PSKRTTYSwap(0, 0)
            End If

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

End Class
End Namespace
