' Shows a transient message strip inside a parent control. The strip has an icon, a title bar, a
' close label, buttons that raise events, and a rich text body. AppendText fills the body and
' makes the control visible. Becoming visible starts NIMBTimer, and its tick hides the control
' again, while the close label and an empty message hide it early and scrolling stops the timer.
' Load sets IsFormLoaded, and both resize handlers do nothing until then. The body's content
' height sizes the table panel, whose Resize sets the control's height and, when not docked on
' top, its vertical position.
Namespace AlleRel.Net
Public Class NonIntrusiveMsgBox
    Inherits System.Windows.Forms.UserControl
    Private WithEvents Appstyler As ApplicationStyles
    Public Event Button1Clicked()
    Public Event Button2Clicked()
    Public Event Button3Clicked()
    Public Event NIMBClosed()
    Private IsFormLoaded As Boolean = False
    Public Property IsDockedTop As Boolean = False
    ''' <summary>
    ''' Caps the parent-derived width; with this large default the parent's width normally decides.
    ''' </summary>
    Public Property MaximumWidth As Integer = 100000000
    Friend Property NIMBIconType As NIMBIcon = NIMBIcon.Information

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub


    ''' <summary>
    ''' The control adds itself to Parent, so Parent must exist; TimerVal is the auto-hide interval
    ''' in milliseconds.
    ''' </summary>
    Public Sub New(Parent As Control, TopPosition As Integer, Optional TimerVal As Integer = 10000, Optional IsDockedOnTop As Boolean = False)
        MyBase.New()
        InitializeComponent()
        Parent.Controls.Add(Me)
        Me.Top = TopPosition
        IsDockedTop = IsDockedOnTop

        NIMBTimer.Interval = TimerVal
    End Sub

    ''' <summary>
    ''' Hides the control and raises NIMBClosed.
    ''' </summary>
    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles XLabel.Click
        Me.Hide()
        RaiseEvent NIMBClosed()
    End Sub

    Private Sub NonIntrusiveMessageBox_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Appstyler = AppStyles
        Me.Left = 1
        Me.Visible = False ' Start out not visible

        ' Example: parent width 800 and Left 1 give 800 - 1 - 20 = 779, unless MaximumWidth is
        ' smaller.
        Me.Width = Min(Me.Parent.Width - Me.Left - 20, MaximumWidth)
        NIMBTableLayoutPanel.SetColumnSpan(RichTextBoxEx1, 4)
        Appstyler_ColorsChanged()
        Appstyler_FontsChanged()
        ' Limits the panel's height to the parent height below Top, less 50 pixels.
        NIMBTableLayoutPanel.MaximumSize = New Size(Me.Parent.Width, Me.Parent.Height - Me.Top - 50)
        Me.BringToFront()
        IsFormLoaded = True
    End Sub

    Private Sub Appstyler_ColorsChanged()
        Try
            If Appstyler IsNot Nothing Then
                Me.BackColor = Appstyler.GridMainColor
                XLabel.BackColor = Appstyler.GridAlternateColor
            End If
            ' Foreground colors are derived from the background through ForeColorFor; the title
            ' copies the close label's colors so the header reads as one strip.
            Me.ForeColor = ForeColorFor(Me.BackColor)
            NIMBTableLayoutPanel.BackColor = Me.BackColor
            NIMBTableLayoutPanel.ForeColor = Me.ForeColor
            RichTextBoxEx1.BackColor = Me.BackColor
            RichTextBoxEx1.ForeColor = Me.ForeColor
            XLabel.ForeColor = ForeColorFor(XLabel.BackColor)
            PictureBox1.BackColor = XLabel.BackColor
            Title.BackColor = XLabel.BackColor
            Title.ForeColor = XLabel.ForeColor
            Me.Refresh()
            Me.BringToFront()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub
    Private Sub Appstyler_FontsChanged()
        RichTextBoxEx1.Font = Appstyler.SmallFont2
        ' The title uses a bold form of the body's small font.
        Title.Font = AppStyles.CreateOrGetFont(Appstyler.SmallFont2, FontStyle.Bold)
    End Sub
    Private Sub RichTextBoxEx1_Click(sender As Object, e As EventArgs)
        NIMBTimer.Stop()
    End Sub

    Private Sub RichTextBox1_ContentsResized(sender As Object, e As ContentsResizedEventArgs) Handles RichTextBoxEx1.ContentsResized
        ' AppendText sets Height to 0 before appending, so this rebuilds the height from the
        ' content (plus 12 pixels) instead of only letting it grow.
        RichTextBoxEx1.Height = e.NewRectangle.Height + 12
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles NIMBTimer.Tick
        ' One-shot: the tick stops the timer before hiding the control.
        NIMBTimer.Stop()
        Me.Visible = False
    End Sub

    Friend Sub NonIntrusiveMsgBox_Resize(sender As Object, e As System.EventArgs) Handles MyBase.Resize
        If Not IsFormLoaded Then
            Exit Sub
        End If
        Dim FormChk As New Form
        ' Example: parent width 800 and Left 1 give 783 when the parent is a Form and 799
        ' otherwise, each capped by MaximumWidth.
        If FormChk.GetType().IsInstanceOfType(Me.Parent) Then
            Me.Width = Min(Me.Parent.Width - Me.Left - 16, MaximumWidth)
        Else
            Me.Width = Min(Me.Parent.Width - Me.Left, MaximumWidth)
        End If
        Appstyler_FontsChanged()
        NIMBTableLayoutPanel.Width = Me.Width
        ' Docked on top, the height limit is the space below Top less 50; otherwise it is the
        ' whole parent height less 50.
        If IsDockedTop Then
            NIMBTableLayoutPanel.MaximumSize = New Size(Me.Parent.Width, Me.Parent.Height - Me.Top - 50)
        Else
            NIMBTableLayoutPanel.MaximumSize = New Size(Me.Parent.Width, Me.Parent.Height - 50)
        End If
        ' The title fills the width the icon and close label leave, less 3 pixels.
        Title.Width = NIMBTableLayoutPanel.Width - PictureBox1.Width - XLabel.Width - 3
        Title.Height = Max(XLabel.Height, PictureBox1.Height)

        Me.BringToFront()
    End Sub

    Private Sub NonIntrusiveMsgBox_VisibleChanged(sender As Object, e As System.EventArgs) Handles MyBase.VisibleChanged

        ' Starts on each show, so a reshown box gets a full interval.
        If Me.Visible AndAlso NIMBTimer.Interval > 0 Then
            NIMBTimer.Start()
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As System.EventArgs) Handles Button1.Click
        RaiseEvent Button1Clicked()
    End Sub

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs)
        RaiseEvent Button2Clicked()
    End Sub

    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        RaiseEvent Button3Clicked()
    End Sub

    Private Sub NIMBTableLayoutPanel_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles NIMBTableLayoutPanel.Paint
        ' Inset by one pixel so the right and bottom edges stay inside the panel; radius 6, in a
        ' color contrasting with the panel background.
        DrawRoundedRectangle(e.Graphics, DisplayRectangle.X - 0, DisplayRectangle.Y - 0, DisplayRectangle.Width - 1, DisplayRectangle.Height - 1, 6, ForeColorFor(sender.backcolor))
    End Sub

    Private Sub NIMBTableLayoutPanel_Resize(sender As Object, e As EventArgs) Handles NIMBTableLayoutPanel.Resize
        If Not IsFormLoaded Then Exit Sub
        Me.Height = NIMBTableLayoutPanel.Height
        If Not IsDockedTop Then
            ' Holds the bottom edge 40 pixels above the parent's bottom, e.g. parent height 600
            ' and height 120 give Top 440.
            Me.Top = Me.Parent.Height - Me.Height - 40
        End If
    End Sub
    ''' <summary>
    ''' Clear True replaces the body; False appends txt on a new line. An empty txt hides the box
    ''' and stops the timer, even when appending.
    ''' </summary>
    Public Sub AppendText(ByVal txt As String, ByVal aColor As Color, Optional ByVal Clear As Boolean = True)
        If Clear Then
            RichTextBoxEx1.Clear()
        End If
        If txt = "" Then
            NIMBTimer.Stop()
            Me.Visible = False
            Exit Sub
        End If
        Appstyler_ColorsChanged()
        ' Init settings
        If Me.Visible Then
            ' Restarting the timer gives an already shown message a full interval again.
            If NIMBTimer.Interval > 0 Then
                NIMBTimer.Stop()
                NIMBTimer.Start()
            End If
        Else
            ' AutoScroll stays off while a hidden box is filled and is switched back on once the
            ' text is in place.
            NIMBTableLayoutPanel.AutoScroll = False
        End If

        Dim OldImage As Image = PictureBox1.Image
        Select Case NIMBIconType
            Case NIMBIcon.Information
                PictureBox1.Image = ScaleBitmap(SystemIcons.Information.ToBitmap)
            Case NIMBIcon.Question
                PictureBox1.Image = ScaleBitmap(SystemIcons.Question.ToBitmap)
            Case NIMBIcon.Err
                PictureBox1.Image = ScaleBitmap(SystemIcons.Error.ToBitmap)
            Case Else
                PictureBox1.Image = ScaleBitmap(SystemIcons.Asterisk.ToBitmap)
        End Select
        ' Each call builds a new bitmap, so the replaced one is released here.
        If OldImage IsNot Nothing Then OldImage.Dispose()
        With RichTextBoxEx1
            ' Set color and append text
            ' Seek end of text
            .SelectionStart = .TextLength
            .SelectionLength = 0
            .SelectionColor = aColor
            ' Append text
            .Height = 0
            If Not Clear Then
                .AppendText(vbNewLine)
            End If
            .AppendText(txt)
            ' Extends the selection from the old end over the appended text; the length is clamped
            ' at the end of the text.
            .SelectionLength = 99999
        End With

        Me.BringToFront()
        NIMBTableLayoutPanel.AutoScroll = True
        Me.Visible = True

    End Sub

    Private Sub RichTextBoxEx1_TextChanged(sender As Object, e As EventArgs)
        Me.BringToFront()
    End Sub

    Private Sub NIMBTableLayoutPanel_Scroll(sender As Object, e As ScrollEventArgs) Handles NIMBTableLayoutPanel.Scroll
        ' Scrolling stops the timer so the message stays while being read.
        NIMBTimer.Stop()
    End Sub

    Private Function ScaleBitmap(ByVal img As Image) As Bitmap
        ' Scales to 62.5 percent, e.g. a 32 by 32 icon becomes 20 by 20.
        Dim result As New Bitmap(CInt(img.Width * 0.625), CInt(img.Height * 0.625))
        Using g = Graphics.FromImage(result)
            g.DrawImage(img, 0, 0, result.Width + 1, result.Height + 1)
        End Using
        ' Disposes the input, so callers pass a bitmap they own, as ToBitmap returns.
        img.Dispose()
        Return result
    End Function


End Class
End Namespace
