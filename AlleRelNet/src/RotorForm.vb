Namespace AlleRel.Net
''' <summary>
''' The logger's small window of one rotor: the heading the rotor program last reported
''' (AziLabel) and a compass rose with the bearing line. Headings arrive off the UI thread through
''' ShowRotorInvoke.
''' </summary>
Public Class RotorForm
    Inherits CYRETECBaseForm

    Public Description As String = ""
    Private Bearing As Integer = -1

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Shows a heading (degrees) from the named rotor; a new rotor's window is named and shown first.
    ''' </summary>
    Public Sub ShowRotorInvoke(ByVal degrees As Integer, ByVal RotorName As String, ByVal IsNew As Boolean)
        InvokeIfRequired(Me, Sub()
                                 If IsNew Then
                                     Text = RotorName
                                     Description = RotorName
                                     Show()
                                     RestoreFormPosition(Me, Text, "")
                                 End If
                                 AziLabel.Text = CStr(degrees) & "°"
                                 SetBearingLine(degrees)
                             End Sub)
    End Sub

    ''' <summary>
    ''' Draws the bearing line at degrees (0 = north, clockwise); -1 removes it.
    ''' </summary>
    Public Sub SetBearingLine(ByVal degrees As Integer)
        Bearing = If(degrees < 0, -1, degrees Mod 360)
        Compass.Invalidate()
    End Sub

    Private Sub RotorForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        If AppStyles IsNot Nothing Then
            BackColor = AppStyles.FormBackColor
            ForeColor = AppStyles.FormForeColor
        End If
    End Sub

    Private Sub RotorForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' The window belongs to RotorFormInstance and is only hidden, so a later heading can show it again.
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            SaveFormPosition(Me, Text, "")
            Hide()
        End If
    End Sub

    Private Sub Compass_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles Compass.Paint
        Dim size As Integer = Math.Min(Compass.ClientSize.Width, Compass.ClientSize.Height) - 4
        If size < 10 Then Exit Sub
        Dim cx As Single = CSng(Compass.ClientSize.Width / 2), cy As Single = CSng(Compass.ClientSize.Height / 2)
        Dim r As Single = CSng(size / 2)
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        Using p As New Pen(ForeColor, 1)
            e.Graphics.DrawEllipse(p, cx - r, cy - r, 2 * r, 2 * r)
            For a As Integer = 0 To 330 Step 30
                Dim rad As Double = a * Math.PI / 180
                e.Graphics.DrawLine(p, cx + CSng(Math.Sin(rad) * r * 0.9), cy - CSng(Math.Cos(rad) * r * 0.9), cx + CSng(Math.Sin(rad) * r), cy - CSng(Math.Cos(rad) * r))
            Next
        End Using
        If Bearing >= 0 Then
            Dim rad As Double = Bearing * Math.PI / 180
            Using p As New Pen(Color.Red, 3)
                e.Graphics.DrawLine(p, cx, cy, cx + CSng(Math.Sin(rad) * r), cy - CSng(Math.Cos(rad) * r))
            End Using
        End If
    End Sub

    Private Sub InitializeComponent()
        Me.AziLabel = New System.Windows.Forms.Label()
        Me.Compass = New System.Windows.Forms.PictureBox()
        CType(Me.Compass, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'AziLabel
        '
        Me.AziLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.AziLabel.Font = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold)
        Me.AziLabel.Name = "AziLabel"
        Me.AziLabel.Size = New System.Drawing.Size(150, 26)
        Me.AziLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Compass
        '
        Me.Compass.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Compass.Name = "Compass"
        '
        'RotorForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(150, 170)
        Me.Controls.Add(Me.Compass)
        Me.Controls.Add(Me.AziLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "RotorForm"
        Me.ShowInTaskbar = False
        Me.Text = "Rotor"
        CType(Me.Compass, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents AziLabel As System.Windows.Forms.Label
    Friend WithEvents Compass As System.Windows.Forms.PictureBox
End Class
End Namespace
