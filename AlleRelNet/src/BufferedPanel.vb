Namespace AlleRel.Net
''' <summary>
''' A Panel drawn double-buffered and redrawn whole on resize; the bandmap paints into it.
''' </summary>
Public Class BufferedPanel
    Inherits Panel

    Public Sub New()
        Me.DoubleBuffered = True
        Me.ResizeRedraw = True
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
    End Sub
End Class
End Namespace
