' Prepares the configuration and view menus just before they drop down, and saves the SO2V
' dual-receive CQ option when it is clicked. Opening the config menu enables the dual-Rx items
' only for an SO2V-capable radio and resets dual Rx when SO2V is off. Clicking the CQ option saves
' it, copies it to a shared flag and reports it on both radios' status lines.
Imports System.Xml.XPath
Imports System.Threading
Imports AlleRel.Net
Imports System.Media
Imports System.Runtime.Caching
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports RawInput_dll
Imports NLog
Imports AxMMVARILib

Namespace AlleRel.Net
Partial Public Class EntryWindow
    Inherits CYRETECBaseForm

    ' Timers

    Private Sub mnu_Config_DropDownOpening(sender As Object, e As EventArgs) Handles mnu_Config.DropDownOpening

        mnu_So2vDualRxSubMenu.Enabled = RadioCodes.IsSo2VRadio
        ' Dual Rx is reset every time this menu opens while SO2V is off, so it cannot stay on
        ' outside SO2V.
        If Not AlleRelCommon.IsSO2V Then
            DualRxFalse()
        End If

        'note - setting this true set's it false when clicking it....
        mnu_ConfigDualRx.Enabled = RadioCodes.IsSo2VRadio
        RefreshDynamicMenuLabels()
        ' The checkmark follows the Enter-sends-messages setting for the current radio's contact
        ' mode, so it can differ between modes.
        mnu_EnterSendsMessages.Checked = ESMbyMode(AlleRelCommon.ModeClass.ContactMode(RadioNr))

    End Sub


    ''' <summary>
    ''' Clears the menu checkmark, the shared flag and the saved "Dual Rx" setting together so all
    ''' three agree.
    ''' </summary>
    Private Sub DualRxFalse()
        mnu_ConfigDualRx.Checked = False
        AlleRelCommon.IsDualRx = False
        CommonWithPost.SaveCYRETECSetting("Dual Rx", AlleRelCommon.IsDualRx)
    End Sub

    Private Sub mnu_TransMaint_Click(sender As Object, e As EventArgs) Handles mnu_TransMaint.Click
        ControlLabels.Show()

    End Sub

    Private Sub mnu_ViewMultsByBand_DropDownOpening(sender As Object, e As EventArgs) Handles mnu_ViewMultsByBand.DropDownOpening

        Dim s As String = AlleRelCommon.Station.CurrentContest.OtherCountyMultString
        ' An empty other-county mult string for the current contest disables the Additional
        ' Counties item.
        If s.Length = 0 Then
            AdditionalCountiesToolStripMenuItem.Enabled = False
        Else
            AdditionalCountiesToolStripMenuItem.Enabled = True
        End If
    End Sub

    Private Sub mnu_So2vDualRxOptions_DropDownOpening(sender As Object, e As EventArgs) Handles mnu_So2vDualRxSubMenu.DropDownOpening

        ' "True" is the default, so the item shows checked until a value has been saved.
        mnu_So2vDualRxCq.Checked = CommonWithPost.GetCYRETECSetting("SO2VDualRxCqEndsOnTextEntry", "True")

    End Sub

    Private Sub mnu_So2vDualRxCq_Click(sender As Object, e As EventArgs) Handles mnu_So2vDualRxCq.Click
        ' toggle
        CommonWithPost.SaveCYRETECSetting("SO2VDualRxCqEndsOnTextEntry", mnu_So2vDualRxCq.Checked)
        AlleRelCommon.IsSo2vDualRxRepeatingCqEndsWithEwText = mnu_So2vDualRxCq.Checked
        If AlleRelCommon.IsSo2vDualRxRepeatingCqEndsWithEwText Then
            ' The same message goes to status areas 1 and 2 so both radios show it.
            AlleRelCommon.UIShowStatus("Repeating CQ will stop with VFOB Callsign Entry", False, False, 1)
            AlleRelCommon.UIShowStatus("Repeating CQ will stop with VFOB Callsign Entry", False, False, 2)
        Else
            AlleRelCommon.UIShowStatus("Repeating CQ will Not stop with VFOB Callsign Entry", False, False, 1)
            AlleRelCommon.UIShowStatus("Repeating CQ will Not stop with VFOB Callsign Entry", False, False, 2)
        End If
    End Sub

End Class

End Namespace
