Namespace AlleRel.Net
''' <summary>
''' A TableLayoutPanel drawn double-buffered, so the multiplier grids do not flicker when their
''' cells are repainted.
''' </summary>
Public Class ExTableLayoutPanel
    Inherits TableLayoutPanel

    Public Sub New()
        Me.DoubleBuffered = True
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint, True)
    End Sub
End Class
End Namespace
