Namespace AlleRel.Net
' The Configurer's texts by key, its OK button and the buttons that pick the digital programs' paths.
Partial Class Configurer

    ''' <summary>
    ''' The dialog's text for a key (Me("CONFIGERR")) from its dict; a missing key returns a readable
    ''' notice rather than throwing.
    ''' </summary>
    Default Friend ReadOnly Property Item(ByVal key As String) As String
        Get
            Dim d As IDictionary(Of String, String) = TryCast(dict, IDictionary(Of String, String))
            Dim value As String = Nothing
            If d IsNot Nothing AndAlso key IsNot Nothing AndAlso d.TryGetValue(key, value) Then Return value
            Return "Invalid key - " & key & " - is missing from translation dictionary. Please contact the development team."
        End Get
    End Property

    ''' <summary>
    ''' Checks the settings, stores them and the ports, lets the program's port manager read the
    ''' new port settings, and closes; a failed check keeps the dialog open.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOk.Click
        Try
            If Not ValidateConfigControls(newCYRETECPorts) Then Exit Sub
            If DigitalPortAssociatedWithDIError() Then
                MsgBox("A digital port is not associated with a Digital Interface window.", MsgBoxStyle.Critical, Me("CONFIGERR"))
                Exit Sub
            End If
            If DigitalRadioModeError() Then
                MsgBox("The radio mode codes do not match the digital mode set for the radio.", MsgBoxStyle.Critical, Me("CONFIGERR"))
                Exit Sub
            End If
            SaveCurrentSettings()
            ' Port 0 only fills row 0 of the port rows; it has no settings.
            For Each p As CYRETECPort In newCYRETECPorts.Ports
                If p.PortNumber > 0 Then p.SaveSettings()
            Next
            CYRETECPorts.GetSettings()
            DialogResult = DialogResult.OK
            Close()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' The "Select" buttons of the MMTTY (Tag 0, 1) and fldigi (Tag 2, 3) paths of Digital
    ''' Interface 1 and 2: the chosen program goes into the path box.
    ''' </summary>
    Private Sub ProgramPathButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cbMMTTY1Path0.Click, cbMMTTY1Path1.Click, cbFldigiPath1.Click, cbFldigiPath2.Click
        Dim boxes As TextBox() = {txtMmtty1Path0, txtMmtty1Path1, txtFldigiPath0, txtFldigiPath1}
        Dim box As TextBox = boxes(CInt(Val(CType(sender, Control).Tag)))
        Using dlg As New OpenFileDialog With {.Filter = "Programs (*.exe)|*.exe|All files (*.*)|*.*", .Title = box.AccessibleName}
            If box.Text.Length > 0 AndAlso IO.File.Exists(box.Text) Then
                dlg.InitialDirectory = IO.Path.GetDirectoryName(box.Text)
                dlg.FileName = IO.Path.GetFileName(box.Text)
            End If
            If dlg.ShowDialog(Me) = DialogResult.OK Then box.Text = dlg.FileName
        End Using
    End Sub

End Class
End Namespace
