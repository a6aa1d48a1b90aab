' Configures and refreshes the contact log window's two ObjectListView grids (the main log and the
' dupes list) and its menus. SetCol maps one grid column to a contact property, with a display
' format, alignment, editability and an optional image getter. stn_GMTTimer runs on each tick: it
' rebuilds the caption, greys and disables both grids while a quick edit is active, and rebuilds
' the columns when multi-op state changes. The style handlers repaint everything when app colours
' or fonts change. EnableMenuItems enables each menu item from the selection in whichever grid is
' active.
Imports BrightIdeasSoftware

Namespace AlleRel.Net
Partial Public Class Log
    Inherits SingletonWinform

    Private WithEvents LogManager As LogContactManager

    ''' <summary>
    ''' Reuses an existing column slot: cNum indexes AllColumns, so it must already exist. aStr is
    ''' both the switch key and, except for the multiplier columns, the contact property bound as
    ''' the aspect. Any exception goes to HandleError rather than the caller.
    ''' </summary>
    Friend Sub SetCol(ByRef g As BrightIdeasSoftware.FastObjectListView, ByRef cNum As Short, ByRef aStr As String, Optional nameStr As String = "")
        Try
            Dim col As OLVColumn = g.AllColumns(cNum)
            ' Every column is first reset to a plain, editable, left-aligned text column, so
            ' settings from an earlier layout in this slot do not leak into the new one.
            col.AspectToStringFormat = ""
            col.AspectGetter = Nothing
            col.AspectName = Nothing
            col.ImageGetter = Nothing
            col.IsEditable = True
            col.TextAlign = HorizontalAlignment.Left
            Select Case aStr
                Case "TS"
                    ' The contact keeps its time as Timestamp; the DX log shows the year too.
                    col.AspectGetter = Function(x As Contact) x?.Timestamp
                    col.AspectToStringFormat = If(Station.CurrentContest.Name = "DX", "{0:yyyy-MM-dd HH:mm}", "{0:MM-dd HH:mm}")
                Case "Freq"
                    ' Two decimals; for example 14025.5 shows as "14025.50".
                    col.AspectToStringFormat = "{0:F2}"
                    col.TextAlign = HorizontalAlignment.Right
                Case "CK"
                    ' A leading space and two digits; for example 7 shows as " 07".
                    col.AspectToStringFormat = "{0: 00}"
                    col.TextAlign = HorizontalAlignment.Left
                Case "NR"
                    ' A leading space and at least one digit, right-aligned; for example 5 shows
                    ' as " 5".
                    col.AspectToStringFormat = "{0: 0}"
                    col.TextAlign = HorizontalAlignment.Right
                Case "SentNR"
                    col.TextAlign = HorizontalAlignment.Right
                    col.IsEditable = False
                Case "Power"
                    col.TextAlign = HorizontalAlignment.Right
                Case "ZN"
                    ' Zero-padded to two digits, so zone 5 shows as "05".
                    col.AspectToStringFormat = "{0:00}"
                    col.TextAlign = HorizontalAlignment.Left
                Case "Computer"
                    ' ObjectListView uses an AspectGetter ahead of AspectName, so this getter
                    ' supplies the value even though AspectName is set to "Computer" below.
                    col.AspectGetter = Function(x As Contact) x?.NetBiosName
                    col.IsEditable = False
                Case "SNT", "RCV"
                    col.TextAlign = HorizontalAlignment.Center
                Case "IsMultiplier1"
                    col.TextAlign = HorizontalAlignment.Center
                    ' Multiplier columns show only an image. A missing row object gives no image
                    ' instead of calling into a null contact.
                    col.ImageGetter = Function(x As Contact) If(IsNotObject(x), Nothing, x.Mult1Image())
                    col.IsEditable = False
                Case "IsMultiplier2"
                    col.TextAlign = HorizontalAlignment.Center
                    col.ImageGetter = Function(x As Contact) If(IsNotObject(x), Nothing, x.Mult2Image())
                    col.IsEditable = False
                Case "IsMultiplier3"
                    col.TextAlign = HorizontalAlignment.Center
                    col.ImageGetter = Function(x As Contact) If(IsNotObject(x), Nothing, x.Mult3Image())
                    col.IsEditable = False
                Case "CountryPrefix", "Continent", "WpxPrefix", "Band"
                    col.IsEditable = False
                Case "Points"
                    col.IsEditable = False
                    col.TextAlign = HorizontalAlignment.Left
            End Select

            ' "IsMultiplier" is exactly 12 characters, so all three multiplier keys skip aspect
            ' binding and rely only on their ImageGetter.
            If Strings.Left(aStr, 12) <> "IsMultiplier" Then
                col.AspectName = aStr
            End If

            ' The header uses the caller's caption when one is given, otherwise the aspect key
            ' itself.
            If nameStr.Length = 0 Then
                col.Text = aStr
            Else
                col.Text = nameStr
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Friend Sub stn_ContactDeleted(ByRef Callsign As String, ByRef Freq As Double, ByRef Mode As String)
        Try
            ' After a delete, the manager's contacts are cleared before both tables are reloaded,
            ' so neither grid keeps showing the removed contact.
            LogManager.Clear()
            RefreshLogTable()
            Dim aString As String = "9999999"
            RefreshDupeTable(aString)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Friend Sub FindNext(ByRef aString As String)

    End Sub

    Private Sub stn_GMTTimer()
        ' Static, so it keeps the multi-op state seen on the previous tick and lets the code act
        ' only on a state change.
        Static WasMultiOp As Boolean = False

        Try
            ' Only the last backslash-separated segment of the log database path goes into the
            ' caption; for example "logs\contest.db" contributes "contest.db".
            Dim str() As String = Split(DBSupport.strLogDBName, "\")
            Dim aString As String =
                Format(AlleRelCommon.Station.CurrentContestInstance.SubType & " " & AlleRelCommon.Station.CurrentContest.DisplayName & " - " & str(UBound(str)), "")
            ' The caption is only assigned when it differs. Because the "Disabled" suffix is
            ' appended later, the next tick sees a difference while a quick edit runs, resets the
            ' caption and then appends the suffix again.
            If aString <> Text Then
                Text = aString
            End If

            If AlleRelCommon.ReEditRadioNr = 0 Then
                With grd_log
                    .ForeColor = AppStyler.GridForeColor
                    .BackColor = AppStyler.GridMainColor
                    .AlternateRowBackColor = AppStyler.GridAlternateColor
                End With
                With grd_dupes
                    .ForeColor = grd_log.ForeColor
                    .BackColor = grd_log.BackColor
                    .AlternateRowBackColor = grd_log.AlternateRowBackColor
                End With
                grd_log.Enabled = True
            Else
                ' During a quick edit a dark theme is swapped for a fixed light palette. A light
                ' theme keeps its colours, and the grid is disabled either way.
                If Not Islightcolor(AppStyler.GridMainColor) Then
                    With grd_log
                        .ForeColor = Color.Black
                        .BackColor = Color.White
                        .AlternateRowBackColor = Color.BlanchedAlmond
                    End With
                    With grd_dupes
                        .ForeColor = grd_log.ForeColor
                        .BackColor = grd_log.BackColor
                        .AlternateRowBackColor = grd_log.AlternateRowBackColor
                    End With
                End If
                grd_log.Enabled = False
            End If
            ' The dupes grid always follows the log grid's enabled state.
            grd_dupes.Enabled = grd_log.Enabled
            If Not grd_log.Enabled Then
                Text = Text & " Disabled while Quickedit in Progress"
            End If
            If AlleRelCommon.MultiOpMgr Is Nothing Then
                ' With no multi-op manager, the columns are rebuilt when "Computer" is still among
                ' them and the previous tick was not multi-op.
                If lcols.Contains("Computer") And Not WasMultiOp Then stn_ContestChanged(stn.CurrentContest, False)
                WasMultiOp = False
            Else
                ' With a multi-op manager present, the columns are rebuilt when "Computer" is
                ' missing and the previous tick was already multi-op.
                If Not lcols.Contains("Computer") And WasMultiOp Then stn_ContestChanged(stn.CurrentContest, False)
                WasMultiOp = True
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub AppStyler_ColorsChanged()
        Try
            BackColor = AlleRelCommon.AppStyles.FormBackColor
            mnu_Tools.Renderer = New FormColorMenuRenderer(BackColor, ForeColor)
            FontSizer.Visible = IsShowFontSizers
            With grd_log
                .BackColor = AlleRelCommon.AppStyles.GridMainColor
                .ForeColor = AlleRelCommon.AppStyles.GridForeColor
                Label1.BackColor = AlleRelCommon.AppStyles.GridMainColor
                ' One HeaderStateStyle is shared by the normal, pressed and hot states, so headers
                ' keep the grid colours when clicked or hovered.
                Dim hfs As New HeaderFormatStyle
                .HeaderFormatStyle = hfs
                Dim hss As New HeaderStateStyle
                hss.BackColor = .BackColor
                hss.ForeColor = .ForeColor
                .HeaderFormatStyle.Normal = hss
                .HeaderFormatStyle.Pressed = hss
                .HeaderFormatStyle.Hot = hss
                .AlternateRowBackColor = AlleRelCommon.AppStyles.GridAlternateColor
                .UseAlternatingBackColors = True
                ' Grid lines are drawn only when the main or the alternate row colour is light.
                .GridLines = Islightcolor(AlleRelCommon.AppStyles.GridMainColor) Or Islightcolor(AlleRelCommon.AppStyles.GridAlternateColor)
                .Refresh()
            End With
            With grd_dupes
                .BackColor = AlleRelCommon.AppStyles.GridMainColor
                .ForeColor = AlleRelCommon.AppStyles.GridForeColor
                .AlternateRowBackColor = AlleRelCommon.AppStyles.GridAlternateColor
                .UseAlternatingBackColors = True
                ' This copies the value just computed for grd_log, so the log grid must be styled
                ' first.
                .GridLines = grd_log.GridLines
                .Refresh()
            End With
            With mnu_Tools
                .BackColor = grd_log.BackColor
                .ForeColor = grd_log.ForeColor
                mnu_ToolsShowMode.BackColor = .BackColor
                mnu_ToolsShowMode.ForeColor = .ForeColor
                mnu_ToolsShowOperator.BackColor = .BackColor
                mnu_ToolsShowOperator.ForeColor = .ForeColor
            End With
            ' Text colour is derived from the button's current background so that it stays
            ' readable.
            ResubmitLog.ForeColor = AlleRelCommon.ForeColorFor(ResubmitLog.BackColor)

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub AppStyler_FontsChanged()
        Try
            ' A font change is handled by rerunning the resize handler to redo the layout.
            Log_Resize(Me, New EventArgs)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' IsGrd_Log selects which grid's selection drives the menu. Multi-user sessions disable the
    ''' bulk change items.
    ''' </summary>
    Friend Sub EnableMenuItems(Optional IsGrd_Log As Boolean = True)
        Try
            If IsGrd_Log Then
                With grd_log
                    mnu_EditComment.Enabled = .SelectedObjects.Count = 1
                    mnu_EditDelete.Enabled = .SelectedObjects.Count = 1
                    mnu_ToolsPlayContact.Enabled = IsShowPlayContactMenuItem(grd_log)
                    mnu_ToolsJumpToFrequency.Enabled = .SelectedObjects.Count = 1
                    mnu_ShowQRZ.Enabled = .SelectedObjects.Count = 1
                    mnu_ChangeTime.Enabled = .Items.Count > 0
                    mnu_ToolsChangeOperator.Enabled = Not AlleRelCommon.IsMultiUser And .SelectedObjects.Count > 0
                    mnu_ToolsChangeMode.Enabled = Not AlleRelCommon.IsMultiUser And .SelectedObjects.Count > 0
                    mnu_ToolsChangeFrequency.Enabled = Not AlleRelCommon.IsMultiUser And .SelectedObjects.Count > 0
                    mnu_ToolsChangeIsClaimed.Enabled = Not AlleRelCommon.IsMultiUser And .SelectedObjects.Count > 0
                    mnu_ToolsChangeStationName.Enabled = Not AlleRelCommon.IsMultiUser And .SelectedObjects.Count > 0
                    mnu_SetStartInterpolationTime.Enabled = Not AlleRelCommon.IsMultiUser And .SelectedObjects.Count = 1
                    ' Stopping interpolation needs a start row already marked and a current
                    ' selection below it. For example, with StartRow = 3, selecting row 5 enables
                    ' the item and row 2 does not.
                    mnu_SetStopInterpolationTime.Enabled = StartRow >= 0 And .SelectedIndex > StartRow
                    mnu_ToolsRescore.Enabled = .SelectedObjects.Count = 1
                    mnu_DeleteCustomColumnWidths.Enabled = True
                    mnu_ToolsShowMode.Enabled = True
                    mnu_ToolsShowOperator.Enabled = True
                    mnu_AddComment.Enabled = .SelectedObjects.Count > 0
                    mnu_ToolsSelectAll.Enabled = .SelectedObjects.Count > 0
                    mnu_AutoSetColumnWidths.Enabled = .Items.Count > 0
                    mnu_ToolsCopy.Enabled = .SelectedObjects.Count > 0
                    mnu_Help.Enabled = True
                    ShowRatesToThisQSO.Enabled = .SelectedObjects.Count = 1
                End With
            Else
                With grd_dupes
                    mnu_EditComment.Enabled = .SelectedObjects.Count = 1
                    mnu_EditDelete.Enabled = .SelectedObjects.Count = 1
                    mnu_ToolsPlayContact.Enabled = IsShowPlayContactMenuItem(grd_dupes)
                    mnu_ToolsJumpToFrequency.Enabled = .SelectedObjects.Count = 1
                    mnu_ShowQRZ.Enabled = .SelectedObjects.Count = 1
                    mnu_ChangeTime.Enabled = .Items.Count > 0
                    mnu_ToolsChangeOperator.Enabled = Not AlleRelCommon.IsMultiUser And .SelectedObjects.Count > 0
                    mnu_ToolsChangeMode.Enabled = Not AlleRelCommon.IsMultiUser And .SelectedObjects.Count > 0
                    mnu_ToolsChangeFrequency.Enabled = Not AlleRelCommon.IsMultiUser And .SelectedObjects.Count > 0
                    mnu_ToolsChangeIsClaimed.Enabled = Not AlleRelCommon.IsMultiUser And .SelectedObjects.Count > 0
                    mnu_ToolsChangeStationName.Enabled = Not AlleRelCommon.IsMultiUser And .SelectedObjects.Count > 0
                    ' Interpolation, rescoring, adding comments and rates only act from the main
                    ' log, so they are switched off for the dupes grid.
                    mnu_SetStartInterpolationTime.Enabled = False
                    mnu_SetStopInterpolationTime.Enabled = False
                    mnu_ToolsRescore.Enabled = False
                    mnu_DeleteCustomColumnWidths.Enabled = True
                    mnu_ToolsShowMode.Enabled = .SelectedObjects.Count > 0
                    mnu_ToolsShowOperator.Enabled = .SelectedObjects.Count > 0
                    mnu_AddComment.Enabled = False
                    mnu_ToolsSelectAll.Enabled = .SelectedObjects.Count > 0
                    mnu_AutoSetColumnWidths.Enabled = .Items.Count > 0
                    mnu_ToolsCopy.Enabled = .SelectedObjects.Count > 0
                    mnu_Help.Enabled = True
                    ShowRatesToThisQSO.Enabled = False
                End With
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' True only when exactly one row is selected and a recording file exists for it. The file name
    ''' is built from that contact's timestamp, call sign, mode and band. A selected object that is
    ''' not a Contact makes DirectCast throw, and the exception reaches EnableMenuItems' handler.
    ''' </summary>
    Private Function IsShowPlayContactMenuItem(aGrid As ObjectListView)
        If aGrid.SelectedObjects.Count <> 1 Then Return False
        Dim aQso = DirectCast(aGrid.SelectedObject, Contact)
        Return System.IO.File.Exists(ContactMP3Name(aQso.Timestamp, aQso.CallSign, aQso.Mode, aQso.Band))
    End Function

End Class
End Namespace
