Namespace AlleRel.Net
' The spot list's mouse, wheel and key events, and the station and title bar the window uses.
Partial Public Class AvailableMultsAndQs

    ''' <summary>The station whose events the window follows; set when the window loads.</summary>
    Private WithEvents stn As StationClass

    ''' <summary>Draws the window's own title bar and gives the width of its sizing edge.</summary>
    Private titleSvc As New Services.TitleBarService(Me)

    ''' <summary>
    ''' A double click loads the spot (chosen by the first click, which also tuned the radio) into
    ''' the entry window of the radio on the spot's band.
    ''' </summary>
    Private Sub MultList_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles MultList.DoubleClick
        Try
            Dim ps As PacketSpot = TryCast(MultList.SelectedObject, PacketSpot)
            If ps Is Nothing Then Exit Sub
            Station.SelectedSpot = ps
            Dim radioNr As Integer = Station.ActiveRadio.RadioNr
            If (IsSO2R OrElse IsSO2V) AndAlso BandFor(ps.Freq) = Station.InActiveRadio.Band AndAlso BandFor(ps.Freq) <> Station.ActiveRadio.Band Then
                radioNr = Station.InActiveRadio.RadioNr
            End If
            Station.RaiseSelectSpotAndPreload(radioNr)
            SetFocusMainInvoker()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>A right click on the column headers opens the column menu there.</summary>
    Private Sub MultList_HeaderRightClick(ByVal clientpt As Point) Handles MultList.HeaderRightClick
        ColumnHeaderMenu.Show(MultList, clientpt)
    End Sub

    ''' <summary>Typing over the list goes on in the entry window.</summary>
    Private Sub MultList_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles MultList.KeyPress
        e.Handled = True
        SetFocusMainInvoker()
    End Sub

    ''' <summary>The pointer over the list pauses the list's updates.</summary>
    Private Sub MultList_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MultList.MouseMove
        AvailableMultsAndQs_MouseMove(sender, e)
    End Sub

    ''' <summary>
    ''' A right click that tuned the other radio opens no menu: the pending cancel is spent here if
    ''' the menu did not open.
    ''' </summary>
    Private Sub MultList_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MultList.MouseUp
        If e.Button = MouseButtons.Right AndAlso CancelMenuOpen AndAlso Not Menu1.Visible Then CancelMenuOpen = False
    End Sub

    ''' <summary>Scrolling the list pauses its updates, as hovering does.</summary>
    Private Sub MultList_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MultList.MouseWheel
        StartSelectedSpotTimer()
    End Sub

End Class
End Namespace
