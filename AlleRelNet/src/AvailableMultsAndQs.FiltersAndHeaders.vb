Imports BrightIdeasSoftware

Namespace AlleRel.Net
' The window's construction and wiring, the members its other parts call (band and mode filters,
' summary counts, sort headers, list state) and the thin handlers its event relays queue.
Partial Public Class AvailableMultsAndQs

    ''' <summary>A parameterless call queued on the window's thread (stn_ContactDeleted).</summary>
    Private Delegate Sub Invoker()

    ''' <summary>The focus radio's mode at its last interrupt; a change re-filters a radio's-mode list.</summary>
    Private FocusLastMode As String = ""

    ''' <summary>
    ''' Window 1 or 2 (the radio it serves; EntryWindow.OpenAvailable). Builds the controls and
    ''' the list's helpers, and joins the form's own handlers, which carry no Handles clause.
    ''' </summary>
    Public Sub New(ByVal instance As Integer)
        inst = instance
        InitializeComponent()
        KeyPreview = True

        OLVSpots = New List(Of PacketSpot)
        spotBuffer = New SpotQueue
        overlay = New TextOverlay
        RowBorderDecor = New RowBorderDecoration
        LabelBands = New String() {}
        LabelTags = New Single() {}
        Mults = New Integer() {}
        Qs = New Integer() {}
        TotalQsPerBand = New Integer() {}
        LastPacketSpotCallsign = ""
        LastSortColumn = New OLVColumn
        LastSecondarySortColumn = New OLVColumn
        _LastUserSelectedSpotIndex = -1

        ' The notice shown over the list when no spot passes the filters (ShowEmptyListMessage).
        emptyMsgLabel = New Label With {.Name = "emptyMsgLabel", .Dock = DockStyle.Fill, .Visible = False,
                                        .TextAlign = ContentAlignment.MiddleCenter, .AutoSize = False}
        MultList.Controls.Add(emptyMsgLabel)
        AddHandler emptyMsgLabel.MouseDown, AddressOf MeMouseDown

        AddHandler Load, AddressOf AvailableMultsAndQs_Load
        AddHandler FormClosing, AddressOf AvailableMultsAndQs_FormClosing
        AddHandler FormClosed, AddressOf AvailableMultsAndQs_FormClosed
        AddHandler Resize, AddressOf AvailableMultsAndQs_Resize
        AddHandler KeyDown, AddressOf AvailableMultsAndQs_KeyDown
        AddHandler Move, AddressOf AvailableMultsAndQs_Move
        AddHandler MouseDown, AddressOf MeMouseDown
        AddHandler MouseMove, AddressOf AvailableMultsAndQs_MouseMove
        AddHandler FontSizer.ValueChanged, AddressOf FontSizer_ValueChanged
        AddHandler SelectedSpotTimer.Tick, AddressOf SelectedSpotTimer_Tick
        AddHandler RecentSpotTimer.Tick, AddressOf RecentSpotTimer_Tick
        AddHandler ProcessSpotsTimer.Tick, AddressOf ProcessSpotsTimer_Tick
        AddHandler MultsQsButton.Click, AddressOf MultsQsButton_Click
        AddHandler BandModeButton.Click, AddressOf BandModeButton_Click
        AddHandler ColumnHeaderMenu.Opened, AddressOf ColumnHeaderMenu_Opened
        AddHandler ColumnHeaderMenu.MouseLeave, AddressOf ColumnHeaderMenu_MouseLeave
        AddHandler ColumnHeaderMenu.Opening, AddressOf ColumnHeaderMenu_Opening
        AddHandler MultList.ColumnClick, AddressOf MultList_ColumnClick
        AddHandler mnu_DeleteSpot.Click, AddressOf mnu_DeleteSpot_Click
        AddHandler mnu_BlacklistCall.Click, AddressOf mnu_BlacklistCall_Click
        AddHandler mnu_BlacklistSpotter.Click, AddressOf mnu_BlacklistSpotter_Click
        AddHandler mnu_SetBands.Click, AddressOf mnu_SetBands_Click
        AddHandler mnu_ShowQsAndMults.Click, AddressOf mnu_ShowQsAndMults_Click
        AddHandler mnu_So2rFocusFollowsSpot.Click, AddressOf mnu_So2rFocusFollowsSpot_Click
        AddHandler mnu_AdvancedSO2V.Click, AddressOf mnu_AdvancedSO2V_Click
        AddHandler mnu_QSYToTop.Click, AddressOf mnu_QSYToTop_Click
        AddHandler mnu_EnableRightClickOnSpot.Click, AddressOf mnu_EnableRightClickOnSpot_Click
        AddHandler mnu_TurnRotor.Click, AddressOf mnu_TurnRotor_Click
        AddHandler mnu_SummaryTableBands.Click, AddressOf mnu_SummaryTableBands_Click
        AddHandler mnu_AutoResizeColumns.Click, AddressOf mnu_AutoResizeColumns_Click
        AddHandler mnu_ShowSummaryPanel.Click, AddressOf mnu_ShowSummaryPanel_Click
        AddHandler mnu_Help.Click, AddressOf mnu_Help_Click
        AddHandler mnu_Call.Click, AddressOf mnu_Call_Click
    End Sub

    ''' <summary>Closes the window from any thread (EntryWindow.CloseAvailable).</summary>
    Public Sub CloseMySelf()
        IsClosing = True
        InvokeIfRequired(Me, Sub() Close())
    End Sub

    Private Sub AvailableMultsAndQs_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs)
        ' Sorting and scrolling stop at once; FormClosed saves the list state and position.
        IsClosing = True
    End Sub

#Region "Relayed station and radio events (queued on the window's thread by the station's event handlers)"
    Private Sub HandleSpotsDeleted(ByVal spots As IEnumerable(Of PacketSpot))
        HandleSpotDeleted(spots)
    End Sub

    Private Sub HandleContactLoggedAMQ(ByVal c As Contact)
        HandleContactLogged(c)
    End Sub

    ''' <summary>
    ''' New or re-spotted stations: queued for the list; ProcessSpotsTimer adds them (at once
    ''' unless the pointer pauses the list).
    ''' </summary>
    Private Sub HandleStationSpottedSetIsSpotting(ByVal spots As IEnumerable(Of PacketSpot))
        If spots Is Nothing Then Exit Sub
        HandleStationSpotted(spots.ToList())
    End Sub

    ''' <summary>
    ''' The focus radio moved (or a spot was just chosen for it): a new band or, under the
    ''' radio's-mode filter, a new mode re-filters the list; otherwise only the row of the spot
    ''' the radio is tuned to is redrawn (its colour follows TargetRadioFrequency, FormatRow).
    ''' </summary>
    Private Sub HandlesFocusRadio_RadioInterrupt()
        If IsAMQShuttingDown OrElse Not IsFormLoaded OrElse FocusRadio Is Nothing Then Exit Sub
        Try
            Dim band As Single = FocusRadio.Band()
            Dim mode As String = If(FocusRadio.Mode, "")
            If band <> FocusLastband OrElse (IsModeRadio AndAlso mode <> FocusLastMode) Then
                FocusLastband = band
                FocusLastMode = mode
                UpdatePreferredRadioNr_Band()
                ReShowAll()
            ElseIf ps_SaveSelectedSpot IsNot Nothing AndAlso MultList.IndexOf(ps_SaveSelectedSpot) >= 0 Then
                MultList.RefreshObject(ps_SaveSelectedSpot)
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>The other radio changed band: its band filter (bit 2) and preferred radio follow.</summary>
    Private Sub HandlesNonFocusRadio_RadioInterrupt()
        If IsAMQShuttingDown OrElse Not IsFormLoaded OrElse NonFocusRadio Is Nothing Then Exit Sub
        Try
            Dim band As Single = NonFocusRadio.Band()
            If band <> NonFocusLastband Then
                NonFocusLastband = band
                UpdatePreferredRadioNr_Band()
                If Not IsSO1V Then ReShowAll()
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub
#End Region

#Region "Band and mode filters"
    ''' <summary>
    ''' The "Spot to Associated Radio" option (bit SpottoRadio of the window's band mask): a
    ''' clicked spot goes to this window's radio whatever its band.
    ''' </summary>
    Public Function IsSpottoRadio() As Boolean
        Return (mbd And SpottoRadio) <> 0
    End Function

    ''' <summary>
    ''' The radio whose band alone the list shows (bit RadioNr1 or RadioNr2 of the band mask; 0 for
    ''' none) and that radio's band now.
    ''' </summary>
    Private Sub UpdatePreferredRadioNr_Band()
        PreferredRadio = 0
        PreferredRadioBand = 0
        If (mbd And RadioNr1) <> 0 Then
            PreferredRadio = 1
        ElseIf (mbd And RadioNr2) <> 0 Then
            PreferredRadio = 2
        End If
        If PreferredRadio > 0 AndAlso Station IsNot Nothing Then
            Dim r As RadioInterface = Station.RadioFor(PreferredRadio)
            If r IsNot Nothing Then PreferredRadioBand = r.Band()
        End If
    End Sub

    ''' <summary>
    ''' Whether a spot's mode passes the window's mode filter (ShowModeOption: 0 all, 1 CW, 2 phone,
    ''' 4 RTTY, 8 PSK, 16 the radio's mode, 32 the contest's modes). modeCategory is the contest's
    ''' mode category, radioMode the mode of the radio the spot would go to.
    ''' </summary>
    Private Function IsDisplayableMode(ByVal spotMode As String, ByVal modeCategory As String, ByVal radioMode As String) As Boolean
        If IsModeAll Then Return True
        Dim m As String = UCase(If(spotMode, ""))
        Dim grp As String = PacketSpot.ModeGroup(m)
        Dim isRtty As Boolean = m.Contains("RTTY") OrElse m.Contains("FSK")
        Dim isPsk As Boolean = m.Contains("PSK")
        If IsModeCw AndAlso grp = "CW" Then Return True
        If IsModePhone AndAlso grp = "PH" Then Return True
        If IsModeRtty AndAlso isRtty Then Return True
        If IsModePsk AndAlso isPsk Then Return True
        If IsModeRadio AndAlso Not String.IsNullOrEmpty(radioMode) AndAlso PacketSpot.ModeGroup(radioMode) = grp Then Return True
        If IsModeContest Then
            Select Case UCase(If(modeCategory, ""))
                Case "CW"
                    If grp = "CW" Then Return True
                Case "SSB", "PH", "PHONE", "FM", "AM"
                    If grp = "PH" Then Return True
                Case "RTTY"
                    If isRtty Then Return True
                Case "PSK"
                    If isPsk Then Return True
                Case "DIGITAL", "DIGI"
                    If grp = "DG" Then Return True
                Case "MIXED"
                    If grp = "CW" OrElse grp = "PH" Then Return True
                Case Else
                    Return True
            End Select
        End If
        Return False
    End Function

    ''' <summary>
    ''' The band name (as BandFor gives it) of one entry of BandButtonSelectionDialog.BandNames:
    ''' 1.8 for 160 m, 10 for 30 m, 222 for 1.25 m; 0 for an index outside the list.
    ''' </summary>
    Private Shared Function BandLabelOfEntry(ByVal i As Integer) As Single
        If i < 0 OrElse i >= BandButtonSelectionDialog.BandValues.Length Then Return 0
        For Each v As Single In BandButtonSelectionDialog.BandValues(i)
            Dim b As Single = BandFor(BandBottom(CDbl(v) * 1000.0))
            If b <> 0 Then Return b
        Next
        Return BandButtonSelectionDialog.BandValues(i)(0)
    End Function

    ''' <summary>
    ''' The band of a band-mask bit shifted down past the two radio bits: bit n-1 for band row n
    ''' (1 is 160 m, 4 is 40 m). 0 for no bit.
    ''' </summary>
    Private Shared Function BandForBitMask(ByVal mask As Integer) As Single
        If mask <= 0 Then Return 0
        Dim i As Integer = 0
        Do While (mask >> i) > 1
            i += 1
        Loop
        Return BandLabelOfEntry(i)
    End Function

    ''' <summary>
    ''' The summary panel's bands: the contest's choice for this window (Summary Panel Band
    ''' Selection, stored per contest under AvlSumTab or AvlSumTab_2), else the six HF contest
    ''' bands. The count arrays restart at zero.
    ''' </summary>
    Private Sub SetBandArray()
        Dim mask As Integer = 0
        Try
            If Station IsNot Nothing AndAlso Station.CurrentContest IsNot Nothing AndAlso Station.CurrentContestInstance IsNot Nothing Then
                mask = DBSupport.GetBandOption(Station.CurrentContest.Name, Station.CurrentContestInstance.SubType, GetAvlSumTabString())
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
        Dim entries As New List(Of Integer)
        For i As Integer = 0 To BandButtonSelectionDialog.BandNames.Length - 1
            If (mask And (1 << i)) <> 0 Then entries.Add(i)
        Next
        If entries.Count = 0 Then entries.AddRange({0, 1, 3, 5, 7, 9})
        ReDim LabelBands(entries.Count - 1)
        ReDim LabelTags(entries.Count - 1)
        For k As Integer = 0 To entries.Count - 1
            LabelBands(k) = BandButtonSelectionDialog.BandNames(entries(k))
            LabelTags(k) = BandLabelOfEntry(entries(k))
        Next
        Mults = New Integer(entries.Count - 1) {}
        Qs = New Integer(entries.Count - 1) {}
        TotalQsPerBand = New Integer(entries.Count - 1) {}
        countBandIndex = 0
    End Sub
#End Region

#Region "Summary counts"
    ''' <summary>
    ''' Shows one band's counts (from ThreadedCount or UpdateDisplayCounts) in the summary panel's
    ''' column for the band, and the totals in the caption ("Available Radio 1 - 12 Mults 40 Qs
    ''' ... of 150 total spots"); then lets the counts timer count the next band. Qs are the
    ''' workable non-dupes, BandQs every displayable spot of the band.
    ''' </summary>
    Private Sub ShowCounts(ByVal BandForUpdateFreq As Single, ByVal MultCount As Integer, ByVal QCount As Integer, ByVal BandQs As Integer)
        Try
            If IsAMQShuttingDown OrElse IsClosing OrElse SumTbl Is Nothing Then Exit Sub
            If BandForUpdateFreq <> 0 Then
                For k As Integer = 0 To Math.Min(UBound(LabelTags), UBound(Mults))
                    If LabelTags(k) = BandForUpdateFreq Then
                        Mults(k) = MultCount
                        Qs(k) = QCount
                        TotalQsPerBand(k) = BandQs
                        SetSumCell(k + 1, 1, MultCount)
                        SetSumCell(k + 1, 2, QCount)
                        SetSumCell(k + 1, 3, BandQs)
                        Exit For
                    End If
                Next
            End If
            Dim totalSpots As Integer = If(PacketManager Is Nothing, 0, PacketManager.count)
            Dim caption As String = "Available Radio " & CStr(inst) & "  - " & CStr(Mults.Sum()) & " Mults " & CStr(Qs.Sum()) & " Qs"
            Text = SetCaptionEnding(caption) & " of " & CStr(totalSpots) & " total spots"
        Catch ex As Exception
            HandleError(ex, "", "", "")
        Finally
            If Not IsClosing Then DisplayCountsTimer.Enabled = IsShowSummaryPanel
        End Try
    End Sub

    Private Sub SetSumCell(ByVal column As Integer, ByVal row As Integer, ByVal value As Integer)
        If column >= SumTbl.ColumnCount OrElse row >= SumTbl.RowCount Then Exit Sub
        Dim cell As Control = SumTbl.GetControlFromPosition(column, row)
        If cell IsNot Nothing Then cell.Text = CStr(value)
    End Sub
#End Region

#Region "Sort headers and column state"
    ''' <summary>A header's text without its sort arrows ("TS ▼" and "TS ▼▼" give "TS").</summary>
    Private Shared Function BaseHeaderText(ByVal text As String) As String
        If text Is Nothing Then Return ""
        For Each suffix As String In {" ▲▲", " ▼▼", " ▲", " ▼"}
            If text.EndsWith(suffix) Then Return text.Substring(0, text.Length - suffix.Length)
        Next
        Return text
    End Function

    ''' <summary>
    ''' Marks the sort columns in their headers, as ThreadedSortPacketSpots reads them: one arrow
    ''' on the primary column ("Freq ▲"), two on the secondary ("TS ▼▼").
    ''' </summary>
    Private Sub SetSortColText()
        For Each col As OLVColumn In MultList.AllColumns
            Dim baseText As String = BaseHeaderText(col.Text)
            If col Is LastSortColumn Then
                col.Text = baseText & If(Sort_Order = SortOrder.Ascending, " ▲", " ▼")
            ElseIf col Is LastSecondarySortColumn Then
                col.Text = baseText & If(SecondarySort_Order = SortOrder.Ascending, " ▲▲", " ▼▼")
            Else
                col.Text = baseText
            End If
        Next
    End Sub

    ''' <summary>
    ''' A header click sorts by that column (a second click reverses it); with Shift or Ctrl it
    ''' sets the secondary sort. The choice is kept per window for the next start.
    ''' </summary>
    Private Sub MultList_ColumnClick(ByVal sender As Object, ByVal e As ColumnClickEventArgs)
        Try
            If e.Column < 0 OrElse e.Column >= MultList.Columns.Count Then Exit Sub
            Dim col As OLVColumn = MultList.GetColumn(e.Column)
            If (ModifierKeys And (Keys.Shift Or Keys.Control)) <> 0 Then
                If col Is LastSortColumn Then Exit Sub
                If col Is LastSecondarySortColumn Then
                    SecondarySort_Order = If(SecondarySort_Order = SortOrder.Ascending, SortOrder.Descending, SortOrder.Ascending)
                Else
                    LastSecondarySortColumn = col
                    SecondarySort_Order = SortOrder.Ascending
                End If
            Else
                If col Is LastSortColumn Then
                    Sort_Order = If(Sort_Order = SortOrder.Ascending, SortOrder.Descending, SortOrder.Ascending)
                Else
                    If col Is LastSecondarySortColumn Then LastSecondarySortColumn = New OLVColumn
                    LastSortColumn = col
                    Sort_Order = SortOrder.Ascending
                End If
            End If
            SetSortColText()
            Dim section As String = "AvailableMultsAndQs " & CStr(inst)
            WriteIni(INIFileName, section, "SortColumnName", If(LastSortColumn.AspectName, ""))
            WriteIni(INIFileName, section, "SortOrderAscending", CStr(Sort_Order = SortOrder.Ascending))
            WriteIni(INIFileName, section, "SecondarySortColumnName", If(LastSecondarySortColumn.AspectName, ""))
            WriteIni(INIFileName, section, "SecondarySortOrderAscending", CStr(SecondarySort_Order = SortOrder.Ascending))
            StopPause()
            SortPacketSpots()
            SetFocusMainInvoker()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Shows in the headers whether "QSY to top spot after logging QSO" is in force (checked and
    ''' sorted newest first): the headers then take the mult colour and the time column says so.
    ''' </summary>
    Private Sub SetSpecialHeader()
        Try
            Dim isQsyToTop As Boolean = mnu_QSYToTop.Checked AndAlso IsDescendingTimeSort()
            Dim tsCol As OLVColumn = ColForName("ExpirationAnnotatedTime")
            If tsCol IsNot Nothing Then
                tsCol.ToolTipText = If(isQsyToTop, "Clock indicates soon to expire; QSY to the top spot after logging", "Clock indicates soon to expire")
            End If
            If MultList.HeaderFormatStyle Is Nothing Then Exit Sub
            Dim hss As New HeaderStateStyle With {
                .BackColor = MultList.BackColor,
                .ForeColor = If(isQsyToTop AndAlso AppStyler IsNot Nothing, AppStyler.MultColor, MultList.ForeColor)}
            MultList.HeaderFormatStyle.Normal = hss
            MultList.HeaderFormatStyle.Pressed = hss
            MultList.HeaderFormatStyle.Hot = hss
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>The column menu item of each column (AspectName) of the list.</summary>
    Private Function ColumnMenuItems() As Dictionary(Of String, ToolStripMenuItem)
        Return New Dictionary(Of String, ToolStripMenuItem)(StringComparer.OrdinalIgnoreCase) From {
            {"CallSign", mnu_Call}, {"Freq", mnu_Freq}, {"Mode", mnu_Mode}, {"Bearing", mnu_Dir},
            {"OLVMult", mnu_Mlt}, {"SNR", mnu_SN}, {"ExpirationAnnotatedTime", mnu_TS},
            {"Spotter", mnu_Spotter}, {"Sun", mnu_Sun}, {"GridSquare", mnu_Grid},
            {"CachedPoints", mnu_Pts}, {"PreferredSpotterAnnotation", mnu_Star},
            {"SpecialCallAnnotation", mnu_Heart}, {"LastHeardRounded", mnu_Heard}}
    End Function

    ''' <summary>
    ''' Writes the list's columns (shown, width, place) to the window's grid state file
    ''' (AMQ1.ini or AMQ2.ini), one key per column.
    ''' </summary>
    Private Sub OLVWriteState(ByVal fileName As String, ByVal olv As ObjectListView)
        Try
            If olv Is Nothing OrElse olv.IsDisposed Then Exit Sub
            For i As Integer = 0 To olv.AllColumns.Count - 1
                Dim col As OLVColumn = olv.AllColumns(i)
                If String.IsNullOrEmpty(col.AspectName) Then Continue For
                ' A shown column keeps the place the user dragged it to; hidden ones follow in list order.
                Dim place As Integer = If(col.IsVisible AndAlso col.ListView IsNot Nothing, col.DisplayIndex, 100 + i)
                WriteIni(fileName, "Columns", col.AspectName, CStr(col.IsVisible) & "," & CStr(col.Width) & "," & CStr(place))
            Next
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>Restores what OLVWriteState stored; columns the file does not name keep their design.</summary>
    Private Sub OLVReadState(ByVal fileName As String, ByVal olv As ObjectListView)
        Try
            If Not IO.File.Exists(fileName) Then Exit Sub
            Dim order As New Dictionary(Of OLVColumn, Integer)
            For i As Integer = 0 To olv.AllColumns.Count - 1
                Dim col As OLVColumn = olv.AllColumns(i)
                order(col) = i
                If String.IsNullOrEmpty(col.AspectName) Then Continue For
                Dim parts() As String = ReadINI(fileName, "Columns", col.AspectName, "").Split(","c)
                If parts.Length < 3 Then Continue For
                Dim visible As Boolean
                Dim width, place As Integer
                If Boolean.TryParse(parts(0), visible) Then col.IsVisible = visible
                If Integer.TryParse(parts(1), width) AndAlso width > 0 Then col.Width = width
                If Integer.TryParse(parts(2), place) Then order(col) = place
            Next
            Dim sorted As List(Of OLVColumn) = olv.AllColumns.OrderBy(Function(c) order(c)).ToList()
            olv.AllColumns.Clear()
            olv.AllColumns.AddRange(sorted)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Prepares the spot list: the stored columns, the column menu's checks, the selection
    ''' border and the spots.
    ''' </summary>
    Private Sub SetUpOLVMultlist()
        OLVReadState(GridStateFileName(), MultList)
        For Each pair In ColumnMenuItems()
            Dim col As OLVColumn = ColForName(pair.Key)
            If col IsNot Nothing Then pair.Value.Checked = col.IsVisible
        Next
        MultList.RebuildColumns()
        SetSortColText()
        SetRowBorderDecoration()
        MultList.SetObjects(OLVSpots)
        SetSpecialHeader()
    End Sub

    Private Sub mnu_AutoResizeColumns_Click(ByVal sender As Object, ByVal e As EventArgs)
        MultList.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
        SetFocusMainInvoker()
    End Sub

    ''' <summary>The Call item checks itself (CheckOnClick); the column follows its check.</summary>
    Private Sub mnu_Call_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim col As OLVColumn = ColForName("CallSign")
        If col Is Nothing Then Exit Sub
        col.IsVisible = mnu_Call.Checked
        MultList.RebuildColumns()
    End Sub
#End Region

#Region "Selection helpers"
    ''' <summary>The 100 ms deferred EnsureVisibility (DoEnsureVisibilityDelayed); the timer ends itself.</summary>
    Private Sub EnsureVisibilityDelayed(ByVal t As Timer)
        t.Stop()
        t.Dispose()
        If IsClosing OrElse IsDisposed Then Exit Sub
        EnsureVisibility()
    End Sub
#End Region

End Class
End Namespace
