Namespace AlleRel.Net
Partial Public Class RadioInterface

    ''' <summary>
    ''' Gives the window with this handle the focus back: a form of this program is activated,
    ''' another program's window is brought to the foreground.
    ''' </summary>
    Private Sub Activate(ByVal hWnd As IntPtr)
        If hWnd = IntPtr.Zero Then Exit Sub
        Dim f As Form = TryCast(Control.FromHandle(hWnd), Form)
        If f IsNot Nothing Then
            f.Activate()
            Exit Sub
        End If
        Try
            SafeNativeMethods.SetForegroundWindow(hWnd)
        Catch ex As Exception When TypeOf ex Is DllNotFoundException OrElse TypeOf ex Is EntryPointNotFoundException
            ' Without user32 there are no foreign windows to bring forward.
        End Try
    End Sub

End Class
End Namespace
