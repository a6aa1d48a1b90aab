Namespace AlleRel.Net
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NonIntrusiveMsgBox
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.NIMBTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.RichTextBoxEx1 = New AlleRel.Net.RichTextBoxEx()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.XLabel = New System.Windows.Forms.Label()
        Me.NIMBTimer = New System.Windows.Forms.Timer(Me.components)
        Me.Title = New System.Windows.Forms.Label()
        Me.NIMBTableLayoutPanel.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'NIMBTableLayoutPanel
        '
        Me.NIMBTableLayoutPanel.AutoScroll = True
        Me.NIMBTableLayoutPanel.AutoSize = True
        Me.NIMBTableLayoutPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.NIMBTableLayoutPanel.ColumnCount = 4
        Me.NIMBTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.NIMBTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.NIMBTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.NIMBTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.NIMBTableLayoutPanel.Controls.Add(Me.RichTextBoxEx1, 0, 1)
        Me.NIMBTableLayoutPanel.Controls.Add(Me.PictureBox1, 0, 0)
        Me.NIMBTableLayoutPanel.Controls.Add(Me.Button1, 1, 2)
        Me.NIMBTableLayoutPanel.Controls.Add(Me.Button3, 3, 2)
        Me.NIMBTableLayoutPanel.Controls.Add(Me.Button2, 2, 2)
        Me.NIMBTableLayoutPanel.Controls.Add(Me.XLabel, 4, 0)
        Me.NIMBTableLayoutPanel.Controls.Add(Me.Title, 1, 0)
        Me.NIMBTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.NIMBTableLayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me.NIMBTableLayoutPanel.Name = "NIMBTableLayoutPanel"
        Me.NIMBTableLayoutPanel.Padding = New System.Windows.Forms.Padding(2)
        Me.NIMBTableLayoutPanel.RowCount = 3
        Me.NIMBTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.NIMBTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.NIMBTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.NIMBTableLayoutPanel.Size = New System.Drawing.Size(289, 131)
        Me.NIMBTableLayoutPanel.TabIndex = 1
        '
        'RichTextBoxEx1
        '
        Me.RichTextBoxEx1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichTextBoxEx1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichTextBoxEx1.Location = New System.Drawing.Point(2, 23)
        Me.RichTextBoxEx1.Margin = New System.Windows.Forms.Padding(0)
        Me.RichTextBoxEx1.Name = "RichTextBoxEx1"
        Me.RichTextBoxEx1.ReadOnly = True
        Me.RichTextBoxEx1.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.RichTextBoxEx1.Size = New System.Drawing.Size(46, 76)
        Me.RichTextBoxEx1.TabIndex = 8
        Me.RichTextBoxEx1.Text = ""
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Location = New System.Drawing.Point(2, 2)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(46, 21)
        Me.PictureBox1.TabIndex = 7
        Me.PictureBox1.TabStop = False
        '
        'Button1
        '
        Me.Button1.AutoSize = True
        Me.Button1.Location = New System.Drawing.Point(51, 102)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(35, 23)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "Yes"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'Button3
        '
        Me.Button3.AutoSize = True
        Me.Button3.Location = New System.Drawing.Point(111, 102)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(50, 23)
        Me.Button3.TabIndex = 4
        Me.Button3.Text = "Cancel"
        Me.Button3.UseVisualStyleBackColor = True
        Me.Button3.Visible = False
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(92, 102)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(13, 24)
        Me.Button2.TabIndex = 6
        Me.Button2.Text = "No"
        Me.Button2.UseVisualStyleBackColor = True
        Me.Button2.Visible = False
        '
        'XLabel
        '
        Me.XLabel.AutoSize = True
        Me.XLabel.Dock = System.Windows.Forms.DockStyle.Right
        Me.XLabel.Font = New System.Drawing.Font("Wingdings", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.XLabel.Location = New System.Drawing.Point(257, 2)
        Me.XLabel.Margin = New System.Windows.Forms.Padding(0)
        Me.XLabel.Name = "XLabel"
        Me.XLabel.Size = New System.Drawing.Size(30, 21)
        Me.XLabel.TabIndex = 0
        Me.XLabel.Text = "x"
        Me.XLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'NIMBTimer
        '
        Me.NIMBTimer.Interval = 10000
        '
        'Title
        '
        Me.Title.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NIMBTableLayoutPanel.SetColumnSpan(Me.Title, 2)
        Me.Title.Location = New System.Drawing.Point(48, 2)
        Me.Title.Margin = New System.Windows.Forms.Padding(0)
        Me.Title.Name = "Title"
        Me.Title.Size = New System.Drawing.Size(60, 13)
        Me.Title.TabIndex = 9
        Me.Title.Text = "Title"
        Me.Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'NonIntrusiveMsgBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.NIMBTableLayoutPanel)
        Me.Name = "NonIntrusiveMsgBox"
        Me.Size = New System.Drawing.Size(289, 186)
        Me.NIMBTableLayoutPanel.ResumeLayout(False)
        Me.NIMBTableLayoutPanel.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NIMBTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents NIMBTimer As System.Windows.Forms.Timer
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents RichTextBoxEx1 As RichTextBoxEx
    Friend WithEvents Title As System.Windows.Forms.Label
    Public WithEvents XLabel As System.Windows.Forms.Label

End Class
End Namespace
