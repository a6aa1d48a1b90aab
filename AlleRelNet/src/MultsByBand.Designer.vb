Namespace AlleRel.Net
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MultsByBand
    Inherits CYRETECBaseForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ReshowMultsTimer = New System.Windows.Forms.Timer(Me.components)
        Me.MultMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ShowCallsWorkedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowZonesCountriesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowBeamHeadingToGridMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetRoverQTHToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetGridSqMapCenterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowOnlyExpectedMultsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditExpectedMultiplierListToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetBandsModesToBeDisplayedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LegendLayoutPanel = New System.Windows.Forms.FlowLayoutPanel()
        Me.WorkedLabel = New System.Windows.Forms.Label()
        Me.NeededLabel = New System.Windows.Forms.Label()
        Me.DoubleMulLabel = New System.Windows.Forms.Label()
        Me.ExpectedLabel = New System.Windows.Forms.Label()
        Me.BandsAndModes = New System.Windows.Forms.Label()
        Me.AllCheckbox = New System.Windows.Forms.CheckBox()
        Me.AFCheckbox = New System.Windows.Forms.CheckBox()
        Me.ASCheckBox = New System.Windows.Forms.CheckBox()
        Me.EUCheckBox = New System.Windows.Forms.CheckBox()
        Me.NACheckBox = New System.Windows.Forms.CheckBox()
        Me.OCCheckBox = New System.Windows.Forms.CheckBox()
        Me.SACheckBox = New System.Windows.Forms.CheckBox()
        Me.MultsWarning = New System.Windows.Forms.Label()
        Me.MultMenuStrip.SuspendLayout()
        Me.LegendLayoutPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ReshowMultsTimer
        '
        Me.ReshowMultsTimer.Interval = 100
        '
        'MultMenuStrip
        '
        Me.MultMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ShowCallsWorkedToolStripMenuItem, Me.ShowZonesCountriesToolStripMenuItem, Me.ShowBeamHeadingToGridMenuItem, Me.SetRoverQTHToolStripMenuItem, Me.SetGridSqMapCenterToolStripMenuItem, Me.ShowOnlyExpectedMultsToolStripMenuItem, Me.EditExpectedMultiplierListToolStripMenuItem, Me.SetBandsModesToBeDisplayedToolStripMenuItem})
        Me.MultMenuStrip.Name = "MultMenuStrip"
        '
        'ShowCallsWorkedToolStripMenuItem
        '
        Me.ShowCallsWorkedToolStripMenuItem.Name = "ShowCallsWorkedToolStripMenuItem"
        Me.ShowCallsWorkedToolStripMenuItem.Text = "Show Calls Worked"
        '
        'ShowZonesCountriesToolStripMenuItem
        '
        Me.ShowZonesCountriesToolStripMenuItem.Name = "ShowZonesCountriesToolStripMenuItem"
        Me.ShowZonesCountriesToolStripMenuItem.Text = "Show Countries in Zone"
        '
        'ShowBeamHeadingToGridMenuItem
        '
        Me.ShowBeamHeadingToGridMenuItem.Name = "ShowBeamHeadingToGridMenuItem"
        Me.ShowBeamHeadingToGridMenuItem.Text = "Show Beam Heading"
        Me.ShowBeamHeadingToGridMenuItem.Visible = False
        '
        'SetRoverQTHToolStripMenuItem
        '
        Me.SetRoverQTHToolStripMenuItem.Name = "SetRoverQTHToolStripMenuItem"
        Me.SetRoverQTHToolStripMenuItem.Text = "Set Rover QTH"
        '
        'SetGridSqMapCenterToolStripMenuItem
        '
        Me.SetGridSqMapCenterToolStripMenuItem.Name = "SetGridSqMapCenterToolStripMenuItem"
        Me.SetGridSqMapCenterToolStripMenuItem.Text = "Set Grid Map Center Here"
        '
        'ShowOnlyExpectedMultsToolStripMenuItem
        '
        Me.ShowOnlyExpectedMultsToolStripMenuItem.CheckOnClick = True
        Me.ShowOnlyExpectedMultsToolStripMenuItem.Name = "ShowOnlyExpectedMultsToolStripMenuItem"
        Me.ShowOnlyExpectedMultsToolStripMenuItem.Text = "Show Only Expected && Worked Mults"
        '
        'EditExpectedMultiplierListToolStripMenuItem
        '
        Me.EditExpectedMultiplierListToolStripMenuItem.Name = "EditExpectedMultiplierListToolStripMenuItem"
        Me.EditExpectedMultiplierListToolStripMenuItem.Text = "Edit Expected Multiplier List"
        '
        'SetBandsModesToBeDisplayedToolStripMenuItem
        '
        Me.SetBandsModesToBeDisplayedToolStripMenuItem.Name = "SetBandsModesToBeDisplayedToolStripMenuItem"
        Me.SetBandsModesToBeDisplayedToolStripMenuItem.Text = "Set Bands && Modes to be Displayed"
        '
        'LegendLayoutPanel
        '
        Me.LegendLayoutPanel.AutoSize = True
        Me.LegendLayoutPanel.Controls.AddRange(New System.Windows.Forms.Control() {Me.WorkedLabel, Me.NeededLabel, Me.DoubleMulLabel, Me.ExpectedLabel, Me.BandsAndModes, Me.AllCheckbox, Me.AFCheckbox, Me.ASCheckBox, Me.EUCheckBox, Me.NACheckBox, Me.OCCheckBox, Me.SACheckBox})
        Me.LegendLayoutPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.LegendLayoutPanel.Name = "LegendLayoutPanel"
        Me.LegendLayoutPanel.Padding = New System.Windows.Forms.Padding(2)
        '
        'WorkedLabel
        '
        Me.WorkedLabel.AutoSize = True
        Me.WorkedLabel.Name = "WorkedLabel"
        Me.WorkedLabel.Text = "Worked"
        '
        'NeededLabel
        '
        Me.NeededLabel.AutoSize = True
        Me.NeededLabel.Name = "NeededLabel"
        Me.NeededLabel.Text = "Needed"
        '
        'DoubleMulLabel
        '
        Me.DoubleMulLabel.AutoSize = True
        Me.DoubleMulLabel.Name = "DoubleMulLabel"
        Me.DoubleMulLabel.Text = "Double Mult"
        '
        'ExpectedLabel
        '
        Me.ExpectedLabel.AutoSize = True
        Me.ExpectedLabel.Name = "ExpectedLabel"
        Me.ExpectedLabel.Text = "Expected"
        '
        'BandsAndModes
        '
        Me.BandsAndModes.AutoSize = True
        Me.BandsAndModes.Name = "BandsAndModes"
        '
        'AllCheckbox
        '
        Me.AllCheckbox.AutoSize = True
        Me.AllCheckbox.Name = "AllCheckbox"
        Me.AllCheckbox.Text = "All"
        Me.AllCheckbox.Visible = False
        '
        'AFCheckbox
        '
        Me.AFCheckbox.AutoSize = True
        Me.AFCheckbox.Name = "AFCheckbox"
        Me.AFCheckbox.Text = "AF"
        Me.AFCheckbox.Visible = False
        '
        'ASCheckBox
        '
        Me.ASCheckBox.AutoSize = True
        Me.ASCheckBox.Name = "ASCheckBox"
        Me.ASCheckBox.Text = "AS"
        Me.ASCheckBox.Visible = False
        '
        'EUCheckBox
        '
        Me.EUCheckBox.AutoSize = True
        Me.EUCheckBox.Name = "EUCheckBox"
        Me.EUCheckBox.Text = "EU"
        Me.EUCheckBox.Visible = False
        '
        'NACheckBox
        '
        Me.NACheckBox.AutoSize = True
        Me.NACheckBox.Name = "NACheckBox"
        Me.NACheckBox.Text = "NA"
        Me.NACheckBox.Visible = False
        '
        'OCCheckBox
        '
        Me.OCCheckBox.AutoSize = True
        Me.OCCheckBox.Name = "OCCheckBox"
        Me.OCCheckBox.Text = "OC"
        Me.OCCheckBox.Visible = False
        '
        'SACheckBox
        '
        Me.SACheckBox.AutoSize = True
        Me.SACheckBox.Name = "SACheckBox"
        Me.SACheckBox.Text = "SA"
        Me.SACheckBox.Visible = False
        '
        'MultsWarning
        '
        Me.MultsWarning.AutoSize = True
        Me.MultsWarning.Location = New System.Drawing.Point(5, 40)
        Me.MultsWarning.Name = "MultsWarning"
        Me.MultsWarning.Text = "No multipliers to show for the selected bands and modes."
        Me.MultsWarning.Visible = False
        '
        'MultsByBand
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(600, 400)
        Me.ContextMenuStrip = Me.MultMenuStrip
        Me.Controls.Add(Me.MultsWarning)
        Me.Controls.Add(Me.LegendLayoutPanel)
        Me.Name = "MultsByBand"
        Me.ShowInTaskbar = False
        Me.Text = "Multipliers"
        Me.MultMenuStrip.ResumeLayout(False)
        Me.LegendLayoutPanel.ResumeLayout(False)
        Me.LegendLayoutPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ReshowMultsTimer As System.Windows.Forms.Timer
    Friend WithEvents MultMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ShowCallsWorkedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowZonesCountriesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowBeamHeadingToGridMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetRoverQTHToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetGridSqMapCenterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowOnlyExpectedMultsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditExpectedMultiplierListToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetBandsModesToBeDisplayedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LegendLayoutPanel As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents WorkedLabel As System.Windows.Forms.Label
    Friend WithEvents NeededLabel As System.Windows.Forms.Label
    Friend WithEvents DoubleMulLabel As System.Windows.Forms.Label
    Friend WithEvents ExpectedLabel As System.Windows.Forms.Label
    Friend WithEvents BandsAndModes As System.Windows.Forms.Label
    Friend WithEvents AllCheckbox As System.Windows.Forms.CheckBox
    Friend WithEvents AFCheckbox As System.Windows.Forms.CheckBox
    Friend WithEvents ASCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents EUCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents NACheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents OCCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SACheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents MultsWarning As System.Windows.Forms.Label
End Class
End Namespace
