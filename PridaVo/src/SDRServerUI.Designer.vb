<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SDRServerUI
    Inherits System.Windows.Forms.Form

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SDRServerUI))
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.TopToolStripPanel = New System.Windows.Forms.ToolStripPanel()
        Me.RightToolStripPanel = New System.Windows.Forms.ToolStripPanel()
        Me.LeftToolStripPanel = New System.Windows.Forms.ToolStripPanel()
        Me.ContentPanel = New System.Windows.Forms.ToolStripContentPanel()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SDRTLP = New System.Windows.Forms.TableLayoutPanel()
        Me.OpenUIbtn = New System.Windows.Forms.Label()
        Me.DLLName = New System.Windows.Forms.Label()
        Me.Addresslabel = New System.Windows.Forms.Label()
        Me.SamplingRateLabel = New System.Windows.Forms.Label()
        Me.CenterFrequency = New System.Windows.Forms.Label()
        Me.ZoomIndex = New System.Windows.Forms.Label()
        Me.BuffersReceived = New System.Windows.Forms.Label()
        Me.StartButton = New System.Windows.Forms.Label()
        Me.MenuStrip1.SuspendLayout()
        Me.SDRTLP.SuspendLayout()
        Me.SuspendLayout()
        '
        'Timer1
        '
        Me.Timer1.Interval = 3000
        '
        'TopToolStripPanel
        '
        Me.TopToolStripPanel.Location = New System.Drawing.Point(0, 0)
        Me.TopToolStripPanel.Name = "TopToolStripPanel"
        Me.TopToolStripPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.TopToolStripPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.TopToolStripPanel.Size = New System.Drawing.Size(0, 0)
        '
        'RightToolStripPanel
        '
        Me.RightToolStripPanel.BackColor = System.Drawing.Color.Red
        Me.RightToolStripPanel.Location = New System.Drawing.Point(0, 0)
        Me.RightToolStripPanel.Name = "RightToolStripPanel"
        Me.RightToolStripPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.RightToolStripPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.RightToolStripPanel.Size = New System.Drawing.Size(0, 0)
        '
        'LeftToolStripPanel
        '
        Me.LeftToolStripPanel.Location = New System.Drawing.Point(0, 0)
        Me.LeftToolStripPanel.Name = "LeftToolStripPanel"
        Me.LeftToolStripPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.LeftToolStripPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.LeftToolStripPanel.Size = New System.Drawing.Size(0, 0)
        '
        'ContentPanel
        '
        Me.ContentPanel.BackColor = System.Drawing.Color.Red
        Me.ContentPanel.Size = New System.Drawing.Size(14, 0)
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.SystemColors.Control
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(428, 24)
        Me.MenuStrip1.TabIndex = 3
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.BackColor = System.Drawing.SystemColors.Control
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'SDRTLP
        '
        Me.SDRTLP.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.SDRTLP.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.[Single]
        Me.SDRTLP.ColumnCount = 1
        Me.SDRTLP.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 237.0!))
        Me.SDRTLP.Controls.Add(Me.OpenUIbtn, 0, 7)
        Me.SDRTLP.Controls.Add(Me.DLLName, 0, 0)
        Me.SDRTLP.Controls.Add(Me.Addresslabel, 0, 1)
        Me.SDRTLP.Controls.Add(Me.SamplingRateLabel, 0, 2)
        Me.SDRTLP.Controls.Add(Me.ZoomIndex, 0, 4)
        Me.SDRTLP.Controls.Add(Me.BuffersReceived, 0, 5)
        Me.SDRTLP.Controls.Add(Me.StartButton, 0, 6)
        Me.SDRTLP.Controls.Add(Me.CenterFrequency, 0, 3)
        Me.SDRTLP.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SDRTLP.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.AddColumns
        Me.SDRTLP.Location = New System.Drawing.Point(12, 23)
        Me.SDRTLP.Name = "SDRTLP"
        Me.SDRTLP.Padding = New System.Windows.Forms.Padding(5)
        Me.SDRTLP.RowCount = 8
        Me.SDRTLP.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.SDRTLP.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.SDRTLP.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.SDRTLP.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.SDRTLP.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.SDRTLP.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.SDRTLP.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.SDRTLP.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.SDRTLP.Size = New System.Drawing.Size(173, 277)
        Me.SDRTLP.TabIndex = 4
        Me.SDRTLP.Visible = False
        '
        'OpenUIbtn
        '
        Me.OpenUIbtn.AutoSize = True
        Me.OpenUIbtn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OpenUIbtn.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OpenUIbtn.Location = New System.Drawing.Point(9, 238)
        Me.OpenUIbtn.Name = "OpenUIbtn"
        Me.OpenUIbtn.Size = New System.Drawing.Size(231, 33)
        Me.OpenUIbtn.TabIndex = 11
        Me.OpenUIbtn.Text = "Open UI"
        Me.OpenUIbtn.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DLLName
        '
        Me.DLLName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DLLName.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DLLName.Location = New System.Drawing.Point(9, 6)
        Me.DLLName.Name = "DLLName"
        Me.DLLName.Size = New System.Drawing.Size(231, 45)
        Me.DLLName.TabIndex = 0
        Me.DLLName.Text = "DLL Name"
        Me.DLLName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Addresslabel
        '
        Me.Addresslabel.AutoSize = True
        Me.Addresslabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Addresslabel.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Addresslabel.Location = New System.Drawing.Point(9, 52)
        Me.Addresslabel.Name = "Addresslabel"
        Me.Addresslabel.Size = New System.Drawing.Size(231, 30)
        Me.Addresslabel.TabIndex = 3
        Me.Addresslabel.Text = "Address"
        Me.Addresslabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SamplingRateLabel
        '
        Me.SamplingRateLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SamplingRateLabel.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SamplingRateLabel.Location = New System.Drawing.Point(9, 83)
        Me.SamplingRateLabel.Name = "SamplingRateLabel"
        Me.SamplingRateLabel.Size = New System.Drawing.Size(231, 30)
        Me.SamplingRateLabel.TabIndex = 4
        Me.SamplingRateLabel.Text = "Sampling Rate"
        Me.SamplingRateLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CenterFrequency
        '
        Me.CenterFrequency.AutoSize = True
        Me.CenterFrequency.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CenterFrequency.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CenterFrequency.Location = New System.Drawing.Point(9, 114)
        Me.CenterFrequency.Name = "CenterFrequency"
        Me.CenterFrequency.Size = New System.Drawing.Size(231, 30)
        Me.CenterFrequency.TabIndex = 5
        Me.CenterFrequency.Text = "Center Frequency"
        Me.CenterFrequency.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ZoomIndex
        '
        Me.ZoomIndex.AutoSize = True
        Me.ZoomIndex.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ZoomIndex.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ZoomIndex.Location = New System.Drawing.Point(9, 145)
        Me.ZoomIndex.Name = "ZoomIndex"
        Me.ZoomIndex.Size = New System.Drawing.Size(231, 30)
        Me.ZoomIndex.TabIndex = 6
        Me.ZoomIndex.Text = "ZoomIndex"
        Me.ZoomIndex.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BuffersReceived
        '
        Me.BuffersReceived.AutoSize = True
        Me.BuffersReceived.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BuffersReceived.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BuffersReceived.Location = New System.Drawing.Point(9, 176)
        Me.BuffersReceived.Name = "BuffersReceived"
        Me.BuffersReceived.Size = New System.Drawing.Size(231, 30)
        Me.BuffersReceived.TabIndex = 7
        Me.BuffersReceived.Text = "Buffer Count"
        Me.BuffersReceived.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'StartButton
        '
        Me.StartButton.AutoSize = True
        Me.StartButton.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StartButton.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StartButton.Location = New System.Drawing.Point(9, 207)
        Me.StartButton.Name = "StartButton"
        Me.StartButton.Size = New System.Drawing.Size(231, 30)
        Me.StartButton.TabIndex = 12
        Me.StartButton.Text = "Send to Requestor"
        Me.StartButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SDRServerUI
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(428, 345)
        Me.Controls.Add(Me.SDRTLP)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "SDRServerUI"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SDRServerUI"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.SDRTLP.ResumeLayout(False)
        Me.SDRTLP.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Timer1 As Timer
    Friend WithEvents TopToolStripPanel As ToolStripPanel
    Friend WithEvents RightToolStripPanel As ToolStripPanel
    Friend WithEvents LeftToolStripPanel As ToolStripPanel
    Friend WithEvents ContentPanel As ToolStripContentPanel
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents HelpToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SDRTLP As TableLayoutPanel
    Friend WithEvents OpenUIbtn As Label
    Friend WithEvents DLLName As Label
    Friend WithEvents Addresslabel As Label
    Friend WithEvents SamplingRateLabel As Label
    Friend WithEvents CenterFrequency As Label
    Friend WithEvents ZoomIndex As Label
    Friend WithEvents BuffersReceived As Label
    Friend WithEvents StartButton As Label
End Class
