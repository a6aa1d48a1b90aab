' Shows a borderless, rounded, topmost panel docked to the bottom of a parent form's client area,
' with a message label and a 0–100 progress bar. Show positions it and can disable the parent, the
' UpdateProgress overloads and SetMarquee change it, and Finish or CloseProgress closes it and
' re-enables and activates the parent. Update calls coming from other threads are marshalled to
' the UI thread with Invoke, and DoEvents forces a repaint.
Imports System.Runtime.InteropServices

Namespace AlleRel.Net
Partial Public Class FloatingProgressBar

    ''' <summary>
    ''' Owner form used for positioning, sizing and enabling; it must be set before
    ''' InitializeComponents reads its width.
    ''' </summary>
    Private _parentForm As Form

    Public Sub New(parentForm As Form, Optional message As String = "Please wait...")
        _parentForm = parentForm
        InitializeComponents(message)
        PositionAtBottom()
    End Sub

    Private Sub UpdateBar()
        ' Re-applies the current value through the stepping trick so the bar repaints at once.
        SetProgressBarValue(_progressBar.Value)
        _progressBar.Invalidate()
        _progressBar.Update()
        _label.Invalidate()
        _label.Update()
        Me.Invalidate()
        Me.Update()
    End Sub

    Private Sub SetProgressBarValue(value As Integer)
        ' Stepping to value+1 and back down draws the bar immediately, because a Windows progress
        ' bar draws a decrease at once and animates an increase. At 100 with Maximum 100, Maximum
        ' briefly becomes 101, then returning to 100 pulls Value back to 100.
        If value >= _progressBar.Maximum Then
            _progressBar.Maximum = value + 1
            _progressBar.Value = value + 1
            _progressBar.Maximum = value
        Else
            _progressBar.Value = value + 1
            _progressBar.Value = value
        End If

    End Sub
    <DllImport("Gdi32.dll")>
    Private Shared Function CreateRoundRectRgn(nLeftRect As Integer, nTopRect As Integer, nRightRect As Integer, nBottomRect As Integer, nWidthEllipse As Integer, nHeightEllipse As Integer) As IntPtr
    End Function

    <DllImport("Gdi32.dll")>
    Private Shared Function DeleteObject(hObject As IntPtr) As Boolean
    End Function

    Private Sub InitializeComponents(message As String)
        Me.FormBorderStyle = FormBorderStyle.None
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.Manual
        Me.BackColor = Color.FromArgb(45, 45, 48)
        Me.Opacity = 0.95
        Me.Size = New Size(_parentForm.ClientSize.Width, 60)
        Me.TopMost = True

        ' Create rounded corners
        Dim hRgn As IntPtr = CreateRoundRectRgn(0, 0, Me.Width, Me.Height, 12, 12)
        Me.Region = System.Drawing.Region.FromHrgn(hRgn)
        DeleteObject(hRgn)

        ' Add a label for the message
        _label = New Label With {
           .Text = message,
           .ForeColor = Color.White,
           .BackColor = Color.Transparent,
           .AutoSize = False,
           .TextAlign = ContentAlignment.MiddleLeft,
           .Location = New Point(15, 8),
           .Size = New Size(Me.Width - 30, 20),
           .Font = New Font("Segoe UI", 10, FontStyle.Regular)
       }

        ' Add the progress bar
        _progressBar = New ProgressBar With {
           .Minimum = 0,
           .Maximum = 100,
           .Value = 0,
           .Style = ProgressBarStyle.Continuous,
           .Location = New Point(15, 32),
           .Size = New Size(Me.Width - 30, 20)
       }

        Me.Controls.Add(_label)
        Me.Controls.Add(_progressBar)
    End Sub

    Private Sub PositionAtBottom()
        If _parentForm IsNot Nothing AndAlso Not _parentForm.IsDisposed Then
            ' Places the panel's top edge one panel height above the parent's client bottom,
            ' converted to screen coordinates.
            Dim parentScreenLocation As Point = _parentForm.PointToScreen(New Point(0, _parentForm.ClientSize.Height - Me.Height))
            Me.Location = parentScreenLocation
            Me.Width = _parentForm.ClientSize.Width
            _label.Width = Me.Width - 30
            _progressBar.Width = Me.Width - 30
        End If
    End Sub

    Public Overloads Sub Show(Optional blockParent As Boolean = True)
        If _parentForm IsNot Nothing AndAlso Not _parentForm.IsDisposed Then
            If blockParent Then
                ' The parent stays disabled until CloseProgress re-enables it.
                _parentForm.Enabled = False
            End If
            PositionAtBottom()
            MyBase.Show(_parentForm)
            Application.DoEvents()
        End If
    End Sub


    Public Sub UpdateProgress(value As Integer, Optional message As String = Nothing)
        ' Clamps the value before marshalling, so the UI thread always gets 0–100.
        If value < 0 Then value = 0
        If value > 100 Then value = 100

        If Me.InvokeRequired Then
            Me.Invoke(New Action(Sub() UpdateProgress(value, message)))
            Exit Sub
        End If

        _progressBar.Value = value
        UpdateBar()

        If message IsNot Nothing Then
            _label.Text = message
        End If

        Application.DoEvents()
    End Sub

    Public Sub UpdateProgress(current As Integer, total As Integer, Optional message As String = Nothing)
        If total > 0 Then
            ' For current 3 and total 8, 37.5 rounds to 38 through CInt. A total of zero or less
            ' leaves the bar unchanged.
            Dim value As Integer = CInt(current / total * 100)
            UpdateProgress(value, message)
        End If
    End Sub


    Public Sub SetMarquee(Optional message As String = Nothing)
        If Me.InvokeRequired Then
            Me.Invoke(New Action(Sub() SetMarquee(message)))
            Exit Sub
        End If

        _progressBar.Style = ProgressBarStyle.Marquee
        _progressBar.MarqueeAnimationSpeed = 30

        If message IsNot Nothing Then
            _label.Text = message
        End If

        Application.DoEvents()
    End Sub

    Public Sub Finish(Optional message As String = "Done.")
        If Me.InvokeRequired Then
            Me.Invoke(New Action(Sub() Finish(message)))
            Exit Sub
        End If

        _progressBar.Value = 100
        _label.Text = message
        UpdateBar()
        Application.DoEvents()
        ' Blocks the UI thread for 1.2 seconds so the final message stays visible before the panel
        ' closes.
        Threading.Thread.Sleep(1200)
        CloseProgress()
    End Sub

    Public Sub CloseProgress()
        If Me.InvokeRequired Then
            Me.Invoke(New Action(Sub() CloseProgress()))
            Exit Sub
        End If
        If _parentForm IsNot Nothing AndAlso Not _parentForm.IsDisposed Then
            _parentForm.Enabled = True
            _parentForm.Activate()
        End If

        Me.Close()
    End Sub

    Public Sub MoveTo(x As Integer, y As Integer)
        If _parentForm IsNot Nothing Then
            ' The x and y values are relative to the parent's client area.
            Dim parentScreenLocation As Point = _parentForm.PointToScreen(New Point(x, y))
            Me.Location = parentScreenLocation
        End If
    End Sub
End Class
End Namespace
