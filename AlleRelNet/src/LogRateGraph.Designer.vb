Namespace AlleRel.Net
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class LogRateGraph
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents GraphBox As System.Windows.Forms.PictureBox
    Public WithEvents PeriodEndDate As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents PeriodStartDate As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(LogRateGraph))
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GraphBox = New System.Windows.Forms.PictureBox
        Me.PeriodEndDate = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.PeriodStartDate = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'ToolTip1
        '
        Me.ToolTip1.Active = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Text = " QSO Rate from Log"
        Me.ClientSize = New System.Drawing.Size(142, 233)
        Me.Location = New System.Drawing.Point(3, 21)
        Me.Icon = CType(resources.GetObject("LogRateGraph.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultLocation
        Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ControlBox = True
        Me.Enabled = True
        Me.KeyPreview = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HelpButton = False
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        Me.Name = "LogRateGraph"
        '
        'GraphBox
        '
        Me.GraphBox.Size = New System.Drawing.Size(125, 137)
        Me.GraphBox.Location = New System.Drawing.Point(8, 8)
        Me.GraphBox.TabIndex = 0
        Me.GraphBox.TabStop = False
        Me.GraphBox.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GraphBox.Dock = System.Windows.Forms.DockStyle.None
        Me.GraphBox.BackColor = System.Drawing.SystemColors.Control
        Me.GraphBox.CausesValidation = True
        Me.GraphBox.Enabled = True
        Me.GraphBox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GraphBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.GraphBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GraphBox.Visible = True
        Me.GraphBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Normal
        Me.GraphBox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.GraphBox.Name = "GraphBox"
        '
        'PeriodEndDate
        '
        Me.PeriodEndDate.Size = New System.Drawing.Size(121, 17)
        Me.PeriodEndDate.Location = New System.Drawing.Point(8, 208)
        Me.PeriodEndDate.TabIndex = 4
        Me.PeriodEndDate.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PeriodEndDate.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.PeriodEndDate.BackColor = System.Drawing.SystemColors.Control
        Me.PeriodEndDate.Enabled = True
        Me.PeriodEndDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PeriodEndDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.PeriodEndDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PeriodEndDate.UseMnemonic = True
        Me.PeriodEndDate.Visible = True
        Me.PeriodEndDate.AutoSize = False
        Me.PeriodEndDate.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.PeriodEndDate.Name = "PeriodEndDate"
        '
        'Label2
        '
        Me.Label2.Text = "through:"
        Me.Label2.Size = New System.Drawing.Size(89, 17)
        Me.Label2.Location = New System.Drawing.Point(8, 192)
        Me.Label2.TabIndex = 3
        Me.Label2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Enabled = True
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.UseMnemonic = True
        Me.Label2.Visible = True
        Me.Label2.AutoSize = False
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Label2.Name = "Label2"
        '
        'PeriodStartDate
        '
        Me.PeriodStartDate.Size = New System.Drawing.Size(121, 17)
        Me.PeriodStartDate.Location = New System.Drawing.Point(8, 168)
        Me.PeriodStartDate.TabIndex = 2
        Me.PeriodStartDate.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PeriodStartDate.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.PeriodStartDate.BackColor = System.Drawing.SystemColors.Control
        Me.PeriodStartDate.Enabled = True
        Me.PeriodStartDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PeriodStartDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.PeriodStartDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PeriodStartDate.UseMnemonic = True
        Me.PeriodStartDate.Visible = True
        Me.PeriodStartDate.AutoSize = False
        Me.PeriodStartDate.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.PeriodStartDate.Name = "PeriodStartDate"
        '
        'Label1
        '
        Me.Label1.Text = "For period from:"
        Me.Label1.Size = New System.Drawing.Size(89, 17)
        Me.Label1.Location = New System.Drawing.Point(8, 152)
        Me.Label1.TabIndex = 1
        Me.Label1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Enabled = True
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.UseMnemonic = True
        Me.Label1.Visible = True
        Me.Label1.AutoSize = False
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Label1.Name = "Label1"
        Me.Controls.Add(GraphBox)
        Me.Controls.Add(PeriodEndDate)
        Me.Controls.Add(Label2)
        Me.Controls.Add(PeriodStartDate)
        Me.Controls.Add(Label1)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
#End Region
End Class
End Namespace
