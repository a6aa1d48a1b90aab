Imports System.Data.SQLite
Imports BrightIdeasSoftware

Namespace AlleRel.Net
''' <summary>
''' The log window's start, layout, keys and the grid and menu handlers: the log grid lists the
''' contacts of the current contest with the columns the contest names (LogInfo), the dupes grid
''' the contacts of the call typed or clicked.
''' </summary>
Partial Public Class Log

    Private WithEvents stn As StationClass
    Private Delegate Sub UpdateRefreshDelegate()

#Region "Load, close, layout"

    Private Sub Log_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            stn = Station
            AppStyler = AppStyles
            AddHandler stn.GMTTimer, AddressOf stn_GMTTimer
            AddHandler stn.ContactDeleted, AddressOf stn_ContactDeleted
            AddHandler stn.ContestChanged, AddressOf stn_ContestChanged
            AddHandler stn.ClearSelectedContacts, AddressOf stn_clearselectedcontacts
            AddHandler stn.RefreshDupeGrid, AddressOf stn_RefreshDupeGrid
            AddHandler stn.RefreshLogGrid, AddressOf stn_RefreshLogGrid
            AddHandler stn.ResyncCompleted, AddressOf stn_ResyncCompleted
            AddHandler stn.ContestScoreUpdated, AddressOf stn_ContestScoreUpdated
            AddHandler stn.FindNextContact, AddressOf stn_FindNextContact
            AddHandler AppStyler.ColorsChanged, AddressOf AppStyler_ColorsChanged
            AddHandler AppStyler.FontsChanged, AddressOf AppStyler_FontsChanged
            AddHandler LogManager.LogContactChanged, AddressOf LogManager_LogContactChanged
            AddHandler LogManager.LogContactAdded, AddressOf LogManager_LogContactAdded
            RestoreFormPosition(Me)
            RestoreFormSize(Me)
            mnu_ToolsShowMode.Checked = UCase(GetPrivateSetting(Name, "Show Mode", "False")) = "TRUE"
            mnu_ToolsShowOperator.Checked = UCase(GetPrivateSetting(Name, "Show Operator", "False")) = "TRUE"
            FontSizer.Value = Math.Max(FontSizer.Minimum, Math.Min(FontSizer.Maximum, AppStyles.GetFontSizeAdjustment(Name)))
            AppStyler_ColorsChanged()
            stn_ContestChanged(Station.CurrentContest, False)
            grd_log.Visible = True
            IsFormLoaded = True
            Timer1.Enabled = True
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub Log_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        If Not IsFormLoaded Then Exit Sub
        EnableMenuItems(True)
        SizeLabel()
    End Sub

    Private Sub Log_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            SaveFormPosition(Me)
            SaveFormSize(Me)
            WritePrivateProfileString(Name, "Show Mode", CStr(mnu_ToolsShowMode.Checked), CommonWithPost.INIFileName)
            WritePrivateProfileString(Name, "Show Operator", CStr(mnu_ToolsShowOperator.Checked), CommonWithPost.INIFileName)
            SaveColumnWidths()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Detaches the window from the station's events; GetInstance makes a new window next time.
    ''' </summary>
    Private Sub Log_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            If stn IsNot Nothing Then
                RemoveHandler stn.GMTTimer, AddressOf stn_GMTTimer
                RemoveHandler stn.ContactDeleted, AddressOf stn_ContactDeleted
                RemoveHandler stn.ContestChanged, AddressOf stn_ContestChanged
                RemoveHandler stn.ClearSelectedContacts, AddressOf stn_clearselectedcontacts
                RemoveHandler stn.RefreshDupeGrid, AddressOf stn_RefreshDupeGrid
                RemoveHandler stn.RefreshLogGrid, AddressOf stn_RefreshLogGrid
                RemoveHandler stn.ResyncCompleted, AddressOf stn_ResyncCompleted
                RemoveHandler stn.ContestScoreUpdated, AddressOf stn_ContestScoreUpdated
                RemoveHandler stn.FindNextContact, AddressOf stn_FindNextContact
            End If
            If AppStyler IsNot Nothing Then
                RemoveHandler AppStyler.ColorsChanged, AddressOf AppStyler_ColorsChanged
                RemoveHandler AppStyler.FontsChanged, AddressOf AppStyler_FontsChanged
            End If
            RemoveHandler LogManager.LogContactChanged, AddressOf LogManager_LogContactChanged
            RemoveHandler LogManager.LogContactAdded, AddressOf LogManager_LogContactAdded
            stn = Nothing
        Finally
            _instance = Nothing
        End Try
    End Sub

    Private Sub Log_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Try
            If WindowState = FormWindowState.Minimized Then
                WasMinimized = True
                Exit Sub
            End If
            WasMinimized = False
            If AppStyles IsNot Nothing Then
                grd_log.Font = AppStyles.AdjustedFont(Name, AppStyles.MediumFont)
                grd_dupes.Font = grd_log.Font
            End If
            Label1.Left = (ClientSize.Width - Label1.Width) \ 2
            SizeLabel()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>Keeps the position of the bar between the grids (read back by SetSplitter).</summary>
    Private Sub SplitContainer1_SplitterMoved(sender As Object, e As SplitterEventArgs) Handles SplitContainer1.SplitterMoved
        Try
            If Not IsFormLoaded Then Exit Sub
            IsSplitterMoving = False
            WritePrivateProfileString(Name, "Log Sizing Bar Top", CStr(SplitContainer1.SplitterDistance), CommonWithPost.INIFileName)
            SizeLabel()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub SaveColumnWidths()
        Dim widths As New List(Of String)
        For Each c As OLVColumn In grd_log.AllColumns
            If c.IsVisible AndAlso c.AspectName IsNot Nothing Then widths.Add(c.AspectName & "=" & c.Width)
        Next
        WritePrivateProfileString(Name, "Column Widths " & Station.CurrentContest.Name, String.Join(",", widths), CommonWithPost.INIFileName)
    End Sub

    Private Sub FontSizer_ValueChanged(sender As Object, e As EventArgs) Handles FontSizer.ValueChanged
        If Not IsFormLoaded Then Exit Sub
        AppStyles.SetAdjustedFont(Name, CInt(FontSizer.Value))
        Log_Resize(Me, EventArgs.Empty)
    End Sub

#End Region

#Region "Columns and rows"

    ''' <summary>
    ''' Lays out the log for a contest: the columns its rules list, plus mode, operator and
    ''' (networked) computer when asked for, with the widths saved for the contest, and loads the
    ''' contacts.
    ''' </summary>
    Friend Sub stn_ContestChanged(ByRef c As Contest, IsClearSerialNumbers As Boolean)
        Try
            If InvokeRequired Then
                Dim cc As Contest = c
                BeginInvoke(Sub() stn_ContestChanged(cc, IsClearSerialNumbers))
                Exit Sub
            End If
            If c Is Nothing Then Exit Sub
            lcols = c.LogInfo()
            If mnu_ToolsShowMode.Checked AndAlso Not lcols.Contains("Mode") Then lcols.Add(LogItem.LogItemNameType.Mode, 600)
            If mnu_ToolsShowOperator.Checked AndAlso Not lcols.Contains("Op") Then lcols.Add(LogItem.LogItemNameType.Op, 800)
            If AlleRelCommon.MultiOpMgr IsNot Nothing AndAlso Not lcols.Contains("Computer") Then lcols.Add(LogItem.LogItemNameType.NetBiosName, 1000)
            Dim saved As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
            For Each pair As String In Split(GetPrivateSetting(Name, "Column Widths " & c.Name, "", ""), ",")
                Dim kv As String() = pair.Split("="c)
                If kv.Length = 2 AndAlso Val(kv(1)) > 0 Then saved(kv(0)) = CInt(Val(kv(1)))
            Next
            LayoutGrid(grd_log, saved)
            LayoutGrid(grd_dupes, saved)
            FixExceptions()
            For Each col As OLVColumn In grd_log.AllColumns
                If col.IsVisible AndAlso col.AspectName IsNot Nothing AndAlso saved.ContainsKey(col.AspectName) Then col.Width = saved(col.AspectName)
            Next
            RefreshLogTable()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub LayoutGrid(ByVal g As FastObjectListView, ByVal saved As Dictionary(Of String, Integer))
        Dim n As Short = 0
        For Each item As LogItem In lcols
            If n >= g.AllColumns.Count Then Exit For
            SetCol(g, n, item.ItemNameText, HeaderFor(item.ItemNameText))
            g.AllColumns(n).IsVisible = True
            g.AllColumns(n).Width = Math.Max(30, item.ItemWidth \ 15)
            n += 1S
        Next
        For i As Integer = n To g.AllColumns.Count - 1
            g.AllColumns(i).IsVisible = False
        Next
        g.RebuildColumns()
    End Sub

    Private Shared Function HeaderFor(ByVal aspect As String) As String
        Select Case aspect
            Case "TS" : Return "Time"
            Case "CallSign" : Return "Call"
            Case "IsMultiplier1" : Return "M1"
            Case "IsMultiplier2" : Return "M2"
            Case "IsMultiplier3" : Return "M3"
            Case "Sect" : Return "Section"
            Case "ZN" : Return "Zone"
            Case "Exchange1" : Return "Exch"
            Case "CountryPrefix" : Return "Cty"
            Case Else : Return aspect
        End Select
    End Function

    ''' <summary>Loads every contact of the contest into the log grid, oldest first.</summary>
    Private Sub LoadLogRows()
        Try
            Dim count As Integer = LogManager.ContactCount
            If count > 0 Then LogManager.AddToContactList(0, count)
            grd_log.SetObjects(LogManager.ColAsList())
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub stn_FindNextContact(ByVal Callsign As String)
        If InvokeRequired Then
            BeginInvoke(Sub() stn_FindNextContact(Callsign))
        Else
            FindNextCall(Callsign)
        End If
    End Sub

#End Region

#Region "Keys"

    Private Sub Log_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        shiftdown = e.Shift
        ctrldown = e.Control
        altdown = e.Alt
        Select Case e.KeyCode
            Case Keys.Escape
                CallToShow = ""
                e.Handled = True
                SetFocusMain(True)
            Case Keys.Delete
                If grd_log.SelectedObjects.Count = 1 Then
                    e.Handled = True
                    mnu_EditDelete_Click(sender, e)
                End If
            Case Keys.C
                If ctrldown AndAlso grd_log.SelectedObjects.Count > 0 Then
                    e.Handled = True
                    CopyData(1)
                End If
            Case Keys.Return
                If Len(CallToShow) > 0 Then
                    e.Handled = True
                    FindNextCall(CallToShow)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' A call typed into the log window is looked up: its contacts show in the dupes grid once
    ''' typing pauses.
    ''' </summary>
    Private Sub Log_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Dim ch As Char = e.KeyChar
        If ch = ControlChars.Back Then
            If Len(CallToShow) > 0 Then CallToShow = CallToShow.Substring(0, CallToShow.Length - 1)
        ElseIf Char.IsLetterOrDigit(ch) OrElse ch = "/"c Then
            CallToShow &= If(IsUpperCaseRequired, Char.ToUpperInvariant(ch), ch)
        Else
            Exit Sub
        End If
        e.Handled = True
        ShowStatus(CallToShow, False, False, 1, False)
        ShowDupesTimer.Enabled = False
        ShowDupesTimer.Enabled = True
    End Sub

#End Region

#Region "Grids"

    Private Sub grd_log_Click(sender As Object, e As EventArgs) Handles grd_log.Click
        EnableMenuItems(True)
        Dim c As Contact = TryCast(grd_log.SelectedObject, Contact)
        If c IsNot Nothing AndAlso LastButton = MouseButtons.Left Then RefreshDupeTable(c.CallSign)
        If LastButton = MouseButtons.Left Then SetFocusMainTimer.Start()
    End Sub

    Private Sub grd_dupes_Click(sender As Object, e As EventArgs) Handles grd_dupes.Click
        EnableMenuItems(False)
        If LastButton = MouseButtons.Left Then SetFocusMainTimer.Start()
    End Sub

    ''' <summary>A right click selects the row under the mouse, so the menu acts on it.</summary>
    Private Sub grd_log_MouseDown(sender As Object, e As MouseEventArgs) Handles grd_log.MouseDown
        LastButton = e.Button
        SelectRowAt(grd_log, e)
    End Sub

    Private Sub grd_dupes_MouseDown(sender As Object, e As MouseEventArgs) Handles grd_dupes.MouseDown
        LastButton = e.Button
        IsSelectingDupe = True
        SelectRowAt(grd_dupes, e)
    End Sub

    Private Shared Sub SelectRowAt(ByVal g As ObjectListView, ByVal e As MouseEventArgs)
        If e.Button <> MouseButtons.Right Then Exit Sub
        Dim item As ListViewItem = g.GetItemAt(e.X, e.Y)
        If item IsNot Nothing AndAlso Not item.Selected Then
            g.SelectedItems.Clear()
            item.Selected = True
        End If
    End Sub

    Private Sub grd_log_Scroll(sender As Object, e As ScrollEventArgs) Handles grd_log.Scroll
        OLVToolTip.PopToolTip(Me)
        SizeLabel()
    End Sub

    Private Sub grd_dupes_Scroll(sender As Object, e As ScrollEventArgs) Handles grd_dupes.Scroll
        OLVToolTip.PopToolTip(Me)
    End Sub

    ''' <summary>
    ''' Editing in the grid opens the contact in the entry window (Edit Contact) instead, so the
    ''' contest rules check the change.
    ''' </summary>
    Private Sub grd_log_CellEditStarting(sender As Object, e As CellEditEventArgs) Handles grd_log.CellEditStarting
        e.Cancel = True
        If e.RowObject IsNot Nothing Then
            grd_log.SelectedObject = e.RowObject
            EditContact()
        End If
    End Sub

    Private Sub grd_dupes_CellEditStarting(sender As Object, e As CellEditEventArgs) Handles grd_dupes.CellEditStarting
        e.Cancel = True
    End Sub

    ''' <summary>The multiplier picture columns have no value to sort by.</summary>
    Private Sub grd_dupes_BeforeSorting(sender As Object, e As BeforeSortingEventArgs) Handles grd_dupes.BeforeSorting
        If e.ColumnToSort Is Nothing OrElse String.IsNullOrEmpty(e.ColumnToSort.AspectName) Then e.Cancel = True
    End Sub

    ''' <summary>Contacts that are not claimed (X-QSOs) are shown greyed.</summary>
    Private Sub grd_log_FormatRow(sender As Object, e As FormatRowEventArgs) Handles grd_log.FormatRow
        Dim c As Contact = TryCast(e.Model, Contact)
        If c Is Nothing OrElse e.Item Is Nothing Then Exit Sub
        If c.IsClaimedQso = 0 Then e.Item.ForeColor = Color.Gray
    End Sub

#End Region

#Region "Menu"

    Private Sub mnu_EditComment_Click(sender As Object, e As EventArgs) Handles mnu_EditComment.Click
        EditContact()
    End Sub

    Private Sub mnu_EditDelete_Click(sender As Object, e As EventArgs) Handles mnu_EditDelete.Click
        Try
            Dim g As ObjectListView = If(IsSelectingDupe AndAlso grd_dupes.SelectedObject IsNot Nothing, CType(grd_dupes, ObjectListView), grd_log)
            IsSelectingDupe = False
            Dim c As Contact = TryCast(g.SelectedObject, Contact)
            If c Is Nothing Then Exit Sub
            If c.DeleteContact() Then
                RefreshLogTable()
                RefreshDupeTable(c.CallSign)
            End If
            SetFocusMain(True)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub mnu_Help_Click(sender As Object, e As EventArgs) Handles mnu_Help.Click
        ShowHelp(7)
    End Sub

    Private Sub mnu_ShowQRZ_Click(sender As Object, e As EventArgs) Handles mnu_ShowQRZ.Click
        Dim c As Contact = TryCast(If(grd_log.SelectedObject, grd_dupes.SelectedObject), Contact)
        If c IsNot Nothing Then ShowPage("http://www.qrz.com/db/" & c.CallSign)
    End Sub

    ''' <summary>
    ''' Marks the first row of a stretch whose times are to be spread evenly (for contacts logged
    ''' with a wrong clock); the stop row ends it.
    ''' </summary>
    Private Sub mnu_SetStartInterpolationTime_Click(sender As Object, e As EventArgs) Handles mnu_SetStartInterpolationTime.Click
        Dim c As Contact = TryCast(grd_log.SelectedObject, Contact)
        If c Is Nothing Then Exit Sub
        StartRow = grd_log.SelectedIndex
        StartTime = c.Timestamp
        ShowStatus("Interpolation starts at " & c.CallSign & " " & uTS(StartTime), False, False, 1, False)
    End Sub

    ''' <summary>
    ''' Gives the contacts between the start row and this row times spread evenly between the
    ''' start row's time and this row's time.
    ''' </summary>
    Private Sub mnu_SetStopInterpolationTime_Click(sender As Object, e As EventArgs) Handles mnu_SetStopInterpolationTime.Click
        Try
            Dim stopRow As Integer = grd_log.SelectedIndex
            Dim stopContact As Contact = TryCast(grd_log.SelectedObject, Contact)
            If stopContact Is Nothing OrElse StartRow < 0 OrElse stopRow <= StartRow + 1 Then Exit Sub
            Dim stopTime As DateTime = stopContact.Timestamp
            If stopTime <= StartTime Then
                MsgBox("The stop time must be later than the start time.", MsgBoxStyle.Exclamation, "Interpolate Times")
                Exit Sub
            End If
            If MsgBox("Spread the times of " & (stopRow - StartRow - 1) & " contact(s) between " & uTS(StartTime) & " and " & uTS(stopTime) & "?",
                      MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "Interpolate Times") <> MsgBoxResult.Yes Then Exit Sub
            Dim stepTicks As Long = (stopTime - StartTime).Ticks \ (stopRow - StartRow)
            DXLogDb.BeginTransaction()
            For i As Integer = StartRow + 1 To stopRow - 1
                Dim c As Contact = TryCast(grd_log.GetModelObject(i), Contact)
                If c Is Nothing Then Continue For
                Dim newTime As DateTime = StartTime.AddTicks(stepTicks * (i - StartRow))
                newTime = newTime.AddTicks(-(newTime.Ticks Mod TimeSpan.TicksPerSecond))
                DXLogDb.ExecuteNonQuery("Update dxlog set TS = @newts where TS = @oldts and Call = @call and " & Station.CurrentContest.SQLWhereString,
                    New List(Of SQLiteParameter) From {New SQLiteParameter("@newts", uTS(newTime)), New SQLiteParameter("@oldts", uTS(c.Timestamp)),
                                                       New SQLiteParameter("@call", c.CallSign)})
            Next
            DXLogDb.CommitTransaction()
            StartRow = -1
            RefreshLogTable()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Copies the selected contacts to the clipboard: 1 as the contest's print lines (with their
    ''' header), 2 as ADIF records.
    ''' </summary>
    Private Sub CopyData(ByVal typ As Integer)
        Dim sb As New System.Text.StringBuilder
        Dim rows As IList = grd_log.SelectedObjects
        If rows.Count = 0 Then rows = grd_dupes.SelectedObjects
        If rows.Count = 0 Then Exit Sub
        If typ = 1 Then sb.AppendLine(CType(rows(0), Contact).GenericPrintStringHeader())
        For Each c As Contact In rows
            sb.AppendLine(If(typ = 2, c.ADIFString(), c.GenericPrintString()))
        Next
        Clipboard.SetText(sb.ToString)
        ShowStatus(rows.Count & " contact(s) copied", False, False, 1, False)
    End Sub

#End Region

End Class
End Namespace
