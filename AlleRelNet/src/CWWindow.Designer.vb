Namespace AlleRel.Net
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CWWindow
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CWWindow))
        Me.CWText = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'CWText
        '
        Me.CWText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CWText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CWText.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CWText.Location = New System.Drawing.Point(0, 0)
        Me.CWText.Multiline = True
        Me.CWText.Name = "CWText"
        Me.CWText.Size = New System.Drawing.Size(416, 45)
        Me.CWText.TabIndex = 0
        '
        'CWWindow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(416, 45)
        Me.Controls.Add(Me.CWText)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CWWindow"
        Me.ShowInTaskbar = False
        Me.Text = "Send CW"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CWText As System.Windows.Forms.TextBox
End Class
End Namespace
