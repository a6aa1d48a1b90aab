Namespace AlleRel.Net
Partial Module SharedCode

    ''' <summary>
    ''' Menu renderer in the colours of the current skin (AppStyles): form colours for the menus,
    ''' the highlight colour for the item under the mouse.
    ''' </summary>
    Public Class MyRenderer
        Inherits ToolStripProfessionalRenderer

        Protected Overrides Sub OnRenderToolStripBackground(ByVal e As ToolStripRenderEventArgs)
            Using b As New SolidBrush(MenuBackColor())
                e.Graphics.FillRectangle(b, e.AffectedBounds)
            End Using
        End Sub

        Protected Overrides Sub OnRenderMenuItemBackground(ByVal e As ToolStripItemRenderEventArgs)
            Dim c As Color = If(e.Item.Selected AndAlso e.Item.Enabled, MenuHighlightColor(), MenuBackColor())
            Using b As New SolidBrush(c)
                e.Graphics.FillRectangle(b, New Rectangle(Point.Empty, e.Item.Size))
            End Using
        End Sub

        Protected Overrides Sub OnRenderItemText(ByVal e As ToolStripItemTextRenderEventArgs)
            If e.Item.Enabled Then e.TextColor = If(AppStyles IsNot Nothing, AppStyles.FormForeColor, SystemColors.MenuText)
            MyBase.OnRenderItemText(e)
        End Sub

        Private Shared Function MenuBackColor() As Color
            Return If(AppStyles IsNot Nothing, AppStyles.FormBackColor, SystemColors.Menu)
        End Function

        Private Shared Function MenuHighlightColor() As Color
            Return If(AppStyles IsNot Nothing, AppStyles.HighlightColor, SystemColors.Highlight)
        End Function
    End Class

End Module
End Namespace
