Namespace AlleRel.Net
''' <summary>
''' Lets the user pick the bands a window shows. The choice travels in the global
''' BandPanelWindowSetting as a bit mask, one bit per entry of BandNames (bit 0 = 160 m); 0 means
''' "the contest's usual bands". BandModeSelectionDialog adds the mode boxes (ModeBox).
''' </summary>
Friend Class BandButtonSelectionDialog
    Inherits CYRETECBaseForm

    ''' <summary>
    ''' The bands that can be chosen, in bit order, with the values BandFor gives for them (some
    ''' bands have two values, e.g. 220 and 222).
    ''' </summary>
    Friend Shared ReadOnly BandNames As String() = {"160", "80", "60", "40", "30", "20", "17", "15", "12", "10", "6", "4", "2", "1.25", "70cm", "33cm", "23cm", "13cm", "9cm", "6cm", "3cm", "1.2cm"}
    Friend Shared ReadOnly BandValues As Single()() = {
        New Single() {1.8}, New Single() {3.5}, New Single() {5}, New Single() {7}, New Single() {10}, New Single() {14},
        New Single() {18}, New Single() {21}, New Single() {24}, New Single() {28}, New Single() {50}, New Single() {70},
        New Single() {144}, New Single() {220, 222}, New Single() {420, 432}, New Single() {902}, New Single() {1240, 1296, 1300},
        New Single() {2300, 2304}, New Single() {3300, 3456}, New Single() {5650, 5760}, New Single() {10000, 10368}, New Single() {24000, 24192}}

    ''' <summary>
    ''' Index into BandNames for a BandFor value, or -1.
    ''' </summary>
    Friend Shared Function BandIndexOf(ByVal band As Single) As Integer
        For i As Integer = 0 To BandValues.Length - 1
            If Array.IndexOf(BandValues(i), band) >= 0 Then Return i
        Next
        Return -1
    End Function

    Private BandChecks As New List(Of CheckBox)

    Public Sub New()
        InitializeComponent()
        For i As Integer = 0 To BandNames.Length - 1
            Dim cb As New CheckBox With {.Name = "Band" & CStr(i), .Text = BandNames(i), .AutoSize = True, .Margin = New Padding(3, 1, 3, 1)}
            BandChecks.Add(cb)
            BandPanel.Controls.Add(cb)
        Next
    End Sub

    Friend Overridable Sub BandButtonSelection_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ButtonLoad(eventSender, eventArgs)
    End Sub

    ''' <summary>
    ''' Colours, position and the band boxes from BandPanelWindowSetting; then the subclass's own setup.
    ''' </summary>
    Friend Sub ButtonLoad(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Try
            If AppStyles IsNot Nothing Then
                BackColor = AppStyles.FormBackColor
                ForeColor = AppStyles.FormForeColor
            End If
            RestoreFormPosition(Me, "", "")
            For i As Integer = 0 To BandChecks.Count - 1
                BandChecks(i).Checked = (BandPanelWindowSetting And (1 << i)) <> 0
            Next
            SubClassLoad()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Hook for the subclasses' own boxes.
    ''' </summary>
    Friend Overridable Sub SubClassLoad()
    End Sub

    ''' <summary>
    ''' Stores the checked bands in BandPanelWindowSetting.
    ''' </summary>
    Friend Sub SaveSetting()
        Dim mask As Integer = 0
        For i As Integer = 0 To BandChecks.Count - 1
            If BandChecks(i).Checked Then mask = mask Or (1 << i)
        Next
        BandPanelWindowSetting = mask
    End Sub

    Friend Overridable Sub mnu_Exit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Exit.Click
        SaveSetting()
        SaveFormPosition(Me, "", "")
        Me.Close()
    End Sub

    Private Sub InitializeComponent()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnu_Exit = New System.Windows.Forms.ToolStripMenuItem()
        Me.BandPanel = New System.Windows.Forms.FlowLayoutPanel()
        Me.ModeBox = New System.Windows.Forms.GroupBox()
        Me.ModeFlow = New System.Windows.Forms.FlowLayoutPanel()
        Me.ShowAllModes = New System.Windows.Forms.Button()
        Me.ShowCW = New System.Windows.Forms.CheckBox()
        Me.ShowPhone = New System.Windows.Forms.CheckBox()
        Me.ShowRTTY = New System.Windows.Forms.CheckBox()
        Me.ShowDigi = New System.Windows.Forms.CheckBox()
        Me.ShowContestMode = New System.Windows.Forms.CheckBox()
        Me.MenuStrip1.SuspendLayout()
        Me.ModeBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_Exit})
        Me.MenuStrip1.Name = "MenuStrip1"
        '
        'mnu_Exit
        '
        Me.mnu_Exit.Name = "mnu_Exit"
        Me.mnu_Exit.Text = "Save && Exit"
        '
        'BandPanel
        '
        Me.BandPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BandPanel.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.BandPanel.Name = "BandPanel"
        Me.BandPanel.Padding = New System.Windows.Forms.Padding(4)
        '
        'ModeBox
        '
        Me.ModeBox.Controls.Add(Me.ModeFlow)
        Me.ModeBox.Dock = System.Windows.Forms.DockStyle.Right
        Me.ModeBox.Name = "ModeBox"
        Me.ModeBox.Size = New System.Drawing.Size(130, 200)
        Me.ModeBox.Text = "Modes"
        Me.ModeBox.Visible = False
        '
        'ModeFlow
        '
        Me.ModeFlow.Controls.AddRange(New System.Windows.Forms.Control() {Me.ShowAllModes, Me.ShowCW, Me.ShowPhone, Me.ShowRTTY, Me.ShowDigi, Me.ShowContestMode})
        Me.ModeFlow.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ModeFlow.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.ModeFlow.Name = "ModeFlow"
        '
        'ShowAllModes
        '
        Me.ShowAllModes.AutoSize = True
        Me.ShowAllModes.Name = "ShowAllModes"
        Me.ShowAllModes.Text = "All / None"
        '
        'ShowCW
        '
        Me.ShowCW.AutoSize = True
        Me.ShowCW.Name = "ShowCW"
        Me.ShowCW.Text = "CW"
        '
        'ShowPhone
        '
        Me.ShowPhone.AutoSize = True
        Me.ShowPhone.Name = "ShowPhone"
        Me.ShowPhone.Text = "Phone"
        '
        'ShowRTTY
        '
        Me.ShowRTTY.AutoSize = True
        Me.ShowRTTY.Name = "ShowRTTY"
        Me.ShowRTTY.Text = "RTTY"
        '
        'ShowDigi
        '
        Me.ShowDigi.AutoSize = True
        Me.ShowDigi.Name = "ShowDigi"
        Me.ShowDigi.Text = "Digital"
        '
        'ShowContestMode
        '
        Me.ShowContestMode.AutoSize = True
        Me.ShowContestMode.Name = "ShowContestMode"
        Me.ShowContestMode.Text = "Contest mode"
        '
        'BandButtonSelectionDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(150, 330)
        Me.Controls.Add(Me.BandPanel)
        Me.Controls.Add(Me.ModeBox)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "BandButtonSelectionDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select Bands"
        Me.MenuStrip1.ResumeLayout(False)
        Me.ModeBox.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnu_Exit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BandPanel As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents ModeBox As System.Windows.Forms.GroupBox
    Friend WithEvents ModeFlow As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents ShowAllModes As System.Windows.Forms.Button
    Friend WithEvents ShowCW As System.Windows.Forms.CheckBox
    Friend WithEvents ShowPhone As System.Windows.Forms.CheckBox
    Friend WithEvents ShowRTTY As System.Windows.Forms.CheckBox
    Friend WithEvents ShowDigi As System.Windows.Forms.CheckBox
    Friend WithEvents ShowContestMode As System.Windows.Forms.CheckBox
End Class
End Namespace
