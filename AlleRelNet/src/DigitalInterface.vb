' Stops whatever digital transmission this form is driving and puts the shared transmit state and
' button styling back to receive. AbortXmit branches first on InterfaceType, then usually on
' MyInterfacenr (1 or 2), to pick one of two parallel sets of engines, ports, macro sets and entry
' windows. Other code reads shared flags such as xmit, RTTYIsSending and EndSubstitutions, and
' each branch clears them alongside its hardware step. SetAlignment only forwards to the alignment
' button's click handler.
Imports System.Runtime.InteropServices
Imports System.Threading
Imports Microsoft.VisualBasic.FileIO

Namespace AlleRel.Net
Partial Public Class DigitalInterface
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Paired with fNormal8: the bold font marks the receive/abort side as active once transmission
    ''' is stopped.
    ''' </summary>
    Dim fBold8 As System.Drawing.Font
    ''' <summary>
    ''' Only touched in the Dxp38 branch, where PTTOff is called after the abort routine.
    ''' </summary>
    Dim DXP38 As Dxp38TNC
    ''' <summary>
    ''' Can be Nothing; the Fldigi branch then skips its own steps but still runs the common tail of
    ''' AbortXmit.
    ''' </summary>
    Dim Fldigi1 As clsFldigiXMLRPC
    Dim fNormal8 As Font
    ''' <summary>
    ''' Selects the AbortXmit branch by exact, case-sensitive text; an unmatched value runs only the
    ''' common tail.
    ''' </summary>
    Public InterfaceType As String
    ''' <summary>
    ''' Only entries 24 and 25 are used here, and each abort gives them the same font and colour
    ''' pair.
    ''' </summary>
    Dim Macro() As System.Windows.Forms.Button
    ''' <summary>
    ''' Slot number 1 or 2; any other value skips the per-slot work in the branches that test it.
    ''' </summary>
    Public MyInterfacenr As Short
    Public RadioNr As Short
    ''' <summary>
    ''' Cleared only in the MMTTY branch, once PTT has been dropped.
    ''' </summary>
    Private WaitingforPTTOff As Boolean
    ''' <summary>
    ''' Set only in the MMTTY branch, before the PTT call, and never cleared in this method.
    ''' </summary>
    Dim Aborting As Boolean

    ''' <summary>
    ''' Ends transmission for the current interface. The hardware or engine is stopped first, then
    ''' the TX text and the sending flags are cleared. The button fonts and focus are reset for
    ''' every interface type at the end.
    ''' </summary>
    Public Sub AbortXmit()
        Try
            Select Case InterfaceType
                Case "MMVARI"
                    Select Case MyInterfacenr
                        Case 1
                            PSKEngine1.AbortTX()
                        Case 2
                            PSKEngine2.AbortTX()
                    End Select

                    ' The MMVARI path sets focus here and again in the common tail.
                    SetFocusMain(True)
                    xmit = False
                    Timer2.Enabled = True
                Case "MMTTY"
                    Aborting = True
                    ' PTT is released through the MMTTY link before xmit and the TX text are
                    ' cleared.
                    XMMR.SetMmttyPTT(0)
                    xmit = False
                    rtfTX.Text = ""
                    WaitingforPTTOff = False
                Case "Fldigi"
                    ' Exit Select leaves only the Fldigi case, so the font and focus reset below
                    ' still runs.
                    If Fldigi1 Is Nothing Then Exit Select
                    Fldigi1.AbortTX()
                    Select Case MyInterfacenr
                        Case 1
                            ' Same dot colour the Dxp38 branch uses for each slot.
                            MainEntryWindow.Reddot.ForeColor = ColorTranslator.FromOle(192)
                        Case 2
                            SO2RWindow.Reddot.ForeColor = ColorTranslator.FromOle(192)
                    End Select
                    rtfTX.Text = ""
                    ' Fldigi's TX buffer is cleared after the local text box, then its RX polling
                    ' timer restarts.
                    Fldigi1.nClearTX()
                    FldigiRXTextTimer.Enabled = True
                    Timer2.Enabled = True
                Case "Other", "TinyFSK", "nanoIO", "Mortty2R"
                    Select Case MyInterfacenr
                        Case 1
                            ' Macro 26 from this slot's macro set is the abort text. It is
                            ' substituted with blank arguments and then written raw to the port.
                            ' Loading and substitution run even when no port exists.
                            LoadMacros(MacroSetName1)
                            macrostr(26) = StringSubstitutions(macrostr(26), "", "", "", "", "", "", "", "", "", "", "", "", False, -1, 0)
                            ' Without a port, slot 1 does none of the receive reset below and only
                            ' clears the two sending flags at the end.
                            If TypeName(DigitalPort) <> "Nothing" Then
                                ' Slot 1 drops station transmit before writing the abort text,
                                ' whereas slot 2 drops it afterwards.
                                Station.SetXmit(False, "")
                                If DigitalPort IsNot Nothing Then DigitalPort.CYRETECCommPort.Output = macrostr(26)
                                CommandPrompt1 = False
                                Macro(24).Font = fNormal8
                                Macro(25).Font = fBold8
                                MyRadio.isRX = True
                                rtfTX.Text = ""
                                ' Pending end-of-message substitutions run once and are then
                                ' emptied, so a later abort or send cannot repeat them.
                                If Len(EndSubstitutions) > 0 Then
                                    StringSubstitutions(EndSubstitutions, "", "", "", "", "", "", "", "", "", "", "", "", False, -1, 0)
                                    EndSubstitutions = ""
                                End If
                                xmit = False
                                Macro(24).BackColor = SystemColors.Control
                                Macro(25).BackColor = ColorTranslator.FromOle(49152)
                            End If
                            RTTYIsSending = False
                            RTTY1isSending = False
                        Case 2
                            LoadMacros(MacroSetName2)
                            macrostr(26) = StringSubstitutions(macrostr(26), "", "", "", "", "", "", "", "", "", "", "", "", False, -1, 0)
                            ' Exit Select here leaves the whole slot-2 case, so unlike slot 1 the
                            ' sending flags stay set when there is no port.
                            If TypeName(DigitalPort2) = "Nothing" Then Exit Select
                            If DigitalPort2 IsNot Nothing Then DigitalPort2.CYRETECCommPort.Output = macrostr(26)
                            CommandPrompt2 = False
                            Macro(24).Font = fNormal8
                            Macro(25).Font = fBold8
                            MyRadio.isRX = True
                            Station.SetXmit(False, "")
                            rtfTX.Text = ""
                            If Len(EndSubstitutions) > 0 Then
                                StringSubstitutions(EndSubstitutions, "", "", "", "", "", "", "", "", "", "", "", "", False, -1, 0)
                                EndSubstitutions = ""
                            End If
                            xmit = False
                            Macro(24).BackColor = SystemColors.Control
                            Macro(25).BackColor = ColorTranslator.FromOle(49152)
                            RTTYIsSending = False
                            RTTY2isSending = False
                    End Select
                Case "Winkey"
                    Select Case MyInterfacenr
                        Case 1
                            LoadMacros(MacroSetName1)
                            macrostr(26) = StringSubstitutions(macrostr(26), "", "", "", "", "", "", "", "", "", "", "", "", False, -1, 0)
                            ' For Winkey the abort macro is sent as CW through the keyer, using
                            ' the active radio's PTT delay.
                            Call SetCWToSend(macrostr(26))
                            CW.CWPort.sendstr(macrostr(26), "RTTY", Station.ActiveRadio.PTTDelay)
                            MyRadio.SetXmit(False)
                            MyRadio.isRX = True
                            xmit = False

                            RTTYIsSending = False
                            RTTY1isSending = False
                            IsSending = False
                            rtfTX.Text = ""
                            If Len(EndSubstitutions) > 0 Then
                                StringSubstitutions(EndSubstitutions, "", "", "", "", "", "", "", "", "", "", "", "", False, -1, 0)
                                EndSubstitutions = ""
                            End If

                            Macro(24).Font = fNormal8
                            Macro(25).Font = fBold8
                            Macro(24).BackColor = SystemColors.Control
                            Macro(25).BackColor = ColorTranslator.FromOle(49152)
                            EntryWindow.SetDotColors(False)
                            ' The dot and repeat timer are chosen by the active radio's number,
                            ' not by MyInterfacenr.
                            Select Case Station.ActiveRadio.RadioNr
                                Case 1
                                    MainEntryWindow.Reddot.ForeColor = AppStyles.MultColor
                                    ' The repeat timer's state is read from its Tag. "5" enables
                                    ' it, "-1" disables it, and non-numeric text leaves it
                                    ' unchanged.
                                    If IsNumeric(MainEntryWindow.RepeatTimer.Tag) Then
                                        MainEntryWindow.RepeatTimer.Enabled = (Val(MainEntryWindow.RepeatTimer.Tag) >= 0)
                                    End If
                                Case 2
                                    SO2RWindow.Reddot.ForeColor = AppStyles.MultColor
                                    If IsNumeric(SO2RWindow.RepeatTimer.Tag) Then
                                        SO2RWindow.RepeatTimer.Enabled = (Val(SO2RWindow.RepeatTimer.Tag) >= 0)
                                    End If
                            End Select
                        Case 2
                            LoadMacros(MacroSetName2)
                            macrostr(26) = StringSubstitutions(macrostr(26), "", "", "", "", "", "", "", "", "", "", "", "", False, -1, 0)
                            Call SetCWToSend(macrostr(26))
                            CW.CWPort.sendstr(macrostr(26), "RTTY", Station.ActiveRadio.PTTDelay)
                            Macro(24).Font = fNormal8
                            Macro(25).Font = fBold8
                            MyRadio.isRX = True
                            MyRadio.SetXmit(False)
                            rtfTX.Text = ""
                            If Len(EndSubstitutions) > 0 Then
                                StringSubstitutions(EndSubstitutions, "", "", "", "", "", "", "", "", "", "", "", "", False, -1, 0)
                                EndSubstitutions = ""
                            End If
                            xmit = False
                            RTTYIsSending = False
                            RTTY2isSending = False
                            IsSending = False
                            Macro(24).BackColor = SystemColors.Control
                            Macro(25).BackColor = ColorTranslator.FromOle(49152)

                            EntryWindow.SetDotColors(False)
                            ' Same window choice as slot 1: it follows the active radio, so
                            ' aborting slot 2 can update the main entry window.
                            Select Case Station.ActiveRadio.RadioNr
                                Case 1
                                    MainEntryWindow.Reddot.ForeColor = AppStyles.MultColor
                                    If IsNumeric(MainEntryWindow.RepeatTimer.Tag) Then
                                        MainEntryWindow.RepeatTimer.Enabled = (Val(MainEntryWindow.RepeatTimer.Tag) >= 0)
                                    End If
                                Case 2
                                    SO2RWindow.Reddot.ForeColor = AppStyles.MultColor
                                    If IsNumeric(SO2RWindow.RepeatTimer.Tag) Then
                                        SO2RWindow.RepeatTimer.Enabled = (Val(SO2RWindow.RepeatTimer.Tag) >= 0)
                                    End If
                            End Select
                    End Select
                Case "Dxp38"
                    MyRadio.SetXmit(False)

                    Select Case MyInterfacenr
                        Case 1
                            ' intnum is shared and passed to DIO_InterfaceVariable; a slot other
                            ' than 1 or 2 passes its previous value.
                            intnum = 1
                            MainEntryWindow.Reddot.ForeColor = ColorTranslator.FromOle(192)
                        Case 2
                            intnum = 2
                            SO2RWindow.Reddot.ForeColor = ColorTranslator.FromOle(192)
                    End Select
                    Call DIO_InterfaceVariable(intnum)
                    cmdTX.BackColor = SystemColors.Control
                    ' Same number used as the macro abort colour, converted here with FromWin32
                    ' instead of FromOle.
                    cmdAbort.BackColor = ColorTranslator.FromWin32(CInt(Val(49152)))

                    ' The DXP38 abort routine runs before PTT is turned off on the DXP38 object.
                    Call DXP38Abort()
                    DXP38.PTTOff()
                    xmit = False
                    rtfTX.Text = ""
                    Timer2.Enabled = True
                Case "WSJTX-JTTY"
                    Select Case MyInterfacenr
                        Case 1
                            ' The abort is a tagged text line sent over the JTTY TCP link.
                            ' CommandPrompt1 is set True here, while the serial interfaces set it
                            ' False.
                            WSJTRadio1.JTTYTCPOutput("<ABORT>" + vbCrLf)
                            CommandPrompt1 = True
                            Macro(24).Font = fNormal8
                            Macro(25).Font = fBold8
                            rtfTX.Text = ""
                            If Len(EndSubstitutions) > 0 Then
                                StringSubstitutions(EndSubstitutions, "", "", "", "", "", "", "", "", "", "", "", "", False, -1, 0)
                                EndSubstitutions = ""
                            End If
                            xmit = False
                            RTTYIsSending = False
                            RTTY1isSending = False
                            cmdTX.BackColor = SystemColors.Control
                            cmdAbort.BackColor = ColorTranslator.FromWin32(CInt(Val(49152)))
                            xmit = False
                        Case 2
                            ' Unlike slot 1, slot 2 leaves the macro button fonts as they are.
                            WSJTRadio2.JTTYTCPOutput("<ABORT>" + vbCrLf)
                            CommandPrompt2 = True
                            rtfTX.Text = ""
                            If Len(EndSubstitutions) > 0 Then
                                StringSubstitutions(EndSubstitutions, "", "", "", "", "", "", "", "", "", "", "", "", False, -1, 0)
                                EndSubstitutions = ""
                            End If
                            xmit = False
                            RTTYIsSending = False
                            RTTY2isSending = False
                            cmdTX.BackColor = SystemColors.Control
                            cmdAbort.BackColor = ColorTranslator.FromWin32(CInt(Val(49152)))
                            xmit = False
                    End Select
            End Select

            ' Common tail reached by every interface type, including unmatched ones and the Fldigi
            ' early exit.
            cmdTX.Font = fNormal8
            cmdAbort.Font = fBold8

            SetFocusMain(True)

        Catch ex As Exception
            ' An exception skips all remaining steps, including this tail, so state may be left
            ' only partly reset to receive.
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Reapplies alignment by calling the alignment button's click handler with empty event
    ''' arguments.
    ''' </summary>
    Public Sub SetAlignment()
        Call Alignbtn_Click(Me, New System.EventArgs)
    End Sub


End Class
End Namespace
