Imports System.IO

Namespace AlleRel.Net
''' <summary>
''' "Manage Skins, Colors and Fonts...": the colours and fonts of the look (AppStyles), each changed
''' with the colour or font dialog so that the open windows restyle at once; the look saved as a skin
''' in the skins folder or a skin loaded from there, and the skin last saved or loaded ("Skin"
''' setting) is loaded again at the next start. It also sets the tool tip style and whether windows
''' snap back onto the screen. The font size of a window is set with that window's own font sizer.
''' </summary>
Public Class ApplicationStylesEditor
    Inherits CYRETECBaseForm

    Private WithEvents AppStyler As ApplicationStyles = AppStyles
    Private WithEvents StyleList As New ListBox With {.Dock = DockStyle.Fill, .IntegralHeight = False}
    Private ReadOnly Sample As New Label With {.Size = New Size(190, 50), .TextAlign = ContentAlignment.MiddleCenter, .BorderStyle = BorderStyle.FixedSingle}
    Private WithEvents ChangeButton As New Button With {.Text = "Change...", .Width = 190}
    Private WithEvents LoadButton As New Button With {.Text = "Load Skin...", .Width = 190}
    Private WithEvents SaveButton As New Button With {.Text = "Save Skin...", .Width = 190}
    Private ReadOnly SkinLabel As New Label With {.Size = New Size(190, 30)}
    Private WithEvents ToolTipCombo As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 190}
    Friend WithEvents SnapCheck As New CheckBox With {.Text = "Snap windows onto the screen", .AutoSize = True}
    Private WithEvents CloseButton As New Button With {.Text = "Close", .Width = 190}

    Public Sub New()
        Name = "ApplicationStylesEditor"
        Text = "Skins, Colors and Fonts"
        ClientSize = New Size(420, 380)
        MinimizeBox = False
        MaximizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        ToolTipCombo.Items.AddRange(New Object() {"Balloon", "Standard", "None"})
        Dim side As New FlowLayoutPanel With {.Dock = DockStyle.Right, .Width = 206, .FlowDirection = FlowDirection.TopDown, .WrapContents = False, .Padding = New Padding(6)}
        side.Controls.AddRange(New Control() {Sample, ChangeButton, LoadButton, SaveButton, SkinLabel,
                                              New Label With {.Text = "Tool tips", .AutoSize = True}, ToolTipCombo, SnapCheck, CloseButton})
        Controls.Add(StyleList)
        Controls.Add(side)
        CancelButton = CloseButton
    End Sub

    Private Sub ApplicationStylesEditor_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        StyleList.Items.AddRange(AppStyles.ColorNames.Concat(AppStyles.FontNames).ToArray())
        StyleList.SelectedIndex = 0
        SkinLabel.Text = "Skin: " & Path.GetFileNameWithoutExtension(GetCYRETECSetting("Skin", ""))
        ToolTipCombo.SelectedItem = If(ToolTipStyle = "None" OrElse ToolTipStyle = "Balloon", ToolTipStyle, "Standard")
        SnapCheck.Checked = IsSnapWindows
        AppStyler_Changed()
    End Sub

    Private Sub ApplicationStylesEditor_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        AppStyler = Nothing
    End Sub

    Private Sub AppStyler_Changed() Handles AppStyler.ColorsChanged, AppStyler.FontsChanged
        BackColor = AppStyles.FormBackColor
        ForeColor = AppStyles.FormForeColor
        StyleList_SelectedIndexChanged(Me, EventArgs.Empty)
    End Sub

    ''' <summary>The chosen colour, or a sample of the chosen font.</summary>
    Private Sub StyleList_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles StyleList.SelectedIndexChanged
        Dim name As String = CStr(StyleList.SelectedItem)
        If name Is Nothing Then Exit Sub
        If AppStyles.ColorNames.Contains(name) Then
            Dim c As Color = AppStyles.ColorNamed(name)
            Sample.BackColor = c
            Sample.ForeColor = ForeColorFor(c)
            Sample.Font = Font
            Sample.Text = ColorTranslator.ToHtml(Color.FromArgb(c.ToArgb))
        Else
            Dim f As Font = AppStyles.FontNamed(name)
            Sample.BackColor = AppStyles.FormBackColor
            Sample.ForeColor = AppStyles.FormForeColor
            Sample.Font = f
            Sample.Text = f.Name & " " & f.SizeInPoints
        End If
    End Sub

    Private Sub ChangeButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ChangeButton.Click, StyleList.DoubleClick
        Dim name As String = CStr(StyleList.SelectedItem)
        If name Is Nothing Then Exit Sub
        If AppStyles.ColorNames.Contains(name) Then
            Using dlg As New ColorDialog With {.Color = AppStyles.ColorNamed(name), .FullOpen = True}
                If dlg.ShowDialog(Me) = DialogResult.OK Then ApplyStyle(name, dlg.Color)
            End Using
        Else
            Using dlg As New FontDialog With {.Font = AppStyles.FontNamed(name)}
                If dlg.ShowDialog(Me) = DialogResult.OK Then ApplyStyle(name, dlg.Font)
            End Using
        End If
    End Sub

    ''' <summary>One colour (a Color) or font (a Font) of the look takes the value.</summary>
    Friend Sub ApplyStyle(ByVal name As String, ByVal value As Object)
        If TypeOf value Is Color Then
            AppStyles.SetColor(name, CType(value, Color))
        Else
            AppStyles.SetFont(name, CType(value, Font))
        End If
    End Sub

    Private Sub LoadButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LoadButton.Click
        Using dlg As New OpenFileDialog With {.Filter = "Skins (*.xml)|*.xml", .InitialDirectory = FilePathMgr.FolderPathUserSkinsAndLayouts}
            If dlg.ShowDialog(Me) = DialogResult.OK Then LoadSkin(dlg.FileName)
        End Using
    End Sub

    Private Sub SaveButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SaveButton.Click
        Using dlg As New SaveFileDialog With {.Filter = "Skins (*.xml)|*.xml", .DefaultExt = "xml", .InitialDirectory = FilePathMgr.FolderPathUserSkinsAndLayouts}
            If dlg.ShowDialog(Me) = DialogResult.OK Then SaveSkin(dlg.FileName)
        End Using
    End Sub

    ''' <summary>The skin's colours, fonts and window font sizes become the look, and the skin of the next start.</summary>
    Friend Sub LoadSkin(ByVal skinFile As String)
        AppStyles.ReadFontSizeAdjustments(skinFile)
        AppStyles.LoadSkin(skinFile, "Both")
        ChooseSkin(skinFile)
    End Sub

    ''' <summary>The look is saved as a skin, which becomes the skin of the next start.</summary>
    Friend Sub SaveSkin(ByVal skinFile As String)
        Try
            AppStyles.SaveSkin(skinFile)
            ChooseSkin(skinFile)
        Catch ex As Exception
            HandleError(ex, "", "SaveSkin " & skinFile, "")
        End Try
    End Sub

    Private Sub ChooseSkin(ByVal skinFile As String)
        SaveCYRETECSetting("Skin", skinFile)
        SkinLabel.Text = "Skin: " & Path.GetFileNameWithoutExtension(skinFile)
    End Sub

    Private Sub ToolTipCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ToolTipCombo.SelectedIndexChanged
        If Not IsLoadCompleted Then Exit Sub
        ToolTipStyle = CStr(ToolTipCombo.SelectedItem)
        SaveCYRETECSetting("ToolTipStyle", ToolTipStyle)
    End Sub

    Private Sub SnapCheck_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SnapCheck.CheckedChanged
        If Not IsLoadCompleted Then Exit Sub
        IsSnapWindows = SnapCheck.Checked
        SaveCYRETECSetting("IsSnapWindows", IsSnapWindows)
    End Sub

    Private Sub CloseButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CloseButton.Click
        Close()
    End Sub

End Class
End Namespace
