''' <summary>
''' A progress bar that fills from the bottom up, drawn here in ForeColor on BackColor.
''' </summary>
Public Class VerticalProgressBar
    Inherits ProgressBar

    Public Sub New()
        SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        e.Graphics.Clear(BackColor)
        Dim range As Integer = Math.Max(1, Maximum - Minimum)
        Dim filled As Integer = CInt(ClientSize.Height * CLng(Value - Minimum) \ range)
        Using brush As New SolidBrush(ForeColor)
            e.Graphics.FillRectangle(brush, 0, ClientSize.Height - filled, ClientSize.Width, filled)
        End Using
    End Sub

    ' Value does not repaint a user-painted bar by itself.
    Public Shadows Property Value As Integer
        Get
            Return MyBase.Value
        End Get
        Set(ByVal newValue As Integer)
            If newValue <> MyBase.Value Then
                MyBase.Value = newValue
                Invalidate()
            End If
        End Set
    End Property
End Class
