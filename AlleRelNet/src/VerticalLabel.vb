Namespace AlleRel.Net
''' <summary>
''' A label whose text reads bottom to top; the multiplier windows use it for the band column
''' headers.
''' </summary>
Public Class VerticalLabel
    Inherits Label

    Public Overrides Function GetPreferredSize(ByVal proposedSize As Size) As Size
        Dim s As Size = TextRenderer.MeasureText(If(Text, ""), Font)
        Return New Size(s.Height + Padding.Horizontal, s.Width + Padding.Vertical)
    End Function

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Using b As New SolidBrush(ForeColor)
            Dim sz As SizeF = e.Graphics.MeasureString(If(Text, ""), Font)
            Dim state = e.Graphics.Save()
            ' Rotated a quarter turn to the left about the bottom-left corner, centred across the width.
            e.Graphics.TranslateTransform(CSng((Width - sz.Height) / 2), Height - Padding.Bottom)
            e.Graphics.RotateTransform(-90)
            e.Graphics.DrawString(If(Text, ""), Font, b, 0, 0)
            e.Graphics.Restore(state)
        End Using
    End Sub
End Class
End Namespace
