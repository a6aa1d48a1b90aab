Imports System.Drawing
Imports System.Windows.Forms

Namespace AlleRel.Net.Services
''' <summary>
''' Draws the title bar of a window that paints its own frame (HelperUserDrawnWndProc): the caption
''' in the window's colours, and the hit tests that let the bar move the window, the edges size it
''' and the icon open the system menu.
''' </summary>
Public Class TitleBarService

    Private Const HTCAPTION As Integer = 2, HTSYSMENU As Integer = 3
    Private Const HTLEFT As Integer = 10, HTRIGHT As Integer = 11, HTTOP As Integer = 12, HTTOPLEFT As Integer = 13
    Private Const HTTOPRIGHT As Integer = 14, HTBOTTOM As Integer = 15, HTBOTTOMLEFT As Integer = 16, HTBOTTOMRIGHT As Integer = 17

    Private form As Form
    Private isActive As Boolean = True

    Public ReadOnly Property TitleBarHeight As Integer = SystemInformation.CaptionHeight
    ''' <summary>Width of the edge that sizes the window.</summary>
    Public ReadOnly Property GripSize As Integer = 4

    Public Sub New(ByVal aForm As Form)
        form = aForm
    End Sub

    Public Sub Detach()
        form = Nothing
    End Sub

    Public Sub SetActive(ByVal active As Boolean)
        isActive = active
        InvalidateTitleBar()
    End Sub

    Public Sub InvalidateTitleBar()
        If form IsNot Nothing AndAlso Not form.IsDisposed Then form.Invalidate(New Rectangle(0, 0, form.Width, TitleBarHeight))
    End Sub

    Private Function IconRectangle() As Rectangle
        Return New Rectangle(GripSize, 0, TitleBarHeight, TitleBarHeight)
    End Function

    Public Sub Draw(ByVal g As Graphics, ByVal aForm As Form)
        Dim bar As New Rectangle(0, 0, aForm.Width, TitleBarHeight)
        Dim back As Color = If(isActive, SystemColors.ActiveCaption, SystemColors.InactiveCaption)
        Using b As New SolidBrush(back)
            g.FillRectangle(b, bar)
        End Using
        If aForm.Icon IsNot Nothing Then g.DrawIcon(aForm.Icon, Rectangle.Inflate(IconRectangle(), -2, -2))
        Dim textArea As New Rectangle(IconRectangle().Right + 2, 0, aForm.Width - IconRectangle().Right - 2, TitleBarHeight)
        TextRenderer.DrawText(g, aForm.Text, SystemFonts.CaptionFont, textArea,
                              If(isActive, SystemColors.ActiveCaptionText, SystemColors.InactiveCaptionText),
                              TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.Left)
    End Sub

    ''' <summary>Screen point of a mouse message's lParam.</summary>
    Public Function DecodeLParam(ByVal lParam As IntPtr) As Point
        Dim v As Long = lParam.ToInt64()
        Return New Point(CShort(v And &HFFFF), CShort((v >> 16) And &HFFFF))
    End Function

    Public Function IsInTitleBar(ByVal screenPoint As Point, ByVal aForm As Form) As Boolean
        Dim p As Point = aForm.PointToClient(screenPoint)
        Return p.Y >= 0 AndAlso p.Y < TitleBarHeight AndAlso p.X >= 0 AndAlso p.X < aForm.Width
    End Function

    Public Function IsInIcon(ByVal screenPoint As Point, ByVal aForm As Form) As Boolean
        Return IconRectangle().Contains(aForm.PointToClient(screenPoint))
    End Function

    ''' <summary>What part of the window a point is in, or Nothing to leave it to the default.</summary>
    Public Function HitTest(ByVal lParam As IntPtr, ByVal aForm As Form) As IntPtr?
        Dim p As Point = aForm.PointToClient(DecodeLParam(lParam))
        Dim w As Integer = aForm.Width, h As Integer = aForm.Height
        Dim isLeft As Boolean = p.X < GripSize, isRight As Boolean = p.X >= w - GripSize
        Dim isTop As Boolean = p.Y < GripSize, isBottom As Boolean = p.Y >= h - GripSize
        If aForm.FormBorderStyle = FormBorderStyle.Sizable OrElse aForm.FormBorderStyle = FormBorderStyle.SizableToolWindow Then
            If isTop AndAlso isLeft Then Return New IntPtr(HTTOPLEFT)
            If isTop AndAlso isRight Then Return New IntPtr(HTTOPRIGHT)
            If isBottom AndAlso isLeft Then Return New IntPtr(HTBOTTOMLEFT)
            If isBottom AndAlso isRight Then Return New IntPtr(HTBOTTOMRIGHT)
            If isLeft Then Return New IntPtr(HTLEFT)
            If isRight Then Return New IntPtr(HTRIGHT)
            If isTop Then Return New IntPtr(HTTOP)
            If isBottom Then Return New IntPtr(HTBOTTOM)
        End If
        If IconRectangle().Contains(p) Then Return New IntPtr(HTSYSMENU)
        If p.Y >= 0 AndAlso p.Y < TitleBarHeight Then Return New IntPtr(HTCAPTION)
        Return Nothing
    End Function

    ''' <summary>Restore, minimize, maximize and close, at the mouse.</summary>
    Public Sub ShowSystemMenuAtPoint()
        If form Is Nothing Then Return
        Dim f As Form = form
        Dim menu As New ContextMenuStrip
        menu.Items.Add("Restore", Nothing, Sub() f.WindowState = FormWindowState.Normal).Enabled = f.WindowState <> FormWindowState.Normal
        menu.Items.Add("Minimize", Nothing, Sub() f.WindowState = FormWindowState.Minimized)
        menu.Items.Add("Maximize", Nothing, Sub() f.WindowState = FormWindowState.Maximized).Enabled = f.WindowState <> FormWindowState.Maximized
        menu.Items.Add(New ToolStripSeparator)
        menu.Items.Add("Close", Nothing, Sub() f.Close())
        menu.Show(Cursor.Position)
    End Sub

End Class
End Namespace
