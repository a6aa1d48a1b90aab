Imports System.Data.SQLite

Namespace AlleRel.Net
''' <summary>
''' Base of the multiplier windows (zones, countries, counties, sections, grid squares, grid
''' fields). Mults maps each multiplier to an Integer array with one cell per band and mode column
''' (band-major within each mode: cell = band index + BandColumns() * mode index). A cell holds 0
''' not worked, 1 worked, -1 or -2 spotted (minus the spot's MultCount) and -10 expected. The
''' multipliers are laid out in ExTableLayoutPanels (Panels): column 0 the multiplier, then one
''' column per band and mode, as many rows per panel as fit the window.
''' Subclasses say what the multipliers are (FormLoad, ReadLabels, CountLabels) and may replace
''' the layout and colouring.
''' </summary>
Partial Friend Class MultsByBand

    Friend Mults As New Dictionary(Of String, Array)
    Friend Panels() As ExTableLayoutPanel = {}
    Friend WithEvents aPanel As ExTableLayoutPanel
    Friend WithEvents stn As StationClass
    Friend WithEvents Appstyler As ApplicationStyles
    Friend ThisWindow As MultsByBand
    Friend aNIMB As NonIntrusiveMsgBox

    Friend MultType As String = ""
    Friend WindowName As String = ""
    Friend SelectedMult As String = ""
    Friend TotalPossibleMultRows As Integer
    Friend AllMults() As String = {}
    Friend SortedMults() As String = {}
    Friend IsShowOnlyExpectedMults As Boolean
    Friend IsLoaded As Boolean
    ''' <summary>Which multiplier of the contest (1-3) the window shows, as IContest.IsMultPer takes it.</summary>
    Friend IsMultPerType As Short = 1
    ''' <summary>Text between field and square on the grid map labels ("" gives FN42).</summary>
    Friend GridSeperator As String = ""

    ' layout of the panels
    Friend NetTLPRows As Integer
    Friend RowHeight As Integer
    Friend DescWidth As Integer
    Friend CellWidth As Integer
    Friend CellBorderSize As Integer
    ''' <summary>The header row is this many normal rows high, for the vertical band labels.</summary>
    Friend Const TopRowFactor As Single = 2.5!
    Friend MultFont As Font
    Friend BandLabels As New List(Of String)
    Private BandList As New List(Of Single())
    Private ModeGroups As New List(Of String)
    Private IsRebuildPending As Boolean
    Private LaidOutMultCount As Integer = -1

    ' cell colours
    Friend WorkedBrush As New SolidBrush(Color.LightGreen)
    Friend neededMultBrush As New SolidBrush(Color.Red)
    Friend neededDoubleMultBrush As New SolidBrush(Color.Magenta)
    Friend expectedMultBrush As New SolidBrush(Color.Yellow)
    Friend NotYetWorkedBrush As New SolidBrush(Color.White)
    Friend BorderPen As New Pen(Color.Gray, 1)

    Private Const PhoneModes As String = "'USB','LSB','SSB','FM','AM','PH'"

    Protected Sub New()
        InitializeComponent()
    End Sub

#Region "What subclasses say about their multipliers"

    ''' <summary>Sets Name, WindowName and MultType.</summary>
    Friend Overridable Sub FormLoad()
    End Sub

    ''' <summary>Fills AllMults with every possible multiplier and Mults with the rows to show.</summary>
    Friend Overridable Sub ReadLabels()
    End Sub

    ''' <summary>Sets TotalPossibleMultRows.</summary>
    Friend Overridable Sub CountLabels()
        TotalPossibleMultRows = AllMults.Length
    End Sub

    Friend Overridable Sub SetTooltip(ByRef l As Label)
        ToolTip1.SetToolTip(l, l.Text)
    End Sub

    Friend Overridable Sub SetContextMenuVisibility()
        ShowCallsWorkedToolStripMenuItem.Enabled = SelectedMult.Length > 0
        ShowZonesCountriesToolStripMenuItem.Enabled = False
        SetRoverQTHToolStripMenuItem.Enabled = False
    End Sub

    ''' <summary>The zone column of the prefix tables for this contest: CQZone, ITUZone or IARUZone.</summary>
    Friend ReadOnly Property ZoneName As String
        Get
            Return Station.CurrentContest.ZoneType() & "Zone"
        End Get
    End Property

#End Region

#Region "Load, resize, close"

    Private Sub MultsByBand_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Try
            stn = Station
            Appstyler = AppStyles
            If ThisWindow Is Nothing Then ThisWindow = Me
            aNIMB = New NonIntrusiveMsgBox(Me, 0, 10000, False)
            FormLoad()
            Text = WindowName
            RestoreFormPosition(Me, "", "")
            RestoreFormSize(Me, "", "")
            SetColors()
            LoadBandsAndModes()
            IsShowOnlyExpectedMults = IsShowOnlyExpectedMults OrElse ShowOnlyExpectedMultsToolStripMenuItem.Checked
            ShowOnlyExpectedMultsToolStripMenuItem.Checked = IsShowOnlyExpectedMults
            ReadLabels()
            CountLabels()
            ShowMults()
            BuildTLPs()
            ShowCaption()
            IsLoaded = True
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub MultsByBand_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        If IsLoaded AndAlso WindowState <> FormWindowState.Minimized Then TimerOn(True)
    End Sub

    Private Sub MultsByBand_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ReshowMultsTimer.Enabled = False
        If WindowState = FormWindowState.Normal Then
            SaveFormPosition(Me, "", "")
            SaveFormSize(Me, "", "")
        End If
    End Sub

    Private Sub SetColors()
        If Appstyler Is Nothing Then Exit Sub
        BackColor = Appstyler.FormBackColor
        ForeColor = Appstyler.FormForeColor
        MultFont = Appstyler.SmallFont
        WorkedBrush.Color = Appstyler.QBackColor
        neededMultBrush.Color = Appstyler.MultBackColor
        neededDoubleMultBrush.Color = Appstyler.MultiMultBackColor
        expectedMultBrush.Color = Appstyler.MyCallSignColor
        NotYetWorkedBrush.Color = BackColor
        BorderPen.Color = ForeColorFor(BackColor)
        WorkedLabel.BackColor = Appstyler.QBackColor
        NeededLabel.BackColor = Appstyler.MultBackColor
        DoubleMulLabel.BackColor = Appstyler.MultiMultBackColor
        ExpectedLabel.BackColor = Appstyler.MyCallSignColor
        For Each l As Label In {WorkedLabel, NeededLabel, DoubleMulLabel, ExpectedLabel}
            l.ForeColor = ForeColorFor(l.BackColor)
        Next
    End Sub

    Private Sub Appstyler_ColorsChanged() Handles Appstyler.ColorsChanged, Appstyler.FontsChanged
        SetColors()
        TimerOn(True)
    End Sub

#End Region

#Region "Bands and modes shown"

    ''' <summary>
    ''' Bands and modes as chosen for this window (lookup options under WindowName); with none
    ''' chosen, the contest bands (the six HF contest bands, WARC bands where the contest uses them,
    ''' and any band in the log) and one column for all modes.
    ''' </summary>
    Private Sub LoadBandsAndModes()
        Dim bandMask As Integer = 0
        Dim modeMask As Integer = 0
        Try
            bandMask = DBSupport.GetBandOption(Station.CurrentContest.Name, Station.CurrentContestInstance.SubType, WindowName)
            modeMask = DBSupport.GetBandOption(Station.CurrentContest.Name, Station.CurrentContestInstance.SubType, WindowName & " Modes")
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
        BandList.Clear()
        BandLabels.Clear()
        If bandMask = 0 Then
            Dim wanted As New List(Of Integer) From {0, 1, 3, 5, 7, 9}
            If Station.CurrentContest.IsShowWARCBands() Then wanted.AddRange({4, 6, 8})
            Try
                Using reader As SQLiteDataReader = DXLogDb.ExecuteQuery("SELECT distinct band from dxlog where " & Station.CurrentContest.ClaimedQSOSQLWhereString())
                    While reader.Read()
                        Dim idx As Integer = BandButtonSelectionDialog.BandIndexOf(CSng(Val(NullsOk(reader(0)))))
                        If idx >= 0 AndAlso Not wanted.Contains(idx) Then wanted.Add(idx)
                    End While
                End Using
            Catch ex As Exception
                HandleError(ex, "", "", "")
            End Try
            wanted.Sort()
            For Each idx In wanted
                bandMask = bandMask Or (1 << idx)
            Next
        End If
        For i As Integer = 0 To BandButtonSelectionDialog.BandNames.Length - 1
            If (bandMask And (1 << i)) <> 0 Then
                BandList.Add(BandButtonSelectionDialog.BandValues(i))
                BandLabels.Add(BandButtonSelectionDialog.BandNames(i))
            End If
        Next
        ModeGroups.Clear()
        ' Mode bits as BandModeSelectionDialog stores them; contest mode (or none) is one column.
        If (modeMask And &H20) = 0 Then
            If (modeMask And &H1) <> 0 Then ModeGroups.Add("CW")
            If (modeMask And &H2) <> 0 Then ModeGroups.Add("PH")
            If (modeMask And &H4) <> 0 Then ModeGroups.Add("RY")
            If (modeMask And &H8) <> 0 Then ModeGroups.Add("DG")
        End If
        If ModeGroups.Count = 0 Then ModeGroups.Add("")
    End Sub

    Friend Function BandColumns() As Integer
        Return Math.Max(1, BandList.Count)
    End Function

    Friend Function ModeColumns() As Integer
        Return Math.Max(1, ModeGroups.Count)
    End Function

    ''' <summary>Column index of a band (a BandFor value), or -1 when the band is not shown.</summary>
    Friend Function IndexForBand(ByVal band As Single) As Integer
        For i As Integer = 0 To BandList.Count - 1
            If Array.IndexOf(BandList(i), band) >= 0 Then Return i
        Next
        Return -1
    End Function

    ''' <summary>Mode group of a logged mode, or -1 when the group is not shown.</summary>
    Friend Function IndexforMode(ByVal mode As String) As Integer
        If ModeGroups.Count = 1 AndAlso ModeGroups(0) = "" Then Return 0
        Return ModeGroups.IndexOf(ModeGroupOf(mode))
    End Function

    Private Shared Function ModeGroupOf(ByVal mode As String) As String
        Dim m As String = UCase(Trim(If(mode, "")))
        If m = "CW" OrElse m = "CW-R" Then Return "CW"
        If PhoneModes.Contains("'" & m & "'") Then Return "PH"
        If m.Contains("RTTY") OrElse m.Contains("FSK") Then Return "RY"
        Return "DG"
    End Function

    ''' <summary>" and band in (...)" for the bands shown.</summary>
    Friend Function BandSQL() As String
        Dim values As New List(Of String)
        For Each b In BandList
            For Each v In b
                values.Add(uNum(v))
            Next
        Next
        If values.Count = 0 Then Return ""
        Return " and band in (" & String.Join(",", values) & ") "
    End Function

    ''' <summary>" and (mode ...)" for the mode groups shown; "" for all modes.</summary>
    Friend Function ModeSQL() As String
        If ModeGroups.Count = 1 AndAlso ModeGroups(0) = "" Then Return ""
        Dim parts As New List(Of String)
        For Each g In ModeGroups
            Select Case g
                Case "CW"
                    parts.Add("mode in ('CW','CW-R')")
                Case "PH"
                    parts.Add("mode in (" & PhoneModes & ")")
                Case "RY"
                    parts.Add("(mode like '%RTTY%' or mode like '%FSK%')")
                Case "DG"
                    parts.Add("(mode not in ('CW','CW-R'," & PhoneModes & ") and mode not like '%RTTY%' and mode not like '%FSK%')")
            End Select
        Next
        Return " and (" & String.Join(" or ", parts) & ") "
    End Function

    Friend Function BandString() As String
        Return " " & String.Join(" ", BandLabels)
    End Function

    Friend Function ModeDisplayString() As String
        If ModeGroups.Count = 1 AndAlso ModeGroups(0) = "" Then Return "Modes: all"
        Return "Modes: " & String.Join(" ", ModeGroups)
    End Function

    Private Sub SetBandsModesToBeDisplayedToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SetBandsModesToBeDisplayedToolStripMenuItem.Click
        Try
            Dim contest As String = Station.CurrentContest.Name
            Dim subType As String = Station.CurrentContestInstance.SubType
            BandPanelWindowSetting = DBSupport.GetBandOption(contest, subType, WindowName)
            ModePanelWindowSetting = DBSupport.GetBandOption(contest, subType, WindowName & " Modes")
            Using dlg As New BandModeSelectionDialog
                dlg.ShowDialog(Me)
            End Using
            DBSupport.SetBandOption(contest, subType, WindowName, BandPanelWindowSetting)
            DBSupport.SetBandOption(contest, subType, WindowName & " Modes", ModePanelWindowSetting)
            RefreshGrids()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

#End Region

#Region "Multiplier states"

    ''' <summary>A fresh row: one cell per band and mode column, all 0.</summary>
    Friend Function NewArray() As Integer()
        Return New Integer(BandColumns() * ModeColumns() - 1) {}
    End Function

    ''' <summary>Marks a multiplier worked in its band and mode cell; True when the cell changed.</summary>
    Friend Function SetMultValues(ByVal arr As Array, ByVal BIndex As Integer, ByVal MIndex As Integer) As Boolean
        Dim cell As Integer = BIndex + BandColumns() * MIndex
        If cell < 0 OrElse cell >= arr.Length Then Return False
        If CInt(arr.GetValue(cell)) = 1 Then Return False
        arr.SetValue(1, cell)
        Return True
    End Function

    ''' <summary>The key a logged or spotted value has in Mults.</summary>
    Private Function MultKey(ByVal value As Object) As String
        Dim s As String = Trim(CStr(NullsOk(value)))
        If MultType = "Zn" AndAlso IsNumeric(s) Then s = CStr(CInt(Val(s)))
        Return s
    End Function

    Friend Overridable Sub SortMultList()
        Dim keys As New List(Of String)(Mults.Keys)
        If keys.TrueForAll(Function(k) IsNumeric(k)) Then
            keys.Sort(Function(a, b) Val(a).CompareTo(Val(b)))
        Else
            keys.Sort(StringComparer.OrdinalIgnoreCase)
        End If
        SortedMults = keys.ToArray()
    End Sub

    ''' <summary>
    ''' Marks the multipliers of the lookup list of expected mults (type: the first 9 characters of
    ''' MultType) as expected on the bands their Key lists (blank: every band). When only expected
    ''' mults are shown, their rows are added here.
    ''' </summary>
    Friend Overridable Sub AddExpectedMults()
        Try
            Using reader As SQLiteDataReader = AdminDb.LookupTable.SelectByType(Strings.Left(MultType.ToUpperInvariant(), 9), "", "")
                While reader.Read()
                    Dim mult As String = MultKey(reader("Abbreviation"))
                    If mult.Length = 0 Then Continue While
                    If Not Mults.ContainsKey(mult) Then
                        If Not IsShowOnlyExpectedMults Then Continue While
                        Mults.Add(mult, NewArray())
                    End If
                    Dim bandList As String = Trim(CStr(NullsOk(reader("Key"))))
                    Dim arr As Array = Mults(mult)
                    For b As Integer = 0 To BandList.Count - 1
                        If bandList.Length = 0 OrElse IsBandInList(b, bandList) Then
                            For m As Integer = 0 To ModeColumns() - 1
                                Dim cell As Integer = b + BandColumns() * m
                                If CInt(arr.GetValue(cell)) = 0 Then arr.SetValue(-10, cell)
                            Next
                        End If
                    Next
                End While
            End Using
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Function IsBandInList(ByVal bandIndex As Integer, ByVal commaList As String) As Boolean
        For Each part In commaList.Split(","c)
            If Array.IndexOf(BandList(bandIndex), CSng(Val(part))) >= 0 Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Rebuilds every state: all cells cleared, expected mults marked, then the worked ones from
    ''' the log, then workable spots where a cell is not worked.
    ''' </summary>
    Friend Overridable Sub ShowMults()
        Static busy As Boolean = False
        If busy Then Exit Sub
        busy = True
        Try
            For Each pair In Mults
                Array.Clear(pair.Value, 0, pair.Value.Length)
            Next
            AddExpectedMults()
            If MultType.Length > 0 Then
                Dim sql As String = "SELECT distinct " & MultType & ", band, mode from dxlog where " & MultType & " <> '' and "
                sql &= Station.CurrentContest.ClaimedQSOSQLWhereString()
                sql &= BandSQL()
                sql &= ModeSQL()
                Dim count As Integer = 0
                Using reader As SQLiteDataReader = DXLogDb.ExecuteQuery(sql)
                    While reader.Read()
                        Dim mult As String = MultKey(reader(0))
                        Dim BIndex As Integer = IndexForBand(CSng(Val(NullsOk(reader("Band")))))
                        Dim MIndex As Integer = IndexforMode(CStr(NullsOk(reader("Mode"))))
                        If mult.Length = 0 OrElse BIndex = -1 OrElse MIndex = -1 Then Continue While
                        If Not Mults.ContainsKey(mult) Then
                            If AllMults.Length > 0 AndAlso Array.IndexOf(AllMults, mult) < 0 Then Continue While
                            Mults.Add(mult, NewArray())
                        End If
                        SetMultValues(Mults(mult), BIndex, MIndex)
                        count += 1
                        If count Mod 100 = 0 Then Application.DoEvents()
                    End While
                End Using
                MarkSpots(PacketManager.AllMults())
            End If
            SortMultList()
            TimerOn(Mults.Count <> LaidOutMultCount)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        Finally
            busy = False
        End Try
    End Sub

    ''' <summary>One contact logged: its cell is marked and its row redrawn.</summary>
    Friend Overridable Sub ShowMults(ByRef c As Contact)
        Try
            Dim mult As String = MultKey(CallByName(c, MultType, CallType.Get))
            If mult.Length = 0 Then Return
            Dim BIndex As Integer = IndexForBand(c.Band)
            Dim MIndex As Integer = IndexforMode(c.Mode)
            If BIndex = -1 OrElse MIndex = -1 Then Return
            If Not Mults.ContainsKey(mult) Then
                If AllMults.Length > 0 AndAlso Array.IndexOf(AllMults, mult) < 0 Then Return
                Mults.Add(mult, NewArray())
                SortMultList()
            End If
            If SetMultValues(Mults(mult), BIndex, MIndex) Then TimerOn(Mults.Count <> LaidOutMultCount)
            ShowAMultFromPanel(mult, c.Band, c.Mode)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>Marks workable multiplier spots as needed (-MultCount) where not worked; True when any changed.</summary>
    Private Function MarkSpots(ByVal spots As IEnumerable(Of PacketSpot)) As Boolean
        Dim changed As Boolean = False
        If spots Is Nothing OrElse MultType.Length = 0 Then Return False
        For Each ps As PacketSpot In spots
            If ps.IsDupe OrElse ps.IsBustedSpot() OrElse ps.IsBusy OrElse ps.IsMyCall Then Continue For
            If Strings.Right(ps.CallSign, 2) = "/B" OrElse Not ps.IsMult() OrElse Not ps.IsWorkable() Then Continue For
            Dim mult As String = MultKey(CallByName(ps, MultType, CallType.Get))
            If Not Mults.ContainsKey(mult) Then Continue For
            Dim BIndex As Integer = IndexForBand(BandFor(ps.Freq))
            Dim MIndex As Integer = IndexforMode(ps.Mode)
            If BIndex = -1 OrElse MIndex = -1 Then Continue For
            Dim cell As Integer = BIndex + BandColumns() * MIndex
            Dim arr As Array = Mults(mult)
            If cell < arr.Length AndAlso CInt(arr.GetValue(cell)) < 1 AndAlso CInt(arr.GetValue(cell)) <> -1 * ps.MultCount Then
                arr.SetValue(-1 * ps.MultCount, cell)
                changed = True
            End If
        Next
        Return changed
    End Function

    ''' <summary>Redraws the panel that holds a multiplier.</summary>
    Friend Sub ShowAMultFromPanel(ByVal mult As String, ByVal band As Single, ByVal mode As String)
        For Each p In Panels
            If p Is Nothing Then Continue For
            For Each c As Control In p.Controls
                If TypeOf c Is Label AndAlso c.Text = mult Then
                    p.Invalidate()
                    Exit For
                End If
            Next
        Next
    End Sub

    ''' <summary>Worked count of the multipliers in the caption.</summary>
    Friend Sub ShowCaption()
        Dim worked As Integer = 0
        For Each pair In Mults
            For Each v In pair.Value
                If CInt(v) = 1 Then
                    worked += 1
                    Exit For
                End If
            Next
        Next
        Dim caption As String = WindowName & " - " & CStr(worked) & " worked"
        If TotalPossibleMultRows > 0 Then caption &= " of " & CStr(TotalPossibleMultRows)
        Text = caption
    End Sub

    ''' <summary>
    ''' Arms the one-shot timer that redraws the window shortly after a change, so a burst of
    ''' changes is drawn once. Rebuild lays the panels out again (rows added or removed).
    ''' </summary>
    Friend Sub TimerOn(ByVal Rebuild As Boolean)
        If Rebuild Then IsRebuildPending = True
        ReshowMultsTimer.Enabled = False
        ReshowMultsTimer.Enabled = True
    End Sub

    Friend Overridable Sub ReShowMultsTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles ReshowMultsTimer.Tick
        ReshowMultsTimer.Enabled = False
        If IsRebuildPending OrElse Mults.Count <> LaidOutMultCount Then
            IsRebuildPending = False
            BuildTLPs()
        Else
            For Each p In Panels
                If p IsNot Nothing Then p.Invalidate()
            Next
        End If
        ShowCaption()
    End Sub

    ''' <summary>Reads everything again: bands, multipliers, states and layout.</summary>
    Friend Overridable Sub RefreshGrids()
        LoadBandsAndModes()
        ReadLabels()
        CountLabels()
        ShowMults()
        BuildTLPs()
        ShowCaption()
    End Sub

#End Region

#Region "Station events"

    Private Sub stn_RefreshMultsByBand() Handles stn.RefreshMultsByBand
        InvokeIfRequired(Me, Sub() RefreshGrids())
    End Sub

    Friend Overridable Sub stn_ContactLogged(ByVal c As Contact) Handles stn.ContactLogged
        Dim contact As Contact = c
        InvokeIfRequired(Me, Sub() ShowMults(contact))
    End Sub

    Friend Overridable Sub stn_ContactChanged(ByRef c As Contact) Handles stn.ContactChanged
        InvokeIfRequired(Me, Sub() ShowMults())
    End Sub

    Friend Overridable Sub stn_ContactDeleted(ByRef Callsign As String, ByRef Freq As Double, ByRef Mode As String) Handles stn.ContactDeleted
        InvokeIfRequired(Me, Sub() ShowMults())
    End Sub

    Friend Overridable Sub stn_SpotsRefreshed() Handles stn.SpotsRefreshed
        InvokeIfRequired(Me, Sub() ShowMults())
    End Sub

    Friend Overridable Sub stn_StationSpotted(ByVal spots As IEnumerable(Of PacketSpot)) Handles stn.StationSpotted
        InvokeIfRequired(Me, Sub()
                                 If MarkSpots(spots) Then TimerOn(False)
                             End Sub)
    End Sub

#End Region

#Region "Layout"

    ''' <summary>Longest multiplier name, for the width of the first column.</summary>
    Friend Function AllMultsMaxwidth() As Integer
        Dim w As Integer = 2
        For Each m In SortedMults
            If m IsNot Nothing Then w = Math.Max(w, m.Length)
        Next
        For Each m In AllMults
            If m IsNot Nothing Then w = Math.Max(w, m.Length)
        Next
        Return w
    End Function

    ''' <summary>
    ''' Lays the rows out in panels side by side, each as many rows high as the window allows.
    ''' </summary>
    Friend Overridable Sub BuildTLPs()
        If WindowState = FormWindowState.Minimized OrElse IsDisposed Then Exit Sub
        Try
            DoWhileSuspendLayoutAndDrawing(Me, Sub()
                                                   For Each p In Panels
                                                       If p IsNot Nothing Then p.Visible = False
                                                   Next
                                                   SortMultList()
                                                   BandsAndModes.Text = "Bands:" & BandString() & " " & ModeDisplayString()
                                                   LaidOutMultCount = Mults.Count
                                                   If SortedMults.Length = 0 Then
                                                       MultsWarning.Top = LegendLayoutPanel.Bottom + 5
                                                       MultsWarning.Visible = True
                                                       Exit Sub
                                                   End If
                                                   MultsWarning.Visible = False
                                                   If MultFont Is Nothing Then MultFont = Font
                                                   CellBorderSize = 0
                                                   ' A row holds its label's line of text (Mono draws no text in a label lower than its line).
                                                   RowHeight = Math.Max(8, MultFont.Height + 2)
                                                   CellWidth = RowHeight
                                                   DescWidth = TextRenderer.MeasureText(Strings.Left("WWWWWWWWWWWWWWWWW", AllMultsMaxwidth()), MultFont).Width
                                                   Dim cols As Integer = BandColumns() * ModeColumns() + 1
                                                   Dim top As Integer = LegendLayoutPanel.Bottom + 2
                                                   Dim fit As Integer = CInt(Math.Floor((ClientSize.Height - top - 5) / (RowHeight + CellBorderSize) - TopRowFactor))
                                                   NetTLPRows = Math.Max(1, Math.Min(fit, SortedMults.Length))
                                                   Dim panelCount As Integer = CInt(Math.Ceiling(SortedMults.Length / NetTLPRows))
                                                   Dim left As Integer = 0
                                                   For i As Integer = 0 To panelCount - 1
                                                       Dim t As ExTableLayoutPanel = PanelAt(i)
                                                       t.Font = MultFont
                                                       t.Height = CInt((RowHeight + CellBorderSize) * (NetTLPRows + TopRowFactor)) + 2
                                                       t.Width = DescWidth + (CellWidth + CellBorderSize) * (cols - 1) + CellBorderSize + 2
                                                       t.Left = left
                                                       t.Top = top
                                                       left += t.Width + 5
                                                       SetPanelAttributes(i, t, cols)
                                                       t.Visible = True
                                                   Next
                                                   aPanel = Panels(0)
                                               End Sub)
            Refresh()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>Panel i, made and wired the first time it is needed.</summary>
    Private Function PanelAt(ByVal i As Integer) As ExTableLayoutPanel
        If Panels.Length <= i Then ReDim Preserve Panels(i)
        If Panels(i) Is Nothing Then
            Panels(i) = New ExTableLayoutPanel With {.Name = CStr(i), .CellBorderStyle = TableLayoutPanelCellBorderStyle.None,
                                                    .Padding = New Padding(0), .Margin = New Padding(0), .ContextMenuStrip = MultMenuStrip}
            ToolTip1.SetToolTip(Panels(i), "Right-Click for options")
            AddHandler Panels(i).MouseDown, AddressOf PanelMouseDown
            AddHandler Panels(i).CellPaint, AddressOf ColorMult
            Controls.Add(Panels(i))
        End If
        Return Panels(i)
    End Function

    ''' <summary>
    ''' Rows, columns, header labels (vertical band names) and the multiplier labels of one panel;
    ''' panel n shows SortedMults from n * NetTLPRows on.
    ''' </summary>
    Friend Overridable Sub SetPanelAttributes(ByVal PanelNr As Integer, ByVal aPanel As ExTableLayoutPanel, ByVal cols As Integer)
        Try
            With aPanel
                .SuspendLayout()
                Dim origRows As Integer = .RowCount
                Dim origCols As Integer = .ColumnCount
                .RowCount = Math.Max(origRows, NetTLPRows + 1)
                .ColumnCount = Math.Max(origCols, cols)
                While .ColumnStyles.Count < .ColumnCount
                    .ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, CellWidth))
                End While
                While .RowStyles.Count < .RowCount
                    .RowStyles.Add(New RowStyle(SizeType.Absolute, RowHeight))
                End While
                .ColumnStyles(0).Width = DescWidth
                For i As Integer = 1 To .ColumnStyles.Count - 1
                    .ColumnStyles(i).Width = If(i < cols, CellWidth, 0)
                Next
                .RowStyles(0).Height = CInt(RowHeight * TopRowFactor)
                For r As Integer = 1 To .RowStyles.Count - 1
                    .RowStyles(r).Height = If(r <= NetTLPRows, RowHeight, 0)
                Next
                ' header: one vertical band label per band and mode column
                For i As Integer = 1 To cols - 1
                    Dim hdr As Control = .Controls(.Name & "-Hdr" & CStr(i))
                    If hdr Is Nothing Then
                        hdr = New VerticalLabel With {.Name = aPanel.Name & "-Hdr" & CStr(i), .AutoSize = False, .Dock = DockStyle.Fill,
                                                      .Padding = New Padding(0), .Margin = New Padding(0)}
                        .Controls.Add(hdr, i, 0)
                    End If
                    hdr.Font = MultFont
                    hdr.Text = If(BandLabels.Count > 0, BandLabels((i - 1) Mod BandLabels.Count), "")
                    SetColumnHeaderColor(hdr, (i - 1) \ BandColumns())
                Next
                ' one label per row for the multiplier
                For r As Integer = 1 To .RowCount - 1
                    Dim l As Label = CType(.Controls(.Name & "-Desc" & CStr(r)), Label)
                    If l Is Nothing Then
                        l = New Label With {.Name = aPanel.Name & "-Desc" & CStr(r), .TextAlign = ContentAlignment.MiddleRight, .AutoSize = False,
                                            .Dock = DockStyle.Fill, .Padding = New Padding(0), .Margin = New Padding(0), .ContextMenuStrip = MultMenuStrip}
                        AddHandler l.MouseUp, AddressOf LabelMouseUp
                        .Controls.Add(l, 0, r)
                    End If
                    Dim idx As Integer = PanelNr * NetTLPRows + r - 1
                    l.Font = MultFont
                    l.ForeColor = If(Appstyler IsNot Nothing, Appstyler.QColor, ForeColor)
                    If r <= NetTLPRows AndAlso idx < SortedMults.Length Then
                        l.Text = SortedMults(idx)
                        SetTooltip(l)
                    Else
                        l.Text = ""
                    End If
                Next
                .ResumeLayout()
            End With
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>Header colour of a mode group: CW, phone, RTTY/digital.</summary>
    Friend Sub SetColumnHeaderColor(ByVal hdr As Control, ByVal ModeIndex As Integer)
        If hdr Is Nothing OrElse Appstyler Is Nothing Then Exit Sub
        Dim group As String = If(ModeIndex >= 0 AndAlso ModeIndex < ModeGroups.Count, ModeGroups(ModeIndex), "")
        Select Case group
            Case "CW"
                hdr.ForeColor = Appstyler.CWColor
            Case "PH"
                hdr.ForeColor = Appstyler.SSBColor
            Case "RY", "DG"
                hdr.ForeColor = Appstyler.DigiColor
            Case Else
                hdr.ForeColor = ForeColor
        End Select
    End Sub

    ''' <summary>Fills a band cell in the colour of its state and draws its border.</summary>
    Friend Overridable Sub ColorMult(ByVal sender As Object, ByVal eventArgs As TableLayoutCellPaintEventArgs)
        Try
            If eventArgs.Column = 0 OrElse eventArgs.Row = 0 Then Exit Sub
            Dim p As ExTableLayoutPanel = CType(sender, ExTableLayoutPanel)
            Dim l As Control = p.Controls(p.Name & "-Desc" & CStr(eventArgs.Row))
            If l Is Nothing OrElse Not Mults.ContainsKey(l.Text) Then Exit Sub
            Dim arr As Array = Mults(l.Text)
            If eventArgs.Column - 1 >= arr.Length Then Exit Sub
            Dim b As Brush = Nothing
            Select Case CInt(arr.GetValue(eventArgs.Column - 1))
                Case 0
                    b = NotYetWorkedBrush
                Case 1
                    b = WorkedBrush
                Case -1
                    b = neededMultBrush
                Case -2
                    b = neededDoubleMultBrush
                Case -10
                    b = expectedMultBrush
            End Select
            If b IsNot Nothing Then eventArgs.Graphics.FillRectangle(b, eventArgs.CellBounds)
            Dim r As Rectangle = eventArgs.CellBounds
            eventArgs.Graphics.DrawRectangle(BorderPen, r.X, r.Y, r.Width - 1, r.Height - 1)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

#End Region

#Region "Mouse and menu"

    ''' <summary>Right click selects the multiplier of the label for the context menu.</summary>
    Friend Sub LabelMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        SelectedMult = CType(sender, Label).Text
    End Sub

    ''' <summary>
    ''' A click on a band cell selects its multiplier; a left click on a spotted cell tunes a
    ''' radio to the spot (in SO2R the radio on the spot's band, else the inactive one).
    ''' </summary>
    Friend Sub PanelMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        Try
            Dim p As ExTableLayoutPanel = CType(sender, ExTableLayoutPanel)
            Dim widths As Integer() = p.GetColumnWidths()
            Dim heights As Integer() = p.GetRowHeights()
            Dim col As Integer = -1, row As Integer = -1, x As Integer = 0, y As Integer = 0
            For i As Integer = 0 To widths.Length - 1
                If e.X >= x AndAlso e.X < x + widths(i) Then col = i
                x += widths(i)
            Next
            For i As Integer = 0 To heights.Length - 1
                If e.Y >= y AndAlso e.Y < y + heights(i) Then row = i
                y += heights(i)
            Next
            If row < 1 Then Exit Sub
            Dim l As Control = p.Controls(p.Name & "-Desc" & CStr(row))
            If l Is Nothing OrElse l.Text.Length = 0 Then Exit Sub
            SelectedMult = l.Text
            If e.Button <> MouseButtons.Left OrElse col < 1 OrElse Not Mults.ContainsKey(SelectedMult) Then Exit Sub
            Dim arr As Array = Mults(SelectedMult)
            If col - 1 >= arr.Length Then Exit Sub
            Dim state As Integer = CInt(arr.GetValue(col - 1))
            If state > -1 OrElse state = -10 Then Exit Sub
            Dim bandIdx As Integer = (col - 1) Mod BandColumns()
            Dim m As PacketSpot = PacketManager.FindMultOnThisBand(MultType, SelectedMult, BandList(bandIdx)(0), Station.ActiveRadio.Mode)
            If m Is Nothing Then m = PacketManager.FindLatestMult(MultType, SelectedMult)
            If m Is Nothing Then
                ShowStatus("Couldn't find mult on this band", False, False, 1, False)
                Exit Sub
            End If
            If IsSO2R Then
                With Station
                    Dim r As RadioInterface = .InActiveRadio
                    If .leftRadio.Band <> .rightRadio.Band Then
                        If BandFor(m.Freq) = .rightRadio.Band Then r = .rightRadio
                        If BandFor(m.Freq) = .leftRadio.Band Then r = .leftRadio
                    End If
                    r.QsyMainReceiver(m, True)
                End With
            Else
                Station.FocusRadio.QsyMainReceiver(m, True)
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub MultMenuStrip_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MultMenuStrip.Opening
        SetContextMenuVisibility()
    End Sub

    ''' <summary>Lists the contacts that count for the selected multiplier.</summary>
    Private Sub ShowCallsWorkedToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ShowCallsWorkedToolStripMenuItem.Click
        Try
            If SelectedMult.Length = 0 OrElse MultType.Length = 0 Then Exit Sub
            Dim text As New System.Text.StringBuilder
            Dim sql As String = "SELECT Call, band, mode from dxlog where " & MultType & " = @mult and " & Station.CurrentContest.ClaimedQSOSQLWhereString() & " order by band, Call"
            Dim parameters As New List(Of SQLiteParameter) From {New SQLiteParameter("@mult", SelectedMult)}
            Using reader As SQLiteDataReader = DXLogDb.ExecuteQuery(sql, parameters)
                While reader.Read()
                    text.AppendLine(CStr(NullsOk(reader(0))) & " " & CStr(NullsOk(reader(1))) & " " & CStr(NullsOk(reader(2))))
                End While
            End Using
            If text.Length = 0 Then text.Append("none")
            aNIMB.Title.Text = "Calls Worked for " & SelectedMult
            aNIMB.AppendText(text.ToString(), ForeColor, True)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>Beam heading from this station to the selected grid square.</summary>
    Private Sub ShowBeamHeadingToGridMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ShowBeamHeadingToGridMenuItem.Click
        Try
            If SelectedMult.Length < 2 Then Exit Sub
            Dim lat As Double = LatFromGrid(SelectedMult)
            Dim lon As Double = LongFromGrid(SelectedMult)
            Dim lat1 As Double = Station.Latitude * Math.PI / 180, lon1 As Double = Station.Longitude * Math.PI / 180
            Dim lat2 As Double = lat * Math.PI / 180, lon2 As Double = lon * Math.PI / 180
            Dim bearing As Double = Math.Atan2(Math.Sin(lon2 - lon1) * Math.Cos(lat2), Math.Cos(lat1) * Math.Sin(lat2) - Math.Sin(lat1) * Math.Cos(lat2) * Math.Cos(lon2 - lon1)) * 180 / Math.PI
            bearing = (bearing + 360) Mod 360
            aNIMB.Title.Text = "Beam Heading"
            aNIMB.AppendText(SelectedMult & ": " & Format(bearing, "0") & "°", ForeColor, True)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub SetGridSqMapCenterToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SetGridSqMapCenterToolStripMenuItem.Click
        If SelectedMult.Length < 4 Then Exit Sub
        GridCenter = Strings.Left(SelectedMult, 4)
        BuildTLPs()
    End Sub

    Private Sub ShowOnlyExpectedMultsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ShowOnlyExpectedMultsToolStripMenuItem.Click
        IsShowOnlyExpectedMults = ShowOnlyExpectedMultsToolStripMenuItem.Checked
        RefreshGrids()
    End Sub

    ''' <summary>Edits the lookup list of expected multipliers and the bands they are expected on.</summary>
    Friend Overridable Sub EditExpectedMultiplierListToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles EditExpectedMultiplierListToolStripMenuItem.Click
        EditALookUpTable("Enter List of Mults and Bands That You Expect to Work", Strings.Left(MultType.ToUpperInvariant(), 9), Strings.Left(MultType, 9), "Comma-delimited band list (blank for all). Use 1.8 & 3.5 for 160/80", " ", True)
        RefreshGrids()
    End Sub

    ''' <summary>The continent boxes of the country window filter its rows.</summary>
    Private Sub ContinentCheckbox_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AllCheckbox.Click, AFCheckbox.Click, ASCheckBox.Click, EUCheckBox.Click, NACheckBox.Click, OCCheckBox.Click, SACheckBox.Click
        If sender Is AllCheckbox Then
            If AllCheckbox.Checked Then
                For Each cb In {AFCheckbox, ASCheckBox, EUCheckBox, NACheckBox, OCCheckBox, SACheckBox}
                    cb.Checked = False
                Next
            End If
        Else
            AllCheckbox.Checked = False
        End If
        ReadLabels()
        ShowMults()
        BuildTLPs()
        ShowCaption()
    End Sub

#End Region

End Class
End Namespace
