Imports System.Reflection

Namespace AlleRel.Net
''' <summary>
''' Sends the mouse wheel to the window under the mouse pointer instead of the window that has
''' the focus, so turning the wheel over the bandmap scrolls the bandmap and not the entry window.
''' </summary>
Public Class MouseWheelMessageFilter
    Implements IMessageFilter

    Private Const WM_MOUSEWHEEL As Integer = &H20A
    Private Shared ReadOnly OnMouseWheelMethod As MethodInfo = GetType(Control).GetMethod("OnMouseWheel", BindingFlags.Instance Or BindingFlags.NonPublic)

    Public Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
        If m.Msg <> WM_MOUSEWHEEL Then Return False
        Try
            Dim target As Control = ControlUnderCursor()
            If target Is Nothing Then Return False
            Dim source As Control = Control.FromChildHandle(m.HWnd)
            ' Within one window the wheel goes where it always went.
            If source IsNot Nothing AndAlso source.FindForm() Is target.FindForm() Then Return False
            Dim delta As Integer = CShort((m.WParam.ToInt64() >> 16) And &HFFFF)
            Dim p As Point = target.PointToClient(Cursor.Position)
            OnMouseWheelMethod.Invoke(target, New Object() {New MouseEventArgs(MouseButtons.None, 0, p.X, p.Y, delta)})
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Shared Function ControlUnderCursor() As Control
        Dim pos As Point = Cursor.Position
        For i As Integer = Application.OpenForms.Count - 1 To 0 Step -1
            Dim f As Form = Application.OpenForms(i)
            If f.Visible AndAlso f.WindowState <> FormWindowState.Minimized AndAlso f.Bounds.Contains(pos) Then
                Dim c As Control = f
                Do
                    Dim child As Control = c.GetChildAtPoint(c.PointToClient(pos), GetChildAtPointSkip.Invisible Or GetChildAtPointSkip.Disabled)
                    If child Is Nothing Then Exit Do
                    c = child
                Loop
                Return c
            End If
        Next
        Return Nothing
    End Function
End Class
End Namespace
