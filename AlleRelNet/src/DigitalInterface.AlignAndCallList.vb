' Moves the digital modem's audio tone to an alignment frequency read from settings and shifts the
' radio by the same difference, and keeps the list of captured callsigns on this form.
' Alignbtn_Click reads the current tone from MMTTY (MarkFreq) or Fldigi and compares it with the
' alignment frequency. It sets the modem to that frequency and retunes the radio, taking the sign
' of the shift from the radio's mode group; MMVARI alignment is handed to the matching PSK engine.
' MyInterfacenr (1 for the main window, 2 for SO2R) chooses which window's SpotLocalCallFreq is
' updated. The Calltext handlers and ChangeBaudRate work on the same per-interface state.
Namespace AlleRel.Net
Partial Public Class DigitalInterface
    Inherits System.Windows.Forms.Form

#Region "Variables"
    ''' <summary>
    ''' Set elsewhere; CallTimer_Tick only clears it, once the matching window's callsign box is
    ''' empty.
    ''' </summary>
    Private clicked As Boolean
    ''' <summary>
    ''' Used as MMTTY's current tone in Alignbtn_Click and compared directly with the alignment
    ''' frequency, in the same unit.
    ''' </summary>
    Public MarkFreq As Integer
    ''' <summary>
    ''' ChangeBaudRate posts a rate to MMTTY for interface 1 only when this equals 1.
    ''' </summary>
    Public MMTTYLoaded1 As Short
    ''' <summary>
    ''' Same gate as MMTTYLoaded1, for interface 2.
    ''' </summary>
    Public MMTTYLoaded2 As Short
    ''' <summary>
    ''' Added to the alignment frequency to form the second tone posted to MMTTY and, with reverse
    ''' on, the transmit offset.
    ''' </summary>
    Public ShiftFreq As Short
    Public X As Short
    ''' <summary>
    ''' Last pointer position over Calltext, written by Calltext_MouseMove and used to place the
    ''' right-click menu.
    ''' </summary>
    Private x1 As Single
    Private y1 As Single
#End Region

    ''' <summary>
    ''' Works out delta, the gap between the modem's tone and AF, and scales it by 1/1000 into radio
    ''' frequency units. It posts AF to the modem and moves the radio by delta/1000, up or down by
    ''' sideband group and by which side of AF the tone sits. Example with Fldigi on USB: dial
    ''' 14080.0, tone 1700, AF 1500 gives delta 200, so the radio is set to 14080.2.
    ''' </summary>
    Public Sub Alignbtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Alignbtn.Click
        Dim AF As Integer
        Dim ModemCarrier As Double
        Dim MyMode As String
        Dim Foffset As Double
        ' Stays 0 if MyInterfacenr is neither 1 nor 2, and that 0 is what RadioMode receives.
        Dim nRig As Short
        ' Records whether local spotting was on so that both the normal exit and the Catch block
        ' can switch it back on.
        Dim CheckSkimmers As Boolean

        Try

            Select Case MyInterfacenr
                Case 1
                    nRig = 1
                Case 2
                    nRig = 2
            End Select

            ' Local spotting is held off while the radio is retuned and restored after the mode
            ' Select, even when nothing is changed.
            If IsSpotAllCallsLocally = True Then
                IsSpotAllCallsLocally = False
                CheckSkimmers = True
            End If


            Select Case DigitalMode

                ' Mode 1 reads the RTTY alignment settings (MMTTY default 2125, Fldigi default
                ' 1500). Other modes read only Fldigi's setting, so MMTTY leaves AF at 0 there.
                Case 1

                    Select Case InterfaceType
                        Case "MMTTY"
                            ' Val returns a Double that is rounded into the Integer AF.
                            AF = Val(GetCYRETECSetting("DigitalMMTTYAlignFreq", 2125))
                        Case "Fldigi"
                            AF = Val(GetCYRETECSetting("DigitalFLDIGIAlignFreqRTTY", 1500))
                        Case "MMVARI"

                            Select Case MyInterfacenr
                                Case 1
                                    If PSKEngine1 IsNot Nothing Then
                                        ' MMVARI aligns itself. AF and ModemCarrier both stay 0
                                        ' for MMVARI, so the retune block below exits at once.
                                        PSKEngine1.Alignbtn_OnLButtonClick()
                                    End If
                                Case 2
                                    If PSKEngine2 IsNot Nothing Then
                                        PSKEngine2.Alignbtn_OnLButtonClick()
                                    End If
                            End Select

                    End Select

                Case Else

                    Select Case InterfaceType

                        Case "Fldigi"

                            AF = Val(GetCYRETECSetting("DigitalFLDIGIAlignFreqOther", 1500))

                        Case "MMVARI"

                            Select Case MyInterfacenr

                                Case 1
                                    If PSKEngine1 IsNot Nothing Then
                                        PSKEngine1.Alignbtn_OnLButtonClick()
                                    End If

                                Case 2
                                    If PSKEngine2 IsNot Nothing Then
                                        PSKEngine2.Alignbtn_OnLButtonClick()
                                    End If

                            End Select
                    End Select


            End Select

            ' The dial frequency before any change; every retune below is computed from this value
            ' or from MyRadio.Frequency.
            Foffset = MyRadio.Frequency

            Select Case InterfaceType
                Case "MMTTY"
                    ModemCarrier = MarkFreq
                Case "Fldigi"
                    ' If Fldigi1 is Nothing, ModemCarrier stays 0. With a nonzero AF the retune
                    ' still runs, and its Fldigi cases then exit without acting.
                    If Fldigi1 IsNot Nothing Then ModemCarrier = Fldigi1.iGetModemCarrier()
            End Select


            ' The first case group uses LSB-style arithmetic and the second USB-style. A mode in
            ' neither list, or an unrecognised InterfaceType, changes nothing.
            Select Case AlleRelCommon.ModeClass.RadioMode(nRig, -1)

                Case "LSB", "RTTY", "PSK-R", "AFSK", "CW"

                    ' Already aligned: nothing is posted and the radio is not touched.
                    If ModemCarrier = AF Then Exit Select

                    If ModemCarrier > AF Then
                        ' Tone above AF on this sideband group: the radio is moved down by
                        ' delta/1000.
                        Dim delta = ModemCarrier - AF
                        Select Case InterfaceType
                            Case "MMTTY"
                                ' Message codes 9 and 10 carry AF and AF + ShiftFreq to MMTTY.
                                XMMR.PostMmttyMessage(9, AF)
                                XMMR.PostMmttyMessage(10, AF + ShiftFreq)

                                Select Case MyInterfacenr
                                    Case 1
                                        ' With auto offset on, DigiOffset becomes the negated tone
                                        ' in radio units (AF, or AF + ShiftFreq when reversed).
                                        ' Foffset is raised by delta/1000 so the later subtraction
                                        ' lands back on the starting frequency.
                                        If AutoTXOffset = True Then
                                            If ReverseOn1 = True Then
                                                MyRadio.DigiOffset = -((AF + ShiftFreq) / 1000.0)
                                                Foffset = MyRadio.Frequency + (delta / 1000.0)
                                            Else
                                                MyRadio.DigiOffset = -(AF / 1000.0)
                                                Foffset = MyRadio.Frequency + (delta / 1000.0)
                                            End If
                                        End If
                                    Case 2
                                        If AutoTXOffset2 = True Then
                                            If ReverseOn2 = True Then
                                                MyRadio.DigiOffset = -((AF + ShiftFreq) / 1000.0)
                                                Foffset = MyRadio.Frequency + (delta / 1000.0)
                                            Else
                                                MyRadio.DigiOffset = -(AF / 1000.0)
                                                Foffset = MyRadio.Frequency + (delta / 1000.0)
                                            End If
                                        End If
                                End Select

                                Select Case MyInterfacenr
                                    Case 1
                                        ' With auto offset off, Foffset is still the starting
                                        ' dial, so this and the SetFrequency below use the dial
                                        ' minus delta/1000. With it on they use the unchanged
                                        ' dial.
                                        MainEntryWindow.SpotLocalCallFreq = Foffset - (delta / 1000.0)
                                    Case 2
                                        SO2RWindow.SpotLocalCallFreq = Foffset - (delta / 1000.0)
                                End Select

                                MyRadio.SetFrequency(Foffset - (delta / 1000.0), True, False, False, True)


                            Case "Fldigi"


                                ' Fldigi1 is shared by both interface numbers; without it neither
                                ' the modem nor the radio is changed.
                                If Fldigi1 Is Nothing Then Exit Select

                                ' Every path through this If sets Fldigi1 to AF and lowers the
                                ' radio by delta/1000 from the dial captured earlier.
                                If DigitalMMTYIo.DigitalMode = 1 Then

                                    If AlleRelCommon.ModeClass.RadioMode(nRig, -1) = "RTTY" Or _
                                    AlleRelCommon.ModeClass.RadioMode(nRig, -1) = "RTTY-R" Then
                                        Fldigi1.iSetModemCarrier(AF)
                                        MyRadio.SetFrequency(Foffset - (delta / 1000.0), True, False, False, True)
                                    Else
                                        Fldigi1.iSetModemCarrier(AF)
                                        MyRadio.SetFrequency(Foffset - (delta / 1000.0), True, False, False, True)
                                    End If
                                Else
                                    Fldigi1.iSetModemCarrier(AF)
                                    MyRadio.SetFrequency(Foffset - (delta / 1000.0), True, False, False, True)
                                End If

                                Select Case MyInterfacenr
                                    Case 1
                                        ' The spot frequency uses the same value just sent to the
                                        ' radio.
                                        MainEntryWindow.SpotLocalCallFreq = Foffset - (delta / 1000.0)
                                    Case 2
                                        SO2RWindow.SpotLocalCallFreq = Foffset - (delta / 1000.0)
                                End Select

                        End Select
                    Else


                        ' Tone below AF on this sideband group: mirror of the branch above, so the
                        ' radio is moved up by delta/1000. Example: tone 2000 and AF 2125 give
                        ' delta 125, so the radio goes up 0.125.
                        Dim delta = AF - ModemCarrier
                        Select Case InterfaceType
                            Case "MMTTY"
                                XMMR.PostMmttyMessage(9, AF)
                                XMMR.PostMmttyMessage(10, AF + ShiftFreq)

                                Select Case MyInterfacenr
                                    Case 1
                                        If AutoTXOffset = True Then
                                            If ReverseOn1 = True Then
                                                MyRadio.DigiOffset = -((AF + ShiftFreq) / 1000.0)
                                                ' Foffset drops by delta/1000 here so the later
                                                ' addition of delta/1000 brings the value passed to
                                                ' SetFrequency back to the starting frequency.
                                                Foffset = MyRadio.Frequency - (delta / 1000.0)
                                            Else
                                                MyRadio.DigiOffset = -(AF / 1000.0)
                                                Foffset = MyRadio.Frequency - (delta / 1000.0)
                                            End If
                                        End If
                                    Case 2
                                        If AutoTXOffset2 = True Then
                                            If ReverseOn2 = True Then
                                                MyRadio.DigiOffset = -((AF + ShiftFreq) / 1000.0)
                                                Foffset = MyRadio.Frequency - (delta / 1000.0)
                                            Else
                                                MyRadio.DigiOffset = -(AF / 1000.0)
                                                Foffset = MyRadio.Frequency - (delta / 1000.0)
                                            End If
                                        End If
                                End Select

                                Select Case MyInterfacenr
                                    Case 1
                                        MainEntryWindow.SpotLocalCallFreq = Foffset + (delta / 1000.0)
                                    Case 2
                                        SO2RWindow.SpotLocalCallFreq = Foffset + (delta / 1000.0)
                                End Select


                                MyRadio.SetFrequency(Foffset + (delta / 1000.0), True, False, False, True)

                            Case "Fldigi"

                                If Fldigi1 Is Nothing Then Exit Select

                                ' Each path sets Fldigi1 to AF and raises the radio by delta/1000.
                                If DigitalMMTYIo.DigitalMode = 1 Then
                                    If AlleRelCommon.ModeClass.RadioMode(nRig, -1) = "RTTY" Or _
                                    AlleRelCommon.ModeClass.RadioMode(nRig, -1) = "RTTY-R" Then
                                        Fldigi1.iSetModemCarrier(AF)
                                        MyRadio.SetFrequency(Foffset + (delta / 1000.0), True, False, False, True)
                                    Else
                                        Fldigi1.iSetModemCarrier(AF)
                                        MyRadio.SetFrequency(Foffset + (delta / 1000.0), True, False, False, True)
                                    End If
                                Else
                                    Fldigi1.iSetModemCarrier(AF)
                                    MyRadio.SetFrequency(Foffset + (delta / 1000.0), True, False, False, True)
                                End If
                                Select Case MyInterfacenr
                                    Case 1
                                        MainEntryWindow.SpotLocalCallFreq = Foffset + (delta / 1000.0)
                                    Case 2
                                        SO2RWindow.SpotLocalCallFreq = Foffset + (delta / 1000.0)
                                End Select

                        End Select
                    End If

                ' Second sideband group: signs are the reverse of the first, and DigiOffset is
                ' positive rather than negated.
                Case "USB", "RTTY-R", "PSK", "AFSK-R", "CW-R"

                    If ModemCarrier = AF Then Exit Select

                    If ModemCarrier > AF Then

                        ' Tone above AF: the radio is moved up by delta/1000. Example with MMTTY
                        ' and auto offset off: tone 2295, AF 2125, delta 170, dial 7040.0 gives
                        ' 7040.17.
                        Dim delta = ModemCarrier - AF

                        Select Case InterfaceType
                            Case "MMTTY"
                                XMMR.PostMmttyMessage(9, AF)
                                XMMR.PostMmttyMessage(10, AF + ShiftFreq)

                                Select Case MyInterfacenr
                                    Case 1
                                        If AutoTXOffset = True Then
                                            If ReverseOn1 = True Then
                                                MyRadio.DigiOffset = ((AF + ShiftFreq) / 1000.0)
                                                ' Subtracting here and adding delta/1000 at
                                                ' SetFrequency cancel, so with auto offset on the
                                                ' radio is sent its starting frequency.
                                                Foffset = Foffset - (delta / 1000.0)
                                            Else
                                                MyRadio.DigiOffset = (AF / 1000.0)
                                                Foffset = Foffset - (delta / 1000.0)
                                            End If
                                        End If
                                    Case 2
                                        If AutoTXOffset2 = True Then
                                            If ReverseOn2 = True Then
                                                MyRadio.DigiOffset = ((AF + ShiftFreq) / 1000.0)
                                                Foffset = Foffset - (delta / 1000.0)
                                            Else
                                                MyRadio.DigiOffset = (AF / 1000.0)
                                                Foffset = Foffset - (delta / 1000.0)
                                            End If
                                        End If
                                End Select

                                Select Case MyInterfacenr
                                    Case 1
                                        MainEntryWindow.SpotLocalCallFreq = Foffset + (delta / 1000.0)
                                    Case 2
                                        SO2RWindow.SpotLocalCallFreq = Foffset + (delta / 1000.0)
                                End Select


                                MyRadio.SetFrequency(Foffset + (delta / 1000.0), True, False, False, True)


                            Case "Fldigi"

                                If Fldigi1 Is Nothing Then Exit Select

                                ' Each path sets Fldigi1 to AF and raises the radio by delta/1000.
                                If DigitalMMTYIo.DigitalMode = 1 Then
                                    If AlleRelCommon.ModeClass.RadioMode(nRig, -1) = "RTTY" Or _
                                    AlleRelCommon.ModeClass.RadioMode(nRig, -1) = "RTTY-R" Then
                                        Fldigi1.iSetModemCarrier(AF)
                                        MyRadio.SetFrequency(Foffset + (delta / 1000.0), True, False, False, True)
                                    Else
                                        Fldigi1.iSetModemCarrier(AF)
                                        MyRadio.SetFrequency(Foffset + (delta / 1000.0), True, False, False, True)
                                    End If
                                Else
                                    Fldigi1.iSetModemCarrier(AF)
                                    MyRadio.SetFrequency(Foffset + (delta / 1000.0), True, False, False, True)
                                End If

                                Select Case MyInterfacenr
                                    Case 1
                                        MainEntryWindow.SpotLocalCallFreq = Foffset + (delta / 1000.0)
                                    Case 2
                                        SO2RWindow.SpotLocalCallFreq = Foffset + (delta / 1000.0)
                                End Select

                        End Select

                    Else

                        ' Tone below AF: the radio is moved down by delta/1000.
                        Dim delta = AF - ModemCarrier
                        Select Case InterfaceType
                            Case "MMTTY"
                                XMMR.PostMmttyMessage(9, AF)
                                XMMR.PostMmttyMessage(10, AF + ShiftFreq)

                                Select Case MyInterfacenr
                                    Case 1
                                        If AutoTXOffset = True Then
                                            If ReverseOn1 = True Then
                                                MyRadio.DigiOffset = ((AF + ShiftFreq) / 1000.0)
                                                ' Adding here and subtracting delta/1000 at
                                                ' SetFrequency cancel, so with auto offset on the
                                                ' radio is sent its starting frequency.
                                                Foffset = Foffset + (delta / 1000.0)
                                            Else
                                                MyRadio.DigiOffset = (AF / 1000.0)
                                                Foffset = Foffset + (delta / 1000.0)
                                            End If
                                        End If
                                    Case 2
                                        If AutoTXOffset2 = True Then
                                            If ReverseOn2 = True Then
                                                MyRadio.DigiOffset = ((AF + ShiftFreq) / 1000.0)
                                                Foffset = Foffset + (delta / 1000.0)
                                            Else
                                                MyRadio.DigiOffset = (AF / 1000.0)
                                                Foffset = Foffset + (delta / 1000.0)
                                            End If
                                        End If
                                End Select

                                Select Case MyInterfacenr
                                    Case 1
                                        MainEntryWindow.SpotLocalCallFreq = Foffset - (delta / 1000.0)
                                    Case 2
                                        SO2RWindow.SpotLocalCallFreq = Foffset - (delta / 1000.0)
                                End Select


                                MyRadio.SetFrequency(Foffset - (delta / 1000.0), True, False, False, True)


                            Case "Fldigi"

                                If Fldigi1 Is Nothing Then Exit Select

                                ' Each path sets Fldigi1 to AF and lowers the radio by delta/1000.
                                If DigitalMMTYIo.DigitalMode = 1 Then
                                    If AlleRelCommon.ModeClass.RadioMode(nRig, -1) = "RTTY" Or _
                                    AlleRelCommon.ModeClass.RadioMode(nRig, -1) = "RTTY-R" Then
                                        Fldigi1.iSetModemCarrier(AF)
                                        MyRadio.SetFrequency(Foffset - (delta / 1000.0), True, False, False, True)
                                    Else
                                        Fldigi1.iSetModemCarrier(AF)
                                        MyRadio.SetFrequency(Foffset - (delta / 1000.0), True, False, False, True)
                                    End If
                                Else
                                    Fldigi1.iSetModemCarrier(AF)
                                    MyRadio.SetFrequency(Foffset - (delta / 1000.0), True, False, False, True)
                                End If

                                Select Case MyInterfacenr
                                    Case 1
                                        MainEntryWindow.SpotLocalCallFreq = Foffset - (delta / 1000.0)
                                    Case 2
                                        SO2RWindow.SpotLocalCallFreq = Foffset - (delta / 1000.0)
                                End Select

                        End Select
                    End If
            End Select

            ' Restores local spotting only if this call turned it off.
            If CheckSkimmers = True Then IsSpotAllCallsLocally = True

        Catch ex As Exception
            ' Restored before HandleError so that a failed retune does not leave local spotting
            ' disabled.
            If CheckSkimmers = True Then IsSpotAllCallsLocally = True
            HandleError(ex, "", "", "")

        End Try

    End Sub

    Private Sub Callsend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Callsend.Click
        Try

            ' Both the button and a double-click on the list go through GrabCallsign with the same
            ' arguments.
            Call GrabCallsign(False, False)

        Catch ex As Exception
            HandleError(ex, "", "", "")

        End Try
    End Sub

    Private Sub Calltext_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Calltext.DoubleClick
        Try

            Call GrabCallsign(False, False)

        Catch ex As Exception
            HandleError(ex, "", "", "")

        End Try
    End Sub

    Private Sub Calltext_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Calltext.MouseDown
        Try
            If e.Button = Windows.Forms.MouseButtons.Right Then
                ' Uses the position saved by the last MouseMove rather than the event's own
                ' coordinates; both are relative to Calltext.
                Dim p As New Point(x1, y1)
                Me.CalltextContextMenuStrip.Show(Calltext, p)
            End If


        Catch ex As Exception
            HandleError(ex, "", "", "")

        End Try

    End Sub

    Private Sub Calltext_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Calltext.MouseMove
        x1 = e.X
        y1 = e.Y
    End Sub

    Public Sub CallTextClearCall(ByVal astr As String)
        ' Walks backwards so that RemoveAt does not shift items still to be checked; every entry
        ' equal to astr is removed, duplicates included.
        For n As Integer = Calltext.Items.Count - 1 To 0 Step -1
            If Calltext.Items(n) = astr Then
                Calltext.Items.RemoveAt(n)
            End If
        Next
    End Sub

    Public Sub CallTextCallClear()

        Try
            ' An empty list still hands focus back to the main window.
            If Calltext.Items.Count = 0 Then
                AlleRelCommon.SetFocusMain(True)
                Exit Sub
            End If

            If Calltext.SelectedIndex > -1 Then
                ' Removing by object takes out the first entry equal to the selected value, which
                ' is the selected row unless an earlier duplicate exists.
                Calltext.Items.Remove(Calltext.SelectedItem)

                If Calltext.Items.Count > 0 Then
                    ' Reselects the first entry so that a selection remains while any items are
                    ' left.
                    Calltext.SelectedIndex = 0
                End If
            End If

            AlleRelCommon.SetFocusMain(True)

        Catch ex As Exception
            HandleError(ex, "", "", "")

        End Try
    End Sub

    Public Sub CallTextClear()

        If Calltext.Items.Count > 0 Then
            Calltext.Items.Clear()
        End If

        AlleRelCommon.SetFocusMain(True)

    End Sub

    ''' <summary>
    ''' Only watches while clicked is True. A missing window is skipped, and clicked is reset only
    ''' when that window's callsign text is empty.
    ''' </summary>
    Private Sub CallTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CallTimer.Tick

        Try
            If clicked = False Then Exit Sub

            Select Case MyInterfacenr
                Case 1
                    ' Main window
                    If IsNothing(MainEntryWindow) = False Then
                        If Len(MainEntryWindow.CallSign.Text) = 0 Then clicked = False
                    End If


                Case 2
                    ' SO2R
                    If IsNothing(SO2RWindow) = False Then
                        If Len(SO2RWindow.CallSign.Text) = 0 Then clicked = False
                    End If

            End Select

        Catch ex As Exception
            HandleError(ex, "", "", "")

        End Try

    End Sub

    ''' <summary>
    ''' MMTTY receives the raw rate, while MMVARI receives rate / 100 as a speed-list value. Any
    ''' other interface type does nothing.
    ''' </summary>
    Public Sub ChangeBaudRate(ByVal rate As Long)

        Try

            Select Case InterfaceType
                Case "MMTTY"

                    Select Case MyInterfacenr

                        Case 1
                            ' The rate is posted only when MMTTY is loaded for this interface and
                            ' that interface is in digital mode 1. Codes 32774 and 8 both carry
                            ' the same rate.
                            If MMTTYLoaded1 = 1 Then
                                If DigitalMode = 1 Then
                                    XMMR.PostMmttyMessage(32774, rate)
                                    XMMR.PostMmttyMessage(8, rate)
                                End If
                            End If
                        Case 2
                            If MMTTYLoaded2 = 1 Then
                                If DigitalMode2 = 1 Then
                                    XMMR.PostMmttyMessage(32774, rate)
                                    XMMR.PostMmttyMessage(8, rate)
                                End If
                            End If

                    End Select


                Case "MMVARI"

                    Dim cbr As Double

                    ' Both branches compute the same value; for example 4545 becomes 45.45.
                    If rate <> 4545 Then
                        cbr = rate / 100
                    Else
                        cbr = rate / 100
                    End If

                    Dim i As Integer


                    Select Case MyInterfacenr
                        Case 1
                            ' Picks the first Speed0 entry equal to cbr. If none matches, the Text
                            ' is left as it was.
                            For i = 0 To DigitalMMTYIo.PSKEngine1.Speed0.Items.Count - 1
                                If DigitalMMTYIo.PSKEngine1.Speed0.Items.Item(i) = cbr Then
                                    DigitalMMTYIo.PSKEngine1.Speed0.Text = DigitalMMTYIo.PSKEngine1.Speed0.Items(i)
                                    Exit For
                                End If
                            Next i
                            ' Runs the speed handler with index 0 whether or not a matching entry
                            ' was found.
                            DigitalMMTYIo.PSKEngine1.Speed_Click(0)

                        Case 2
                            For i = 0 To DigitalMMTYIo.PSKEngine2.Speed0.Items.Count - 1
                                If DigitalMMTYIo.PSKEngine2.Speed0.Items.Item(i) = cbr Then
                                    DigitalMMTYIo.PSKEngine2.Speed0.Text = DigitalMMTYIo.PSKEngine2.Speed0.Items(i)
                                    Exit For
                                End If
                            Next i
                            DigitalMMTYIo.PSKEngine2.Speed_Click(0)
                    End Select

                Case "FLDIGI"

            End Select


        Catch ex As Exception
            HandleError(ex, "", "", "")

        End Try

    End Sub
End Class
End Namespace
