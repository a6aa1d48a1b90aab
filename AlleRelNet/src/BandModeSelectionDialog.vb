' Lets the user choose which operating modes the band button window shows, and stores the choice
' as bit flags in ModePanelWindowSetting. SetButtons turns the stored flags into check box states.
' Each click handler adjusts related boxes and then calls SaveModeSettingRedisplay, which turns
' the boxes back into flags. Contest mode and the four individual modes exclude each other, and at
' least one box always stays checked.
Namespace AlleRel.Net
Friend Class BandModeSelectionDialog

    Inherits BandButtonSelectionDialog

    ''' <summary>
    ''' Each mode owns one bit, and AllModes is zero, the empty starting value before the checked
    ''' bits are ORed in.
    ''' </summary>
    Private Const AllModes As Integer = &H0
    Private Const CWMode As Integer = &H1
    Private Const PhoneMode As Integer = &H2
    Private Const RttyMode As Integer = &H4
    Private Const PskMode As Integer = &H8
    Private Const RadioMode As Integer = &H10
    Private Const ContestMode As Integer = &H20

    Friend Overrides Sub BandButtonSelection_Load(eventSender As System.Object, eventArgs As System.EventArgs) Handles MyBase.Load
        ButtonLoad(eventSender, eventArgs)
        Me.Width = 280
        ModeBox.Visible = True
    End Sub

    Friend Overrides Sub mnu_Exit_Click(sender As System.Object, e As System.EventArgs) Handles mnu_Exit.Click
        ' The mode flags are rebuilt from the boxes before the window state and position are saved
        ' and the window closes.
        SaveSetting()
        SaveModeSettingRedisplay()
        SaveFormWindowState(Me, "", "")
        SaveFormPosition(Me, "", "")
        Me.Close()
    End Sub

    Friend Overrides Sub SubClassLoad()
        SetButtons()
    End Sub

    Private Sub SetButtons()
        ' A box is checked when its bit is set, so a setting of &H5 checks only CW and RTTY.
        ShowCW.Checked = CBool(ModePanelWindowSetting And CWMode)
        ShowPhone.Checked = CBool(ModePanelWindowSetting And PhoneMode)
        ShowRTTY.Checked = CBool(ModePanelWindowSetting And RttyMode)
        ShowDigi.Checked = CBool(ModePanelWindowSetting And PskMode)
        ShowContestMode.Checked = CBool(ModePanelWindowSetting And ContestMode)
    End Sub

    Private Sub ShowAllModes_Click(sender As System.Object, e As System.EventArgs) Handles ShowAllModes.MouseClick
        ' The CW box alone decides the toggle direction: if it is checked, every box is cleared;
        ' otherwise the four individual modes are checked and contest mode is cleared.
        If ShowCW.Checked = True Then
            ShowCW.Checked = False
            ShowPhone.Checked = False
            ShowRTTY.Checked = False
            ShowDigi.Checked = False
            ShowContestMode.Checked = False
            ModePanelWindowSetting = AllModes
        Else
            ShowCW.Checked = True
            ShowPhone.Checked = True
            ShowRTTY.Checked = True
            ShowDigi.Checked = True
            ShowContestMode.Checked = False
            ModePanelWindowSetting = AllModes
        End If

        SaveModeSettingRedisplay()

    End Sub

    Private Sub ShowContestMode_Click(sender As System.Object, e As System.EventArgs) Handles ShowContestMode.MouseClick
        ' Choosing contest mode unchecks the individual modes; unchecking it leaves no box
        ' checked, so SaveModeSettingRedisplay falls back to the four modes.
        ShowCW.Checked = False
        ShowPhone.Checked = False
        ShowRTTY.Checked = False
        ShowDigi.Checked = False

        SaveModeSettingRedisplay()
    End Sub

    Private Sub ShowCW_Click(sender As System.Object, e As System.EventArgs) Handles ShowCW.MouseClick
        ' Clicking any individual mode clears contest mode, which keeps the two kinds exclusive.
        ShowContestMode.Checked = False

        SaveModeSettingRedisplay()
    End Sub

    Private Sub ShowPhone_Click(sender As System.Object, e As System.EventArgs) Handles ShowPhone.MouseClick
        ShowContestMode.Checked = False

        SaveModeSettingRedisplay()
    End Sub

    Private Sub ShowRTTY_Click(sender As System.Object, e As System.EventArgs) Handles ShowRTTY.MouseClick
        ShowContestMode.Checked = False

        SaveModeSettingRedisplay()
    End Sub

    Private Sub ShowDigi_Click(sender As System.Object, e As System.EventArgs) Handles ShowDigi.MouseClick
        ShowContestMode.Checked = False

        SaveModeSettingRedisplay()
    End Sub

    Private Sub SaveModeSettingRedisplay()
        ' When no box is checked, the four individual modes are checked again, so the flags never
        ' end up zero.
        If Not (ShowCW.Checked) And Not (ShowPhone.Checked) And Not (ShowRTTY.Checked) And Not (ShowDigi.Checked) And Not (ShowContestMode.Checked) Then
            ShowCW.Checked = True
            ShowPhone.Checked = True
            ShowRTTY.Checked = True
            ShowDigi.Checked = True
        End If

        ' The flags are rebuilt from zero by ORing in each checked bit, so CW and Digi checked
        ' give 1 Or 8 = 9.
        ModePanelWindowSetting = AllModes
        If ShowCW.Checked Then ModePanelWindowSetting = ModePanelWindowSetting Or CWMode
        If ShowPhone.Checked Then ModePanelWindowSetting = ModePanelWindowSetting Or PhoneMode
        If ShowRTTY.Checked Then ModePanelWindowSetting = ModePanelWindowSetting Or RttyMode
        If ShowDigi.Checked Then ModePanelWindowSetting = ModePanelWindowSetting Or PskMode
        If ShowContestMode.Checked Then ModePanelWindowSetting = ModePanelWindowSetting Or ContestMode

    End Sub

End Class
End Namespace
