Imports System.Globalization

Namespace AlleRel.Net
Partial Module AlleRelCommon

    ''' <summary>
    ''' The recording of a contact in the QSO recordings folder: time, call ("/" as "-"), band and
    ''' mode, e.g. "20240112_120405_K1ABC_14_CW.mp3".
    ''' </summary>
    Public Function ContactMP3Name(ByVal ts As Date, ByVal aCall As String, ByVal aMode As String, ByVal aBand As Single) As String
        Dim name As String = String.Join("_", Format(ts, "yyyyMMdd_HHmmss"), UCase(Replace(aCall & "", "/", "-")),
                                         aBand.ToString(CultureInfo.InvariantCulture), UCase(aMode & "")) & ".mp3"
        Return IO.Path.Combine(FilePathMgr.FolderPathUserQsoRecordingFiles, name)
    End Function

    ''' <summary>
    ''' True when the control of the window handle shows a vertical scroll bar: a scrollable
    ''' control's own, or a list whose rows do not fit its height.
    ''' </summary>
    Public Function IsVScrollVisible(ByVal hWnd As Long) As Boolean
        Dim c As Control = Control.FromHandle(New IntPtr(hWnd))
        If TypeOf c Is ScrollableControl Then Return CType(c, ScrollableControl).VerticalScroll.Visible
        Dim lv As ListView = TryCast(c, ListView)
        If lv Is Nothing Then Return False
        Dim count As Integer = If(lv.VirtualMode, lv.VirtualListSize, lv.Items.Count)
        If count = 0 Then Return False
        Dim rowHeight As Integer = lv.GetItemRect(0).Height
        ' The header of a details list takes about one row.
        Dim visibleRows As Integer = If(rowHeight > 0, lv.ClientSize.Height \ rowHeight, count) - If(lv.View = View.Details, 1, 0)
        Return count > visibleRows
    End Function

    ''' <summary>
    ''' A key pressed in a window that takes no typing (the Info window) gives the keyboard back to
    ''' the focus entry window, which handles the key as if it had been pressed there.
    ''' </summary>
    Public Sub FormSetFocusOnKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If Station Is Nothing Then Return
        Dim w As EntryWindow = Station.FocusWindow()
        If w Is Nothing OrElse w.IsDisposed Then Return
        SetFocusMain()
        w.EntryWindow_KeyDown(w, e)
    End Sub

End Module
End Namespace
