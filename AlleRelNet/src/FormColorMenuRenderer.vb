Namespace AlleRel.Net
''' <summary>
''' Menu renderer in a form's own back and fore colours; the selected item is drawn in the fore
''' colour with the back colour as text.
''' </summary>
Public Class FormColorMenuRenderer
    Inherits ToolStripProfessionalRenderer

    Private ReadOnly back As Color
    Private ReadOnly fore As Color

    Public Sub New(ByVal backColor As Color, ByVal foreColor As Color)
        back = backColor
        fore = foreColor
    End Sub

    Protected Overrides Sub OnRenderToolStripBackground(ByVal e As ToolStripRenderEventArgs)
        Using b As New SolidBrush(back)
            e.Graphics.FillRectangle(b, e.AffectedBounds)
        End Using
    End Sub

    Protected Overrides Sub OnRenderMenuItemBackground(ByVal e As ToolStripItemRenderEventArgs)
        Using b As New SolidBrush(If(e.Item.Selected AndAlso e.Item.Enabled, fore, back))
            e.Graphics.FillRectangle(b, New Rectangle(Point.Empty, e.Item.Size))
        End Using
    End Sub

    Protected Overrides Sub OnRenderItemText(ByVal e As ToolStripItemTextRenderEventArgs)
        If e.Item.Enabled Then e.TextColor = If(e.Item.Selected, back, fore)
        MyBase.OnRenderItemText(e)
    End Sub
End Class
End Namespace
