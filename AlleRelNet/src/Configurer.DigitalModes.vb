' Digital-mode settings on the configuration form are handled here: catching a key code, choosing
' AFSK or FSK for each MMTTY and MMVARI slot, and filling the radio mode lists. The radio-button
' handlers write their choice straight into DigitalMMTYIo and uncheck the partner button
' themselves. Each mode-combo DropDown handler first strips the six digital entries, looks up the
' port for a radio, and exits early if there is none. Otherwise it calls SetUpRadioCodes,
' re-inserts the entries at positions 3 to 8, and drops each one the radio does not accept as a
' radio code.
Imports AlleRel.Net
Namespace AlleRel.Net
Partial Friend Class Configurer
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows the numeric key code of the pressed key in the box, so pressing A displays 65; the
    ''' KeyPress handler below then cancels the typed character, so the box text comes only from
    ''' these two handlers.
    ''' </summary>
    Private Sub InsKeycodeText_KeyDown(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles InsKeycodeText.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        ' KeyData carries the modifier flags above the low 16 bits, so integer division by &H10000
        ' leaves them as a small number: 1 for Shift, 2 for Control, 4 for Alt, and sums such as 3
        ' for Shift+Control.
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        InsKeycodeText.Text = KeyCode
        KeyCode = 0
    End Sub

    ''' <summary>
    ''' Fires after KeyDown for character keys, so for the zero key it overwrites the key code (48
    ''' on the main row, 96 on the keypad) with the text "0".
    ''' </summary>
    Private Sub InsKeycodeText_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles InsKeycodeText.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If Chr(KeyAscii) = "0" Then
            InsKeycodeText.Text = "0"
        End If

        ' Forcing the code to zero and writing it back turns every typed character into a null
        ' character.
        KeyAscii = 0

        eventArgs.KeyChar = Chr(KeyAscii)

        ' KeyAscii is always zero at this point, so Handled is always set and the text box never
        ' inserts the typed character itself.
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Both MMTTY 1 buttons share this handler; the button's Tag picks the mode, 0 for AFSK and 1
    ''' for FSK, and any other Tag value changes nothing.
    ''' </summary>
    Private Sub MMTTY1Mode_Click(sender As Object, e As EventArgs) Handles MMTTY1Mode0.Click, MMTTY1Mode1.Click
        Dim Index As Integer
        ' If the sender is not a RadioButton, Index stays at its default of 0 and the AFSK branch
        ' runs; Tag is converted to Integer at run time, so a non-numeric Tag would throw.
        If TypeOf sender Is RadioButton Then
            Dim r As RadioButton = CType(sender, RadioButton)
            Index = r.Tag
        End If
        ' Unchecking the other button here keeps the pair exclusive even if the two buttons are
        ' not grouped by the form.
        Select Case Index
            Case 0
                MMTTY1Mode1.Checked = False
                DigitalMMTYIo.MMTTY1Type = "AFSK"
            Case 1
                MMTTY1Mode0.Checked = False
                DigitalMMTYIo.MMTTY1Type = "FSK"
        End Select
    End Sub

    ''' <summary>
    ''' Same Tag-driven AFSK/FSK selection as MMTTY 1, written to the second MMTTY slot.
    ''' </summary>
    Private Sub MMTTY2Mode_Click(sender As Object, e As EventArgs) Handles MMTTY2Mode0.Click, MMTTY2Mode1.Click
        Dim Index As Integer
        If TypeOf sender Is RadioButton Then
            Dim r As RadioButton = CType(sender, RadioButton)
            Index = r.Tag
        End If
        Select Case Index
            Case 0
                MMTTY2Mode1.Checked = False
                DigitalMMTYIo.MMTTY2Type = "AFSK"
            Case 1
                MMTTY2Mode0.Checked = False
                DigitalMMTYIo.MMTTY2Type = "FSK"
        End Select
    End Sub

    ''' <summary>
    ''' Choosing AFSK also disables the FSK port-type combo and its label, and the FSK handler below
    ''' enables them again, so the port type can be edited only while FSK is selected.
    ''' </summary>
    Private Sub MMVARI1Mode0_Click(sender As Object, e As EventArgs) Handles MMVARI1Mode0.Click
        MMVARI1Mode1.Checked = False
        DigitalMMTYIo.MMVARI1Type = "AFSK"
        cmbMMVARI1FSKPortType.Enabled = False
        Label5.Enabled = False
    End Sub

    Private Sub MMVARI1Mode1_Click(sender As Object, e As EventArgs) Handles MMVARI1Mode1.Click
        MMVARI1Mode0.Checked = False
        DigitalMMTYIo.MMVARI1Type = "FSK"
        cmbMMVARI1FSKPortType.Enabled = True
        Label5.Enabled = True
    End Sub

    ''' <summary>
    ''' Mirrors the MMVARI 1 pair for the second MMVARI slot, using its own port-type combo and
    ''' label.
    ''' </summary>
    Private Sub MMVARI2Mode0_Click(sender As Object, e As EventArgs) Handles MMVARI2Mode0.Click
        MMVARI2Mode1.Checked = False
        DigitalMMTYIo.MMVARI2Type = "AFSK"
        cmbMMVARI2FSKPortType.Enabled = False
        Label14.Enabled = False
    End Sub

    Private Sub MMVARI2Mode1_Click(sender As Object, e As EventArgs) Handles MMVARI2Mode1.Click
        MMVARI2Mode0.Checked = False
        DigitalMMTYIo.MMVARI2Type = "FSK"
        cmbMMVARI2FSKPortType.Enabled = True
        Label14.Enabled = True
    End Sub

    ''' <summary>
    ''' Rebuilds the digital entries each time the list opens, so the choices follow whichever radio
    ''' is configured at that moment.
    ''' </summary>
    Private Sub RadioModeCombo1_DropDown(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles RadioModeCombo1.DropDown

        Dim j As Short
        Dim I As Short
        ' Walks backwards from the last item down to index 3, so removing an item never shifts an
        ' index still to be visited; the first three items are never touched, and the loop does
        ' nothing when there are three items or fewer.
        For I = RadioModeCombo1.Items.Count - 1 To 3 Step -1
            If RadioModeCombo1.Items(I).ToString = "RTTY" Then
                RadioModeCombo1.Items.RemoveAt(I)
            ElseIf RadioModeCombo1.Items(I).ToString = "RTTY-R" Then
                RadioModeCombo1.Items.RemoveAt(I)
            ElseIf RadioModeCombo1.Items(I).ToString = "PSK" Then
                RadioModeCombo1.Items.RemoveAt(I)
            ElseIf RadioModeCombo1.Items(I).ToString = "PSK-R" Then
                RadioModeCombo1.Items.RemoveAt(I)
            ElseIf RadioModeCombo1.Items(I).ToString = "AFSK" Then
                RadioModeCombo1.Items.RemoveAt(I)
            ElseIf RadioModeCombo1.Items(I).ToString = "AFSK-R" Then
                RadioModeCombo1.Items.RemoveAt(I)
            End If
        Next I
        ' With no port for radio 1 the handler exits here, leaving the list with no digital
        ' entries at all.
        Dim p = newCYRETECPorts.RadioPortFor(1)
        If IsNotObject(p) Then Exit Sub
        ' SetUpRadioCodes runs for the port's radio type before the IsRadioCode checks below read
        ' the per-radio mode strings.
        SetUpRadioCodes(p.RadioType(), 1)
        ' Insert needs the list to already hold at least three items; otherwise index 3 is past
        ' the end and the call throws.
        RadioModeCombo1.Items.Insert(3, "RTTY")
        RadioModeCombo1.Items.Insert(4, "RTTY-R")
        RadioModeCombo1.Items.Insert(5, "PSK")
        RadioModeCombo1.Items.Insert(6, "PSK-R")
        RadioModeCombo1.Items.Insert(7, "AFSK")
        RadioModeCombo1.Items.Insert(8, "AFSK-R")
        ' The empty Then branch keeps the entry; only when the radio does not accept this code is
        ' the entry dropped. For example, if radio 1 accepts only the RTTY and RTTY-R codes, the
        ' list ends up as its first three items followed by RTTY and RTTY-R.
        If station.RadioFor(1).IsRadioCode(sRTTYMode(1)) = True Then
        Else
            ' Only the first entry with that text is removed, and Exit For stops the loop at once,
            ' so it never reads past the shortened list.
            For j = 0 To RadioModeCombo1.Items.Count - 1
                If RadioModeCombo1.Items(j).ToString = "RTTY" Then
                    RadioModeCombo1.Items.RemoveAt(j)
                    Exit For
                End If
            Next j
        End If

        If station.RadioFor(1).IsRadioCode(sRTTYrMode(1)) = True Then
        Else
            For j = 0 To RadioModeCombo1.Items.Count - 1
                If RadioModeCombo1.Items(j).ToString = "RTTY-R" Then
                    RadioModeCombo1.Items.RemoveAt(j)
                    Exit For
                End If
            Next j
        End If

        If station.RadioFor(1).IsRadioCode(sPSKMode(1)) = True Then
        Else
            For j = 0 To RadioModeCombo1.Items.Count - 1
                If RadioModeCombo1.Items(j).ToString = "PSK" Then
                    RadioModeCombo1.Items.RemoveAt(j)
                    Exit For
                End If
            Next j
        End If
        If station.RadioFor(1).IsRadioCode(sPSKrMode(1)) = True Then
        Else
            For j = 0 To RadioModeCombo1.Items.Count - 1
                If RadioModeCombo1.Items(j).ToString = "PSK-R" Then
                    RadioModeCombo1.Items.RemoveAt(j)
                    Exit For
                End If
            Next j
        End If
        If station.RadioFor(1).IsRadioCode(sAFSKMode(1)) = True Then
        Else
            For j = 0 To RadioModeCombo1.Items.Count - 1
                If RadioModeCombo1.Items(j).ToString = "AFSK" Then
                    RadioModeCombo1.Items.RemoveAt(j)
                    Exit For
                End If
            Next j
        End If
        If station.RadioFor(1).IsRadioCode(sAFSKrMode(1)) = True Then
        Else
            For j = 0 To RadioModeCombo1.Items.Count - 1
                If RadioModeCombo1.Items(j).ToString = "AFSK-R" Then
                    RadioModeCombo1.Items.RemoveAt(j)
                    Exit For
                End If
            Next j
        End If
        ' Runs SetUpRadioCodes again, this time with the radio type reported by the station's
        ' radio 1 rather than by the port.
        SetUpRadioCodes(station.RadioFor(1).RadioType(), 1)
    End Sub

    ''' <summary>
    ''' Same rebuild as the first mode combo. Note that the port lookup and every IsRadioCode check
    ''' here use radio 1, not radio 2.
    ''' </summary>
    Private Sub RadioModeCombo2_DropDown(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles RadioModeCombo2.DropDown

        Dim j As Short
        Dim I As Short
        For I = RadioModeCombo2.Items.Count - 1 To 3 Step -1
            If RadioModeCombo2.Items(I).ToString = "RTTY" Then
                RadioModeCombo2.Items.RemoveAt(I)
            ElseIf RadioModeCombo2.Items(I).ToString = "RTTY-R" Then
                RadioModeCombo2.Items.RemoveAt(I)
            ElseIf RadioModeCombo2.Items(I).ToString = "PSK" Then
                RadioModeCombo2.Items.RemoveAt(I)
            ElseIf RadioModeCombo2.Items(I).ToString = "PSK-R" Then
                RadioModeCombo2.Items.RemoveAt(I)
            ElseIf RadioModeCombo2.Items(I).ToString = "AFSK" Then
                RadioModeCombo2.Items.RemoveAt(I)
            ElseIf RadioModeCombo2.Items(I).ToString = "AFSK-R" Then
                RadioModeCombo2.Items.RemoveAt(I)
            End If
        Next I
        ' As in the first combo, a missing port leaves the list stripped of its digital entries.
        Dim p = newCYRETECPorts.RadioPortFor(1)
        If IsNotObject(p) Then Exit Sub
        SetUpRadioCodes(p.RadioType(), 1)
        RadioModeCombo2.Items.Insert(3, "RTTY")
        RadioModeCombo2.Items.Insert(4, "RTTY-R")
        RadioModeCombo2.Items.Insert(5, "PSK")
        RadioModeCombo2.Items.Insert(6, "PSK-R")
        RadioModeCombo2.Items.Insert(7, "AFSK")
        RadioModeCombo2.Items.Insert(8, "AFSK-R")
        If station.RadioFor(1).IsRadioCode(sRTTYMode(1)) = True Then
        Else
            For j = 0 To RadioModeCombo2.Items.Count - 1
                If RadioModeCombo2.Items(j).ToString = "RTTY" Then
                    RadioModeCombo2.Items.RemoveAt(j)
                    Exit For
                End If
            Next j
        End If

        If station.RadioFor(1).IsRadioCode(sRTTYrMode(1)) = True Then
        Else
            For j = 0 To RadioModeCombo2.Items.Count - 1
                If RadioModeCombo2.Items(j).ToString = "RTTY-R" Then
                    RadioModeCombo2.Items.RemoveAt(j)
                    Exit For
                End If
            Next j
        End If

        If station.RadioFor(1).IsRadioCode(sPSKMode(1)) = True Then
        Else
            For j = 0 To RadioModeCombo2.Items.Count - 1
                If RadioModeCombo2.Items(j).ToString = "PSK" Then
                    RadioModeCombo2.Items.RemoveAt(j)
                    Exit For
                End If
            Next j
        End If
        If station.RadioFor(1).IsRadioCode(sPSKrMode(1)) = True Then
        Else
            For j = 0 To RadioModeCombo2.Items.Count - 1
                If RadioModeCombo2.Items(j).ToString = "PSK-R" Then
                    RadioModeCombo2.Items.RemoveAt(j)
                    Exit For
                End If
            Next j
        End If
        If station.RadioFor(1).IsRadioCode(sAFSKMode(1)) = True Then
        Else
            For j = 0 To RadioModeCombo2.Items.Count - 1
                If RadioModeCombo2.Items(j).ToString = "AFSK" Then
                    RadioModeCombo2.Items.RemoveAt(j)
                    Exit For
                End If
            Next j
        End If
        If station.RadioFor(1).IsRadioCode(sAFSKrMode(1)) = True Then
        Else
            For j = 0 To RadioModeCombo2.Items.Count - 1
                If RadioModeCombo2.Items(j).ToString = "AFSK-R" Then
                    RadioModeCombo2.Items.RemoveAt(j)
                    Exit For
                End If
            Next j
        End If
        SetUpRadioCodes(station.RadioFor(1).RadioType(), 1)
    End Sub

    ''' <summary>
    ''' Same rebuild, but the radio is chosen by the _so2r_1 option, and r carries that choice into
    ''' every check and into the final SetUpRadioCodes call.
    ''' </summary>
    Private Sub RadioModeCombo3_DropDown(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles RadioModeCombo3.DropDown
        ' The loop counters are Object, so indexing and the For arithmetic are resolved at run
        ' time rather than on Short as in the other two handlers.
        Dim j As Object
        Dim I As Object

        For I = RadioModeCombo3.Items.Count - 1 To 3 Step -1
            If RadioModeCombo3.Items(I).ToString = "RTTY" Then
                RadioModeCombo3.Items.RemoveAt(I)
            ElseIf RadioModeCombo3.Items(I).ToString = "RTTY-R" Then
                RadioModeCombo3.Items.RemoveAt(I)
            ElseIf RadioModeCombo3.Items(I).ToString = "PSK" Then
                RadioModeCombo3.Items.RemoveAt(I)
            ElseIf RadioModeCombo3.Items(I).ToString = "PSK-R" Then
                RadioModeCombo3.Items.RemoveAt(I)
            ElseIf RadioModeCombo3.Items(I).ToString = "AFSK" Then
                RadioModeCombo3.Items.RemoveAt(I)
            ElseIf RadioModeCombo3.Items(I).ToString = "AFSK-R" Then
                RadioModeCombo3.Items.RemoveAt(I)
            End If
        Next I
        Dim r As Short
        Dim p As CYRETECPort
        ' When the option is checked, radio 2's port is used only if its AssociatedRadioNr is 2; a
        ' missing port or any other radio number exits with the digital entries already removed.
        If _so2r_1.Checked = True Then
            p = newCYRETECPorts.RadioPortFor(2)
            If IsNotObject(p) = False Then
                If p.AssociatedRadioNr = 2 Then
                    SetUpRadioCodes(p.RadioType(), 2)
                    r = 2
                Else
                    Exit Sub
                End If
            Else
                Exit Sub
            End If
        Else
            ' Without the option the port comes from RadioPortNumber(1), a different lookup from
            ' the RadioPortFor call used by the other two combos.
            p = newCYRETECPorts.RadioPortNumber(1)
            If IsNotObject(p) = True Then Exit Sub
            SetUpRadioCodes(p.RadioType(), 1)
            r = 1
        End If

        ' The same precondition applies: at least three items must remain after the cleanup pass,
        ' or inserting at index 3 throws.
        RadioModeCombo3.Items.Insert(3, "RTTY")
        RadioModeCombo3.Items.Insert(4, "RTTY-R")
        RadioModeCombo3.Items.Insert(5, "PSK")
        RadioModeCombo3.Items.Insert(6, "PSK-R")
        RadioModeCombo3.Items.Insert(7, "AFSK")
        RadioModeCombo3.Items.Insert(8, "AFSK-R")
        ' r is 1 or 2 here, because every path that leaves it unset has already exited.
        If station.RadioFor(r).IsRadioCode(sRTTYMode(r)) = True Then
        Else
            For j = 0 To RadioModeCombo3.Items.Count - 1
                If RadioModeCombo3.Items(j).ToString = "RTTY" Then
                    RadioModeCombo3.Items.RemoveAt(j)
                    Exit For
                End If
            Next j
        End If

        If station.RadioFor(r).IsRadioCode(sRTTYrMode(r)) = True Then
        Else
            For j = 0 To RadioModeCombo3.Items.Count - 1
                If RadioModeCombo3.Items(j).ToString = "RTTY-R" Then
                    RadioModeCombo3.Items.RemoveAt(j)
                    Exit For
                End If
            Next j
        End If

        If station.RadioFor(r).IsRadioCode(sPSKMode(r)) = True Then
        Else
            For j = 0 To RadioModeCombo3.Items.Count - 1
                If RadioModeCombo3.Items(j).ToString = "PSK" Then
                    RadioModeCombo3.Items.RemoveAt(j)
                    Exit For
                End If
            Next j
        End If
        If station.RadioFor(r).IsRadioCode(sPSKrMode(r)) = True Then
        Else
            For j = 0 To RadioModeCombo3.Items.Count - 1
                If RadioModeCombo3.Items(j).ToString = "PSK-R" Then
                    RadioModeCombo3.Items.RemoveAt(j)
                    Exit For
                End If
            Next j
        End If
        If station.RadioFor(r).IsRadioCode(sAFSKMode(r)) = True Then
        Else
            For j = 0 To RadioModeCombo3.Items.Count - 1
                If RadioModeCombo3.Items(j).ToString = "AFSK" Then
                    RadioModeCombo3.Items.RemoveAt(j)
                    Exit For
                End If
            Next j
        End If
        If station.RadioFor(r).IsRadioCode(sAFSKrMode(r)) = True Then
        Else
            For j = 0 To RadioModeCombo3.Items.Count - 1
                If RadioModeCombo3.Items(j).ToString = "AFSK-R" Then
                    RadioModeCombo3.Items.RemoveAt(j)
                    Exit For
                End If
            Next j
        End If
        ' Re-runs SetUpRadioCodes using the radio type that the station reports for the chosen
        ' radio.
        SetUpRadioCodes(station.RadioFor(r).RadioType(), r)
    End Sub

End Class
End Namespace
