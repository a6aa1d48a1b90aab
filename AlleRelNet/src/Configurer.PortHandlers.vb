' Handles the port and station parts of the Configurer form. SO2R menu choices bind the first two
' radio ports to radio 1 or 2. Per-port combo and checkbox events write straight into the
' CYRETECPort objects held in newCYRETECPorts, and validation checks run over those same ports.
' Each port control carries its one-based port number in Tag; the handlers turn it into an index
' into newCYRETECPorts.Ports and then call EnableControls to refresh the form. The checkbox
' handlers act only when formload is True and SettingPortControls is False. The remaining members
' load and save antenna rows through AdminDb, restyle the form, and read or write two email flags
' in the INI file.
Imports System.Collections.Generic
Imports System.Data.SQLite
Imports System.Text

Imports AlleRel
Imports AlleRel.AlleRelCommon
Imports System.Globalization

Namespace AlleRel.Net
Partial Friend Class Configurer
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Puts radio port 1 on radio 1 and radio port 2 on radio 2, then checks this entry and
    ''' unchecks the other four SO2R entries, so just one SO2R mode shows as checked.
    ''' </summary>
    Public Sub mnu_SO2RLeftAuto1RightAuto2_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_SO2RLeftAuto1RightAuto2.Click
        Dim radio1port = newCYRETECPorts.RadioPortNumber(1)
        Dim radio2port = newCYRETECPorts.RadioPortNumber(2)

        radio1port.AssociatedRadioNr = 1
        radio2port.AssociatedRadioNr = 2

        mnu_SO2RManualManual.Checked = False
        mnu_SO2RLeftManualRightAuto.Checked = False
        mnu_SO2RLeftAutoRightManual.Checked = False
        mnu_SO2RLeftAuto1RightAuto2.Checked = True
        mnu_SO2RLeftAuto2RightAuto1.Checked = False
    End Sub

    ''' <summary>
    ''' Swaps the binding of the mode above: radio port 1 goes to radio 2 and radio port 2 goes to
    ''' radio 1.
    ''' </summary>
    Public Sub mnu_SO2RLeftAuto2RightAuto1_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_SO2RLeftAuto2RightAuto1.Click
        Dim radio1port = newCYRETECPorts.RadioPortNumber(1)
        Dim radio2port = newCYRETECPorts.RadioPortNumber(2)

        radio1port.AssociatedRadioNr = 2
        radio2port.AssociatedRadioNr = 1

        mnu_SO2RManualManual.Checked = False
        mnu_SO2RLeftManualRightAuto.Checked = False
        mnu_SO2RLeftAutoRightManual.Checked = False
        mnu_SO2RLeftAuto1RightAuto2.Checked = False
        mnu_SO2RLeftAuto2RightAuto1.Checked = True
    End Sub
    ''' <summary>
    ''' Only radio port 1 is rebound, to radio 1; port 2 keeps whatever radio it was last given.
    ''' </summary>
    Public Sub mnu_SO2RLeftAutoRightManual_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_SO2RLeftAutoRightManual.Click
        Dim radio1port = newCYRETECPorts.RadioPortNumber(1)
        radio1port.AssociatedRadioNr = 1
        mnu_SO2RManualManual.Checked = False
        mnu_SO2RLeftManualRightAuto.Checked = False
        mnu_SO2RLeftAutoRightManual.Checked = True
        mnu_SO2RLeftAuto1RightAuto2.Checked = False
        mnu_SO2RLeftAuto2RightAuto1.Checked = False
    End Sub

    ''' <summary>
    ''' Radio port 1 is bound to radio 2 here, and port 2 is left unchanged.
    ''' </summary>
    Public Sub mnu_SO2RLeftManualRightAuto_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_SO2RLeftManualRightAuto.Click
        Dim radio1port = newCYRETECPorts.RadioPortNumber(1)
        radio1port.AssociatedRadioNr = 2
        mnu_SO2RManualManual.Checked = False
        mnu_SO2RLeftManualRightAuto.Checked = True
        mnu_SO2RLeftAutoRightManual.Checked = False
        mnu_SO2RLeftAuto1RightAuto2.Checked = False
        mnu_SO2RLeftAuto2RightAuto1.Checked = False
    End Sub

    ''' <summary>
    ''' Changes only the menu checks; no port's AssociatedRadioNr is touched, so the bindings from
    ''' the previous choice stay in place.
    ''' </summary>
    Public Sub mnu_SO2RManualManual_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_SO2RManualManual.Click
        mnu_SO2RManualManual.Checked = True
        mnu_SO2RLeftManualRightAuto.Checked = False
        mnu_SO2RLeftAutoRightManual.Checked = False
        mnu_SO2RLeftAuto1RightAuto2.Checked = False
        mnu_SO2RLeftAuto2RightAuto1.Checked = False
    End Sub
    ''' <summary>
    ''' Returns True when at least one radio port exists and a radio's current mode code does not
    ''' match the digital mode chosen in ModeClass.RTTYRadioMode. For example, mode "PSK-R" is an
    ''' error while the left radio does not report RadioCodes.sPSKrMode(1). A radio reporting
    ''' IsNoRadio never raises the error, and a mode string outside the six listed leaves the result
    ''' unchanged. The checks only ever set retval to True, so one mismatch on either side is
    ''' enough.
    ''' </summary>
    Private Function DigitalRadioModeError() As Boolean
        Dim retval As Boolean
        retval = False
        ' With no radio port there is nothing to compare, so the result stays False.
        If Not IsNoRadioSelected() Then
            Select Case ModeClass.RTTYRadioMode(1)
                Case "RTTY"
                    If Not (Station.leftRadio.IsRadioCode(RadioCodes.sRTTYMode(1)) Or Station.leftRadio.IsNoRadio) Then
                        retval = True
                    End If
                Case "RTTY-R"
                    If Not (Station.leftRadio.IsRadioCode(RadioCodes.sRTTYrMode(1)) Or Station.leftRadio.IsNoRadio) Then
                        retval = True
                    End If
                Case "AFSK"
                    If Not (Station.leftRadio.IsRadioCode(RadioCodes.sAFSKMode(1)) Or Station.leftRadio.IsNoRadio) Then
                        retval = True
                    End If
                Case "AFSK-R"
                    If Not (Station.leftRadio.IsRadioCode(RadioCodes.sAFSKrMode(1)) Or Station.leftRadio.IsNoRadio) Then
                        retval = True
                    End If
                Case "PSK"
                    If Not (Station.leftRadio.IsRadioCode(RadioCodes.sPSKMode(1)) Or Station.leftRadio.IsNoRadio) Then
                        retval = True
                    End If
                Case "PSK-R"
                    If Not (Station.leftRadio.IsRadioCode(RadioCodes.sPSKrMode(1)) Or Station.leftRadio.IsNoRadio) Then
                        retval = True
                    End If
            End Select

            ' When IsSO1V is True, the second check uses RTTYRadioMode(1) and the left radio again
            ' instead of the right radio.
            If Not IsSO1V Then
                ' Radio 2's mode is compared against the right radio using index 2 of each
                ' RadioCodes array.
                Select Case ModeClass.RTTYRadioMode(2)
                    Case "RTTY"
                        If Not (Station.rightRadio.IsRadioCode(RadioCodes.sRTTYMode(2)) Or Station.rightRadio.IsNoRadio) Then
                            retval = True
                        End If
                    Case "RTTY-R"
                        If Not (Station.rightRadio.IsRadioCode(RadioCodes.sRTTYrMode(2)) Or Station.rightRadio.IsNoRadio) Then
                            retval = True
                        End If
                    Case "AFSK"
                        If Not (Station.rightRadio.IsRadioCode(RadioCodes.sAFSKMode(2)) Or Station.rightRadio.IsNoRadio) Then
                            retval = True
                        End If
                    Case "AFSK-R"
                        If Not (Station.rightRadio.IsRadioCode(RadioCodes.sAFSKrMode(2)) Or Station.rightRadio.IsNoRadio) Then
                            retval = True
                        End If
                    Case "PSK"
                        If Not (Station.rightRadio.IsRadioCode(RadioCodes.sPSKMode(2)) Or Station.rightRadio.IsNoRadio) Then
                            retval = True
                        End If
                    Case "PSK-R"
                        If Not (Station.rightRadio.IsRadioCode(RadioCodes.sPSKrMode(2)) Or Station.rightRadio.IsNoRadio) Then
                            retval = True
                        End If
                End Select
            Else
                Select Case ModeClass.RTTYRadioMode(1)
                    Case "RTTY"
                        If Not (Station.leftRadio.IsRadioCode(RadioCodes.sRTTYMode(1)) Or Station.leftRadio.IsNoRadio) Then
                            retval = True
                        End If
                    Case "RTTY-R"
                        If Not (Station.leftRadio.IsRadioCode(RadioCodes.sRTTYrMode(1)) Or Station.leftRadio.IsNoRadio) Then
                            retval = True
                        End If
                    Case "AFSK"
                        If Not (Station.leftRadio.IsRadioCode(RadioCodes.sAFSKMode(1)) Or Station.leftRadio.IsNoRadio) Then
                            retval = True
                        End If
                    Case "AFSK-R"
                        If Not (Station.leftRadio.IsRadioCode(RadioCodes.sAFSKrMode(1)) Or Station.leftRadio.IsNoRadio) Then
                            retval = True
                        End If
                    Case "PSK"
                        If Not (Station.leftRadio.IsRadioCode(RadioCodes.sPSKMode(1)) Or Station.leftRadio.IsNoRadio) Then
                            retval = True
                        End If
                    Case "PSK-R"
                        If Not (Station.leftRadio.IsRadioCode(RadioCodes.sPSKrMode(1)) Or Station.leftRadio.IsNoRadio) Then
                            retval = True
                        End If
                End Select
            End If

        End If

        Return retval
    End Function

    ''' <summary>
    ''' Returns True as soon as any port marked digital has AssociatedDigWndNr 0, meaning it serves
    ''' no Digital Interface window; with no port collection it returns False. The scan holds the
    ''' Ports SyncRoot lock so the list cannot change under it.
    ''' </summary>
    Private Function DigitalPortAssociatedWithDIError() As Boolean
        Dim retval As Boolean
        Dim p As CYRETECPort
        retval = False
        If newCYRETECPorts IsNot Nothing Then
            SyncLock newCYRETECPorts.Ports.SyncRoot
                For Each p In newCYRETECPorts.Ports
                    If p.IsDigitalPort Then
                        If p.AssociatedDigWndNr = 0 Then
                            retval = True
                            Exit For
                        End If
                    End If
                Next
            End SyncLock
        End If
        Return retval
    End Function

    ''' <summary>
    ''' Returns False at the first radio port found. Exit Function leaves through the SyncLock,
    ''' which releases the lock, and returns the function's own default value of False rather than
    ''' retval.
    ''' </summary>
    Private Function IsNoRadioSelected() As Boolean
        Dim retval As Boolean
        Dim p As CYRETECPort
        retval = False
        If newCYRETECPorts IsNot Nothing Then
            SyncLock newCYRETECPorts.Ports.SyncRoot
                For Each p In newCYRETECPorts.Ports
                    If p.IsRadioPort Then
                        retval = False
                        Exit Function
                    End If
                Next
            End SyncLock
        End If

        ' Reached only when no port is a radio port, or when newCYRETECPorts is Nothing.
        retval = True
        Return retval
    End Function

    ''' <summary>
    ''' Replaces the item at index, or appends when index is past the end. An append lands at the
    ''' current end, so with 2 items and index 5 the new item goes to position 2.
    ''' </summary>
    Private Sub ComboBoxAddChange(index As Integer, clist As ComboBox, name As String, data As Integer)
        If clist.Items.Count <= index Then
            clist.Items.Add(New ItemName_Data(name, data))
        Else
            clist.Items(index) = New ItemName_Data(name, data)
        End If
    End Sub

    Private Sub ComboBoxAddChangeIncr(ByRef index As Integer, clist As ComboBox, name As String, data As Integer)
        ' index advances on an append or a replace, so a caller filling the list in order stays at
        ' the next slot.
        If clist.Items.Count <= index Then
            clist.Items.Add(New ItemName_Data(name, data))
        Else
            clist.Items(index) = New ItemName_Data(name, data)
        End If
        index += 1
    End Sub

    ''' <summary>
    ''' Copies the chosen radio's ItemData and name into the port whose one-based number is in the
    ''' combo's Tag; Tag 3, for example, updates Ports(2). Picking a real radio type (above 0)
    ''' clears the WinKey and MK2R flags on that port.
    ''' </summary>
    Private Sub RadioCombo_SelectedIndexChanged(sender As Object, e As EventArgs)
        If formload Then
            If sender.Tag <> Nothing Then
                If CInt(sender.Tag - 1) >= 0 Then
                    With CType(newCYRETECPorts.Ports(sender.Tag - 1), CYRETECPort)
                        .RadioType = CShort(sender.SelectedItem.ItemData)
                        .RadioName = sender.SelectedItem.Name.ToString
                        If .RadioType > 0 Then
                            .IsWinKey = False
                            .IsMK2RPort = False
                        End If
                    End With
                    EnableControls()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Turns the chosen port label into ComPortNum. "TCP" gives 1000 plus the zero-based port index
    ''' (Tag 3 gives 1002), and "None" gives 0. A label such as "COM5*" drops its first three
    ''' characters and its trailing star to give 5.
    ''' </summary>
    Private Sub ComPortCombo_SelectedIndexChanged(sender As Object, e As EventArgs)
        If formload Then
            If sender.Tag <> Nothing Then
                If CInt(sender.Tag - 1) >= 0 Then
                    With CType(newCYRETECPorts.Ports(sender.Tag - 1), CYRETECPort)
                        Dim tmp As String
                        tmp = sender.SelectedItem.Name.ToString
                        If tmp = "TCP" Then
                            .ComPortNum = CShort(1000 + CInt(sender.Tag - 1))
                        Else
                            If tmp = "None" Then
                                tmp = "0"
                            Else
                                tmp = tmp.Remove(0, 3)
                            End If

                            ' Only the last character is removed, so the star is expected at the
                            ' end of the label.
                            If tmp.Contains("*") Then
                                tmp = tmp.Remove(tmp.Length - 1)
                            End If
                            .ComPortNum = CShort(CInt(tmp))
                        End If
                    End With
                    EnableControls()
                End If
            End If
        End If
    End Sub

    Private Sub DigitalCheckBox_CheckChanged(sender As Object, e As EventArgs)
        If formload AndAlso Not SettingPortControls Then
            If sender.Tag <> Nothing Then
                With newCYRETECPorts.Ports(sender.Tag - 1)
                    ' This toggles the flag instead of reading Checked, so the flag stays in step
                    ' only if every change to the checkbox made by code happens while
                    ' SettingPortControls is True.
                    .IsDigitalPort = Not .IsDigitalPort
                    ' A digital port serves the first Digital Interface window that no other
                    ' digital port serves (two at most, as EnableControls allows).
                    .AssociatedDigWndNr = 0
                    ' Clearing the number first means a port switched off gives up its window; a
                    ' port switched on also loses its WinKey and MK2R roles.
                    If .IsDigitalPort Then
                        .AssociatedDigWndNr = If(newCYRETECPorts.DigitalPortForDigitalInterface(1) Is Nothing, 1S, 2S)
                        .IsWinKey = False
                        .IsMK2RPort = False
                    End If
                End With
                EnableControls()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Toggles whether the port is a CW/other port. Turning it on applies SetOtherDefaults, and
    ''' turning it off clears the WinKey and MK2R flags.
    ''' </summary>
    Private Sub CWCheckBox_CheckChanged(sender As Object, e As EventArgs)
        If formload AndAlso Not SettingPortControls Then
            With CType(newCYRETECPorts.Ports(sender.Tag - 1), CYRETECPort)
                ' This also toggles, so it has the same SettingPortControls rule as the digital checkbox.
                .IsOtherPort = Not .IsOtherPort
                If .IsOtherPort Then
                    .SetOtherDefaults()
                Else
                    .IsWinKey = False
                    .IsMK2RPort = False
                End If
            End With
            EnableControls()
        End If
    End Sub

    ''' <summary>
    ''' Opens the port's detail dialog modally, passing both the port and the whole collection. It
    ''' then disposes the dialog and passes the port to CleanUp before the form is refreshed.
    ''' </summary>
    Private Sub DialogCommandButton_OnClick(sender As Object, e As EventArgs)
        Dim CfgDlg As ConfigurerDialog
        If formload Then
            Dim selectedPort As CYRETECPort = CType(newCYRETECPorts.Ports(sender.Tag - 1), CYRETECPort)
            ' The SO2R checkbox state is copied to IsSo2rTemp before the dialog opens, so it holds
            ' the form's current, unsaved setting.
            IsSo2rTemp = _so2r_1.Checked
            CfgDlg = New ConfigurerDialog With {.port = selectedPort, .Ports = newCYRETECPorts}
            CfgDlg.ShowDialog()
            CfgDlg.Dispose()
            newCYRETECPorts.CleanUp(selectedPort)
            EnableControls()
        End If

    End Sub
    ''' <summary>
    ''' Loads every row of Antennas_New, ordered by code, through the DBInterface view of AdminDb.
    ''' </summary>
    Public Function GetAntennaDataTable() As DataTable
        Dim SQLstring As New StringBuilder
        Dim retval As DataTable

        SQLstring.Append("Select * from Antennas_New order by code")
        retval = DirectCast(AdminDb, DBInterface).GetDataTable(SQLstring.ToString)
        SQLstring = Nothing
        Return retval
    End Function


    ''' <summary>
    ''' Writes pending edits in ant_dt back to Antennas_New and returns at once when the table has
    ''' no changes. On failure it rolls back the transaction; any error from the rollback is
    ''' reported first, then the original error.
    ''' </summary>
    Private Sub WriteAntCRUD()
        Dim err1 As Exception
        Dim err2 As Exception

        Try
            If ant_dt.GetChanges Is Nothing Then Return
            AdminDb.UpdateFromDataTable("SELECT * FROM Antennas_New", ant_dt)
        Catch ex As Exception
            err1 = ex
            Try
                AdminDb.RollbackTransaction()
            Catch ex2 As Exception
                err2 = ex2
                HandleError(err2, "", "", "")
            End Try
            HandleError(err1, "", "", "")
        End Try
        Return
    End Sub

    ''' <summary>
    ''' Reapplies the styler's colors to the form and all its controls, then sets the listed tab
    ''' pages to the form's back color explicitly.
    ''' </summary>
    Private Sub AppStyler_ColorsChanged()
        With AppStyler
            Me.ForeColor = .FormForeColor
            Me.BackColor = .FormBackColor
        End With
        AlleRelCommon.SetFormColors(Me, Me.Controls)
        _SSTab1_TabPage0.BackColor = Me.BackColor
        _SSTab1_TabPage2.BackColor = Me.BackColor
        _SSTab1_TabPage3.BackColor = Me.BackColor
        _SSTab1_TabPage4.BackColor = Me.BackColor
        _SSTab1_TabPage5.BackColor = Me.BackColor
        _SSTab1_TabPage6.BackColor = Me.BackColor
        _SSTab1_TabPage7.BackColor = Me.BackColor
    End Sub

    ''' <summary>
    ''' Keeps the tab control's right edge 20 pixels inside the form's width as the form is resized.
    ''' </summary>
    Private Sub Configurer_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        SSTab1.Width = Me.Width - SSTab1.Left - 20
    End Sub

    ''' <summary>
    ''' Stores the flag in the Configurer section of the INI file. The invariant culture writes
    ''' "True" or "False", which Boolean.TryParse reads back.
    ''' </summary>
    Public Shared Sub SaveEmailCabrilloToSuperCheckPartialSetting(value As Boolean)
        WritePrivateProfileString("Configurer", "EmailCabrilloToSuperCheckPartial", value.ToString(CultureInfo.InvariantCulture), INIFileName)
    End Sub

    ''' <summary>
    ''' Reads the flag and gives True both when the key is missing and when its text does not parse
    ''' as a Boolean.
    ''' </summary>
    Public Shared Function GetEmailCabrilloToSuperCheckPartialSetting() As Boolean
        Dim ReturnData As Boolean
        Dim rv As String = GetPrivateProfileString("Configurer", "EmailCabrilloToSuperCheckPartial", String.Empty, INIFileName)
        If rv = String.Empty Then
            ' default is True - prefer partial matches to be sent showing mults to look for, rather than nothing at all.
            ReturnData = True

            ' do not save it
        Else
            If Boolean.TryParse(rv, ReturnData) Then
                Return ReturnData
            Else
                Return True
            End If
        End If

        Return ReturnData
    End Function

    ''' <summary>
    ''' Follows the same rules as the partial-match flag, except that a missing or unreadable value
    ''' gives False.
    ''' </summary>
    Public Shared Function GetEmailViaMapiWorkedSetting() As Boolean
        Dim ReturnData As Boolean
        Dim rv As String = GetPrivateProfileString("Configurer", "EmailViaMapiWorked", String.Empty, INIFileName)
        If rv = String.Empty Then
            ' default is false - prefer websockets over mapi so we don't generate extra traffic for network.
            ReturnData = False

            ' do not save it
        Else
            If Boolean.TryParse(rv, ReturnData) Then
                Return ReturnData
            Else
                Return False
            End If
        End If

        Return ReturnData
    End Function

    Public Shared Sub SaveEmailViaMapiWorkedSetting(value As Boolean)
        WritePrivateProfileString("Configurer", "EmailViaMapiWorked", value.ToString(CultureInfo.InvariantCulture), INIFileName)
    End Sub

    ''' <summary>
    ''' Wired to ApplicationInfoTextbox; on every change, the text returned by IPValidString for its
    ''' contents is shown in DestinationError.
    ''' </summary>
    Private Sub DestinationIPTextbox_TextChanged(sender As Object, e As EventArgs) Handles ApplicationInfoTextbox.TextChanged
        DestinationError.Text = IPValidString(CStr(sender.text), True)
    End Sub

    ''' <summary>
    ''' Shows IPValidString's result for the broadcast text in RadioError on each change.
    ''' </summary>
    Private Sub BroadcastRadioTextbox_TextChanged(sender As Object, e As EventArgs) Handles BroadcastRadioTextbox.TextChanged
        RadioError.Text = IPValidString(CStr(sender.text), True)
    End Sub

End Class
End Namespace
