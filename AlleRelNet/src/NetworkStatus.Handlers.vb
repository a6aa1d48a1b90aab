Namespace AlleRel.Net
''' <summary>
''' The Network Status window's start (the station's network events), its message box and menus,
''' and the drawing of its tabs and Run1/Run2 choice.
''' </summary>
Partial Public Class NetworkStatus

    ''' <summary>The station whose network events the window follows (set at load).</summary>
    Private statusStation As StationClass

    Private Sub NetworkStatus_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            statusStation = Station
            AppStyler = AppStyles
            AddHandler statusStation.ContestChanged, AddressOf stn_ContestChanged
            AddHandler statusStation.GMTTimer, AddressOf stn_GMTTimer
            AddHandler statusStation.NetworkStatus, AddressOf stn_NetworkStatus
            AddHandler statusStation.Run1Run2Changed, AddressOf stn_Run1Run2Changed
            AddHandler statusStation.StationStatusUpdate, AddressOf stn_StationStatusUpdate
            AddHandler statusStation.NetworkMessageArrived, AddressOf stn_NetworkMessageArrived
            RestoreFormPosition(Me)
            RestoreFormSize(Me)
            NetworkTabs.DrawMode = TabDrawMode.OwnerDrawFixed
            stn_Run1Run2Changed()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Sub NetworkStatus_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        SaveFormPosition(Me)
        SaveFormSize(Me)
        If statusStation Is Nothing Then Exit Sub
        RemoveHandler statusStation.ContestChanged, AddressOf stn_ContestChanged
        RemoveHandler statusStation.GMTTimer, AddressOf stn_GMTTimer
        RemoveHandler statusStation.NetworkStatus, AddressOf stn_NetworkStatus
        RemoveHandler statusStation.Run1Run2Changed, AddressOf stn_Run1Run2Changed
        RemoveHandler statusStation.StationStatusUpdate, AddressOf stn_StationStatusUpdate
        RemoveHandler statusStation.NetworkMessageArrived, AddressOf stn_NetworkMessageArrived
    End Sub

    ''' <summary>Appends a time-stamped network message in its colour and keeps the end in view.</summary>
    Private Sub NetworkMessageArrived(ByVal S As String, ByVal Col As Color)
        With MessagesRTB
            .SelectionStart = .TextLength
            .SelectionColor = Col
            .SelectedText = Format(GMTNow(), "HH:mm:ss") & " " & S & If(S.EndsWith(vbLf), "", vbCrLf)
            If .TextLength > 60000 Then
                .Select(0, 20000)
                .SelectedText = ""
            End If
            .SelectionStart = .TextLength
            .ScrollToCaret()
        End With
    End Sub

    ''' <summary>Keeps the font-size box at the lists' top right corner.</summary>
    Private Sub SizeLabel()
        FontSizer.Top = StationsOLV.Top
        FontSizer.Left = StationsOLV.Right - FontSizer.Width - 2
        FontSizer.Visible = IsShowFontSizers
        FontSizer.BringToFront()
    End Sub

    Private Sub ClearToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ClearToolStripMenuItem.Click
        MessagesRTB.Clear()
    End Sub

    Private Sub CopyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyToolStripMenuItem.Click
        If MessagesRTB.SelectionLength = 0 Then MessagesRTB.SelectAll()
        MessagesRTB.Copy()
    End Sub

    Private Sub SelectAllToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SelectAllToolStripMenuItem.Click
        MessagesRTB.SelectAll()
    End Sub

    ''' <summary>The station items work only on a station row (LastStation) while networked.</summary>
    Private Sub ContextMenuStrip1_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        Dim onStation As Boolean = LastStation IsNot Nothing AndAlso MultiOpMgr IsNot Nothing
        For Each item As ToolStripItem In {PassCurrentLastQSOToolStripMenuItem, TalkToolStripMenuItem, CallForHelpToolStripMenuItem,
                                           ShowConnectionLogToolStripMenuItem, TargetForCallStackingToolStripMenuItem, CloseConnectionToolStripMenuItem,
                                           OpenConnectionToolStripMenuItem, PreventAutomaticReconnectAttemptsToolStripMenuItem,
                                           SetStationAsMasterForTelnetTimeSyncToolStripMenuItem}
            item.Enabled = onStation
        Next
        If onStation Then
            TargetForCallStackingToolStripMenuItem.Checked = LastStation.IsCallStackTarget
            PreventAutomaticReconnectAttemptsToolStripMenuItem.Checked = LastStation.IsPreventReconnectAttempts
        End If
        mnu_StopNetworking.Enabled = IsMultiUser
    End Sub

    Private Sub RescoreWhenDoneCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles RescoreWhenDoneCheckBox.CheckedChanged
        SaveCYRETECSetting("Network Rescore When Done", RescoreWhenDoneCheckBox.Checked)
    End Sub

    Private Sub NetworkTabs_DrawItem(sender As Object, e As DrawItemEventArgs) Handles NetworkTabs.DrawItem
        DrawTabCaption(NetworkTabs, e, BackColor, ForeColor)
    End Sub

    ''' <summary>The run this computer is on (Run1 or Run2/Mult) is framed in the mult colour.</summary>
    Private Sub RunRadioButton_Paint(sender As Object, e As PaintEventArgs) Handles Run1RadioButton.Paint, Run2RadioButton.Paint
        Dim rb As RadioButton = CType(sender, RadioButton)
        If Not rb.Checked Then Exit Sub
        Using pen As New Pen(AppStyles.MultColor, 2)
            e.Graphics.DrawRectangle(pen, 1, 1, rb.Width - 2, rb.Height - 2)
        End Using
    End Sub

End Class
End Namespace
