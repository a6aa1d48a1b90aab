' Shows state/section multipliers as a grid of mults against band and mode columns. When the
' lookup rows for the contest's mult window type carry a subtype, it splits them into one table
' panel per subtype (call area); otherwise it uses the MultsByBand layout. ReadLabels loads the
' keys into Mults, OrderedMults and AllMults and sets IsByCallArea, and SortMultList, BuildTLPs,
' SetPanelAttributes, ColorMult, SetTooltip and SetContextMenuVisibility each branch on that flag.
' BuildTLPs walks the subtypes, asking BuildSectionTLP to size and place each panel and
' SetPanelAttributes to fill it. NetTLPRows and NextRowNr carry the current panel's row count and
' its offset into SortedMults between those calls.
Imports System.Data.SQLite


Namespace AlleRel.Net
Friend Class SectionMults
    Inherits MultsByBand

    ''' <summary>
    ''' Single shared form; cleared in FormClosing so a closed window is not handed out again.
    ''' </summary>
    Private Shared _instance As SectionMults = Nothing

    ''' <summary>
    ''' Creates the form on first use and returns the same object until it is closed.
    ''' </summary>
    Public Shared Function GetInstance() As SectionMults
        If _instance Is Nothing Then _instance = New SectionMults
        Return _instance
    End Function

    ''' <summary>
    ''' Private so that GetInstance is the only way to create the window.
    ''' </summary>
    Private Sub New()
        IsShowOnlyExpectedMults = False
        ThisWindow = Me
        ' set renderer for context menu
        MultMenuStrip.Renderer = New SharedCode.MyRenderer()
    End Sub

    ''' <summary>
    ''' Takes the mult type and styling from the current contest when the form loads.
    ''' </summary>
    Friend Overrides Sub FormLoad()

        Name = "SectionMults"
        WindowName = "States/Sections"
        MultType = AlleRelCommon.Station.CurrentContest.MultType
        Appstyler = AlleRelCommon.AppStyles

    End Sub

    ''' <summary>
    ''' True when the lookup rows for this window type have a non-empty subtype; every override
    ''' below uses it to pick between the per-call-area layout and the base layout.
    ''' </summary>
    Private IsByCallArea As Boolean = False
    ''' <summary>
    ''' Index into SortedMults of the first mult for the panel being built; BuildTLPs advances it by
    ''' each panel's row count.
    ''' </summary>
    Private NextRowNr As Integer = 0
    ''' <summary>
    ''' Mult keys in the order the lookup query returned them, used instead of an alphabetic sort
    ''' when grouping by call area.
    ''' </summary>
    Private OrderedMults As New List(Of String)

    Friend Overrides Sub ReadLabels()
        'redefine to prepare mults list in order of call area F, N, W
        ReDim AllMults(8000)
        Try
            ' Reset before the early exits so that a contest with dynamic mults falls back to the
            ' base layout.
            IsByCallArea = False
            ShowOnlyExpectedMultsToolStripMenuItem.Checked = False
            ShowOnlyExpectedMultsToolStripMenuItem.Enabled = False
            Select Case AlleRelCommon.Station.CurrentContest.Name
                Case "CME", "IOTA", "EUPSKDX", "RDAC", "9ADX" 'dynamic mults not handled here
                    Exit Sub
            End Select
            Mults.Clear()
            OrderedMults.Clear()
            ' Rows are asked for ordered by subtype then key. This keeps each call area's keys
            ' together, which SetPanelAttributes relies on when it takes consecutive SortedMults
            ' entries for each panel.
            Using Query As SQLiteDataReader = AlleRelCommon.AdminDb.LookupTable.SelectByType(AlleRelCommon.Station.CurrentContest.MultWindowType.ToUpperInvariant, "subtype,key", "distinct key, subtype")
                TotalPossibleMultRows = 0
                Do While Query.Read
                    AllMults(TotalPossibleMultRows) = CStr(Query!Key)
                    ' For WRTC, only AllMults is filled; Mults and OrderedMults stay empty, so
                    ' SortMultList produces an empty SortedMults.
                    If AlleRelCommon.Station.CurrentContest.Name <> "WRTC" Then
                        'add key to mults list and to ordered list
                        Mults.Add(CStr(Query!key), CType(NewArray(), Array))
                        OrderedMults.Add(CStr(Query!Key))
                    End If
                    TotalPossibleMultRows = TotalPossibleMultRows + 1
                    ' Overwritten on every row, so the final value reflects the subtype of the
                    ' last row read.
                    IsByCallArea = Trim(AlleRelCommon.NullsOk(Query!SubType)).Length > 0
                Loop
            End Using
            ' With no rows this gives an empty array (upper bound -1).
            ReDim Preserve AllMults(TotalPossibleMultRows - 1)
            ' Called here so that SortedMults is ready before BuildTLPs runs.
            SortMultList()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Friend Overrides Sub SortMultList()
        'keep the order read from the lookup table when grouped by call area
        If IsByCallArea Then
            ' Mults and OrderedMults are filled together in ReadLabels, so their counts match and
            ' the copy stays in range.
            ReDim SortedMults(Mults.Count - 1)
            For i As Integer = 0 To Mults.Count - 1
                SortedMults(i) = OrderedMults(i)
            Next
        Else
            ' Without call areas the base class's ordering is used instead.
            MyBase.SortMultList()
        End If
    End Sub

    Friend Overrides Sub CountLabels()
        'count the labels we'll need.
        Try
            ' Only the number of distinct keys is needed here, so no ordering is passed.
            Using Query As SQLiteDataReader = AlleRelCommon.AdminDb.LookupTable.SelectByType(AlleRelCommon.Station.CurrentContest.MultWindowType.ToUpperInvariant, "", " count(Distinct key) as Cnt")
                If Query.Read Then
                    TotalPossibleMultRows = CInt(Query!Cnt)
                End If
            End Using
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Friend Overrides Sub BuildTLPs()
        'Build visible layout panels for mults
        'can be called for redraw on new band
        Dim t As ExTableLayoutPanel
        Dim PanelNr As Integer
        ' A minimized window is skipped; the layout is built when it is drawn again.
        If WindowState = FormWindowState.Minimized Then Exit Sub
        TimeGetTime()
        PanelNr = 0
        ' Each rebuild starts filling from the first entry of SortedMults.
        NextRowNr = 0
        Try
            Dim panelnum As Integer = 0
            ' Hides every existing panel and its matching "n-CallArea" label before redrawing, so
            ' panels for call areas no longer present stay hidden.
            For Each aPanel As TableLayoutPanel In Panels
                CType(aPanel, ExTableLayoutPanel).Visible = False
                Dim c As Control = Controls(CStr(panelnum) & "-CallArea")
                If c IsNot Nothing Then c.Visible = False
                panelnum += 1
            Next

            If IsByCallArea Then 'build tbl layout panels with all mults by callarea, 1 column per band
                ' Without mults there is nothing to lay out, and the panels stay hidden.
                If SortedMults.Count = 0 Then Exit Sub
                DoWhileSuspendLayoutAndDrawing(Me, Sub()
                                                       BandsAndModes.Text = ModeDisplayString()
                                                       ' A placeholder; BuildSectionTLP sets the real row
                                                       ' count for each call area before SetPanelAttributes
                                                       ' uses it.
                                                       NetTLPRows = -1
                                                       CellBorderSize = 0
                                                       ' Single quotes are doubled so the type can sit
                                                       ' inside a SQL string literal.
                                                       Dim windowType As String = Replace(AlleRelCommon.Station.CurrentContest.MultWindowType.ToUpperInvariant, "'", "''")
                                                       ' One row per subtype, in the same subtype order
                                                       ' that ReadLabels used for SortedMults, so panel
                                                       ' order matches the order of the mults.
                                                       Dim s As String = $"Select count(distinct key), subtype from lookup where type = '{windowType}' group by subtype order by subtype"
                                                       Using Query As SQLiteDataReader = AlleRelCommon.AdminDb.ExecuteQuery(s)
                                                           Do While Query.Read
                                                               Dim rows As Integer = CInt(Query(0))
                                                               ' Columns are one description column plus one per
                                                               ' band/mode pair, e.g. 3 band columns × 2 mode
                                                               ' columns = 7.
                                                               t = BuildSectionTLP(PanelNr, SortedMults.Count, CShort((BandColumns() * ModeColumns)) + 1, CStr(Query(1)))
                                                               SetPanelAttributes(PanelNr, t, CShort((BandColumns() * ModeColumns)) + 1)
                                                               ' The first control added to a panel is its column-0
                                                               ' header label, so the call area's name appears in
                                                               ' the top-left cell.
                                                               If t.Controls.Count > 0 Then t.Controls(0).Text = CStr(Query(1))
                                                               PanelNr += 1
                                                               ' Must run after SetPanelAttributes, which reads
                                                               ' NextRowNr as the start of this panel's mults. For
                                                               ' example, a first panel of 12 rows makes the next
                                                               ' panel start at SortedMults(12).
                                                               NextRowNr += NetTLPRows
                                                               AlleRelCommon.ReleaseControl("NotCW", False)
                                                           Loop
                                                       End Using
                                                       For i As Integer = 0 To PanelNr - 1
                                                           Panels(i).Visible = True
                                                       Next
                                                       ' If no subtype rows came back, panel 0 was left
                                                       ' hidden by the loop above and the warning is shown
                                                       ' instead.
                                                       MultsWarning.Visible = Not Panels(0).Visible
                                                       Refresh()
                                                   End Sub)
            Else
                MyBase.BuildTLPs()
            End If

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    ''' <summary>
    ''' Sizes and places panel i for one call area and sets NetTLPRows to that area's mult count. It
    ''' creates the panel if it does not exist yet; existing panels are reused on redraws.
    ''' </summary>
    Friend Function BuildSectionTLP(ByVal i As Integer, ByVal rows As Integer, ByVal cols As Integer, ByVal CallArea As String) As ExTableLayoutPanel
        'returns a new visible tlp at position i with enough room for rows and cols
        Static MaxPanelBottom As Integer = 0
        ' Static values persist across calls: the tallest bottom edge so far and the top of the
        ' current row of panels, used to wrap panels onto new lines.
        Static OldPanelTop As Integer = 0
        Dim NewTlp As Boolean = True

        If Panels.Count <= i Then
            'boxes for additional bands
            ReDim Preserve Panels(i)
            Panels(i) = New ExTableLayoutPanel
            ' NewTlp is False exactly when the panel was created in this call. The naming, handler
            ' wiring and Controls.Add below run once per panel, so redraws do not stack duplicate
            ' handlers.
            NewTlp = False
            ToolTip1.SetToolTip(Panels(i), "Right-Click for options")
        End If
        Dim aPanel As ExTableLayoutPanel = CType(Panels(i), ExTableLayoutPanel)
        Dim retTLP As ExTableLayoutPanel = aPanel
        aPanel.Visible = False
        ' The first panel resets the layout so that panels start just below the legend.
        If i = 0 Then
            MaxPanelBottom = 0
            OldPanelTop = LegendLayoutPanel.Top + LegendLayoutPanel.Height + 2
        End If
        Try
            ' The panel's name is its index; ColorMult recovers the panel number with Val(name),
            ' and the header and description labels are named from it.
            If Not NewTlp Then aPanel.Name = CStr(i)
            With aPanel
                .Font = MultFont
                RowHeight = .Font.Height - 2
                'get count of net tlp rows needed
                Dim windowType As String = Replace(AlleRelCommon.Station.CurrentContest.MultWindowType.ToUpperInvariant, "'", "''")
                Dim area As String = Replace(CallArea, "'", "''")
                Dim s As String = $"Select count(distinct key) from lookup where type = '{windowType}' and subtype = '{area}'"
                Using Query As SQLiteDataReader = AlleRelCommon.AdminDb.ExecuteQuery(s)
                    If Query.Read Then
                        NetTLPRows = CInt(Query(0))
                    Else
                        MsgBox("No call areas found in lookup table")
                        Exit Try
                    End If
                End Using

                ' The height covers the data rows plus a header row that is TopRowFactor rows
                ' tall.
                .Height = (RowHeight + CellBorderSize) * (NetTLPRows + TopRowFactor)
                Dim TxtWd As Integer = AllMultsMaxwidth()
                ' Measures up to TxtWd wide "W" characters as a worst-case width for the longest
                ' mult name.
                DescWidth = TextRenderer.MeasureText(Strings.Left("WWWWWWWWWWWWWWWWW", TxtWd), .Font).Width
                CellWidth = RowHeight
                ' Band cells are square (CellWidth = RowHeight). For example, DescWidth 60,
                ' RowHeight 13, no border and 7 columns gives 60 + 13×6 + 0 + 2 = 140.
                .Width = DescWidth + (CellWidth + CellBorderSize) * (cols - 1) + CellBorderSize + 2
                .CellBorderStyle = TableLayoutPanelCellBorderStyle.None
                If i > 0 Then
                    ' Panels sit side by side, 5 pixels apart, with the gap sized from this
                    ' panel's own width.
                    .Left = Panels(i - 1).Left + (.Width + 5)
                    If MaxPanelBottom < Panels(i - 1).Top + Panels(i - 1).Height Then MaxPanelBottom = Panels(i - 1).Top + Panels(i - 1).Height
                End If
                ' A panel that would run past the right edge wraps to the left margin, 5 pixels
                ' below the tallest panel placed so far.
                If .Left + .Width > ClientSize.Width Then
                    .Left = 0
                    OldPanelTop = MaxPanelBottom + 5
                End If
                .Top = OldPanelTop
                If Not NewTlp Then
                    AddHandler aPanel.MouseDown, AddressOf PanelMouseDown
                    AddHandler aPanel.CellPaint, AddressOf ColorMult
                    .ContextMenuStrip = MultMenuStrip
                    Controls.Add(aPanel)
                End If
                ' On a redraw, existing child labels take up the current MultFont.
                For Each c In aPanel.Controls
                    c.font = .Font
                Next
            End With
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

        Return retTLP
    End Function

    ''' <summary>
    ''' Builds a right-aligned label named "i-CallArea", with a text colour chosen for contrast
    ''' against the form's background, and adds it to the form rather than to a panel; BuildTLPs
    ''' hides these labels by name.
    ''' </summary>
    Private Function AddCallAreaLabel(i As Integer, txt As String)
        Dim newLabel As New Label With {
                .Name = CStr(i) & "-CallArea",
                .TextAlign = ContentAlignment.MiddleRight,
                .AutoSize = True,
                .Text = txt,
                .ForeColor = AlleRelCommon.ForeColorFor(BackColor),
                .Font = MultFont,
                .Padding = New Padding(0),
                .Margin = New Padding(0)
            }
        Controls.Add(newLabel)
        Return newLabel
    End Function

    Friend Overrides Sub SetPanelAttributes(PanelNr As Integer, ByVal aPanel As ExTableLayoutPanel, ByVal cols As Integer)
        Dim Band As Integer = 0
        ' The original sizes separate newly added rows and columns, which need styles and controls
        ' created, from existing ones, which only need resizing and relabelling.
        Dim OrigRows As Integer = aPanel.RowCount
        Dim OrigCols As Integer = aPanel.ColumnCount
        Try
            If IsByCallArea Then
                'disable form redraw event for stability; set row and column styles
                With aPanel
                    .Visible = False
                    ' Row and column counts only ever grow, so a reused panel may have more rows
                    ' than this call area needs.
                    .RowCount = Max(.RowCount, NetTLPRows + 1)
                    .ColumnCount = Max(.ColumnCount, cols)
                    'resize column 0 width
                    If OrigCols = 0 Then
                        .ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, DescWidth))
                    Else
                        .ColumnStyles(0).Width = DescWidth
                    End If

                    ' Adds width styles only for the columns that are new.
                    For i As Integer = Max(OrigCols, 1) To .ColumnCount - 1
                        .ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, CellWidth))
                    Next
                    For i As Integer = 1 To OrigCols - 1
                        .ColumnStyles(i).Width = CellWidth
                        ' Integer division groups the columns by mode. For example, with
                        ' BandColumns() = 3, columns 1–3 give 0 and columns 4–6 give 1, and the
                        ' label index (i-1) Mod count cycles the band names within each group.
                        Band = (i - 1) \ BandColumns() 'for mode colors
                        SetColumnHeaderColor(CType(.Controls(aPanel.Name & "-Hdr" & CStr(i)), VerticalLabel), Band) 'one label per mode column
                        Try
                            .Controls(aPanel.Name & "-Hdr" & CStr(i)).Text = BandLabels((i - 1) Mod BandLabels.Count)
                        Catch ex As Exception
                            If BandLabels Is Nothing Then
                                Throw New NullReferenceException("BandLabels Is Nothing", ex)
                            ElseIf BandLabels((i - 1) Mod BandLabels.Count) Is Nothing Then
                                Throw New NullReferenceException($"BandLabels((colnum - 1) Mod (BandLabels.Count)) Is Nothing. colnum: {i}, BandLabels.Count: {BandLabels.Count}", ex)
                            ElseIf .Controls(aPanel.Name & "-Hdr" & CStr(i)) Is Nothing Then
                                Throw New NullReferenceException($".Controls(aPanel.Name - Hdr colnum) Is Nothing. aPanel.Name: {aPanel.Name}, colnum: {i}", ex)
                            End If
                        End Try
                    Next
                    For rownum As Integer = OrigRows To .RowCount - 1
                        .RowStyles.Add(New RowStyle(SizeType.Absolute, RowHeight))
                    Next
                    ' The header row is taller than the data rows to fit the vertical band labels.
                    .RowStyles(0).Height = CInt(RowHeight * TopRowFactor)
                    For rownum As Integer = 1 To OrigRows - 1
                        .RowStyles(rownum).Height = RowHeight
                    Next

                    ' Header labels are created only for columns added by this call; existing
                    ' headers were updated above.
                    For i As Integer = Max(OrigCols, 0) To cols - 1
                        Dim hdrlabel As Object
                        If i = 0 Then
                            hdrlabel = New Label
                        Else
                            hdrlabel = New VerticalLabel
                        End If
                        With hdrlabel
                            .Name = aPanel.Name & "-Hdr" & CStr(i)
                            .AutoSize = True
                            If i = 0 Then
                                .TextAlign = ContentAlignment.MiddleRight
                            Else
                                Band = (i - 1) \ BandColumns() 'for mode colors or not, same thing here
                                .Text = BandLabels((i - 1) Mod BandLabels.Count)
                                SetColumnHeaderColor(hdrlabel, Band) 'label per mode column
                            End If
                            .Font = MultFont
                            .Padding = New Padding(0)
                            .Margin = New Padding(0)
                            .Dock = DockStyle.Fill
                        End With
                        aPanel.Controls.Add(hdrlabel, i, 0)
                    Next

                    ' Creates description labels in column 0 only for newly added rows, named
                    ' "<panel>-Desc<row>" so that ColorMult can find a row's mult.
                    For i As Integer = Max(OrigRows, 1) To .RowCount - 1
                        Dim l As New Label
                        With l
                            .Name = aPanel.Name & "-Desc" & CStr(i)
                            .TextAlign = ContentAlignment.MiddleRight
                            .ForeColor = Appstyler.QColor
                            .Padding = New Padding(0)
                            .Margin = New Padding(0)
                            .Dock = DockStyle.Fill
                        End With
                        AddHandler l.MouseUp, AddressOf LabelMouseUp
                        l.ContextMenuStrip = MultMenuStrip
                        aPanel.Controls.Add(l, 0, i)
                    Next

                    Dim rowNr As Integer
                    Dim dl As Label
                    For rowNr = 1 To NetTLPRows
                        dl = CType(.Controls(aPanel.Name & "-Desc" & CStr(rowNr)), Label)
                        ' Takes this panel's mults as a consecutive slice of SortedMults starting
                        ' at NextRowNr.
                        dl.Text = SortedMults(NextRowNr + rowNr - 1)
                        SetTooltip(dl)
                    Next
                    ' After the loop rowNr is NetTLPRows + 1. Blanking that label marks the end of
                    ' this call area on a reused, taller panel, which ColorMult uses to find the
                    ' last row.
                    dl = CType(.Controls(aPanel.Name & "-Desc" & CStr(rowNr)), Label)
                    If dl IsNot Nothing Then dl.Text = ""

                End With
            Else
                MyBase.SetPanelAttributes(PanelNr, aPanel, cols)
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Friend Overrides Sub ColorMult(sender As Object, eventArgs As TableLayoutCellPaintEventArgs)
        'color the precomputed mult background, depending on the mult flag
        Try
            If IsByCallArea Then
                Dim RowNumber As Integer = eventArgs.Row
                Dim ColumnNumber As Integer = eventArgs.Column
                ' Panels are named by their index, so the number comes from the sender's name.
                Dim PanelNumber As Integer = CInt(Val(sender.name))
                'show box even if mult has not been worked on that band
                If ColumnNumber = 0 Then Exit Sub
                If RowNumber = 0 Then Exit Sub 'header

                ' The mult for a row is read back from that row's description label.
                Dim thisMult As String = Panels(PanelNumber).Controls(CStr(PanelNumber) & "-Desc" & CStr(eventArgs.Row)).Text
                If Not Mults.ContainsKey(thisMult) Then Exit Sub 'shouldn't happen
                Dim SortedIndex As Integer = SortedMultIndexOf(thisMult)
                If SortedIndex > SortedMults.Count - 1 Then Exit Sub 'shouldn't happen
                If ColumnNumber - 1 > Mults(thisMult).Length - 1 Then Exit Sub
                ' Column n shows entry n-1 of the mult's array; any value other than those listed
                ' leaves the cell unfilled.
                Select Case Mults(thisMult)(ColumnNumber - 1)
                    Case 0
                        eventArgs.Graphics.FillRectangle(NotYetWorkedBrush, eventArgs.CellBounds)
                    Case 1
                        eventArgs.Graphics.FillRectangle(WorkedBrush, eventArgs.CellBounds)
                    Case -1
                        eventArgs.Graphics.FillRectangle(neededMultBrush, eventArgs.CellBounds)
                    Case -2
                        eventArgs.Graphics.FillRectangle(neededDoubleMultBrush, eventArgs.CellBounds)
                    Case -10
                        eventArgs.Graphics.FillRectangle(expectedMultBrush, eventArgs.CellBounds)
                End Select
                Dim r As Rectangle = eventArgs.CellBounds
                ' The last row of this panel is the one whose next description label is missing or blank.
                Dim nextDesc As Control = Panels(PanelNumber).Controls(CStr(PanelNumber) & "-Desc" & CStr(RowNumber + 1))
                Dim IsLastRow As Boolean = nextDesc Is Nothing OrElse nextDesc.Text = ""
                ' The first true case wins: the last column of the last row gets a full box, the
                ' last row a bottom line, the last column a right line, and other cells just a
                ' bottom line.
                Select Case True
                    ' Width minus 1 keeps the right edge inside the cell, so it shows; the cases
                    ' drawn with full width put the right edge one pixel past the cell.
                    Case ColumnNumber = Mults(thisMult).Length And (SortedIndex = Mults.Count - 1 Or IsLastRow)
                        'last mult: draw complete border
                        eventArgs.Graphics.DrawRectangle(BorderPen, r.X, r.Y, r.Width - 1, r.Height - 1)
                    Case SortedIndex = Mults.Count - 1 Or IsLastRow
                        'last mult: draw bottom line with  border below last line
                        eventArgs.Graphics.DrawRectangle(BorderPen, r.X, r.Y, r.Width, r.Height - 1)
                    Case ColumnNumber = Mults(thisMult).Length
                        'last band: draw right line
                        eventArgs.Graphics.DrawRectangle(BorderPen, r.X, r.Y, r.Width - 1, r.Height - 1)
                    Case Else
                        'draw just a bottom border line but leave the mult visible
                        eventArgs.Graphics.DrawRectangle(BorderPen, r.X, r.Y, r.Width, r.Height - 1)
                End Select
            Else
                MyBase.ColorMult(sender, eventArgs)
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    ''' <summary>
    ''' Linear search of SortedMults; returns -1 when the mult is absent.
    ''' </summary>
    Private Function SortedMultIndexOf(aMult As String) As Integer
        For i As Integer = 0 To SortedMults.Count - 1
            If SortedMults(i) = aMult Then Return i
        Next
        Return -1
    End Function

    Friend Overrides Sub SetTooltip(ByRef l As Label)
        If IsByCallArea Then
            ' Shows the mult with its bearing from BearingToState, rounded to whole degrees.
            ToolTip1.SetToolTip(l, l.Text & ": " & Format(AlleRelCommon.BearingToState(l.Text), "0") & "°")
        Else
            MyBase.SetTooltip(l)
        End If
    End Sub

    Friend Overrides Sub SetContextMenuVisibility()

        If IsByCallArea Then
            ' Showing worked calls needs a selected mult; zone/country and rover QTH actions are
            ' turned off in the call-area layout.
            ShowCallsWorkedToolStripMenuItem.Enabled = SelectedMult.Length > 0
            ShowZonesCountriesToolStripMenuItem.Enabled = False
            SetRoverQTHToolStripMenuItem.Enabled = False
        Else
            MyBase.SetContextMenuVisibility()
        End If

    End Sub

    Private Sub SectionMults_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyClass.FormClosing
        ' Closing disposes the form, so the next GetInstance must build a new one.
        _instance = Nothing
    End Sub
End Class

End Namespace
