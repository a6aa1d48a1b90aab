' Drives the log window's two grids: the main log list of contacts and the dupes list. It covers
' their cell colouring, column widths, the splitter and the font-size label, and it reloads the
' grids when the station or the log manager reports a change. FindNextCall steps forward through
' one callsign's contacts by timestamp, keeping its place in LastTimeStampForCallFound. It then
' loads a band of rows around each match into the log grid and scrolls to it. The form is a
' singleton built by GetInstance, whose private constructor sets every shared field before
' InitializeComponent. One-shot timers defer work: Timer1 restores the splitter and label,
' ShowDupesTimer shows dupes for CallToShow, and SetFocusMainTimer hands focus back to the main
' window.
Imports AlleRel.Net
Imports System.Data.SQLite
Imports System.Net.Mail
Imports Microsoft.Win32
Imports BrightIdeasSoftware

Namespace AlleRel.Net
Partial Public Class Log

    Inherits SingletonWinform


    ''' <summary>
    ''' Returns the timestamp of the next contact for Callsign after the last one found, or GMTNow
    ''' when there is none. With the same callsign, repeated calls walk forward; a new callsign
    ''' resets the position to 1/1/1900. Example: contacts at 10:00 and 10:05 give 10:00, then
    ''' 10:05, then GMTNow with the position reset, so a fourth call returns 10:00 again. A ts other
    ''' than the default asks for that exact timestamp instead.
    ''' </summary>
    Friend Function FindNextCall(ByVal Callsign As String, Optional ByVal ts As Date = #1/1/1900#) As Date
        Static PrevCallLookedUp As String = ""
        Dim rs As SQLiteDataReader = Nothing
        Try
            ' The placeholder "No call" is queried only the first time; a repeat of it returns at
            ' once without touching the database.
            If PrevCallLookedUp = "No call" And Callsign = PrevCallLookedUp Then
                FindNextCall = GMTNow()
                Exit Function
            End If


            If Callsign <> PrevCallLookedUp Then
                PrevCallLookedUp = Callsign
                LastTimeStampForCallFound = #1/1/1900#
            End If

            ' An empty callsign equals the static's initial "", so it reaches this check and
            ' returns GMTNow without a query.
            If Callsign.Length = 0 Then
                FindNextCall = GMTNow()
                Exit Function
            End If

            If ts = #1/1/1900# Then
                ' Single quotes are doubled so a callsign cannot end the SQL literal. The contest
                ' filter comes from SQLWhereString, and TS is compared with the string uTS
                ' produces.
                rs = DXLogDb.ExecuteQuery(String.Format("Select TS from DXLog where {0} and Call='{1}' and TS > '{2}' order by TS", Station.CurrentContest.SQLWhereString, Callsign.Replace("'", "''"), uTS(LastTimeStampForCallFound)))
            Else
                rs = DXLogDb.ExecuteQuery(String.Format("Select TS from DXLog where {0} and Call='{1}' and TS = '{2}' order by TS", Station.CurrentContest.SQLWhereString, Callsign.Replace("'", "''"), uTS(ts)))
            End If


            ' No further match: the position resets so the next call starts from the first contact
            ' again; the not-found message is suppressed for the placeholder.
            If rs.Read = False Then
                LastTimeStampForCallFound = #1/1/1900#
                If Callsign <> "No call" Then
                    ShowStatus(Callsign & " not found", True, False, 1, False)
                End If
                Me.grd_log.Refresh()
                FindNextCall = GMTNow()
                Exit Function
            End If
            ShowStatus("", False, False, 1, False)
            ' The match is stored before the reader is closed, because the same variable is reused
            ' for the count query.
            LastTimeStampForCallFound = CDate(rs("TS"))
            CloseSQLiteDataReader(rs)

            ' The number of contest contacts earlier than the match is used as its row index.
            ' Example: 120 earlier contacts give counter 120, so rows 80 to 160 are loaded, row
            ' 120 is added to the grid and scrolled into view.
            rs = DXLogDb.ExecuteQuery(String.Format("Select count(*) as Cnt from dxlog where {0} and TS < '{1}'", Station.CurrentContest.SQLWhereString, uTS(LastTimeStampForCallFound)))
            If rs.Read = False Then
                FindNextCall = GMTNow()
                Exit Function
            End If
            Dim counter As Integer = CInt(rs("Cnt"))

            With Me.grd_log
                LogManager.AddToContactList(counter - 40, counter + 40)
                LogManager.IsChanged = True
                .ShowSortIndicators = False
                .AddObject(LogManager(counter))
                .ShowSortIndicators = True
                .Refresh()
                .EnsureVisible(counter)
            End With
            ' Exit Function skips the fallback below, but the Finally block still closes the
            ' reader.
            FindNextCall = LastTimeStampForCallFound
            Exit Function

        Catch ex As Exception
            HandleError(ex, "", "", "")
        Finally
            CloseSQLiteDataReader(rs)
        End Try
        ' Reached only after an exception, so callers get GMTNow rather than a stale timestamp.
        FindNextCall = GMTNow()

    End Function


    ''' <summary>
    ''' Every visible column is first set to the width of a sample callsign. FixExceptions then
    ''' narrows or widens the known columns, and the contest-changed handler runs with False.
    ''' </summary>
    Private Sub mnu_DeleteCustomColumnWidths_Click(sender As Object, e As EventArgs) Handles mnu_DeleteCustomColumnWidths.Click
        Try
            For Each c In grd_log.AllColumns
                If c.IsVisible Then
                    c.Width = TextRenderer.MeasureText("MM0MMM/VK9X", grd_log.Font).Width
                End If

            Next
            FixExceptions()
            With Station
                stn_ContestChanged(.CurrentContest, False)
            End With

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Sizes columns by upper-cased AspectName to sample text drawn in the grid font; columns not
    ''' listed keep their width. In the "DX" contest the timestamp shows a year and is never
    ''' narrower than its header; in other contests it is month-day and time only.
    ''' </summary>
    Private Sub FixExceptions()
        Dim s As String
        For Each c As OLVColumn In grd_log.AllColumns
            If (c.IsVisible And (Not c.AspectName Is Nothing)) Then

                s = c.AspectName.ToUpper
                Select Case s
                    Case "TIMESTAMP", "TS"
                        If Station.CurrentContest.Name = "DX" Then
                            c.Width = Max(TextRenderer.MeasureText("2222-12-12 12:33 ", grd_log.Font).Width,
                                           TextRenderer.MeasureText(c.Text & " ", grd_log.Font).Width)
                        Else
                            c.Width = TextRenderer.MeasureText("12-12 12:33 ", grd_log.Font).Width
                        End If
                    Case "CALLSIGN" : c.Width = TextRenderer.MeasureText("MM0MMM/VK9X", grd_log.Font).Width
                    Case "FREQ" : c.Width = TextRenderer.MeasureText("144000.00", grd_log.Font).Width
                    Case "GRID", "GRIDSQUARE" : c.Width = TextRenderer.MeasureText("WW00", grd_log.Font).Width
                    Case "NR", "SENTNR", "SNTNR" : c.Width = TextRenderer.MeasureText(" 8888", grd_log.Font).Width
                    Case "EXCHANGE1", "EXCH" : c.Width = TextRenderer.MeasureText("WWWW", grd_log.Font).Width
                End Select

            End If
        Next

    End Sub
    ''' <summary>
    ''' The saved position defaults to half the container height. It is applied only when it leaves
    ''' both panels at least their minimum sizes; otherwise the current position stays.
    ''' </summary>
    Private Sub SetSplitter()
        Dim pos As Integer = CInt(GetPrivateSetting(Name, "Log Sizing Bar Top", CStr(SplitContainer1.Height / 2), ""))
        If Not IsFormLoaded Then Exit Sub
        If pos >= SplitContainer1.Panel1MinSize AndAlso pos <= (SplitContainer1.Height - SplitContainer1.Panel2MinSize) Then
            SplitContainer1.SplitterDistance = pos
        End If
    End Sub


    ''' <summary>
    ''' A right-click here enables the menu items with True, while the dupes grid passes False. The
    ''' custom tooltip is popped on every mouse-up.
    ''' </summary>
    Private Sub grd_log_MouseUp(sender As Object, e As MouseEventArgs) Handles grd_log.MouseUp
        Try
            If e.Button = MouseButtons.Right Then
                EnableMenuItems(True)
            End If
            OLVToolTip.PopToolTip(Me)

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub grd_dupes_MouseUp(sender As Object, e As MouseEventArgs) Handles grd_dupes.MouseUp
        Try
            If e.Button = MouseButtons.Right Then
                EnableMenuItems(False)
            End If

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Marks unclaimed dupes with a cross image on the callsign. For the listed exchange-type
    ''' columns it colours the cell with MultBackColor when DupeManager reports the value as varying
    ''' for that country prefix.
    ''' </summary>
    Private Sub grd_dupes_FormatCell(sender As Object, e As FormatCellEventArgs) Handles grd_dupes.FormatCell

        Try
            If e.Model Is Nothing Then Exit Sub
            Dim aContact As Contact = DupeManager(e.RowIndex)
            If (aContact Is Nothing) Then Exit Sub

            Dim myColumn As String = grd_dupes.GetColumn(e.ColumnIndex).AspectName
            If myColumn = "CallSign" Then
                If aContact.IsClaimedQso = 0 Then
                    e.SubItem.Decoration = New ImageDecoration(My.Resources.close_cancel_10393)
                End If
            End If

            ' Past the contest end for this contact's timestamp, colouring stops after the cross
            ' image, unless CYRETECDeveloper is set or IsRuntime is false.
            If Not CYRETECDeveloper Then
                If IsRuntime() Then
                    If GMTNow() > Station.CurrentContest.EndOfContest(aContact.Timestamp) Then
                        Exit Sub
                    End If
                End If
            End If
            If myColumn = "ZN" _
                    OrElse myColumn = "Power" _
                    OrElse myColumn = "Exchange1" _
                    OrElse myColumn = "MiscText" _
                    OrElse myColumn = "Sect" _
                    OrElse myColumn = "Name" Then
                If DupeManager.IsVarying(myColumn, aContact.CountryPrefix) Then
                    e.Item.GetSubItem(e.ColumnIndex).BackColor = AppStyler.MultBackColor
                    e.Item.GetSubItem(e.ColumnIndex).ForeColor = ForeColorFor(AppStyler.MultBackColor)
                End If
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    Friend Sub stn_clearselectedcontacts()
        Try
            ' Assigning an empty list clears the selection.
            grd_log.SelectedObjects = New System.Collections.Generic.List(Of Contact)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub


    Friend Sub RefreshCurrentContest()
        Try
            With Station
                ' Passes True, whereas the column-width reset passes False to the same handler.
                stn_ContestChanged(.CurrentContest, True)
            End With
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    Private Sub stn_RefreshDupeGrid(ByVal callsign As String)
        Try
            ' Ends any cell edit in progress before the dupe rows are reloaded.
            grd_dupes.CancelCellEdit()
            RefreshDupeTable(callsign)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub stn_RefreshLogGrid()
        Try
            RefreshLogTable()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub


    Private Sub Log_Move(sender As Object, e As EventArgs) Handles MyBase.Move
        Try
            ' Snapping is skipped during loading and while WasMinimized is set.
            If Not IsFormLoaded Then Exit Sub
            If WasMinimized Then Exit Sub
            SnapWindowToScreen(Me)

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Every caller shares one form, created on first request.
    ''' </summary>
    Public Shared Function GetInstance() As Log
        If _instance Is Nothing Then
            _instance = New Log()
        End If
        Return _instance
    End Function

    Private Sub New()
        ' The grids' data sources are bound first, so handlers fired by InitializeComponent find
        ' them set.
        LogManager = LogWindowContacts
        DupeManager = LogWindowDupes
        myowner = 0
        StartRow = -1
        SavedPosition = 0
        shiftdown = False
        ctrldown = False
        altdown = False
        IsSelectingDupe = False
        grd_log_RowToShow = 0
        DupeDataTableSql = ""
        CallToShow = ""
        IsUpperCaseRequired = True
        CellBorderDecoration = New BrightIdeasSoftware.CellBorderDecoration()
        grd_logStateFileName = ""
        LastTimeStampForCallFound = #1/1/1900#
        DupeSearchString = ""
        GridRowsPerPage = 1
        IsFormLoaded = False
        aCT = New Contact()
        IsSplitterMoving = False
        WasMinimized = False
        OLVToolTip = New ToolTipControl()
        ' Keys are matched without regard to case.
        dict = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        aNIMB = New NonIntrusiveMsgBox(Me, 0, 10000, False)
        RowBorderDecor = New RowBorderDecoration()
        InitializeComponent()
        ' Mono lays out no docked control of a form that sizes itself, so the grids would keep their
        ' first size when the window is enlarged.
        If Type.GetType("Mono.Runtime") IsNot Nothing Then AutoSize = False
        mnu_Tools.Renderer = New SharedCode.MyRenderer()
    End Sub

    Private Sub SplitContainer1_SplitterMoving(sender As Object, e As SplitterCancelEventArgs) Handles SplitContainer1.SplitterMoving
        ' Only raises the flag; the drag itself is left to the control.
        IsSplitterMoving = True
    End Sub

    Private Sub ShowRatesToThisQSO_Click(sender As Object, e As EventArgs) Handles ShowRatesToThisQSO.Click
        If grd_log.SelectedObject IsNot Nothing Then
            ' Sends the selected contact's timestamp so rates are shown up to that QSO.
            Station.RaiseShowRatesFromLog(CType(grd_log.SelectedObject, Contact).Timestamp)
        End If
    End Sub

    Private Sub Log_ResizeEnd(sender As Object, e As EventArgs) Handles MyBase.ResizeEnd
        SizeLabel()
        ' Reruns the splitter-moved handler with Nothing for both arguments, so that handler must
        ' not use them.
        SplitContainer1_SplitterMoved(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Pins FontSizer to the top-right corner of the log grid. When the vertical scrollbar shows,
    ''' it moves 18 pixels further left so it does not cover the bar. SendToBack followed by
    ''' BringToFront leaves it on top of the grid.
    ''' </summary>
    Private Sub SizeLabel()
        Try
            FontSizer.Top = grd_log.Top
            FontSizer.Visible = IsShowFontSizers
            If IsVScrollVisible(grd_log.Handle.ToInt64()) Then
                FontSizer.Left = grd_log.Width - FontSizer.Width - 18
            Else
                FontSizer.Left = grd_log.Width - FontSizer.Width
            End If
            FontSizer.SendToBack()
            FontSizer.BringToFront()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Try
            ' Disabled first so the tick runs only once, even if the work below throws.
            Timer1.Enabled = False
            SetSplitter()
            SizeLabel()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub stn_ResyncCompleted()
        Try
            RefreshLogTable()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Both grids are hidden while the columns are resized. Columns are fitted to their content,
    ''' the first one gets 5 extra pixels, any column narrower than its header text is widened, and
    ''' FixExceptions has the last word on the known columns.
    ''' </summary>
    Private Sub mnu_AutoSetColumnWidths_Click(sender As Object, e As EventArgs) Handles mnu_AutoSetColumnWidths.Click
        SplitContainer1.BackColor = grd_log.BackColor
        grd_log.Visible = False
        grd_dupes.Visible = False
        grd_log.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        grd_log.AutoResizeColumns(ColumnHeaderAutoResizeStyle.None)
        grd_log.GetColumn(0).Width = grd_log.GetColumn(0).Width + 5
        Dim w As Integer
        For Each c As OLVColumn In grd_log.AllColumns
            w = TextRenderer.MeasureText(c.Text & " ", grd_log.Font).Width
            If w > c.Width Then
                c.Width = w
            End If
        Next
        FixExceptions()
        grd_log.Visible = True
        grd_dupes.Visible = True
    End Sub

    Private Sub grd_log_FormatCell(sender As Object, e As FormatCellEventArgs) Handles grd_log.FormatCell
        Try
            If e.Model Is Nothing Then Exit Sub
            ' Skips indices beyond the column count; the row's contact is then looked up through
            ' LogManager by row index.
            If e.ColumnIndex > grd_log.Columns.Count Then Exit Sub
            Dim aContact As Contact = LogManager(e.RowIndex)
            If (aContact Is Nothing) Then Exit Sub

            Dim myColumn As String = grd_log.GetColumn(e.ColumnIndex).AspectName
            If myColumn = "CallSign" AndAlso aContact.IsClaimedQso = 0 Then
                e.SubItem.Decoration = New ImageDecoration(My.Resources.close_cancel_10393)
            End If

            ' After the contest ends, the callsign and zone checks below are skipped, as in the
            ' dupes grid.
            If Not CYRETECDeveloper AndAlso IsRuntime() Then
                If GMTNow() > Station.CurrentContest.EndOfContest(aContact.Timestamp) Then
                    Exit Sub
                End If
            End If

            Select Case myColumn
                Case "CallSign"
                    ' A callsign not in the master array is highlighted. The tooltip handler tests
                    ' this exact colour to decide whether to warn.
                    If Not MasterDtaCallsArray.GetInstance().Array.Contains(aContact.CallSign) Then
                        e.Item.GetSubItem(e.ColumnIndex).BackColor = AppStyler.HighlightColor
                        e.Item.GetSubItem(e.ColumnIndex).ForeColor = ForeColorFor(AppStyler.HighlightColor)
                    End If
                Case "ZN"
                    Dim zone As Integer
                    ' The expected zone is the country's CQ or IARU zone, chosen by the contest's
                    ' zone type. FindCountry runs only when that zone is still 0. Example: a
                    ' contact logged with ZN 14 whose country has CQ zone 15 gets
                    ' MultiMultBackColor.
                    If Station.CurrentContest.ZoneType() = "CQ" Then
                        If aContact.Country.CQZone = 0 Then
                            aContact.Country.FindCountry(aContact.CallSign)
                        End If
                        zone = aContact.Country.CQZone
                    Else
                        If aContact.Country.IARUZone = 0 Then
                            aContact.Country.FindCountry(aContact.CallSign)
                        End If
                        zone = aContact.Country.IARUZone
                    End If
                    If aContact.ZN <> zone Then
                        e.Item.GetSubItem(e.ColumnIndex).BackColor = AppStyler.MultiMultBackColor
                        e.Item.GetSubItem(e.ColumnIndex).ForeColor = ForeColorFor(AppStyler.MultiMultBackColor)
                    End If
            End Select
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub LogManager_LogContactChanged(ByRef c As Contact)
        ' Any change to an existing contact reloads the whole table.
        RefreshLogTable()
    End Sub

    ''' <summary>
    ''' A contact logged while the window is open gets its row at the bottom, selected and shown. A
    ''' contact logged before later ones has reloaded the grid already (LogContactChanged).
    ''' </summary>
    Private Sub LogManager_LogContactAdded(ByRef c As Contact, ByVal IsSilent As Boolean)
        ' Events from another thread are re-posted to the form's thread. The ByRef parameter is
        ' copied to a local because a lambda cannot capture a ByRef parameter.
        If InvokeRequired Then
            Dim cc As Contact = c
            BeginInvoke(Sub() LogManager_LogContactAdded(cc, IsSilent))
            Exit Sub
        End If
        Try
            ' If the grid already holds as many rows as the manager has contacts, the row is
            ' already present from a reload, so adding it again would duplicate it.
            If grd_log.Items.Count >= LogManager.ContactCount Then Exit Sub
            grd_log.AddObject(c)
            EnsureLastRowVisible()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub stn_ContestScoreUpdated(sender As Object)
        Dim d As New UpdateRefreshDelegate(AddressOf UpdateRefresh)
        ' BeginInvoke queues the reload on the form's thread and returns without waiting.
        Me.BeginInvoke(d)
    End Sub

    Friend Sub UpdateRefresh()
        RefreshLogTable()
    End Sub

    Private Sub ShowDupesTimer_Tick(sender As Object, e As EventArgs) Handles ShowDupesTimer.Tick
        ' One-shot: the tick disables itself, shows dupes for the pending call, then clears
        ' CallToShow so a later tick without a new call shows nothing stale.
        ShowDupesTimer.Enabled = False
        RefreshDupeTable(CallToShow)
        CallToShow = ""
    End Sub

    Private Sub SetFocusMainTimer_Tick(sender As Object, e As EventArgs) Handles SetFocusMainTimer.Tick
        SetFocusMainTimer.Enabled = False
        SetFocusMain(True)
    End Sub

    Private Sub grd_log_CellToolTipShowing(sender As Object, e As ToolTipShowingEventArgs) Handles grd_log.CellToolTipShowing
        Try
            ' The tip shows only for column 1 cells that are still highlighted and whose callsign
            ' is absent from the master array. Comparing ARGB values ties it to the colour set in
            ' grd_log_FormatCell. Every other case returns focus to the main window instead.
            If LogIsEditingCell Then Exit Sub
            Select Case ToolTipStyle
                Case "None"
                    Exit Sub
                Case "Balloon"
                    e.IsBalloon = True
                Case Else
                    e.IsBalloon = False
            End Select
            If e.HitTest.RowObject Is Nothing OrElse e.ColumnIndex <> 1 Then
                SetFocusMain(True)
                Exit Sub
            End If
            If e.HitTest.Item.GetSubItem(e.ColumnIndex).BackColor.ToArgb() <> AppStyler.HighlightColor.ToArgb() Then
                SetFocusMain(True)
                Exit Sub
            End If
            If MasterDtaCallsArray.GetInstance().Array.Contains(CType(e.HitTest.RowObject, Contact).CallSign) Then
                SetFocusMain(True)
                Exit Sub
            End If
            e.Text = "This callsign is not in Master.scp - POSSIBLE broken callsign"
            e.Font = AppStyler.SmallFont
            e.IsBalloon = True
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub grd_log_DoubleClick(sender As Object, e As EventArgs) Handles grd_log.DoubleClick
        ' Stops a pending focus return so focus stays with the log after a double-click.
        SetFocusMainTimer.Stop()
    End Sub
End Class
End Namespace
