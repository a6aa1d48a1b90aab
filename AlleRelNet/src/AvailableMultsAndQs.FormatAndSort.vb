' Recolors and rebuilds the spot list. SortPacketSpots holds AMQLock, stops the recent-spot timer,
' refreshes the empty-list message and calls ThreadedSortPacketSpots. If SelectedSpotTimer is not
' running, it then loads OLVSpots into MultList and restores ps_SaveSelectedSpot; if it is
' running, it only sets NeedToSort. Multlist_FormatRow colors each row by its cached mult count.
' ShowEmptyListMessage uses SelectedBandString to name the selected bands.
Imports System.Text

Namespace AlleRel.Net
Partial Public Class AvailableMultsAndQs
    Inherits CYRETECBaseForm

    'locks

    Private Sub Multlist_FormatRow(sender As Object, e As BrightIdeasSoftware.FormatRowEventArgs) Handles MultList.FormatRow
        ' Read once so the identity test and the mult-count lookup below use the same object even
        ' if the field is reassigned meanwhile.
        Dim ps_local As PacketSpot = ps_SaveSelectedSpot

        If FocusRadio Is Nothing Then
            Exit Sub
        End If

        If e Is Nothing = True Then Exit Sub
        If e.Model Is Nothing = True Then Exit Sub

        ' determine if this row represents the spot on our tuning radio
        ' for this simple determination (re forecolor) we'll use 1 kHz as meaning the same frequency
        Dim _rowRepresentsRadioTarget As Boolean = ps_local IsNot Nothing AndAlso ps_local Is e.Model AndAlso IsNear(ps_local.Freq, FocusRadio.TargetRadioFrequency, 1)

        ' Only the row for the tuned spot gets a colored background: count 0 gives the Q color, 1
        ' the mult color, and 2 or more the multi-mult color. Its foreground is then derived from
        ' that background.
        If _rowRepresentsRadioTarget Then
            Select Case ps_local.CachedMultCount
                Case 0
                    CType(e.Item, ListViewItem).BackColor = AppStyler.QBackColor
                Case 1
                    CType(e.Item, ListViewItem).BackColor = AppStyler.MultBackColor
                Case Else
                    CType(e.Item, ListViewItem).BackColor = AppStyler.MultiMultBackColor
            End Select
            CType(e.Item, ListViewItem).ForeColor = ForeColorFor(CType(e.Item, ListViewItem).BackColor)
        Else
            ' Every other row shows its count through the text color. Its background is reset to
            ' the list's own, so an earlier target highlight does not linger.
            If e.Item.RowObject IsNot Nothing Then
                Select Case e.Item.RowObject.cachedmultcount
                    Case 0
                        CType(e.Item, ListViewItem).ForeColor = AppStyler.QColor
                    Case 1
                        CType(e.Item, ListViewItem).ForeColor = AppStyler.MultColor
                    Case Else
                        CType(e.Item, ListViewItem).ForeColor = AppStyler.MultiMultColor
                End Select
                CType(e.Item, ListViewItem).BackColor = MultList.BackColor
            End If
        End If
    End Sub

    Private Function SelectedBandString() As String
        Dim selectedString As New StringBuilder
        For i As Integer = 0 To LabelTags.Count - 1
            ' mbd is used as a bit mask, and a band counts as selected when its BandToMBD bit is
            ' set in it.
            If (mbd And BandToMBD(LabelTags(i))) > 0 Then
                selectedString.Append(LabelBands(i))
                selectedString.Append(", ")
            End If
        Next
        ' With bands A and B selected the builder holds "A, B, ", and the slice drops the final
        ' two characters to give "A, B". If no band is selected, the result is an empty string.
        If selectedString.ToString.Length = 0 Then
            SelectedBandString = ""
        Else
            SelectedBandString = selectedString.ToString(0, selectedString.ToString.Length - 2)
        End If
    End Function

    ''' <summary>
    ''' There are three outcomes: hide the message when spots exist, blame the filters when
    ''' PacketManager holds nothing, otherwise report that no mults or spots exist for the selected
    ''' bands.
    ''' </summary>
    Private Sub ShowEmptyListMessage()
        ' determine if we need to mess with the filter messaging
        ' The message is hidden whenever OLVSpots has any entries.
        If OLVSpots.Count > 0 Then
            ' spots to display, remove message
            emptyMsgLabel.Visible = False
        ElseIf CLng(AlleRelCommon.PacketManager.count) = 0 Then
            ' nothing workable in the full dataset and we are filtering - advise user of filtering problem
            emptyMsgLabel.Font = baseFont
            emptyMsgLabel.Text = "No workable local nor Telnet spots available to display. Check contest, cluster filters, Bands & Modes button, and Telnet window filters."
            emptyMsgLabel.Visible = True
        Else
            ' no spots right now in our dataset
            Dim s As String = SelectedBandString()
            emptyMsgLabel.Font = baseFont
            Dim spottype As String = "mults"
            ' The button text decides the wording: a "Q" in it gives "spots", otherwise "mults".
            If MultsQsButton.Text.Contains("Q") Then
                spottype = "spots"
            End If
            If s.Length = 0 Then
                emptyMsgLabel.Text = "No workable " + spottype + "."
            Else
                emptyMsgLabel.Text = "No workable " + spottype + " for " + s
            End If
            emptyMsgLabel.Visible = True
        End If
    End Sub

    Public Sub SortPacketSpots()

        Dim sw = Stopwatch.StartNew

        ' Sorting runs under AMQLock, so only one rebuild happens at a time. Leaving through Exit
        ' Sub still releases the lock.
        SyncLock (AMQLock)

            Try

                If IsClosing = True Then
                    Exit Sub
                End If

                ' The timer stays stopped during the rebuild and is restarted below only when the
                ' LastHeardRounded column is visible.
                RecentSpotTimer.Stop()

                ShowEmptyListMessage()

                Dim selectedCount As Integer = MultList.SelectedObjects.Count

                ThreadedSortPacketSpots()

                ' While the selected-spot timer runs, the visible list is left untouched.
                ' NeedToSort records the pending refresh, and RecentSpotTimer stays stopped on
                ' this path.
                If SelectedSpotTimer.Enabled = True Then
                    NeedToSort = True
                    Exit Sub
                End If

                MultList.BeginUpdate()
                MultList.SetObjects(OLVSpots)
                MultList.SelectedObject = ps_SaveSelectedSpot

                MultList.EndUpdate()

                ' The selection is applied again after EndUpdate whenever the assignment made
                ' during the update did not take.
                If MultList.SelectedObject IsNot ps_SaveSelectedSpot Then
                    MultList.SelectedObject = ps_SaveSelectedSpot
                End If

                SetSpecialHeader()
                EnsureVisibility()

                If ColForName("LastHeardRounded").IsVisible = True Then
                    RecentSpotTimer.Start()
                End If

            Catch ex As Exception
                HandleError(ex, "", "", "")
            End Try

        End SyncLock

    End Sub

End Class
End Namespace
