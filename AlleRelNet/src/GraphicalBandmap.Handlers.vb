Imports System.Collections.Concurrent
Imports System.Data.SQLite

Namespace AlleRel.Net
''' <summary>
''' The bandmap's start, layout, painting and the handlers of its menus, buttons and timers.
''' Layout: the frequency labels at the left, the tick strip (Panel1) just left of the scale line
''' (Line1), the leader lines (Panel2) right of it, and the call labels beyond; Me paints the
''' frame and arrows (PaintBandMap), Panel1 the ticks (Drawticks) and Panel2 the leaders (ShowCalls).
''' </summary>
Partial Public Class GraphicalBandmap

    ''' <summary>A mode picked on the bandmap is set on the radio even where the band plan implies another.</summary>
    Private IsUsePhoneticModeOverride As Boolean = True
    Private SilentSeconds As Integer

#Region "Members the bandmap's code uses"

    ''' <summary>The number of the radio this bandmap follows (0 before a radio is set).</summary>
    Friend Function RadioNR() As Short
        If BandmapRadio Is Nothing Then Return 0
        Return BandmapRadio.RadioNr
    End Function

    ''' <summary>True when the map is drawn with frequencies rising upward.</summary>
    Private Function IsReverse() As Boolean
        Return IsReverseUpDown
    End Function

    ''' <summary>The frequency the map centres on: the radio's receive frequency.</summary>
    Private Function CurrentDisplayFrequency() As Double
        If BandmapRadio Is Nothing Then Return 0
        Return BandmapRadio.Frequency()
    End Function

    ''' <summary>Radio button i (0-35), or Nothing before the buttons are made.</summary>
    Private Function RadButton(ByVal i As Integer) As Button
        If RadioButtons Is Nothing OrElse i < 0 OrElse i > UBound(RadioButtons) Then Return Nothing
        Return RadioButtons(i)
    End Function

    ''' <summary>
    ''' The 36 radio buttons, four to a row: the four of the designer first, the rest made alike.
    ''' A click runs the button's command as its key (Ctl+Alt+Shift+0-9, A-Z) would.
    ''' </summary>
    Private Sub SetUpRadioButtons()
        ReDim RadioButtons(Maxbuttons - 1)
        Dim designed As Button() = {_RadioButton_0, _RadioButton_1, _RadioButton_2, _RadioButton_3}
        For i As Integer = 0 To Maxbuttons - 1
            Dim b As Button
            If i < designed.Length Then
                b = designed(i)
            Else
                b = New Button With {.AutoSize = True, .Dock = DockStyle.Fill, .Margin = New Padding(0), .FlatStyle = _RadioButton_0.FlatStyle,
                                     .Font = _RadioButton_0.Font, .BackColor = _RadioButton_0.BackColor, .ForeColor = _RadioButton_0.ForeColor,
                                     .Name = "_RadioButton_" & CStr(i)}
                ButtonsPanel.Controls.Add(b, i Mod 4, i \ 4)
            End If
            Dim key As String = btnmap(i)
            AddHandler b.Click, Sub(s, e) RadButton_Click(key)
            RadioButtons(i) = b
        Next
    End Sub

    ''' <summary>True when every opening bracket in aText is closed, in order.</summary>
    Private Shared Function HasBalancedEnclosures(ByVal aText As String, ByVal opening As Char) As Boolean
        Dim closing As Char = If(opening = "("c, ")"c, If(opening = "["c, "]"c, If(opening = "<"c, ">"c, "}"c)))
        Dim depth As Integer = 0
        For Each ch As Char In If(aText, "")
            If ch = opening Then depth += 1
            If ch = closing Then
                depth -= 1
                If depth < 0 Then Return False
            End If
        Next
        Return depth = 0
    End Function

    ''' <summary>The spot a call label shows: its first word at the frequency in its Tag.</summary>
    Private Function GetSelectedPacketSpot(ByVal lbl As Label) As Object
        If lbl Is Nothing OrElse String.IsNullOrEmpty(lbl.Text) OrElse Not IsNumeric(lbl.Tag) Then Return Nothing
        Return PacketManager.FindExactSpot(lbl.Text.Split().First(), CDbl(lbl.Tag))
    End Function

    ''' <summary>The RIT offset is shown only while RIT or XIT is on.</summary>
    Private Sub SetRITVis()
        If BandmapRadio Is Nothing Then Exit Sub
        lbl_RITFrequency.Visible = BandmapRadio.IsRITOn OrElse BandmapRadio.IsXITOn
    End Sub

    ''' <summary>The frequency at a height on the scale.</summary>
    Private Function FrequencyAtY(ByVal y As Integer) As Double
        If StepSize <= 0 Then Return baseFreq
        If IsReverse() Then Return baseFreq + (Line1.Y2 - y) / StepSize
        Return baseFreq + (y - Line1Y1) / StepSize
    End Function

    ''' <summary>
    ''' The coloured strips beside the scale: where on it the CW, SSB and digital sub-bands and
    ''' out-of-band parts lie.
    ''' </summary>
    Private Sub ResizeBandPanels()
        Dim strips As Panel() = {OutofBandPanel, DigiPanel, CWPanel, SSBPanel}
        Dim tops(3) As Integer, bottoms(3) As Integer
        For k As Integer = 0 To 3
            tops(k) = Integer.MaxValue
            bottoms(k) = Integer.MinValue
        Next
        For y As Integer = Line1Y1 To CInt(Line1.Y2)
            Dim f As Double = FrequencyAtY(y)
            Dim k As Integer = If(IsOutOfBand(f), 0, If(IsDigi(f), 1, If(IsCW(f), 2, 3)))
            tops(k) = Math.Min(tops(k), y)
            bottoms(k) = Math.Max(bottoms(k), y)
        Next
        For k As Integer = 0 To 3
            If tops(k) = Integer.MaxValue Then
                strips(k).Visible = False
            Else
                strips(k).SetBounds(Line1X1 - 17, tops(k), 3, bottoms(k) - tops(k) + 1)
                strips(k).Visible = True
                strips(k).SendToBack()
            End If
        Next
    End Sub

#End Region

#Region "Start, layout, close"

    Private Sub GraphicalBandmap_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Try
            Initializing = True
            Appstyler = AppStyles
            ClickIndex = -1
            Callsign = New NorveNix.LabelCollection(Me)
            Freqlbl = New NorveNix.LabelCollection(Me)
            AddFreq(0)
            dictRemoteStationPreviouslyPaintedAtFreq = New ConcurrentDictionary(Of String, Double)
            dictRemoteStationArrowLabel = New ConcurrentDictionary(Of String, Label)
            blackPen = New Pen(Color.Black)
            redPen = New Pen(Color.Red, 2)
            OutOfBandPen = New Pen(Color.Gray)
            CWPen = New Pen(Color.Blue)
            SSBPen = New Pen(Color.Green)
            DigiPen = New Pen(Color.Purple)
            NetworkedStationPen = New Pen(Color.Orange)
            AltColorPen = New Pen(Color.Gray, 3)
            RxColorPen = New Pen(Color.Blue, 3)
            TxColorPen = New Pen(Color.Red, 3)
            aNIMB = New NonIntrusiveMsgBox(Me, 0, 10000, False)
            PaintBandMapTimer = New Timer With {.Interval = Math.Max(1, BandMapPaintTimerVal)}
            DialTrackingTimer = New Timer With {.Interval = 100}
            AddHandler PaintBandMapTimer.Tick, AddressOf PaintBandMapTimer_Tick
            AddHandler DialTrackingTimer.Tick, AddressOf DialTrackingTimer_Tick
            With Station
                AddHandler .ContestChanged, AddressOf stn_ContestChanged
                AddHandler .SpotSelected, AddressOf stn_SpotSelected
                AddHandler .SpotsRefreshed, AddressOf stn_SpotsRefreshed
                AddHandler .StationSpotted, AddressOf stn_StationSpotted
                AddHandler .StationStatusUpdate, AddressOf stn_StationStatusUpdate
                AddHandler .ActiveRadioChanged, AddressOf stn_ActiveRadioChanged
            End With
            ' The right-click menu shows the items of its hidden View item as its own (each taken out
            ' of the View item first: Mono keeps a moved item's old parent and does not draw it).
            For Each item As ToolStripItem In mnu_View.DropDownItems.Cast(Of ToolStripItem).ToArray
                mnu_View.DropDownItems.Remove(item)
                BandmapContextMenu.Items.Add(item)
            Next
            mnu_ReverseUpDown.Checked = IsReverseUpDown
            mnuDisableMouseWheel.Checked = UCase(GetCYRETECSetting("BandmapDisableMouseWheel " & RadioNR(), "False")) = "TRUE"
            StepSize = CLng(Val(GetCYRETECSetting("BandmapStepSize " & RadioNR(), "10")))
            If StepSize < 1 Then StepSize = 10
            Appstyler_ColorsChanged()
            Appstyler_FontsChanged()
            LoadButtons()
            CenterFreq = CurrentDisplayFrequency()
            IsFormLoaded = True
            GraphicalBandmap_Resize(Me, EventArgs.Empty)
            DialTrackingTimer.Enabled = True
            SchedulePaintBandMap()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        Finally
            Initializing = False
        End Try
    End Sub

    Private Sub GraphicalBandmap_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            If PaintBandMapTimer IsNot Nothing Then PaintBandMapTimer.Enabled = False
            If DialTrackingTimer IsNot Nothing Then DialTrackingTimer.Enabled = False
            Dim suffix As String = " " & RadioNR()
            If WindowState = FormWindowState.Normal Then
                SaveFormPosition(Me, suffix)
                SaveFormSize(Me, suffix)
            End If
            SaveFormWindowState(Me, suffix)
            SaveCYRETECSetting("BandmapStepSize " & RadioNR(), StepSize)
            ' A window the user closes stays closed at the next start; one closed with the program opens again.
            If e.CloseReason = CloseReason.UserClosing Then SaveIsWindowOpen(False, Name & suffix)
            With Station
                RemoveHandler .ContestChanged, AddressOf stn_ContestChanged
                RemoveHandler .SpotSelected, AddressOf stn_SpotSelected
                RemoveHandler .SpotsRefreshed, AddressOf stn_SpotsRefreshed
                RemoveHandler .StationSpotted, AddressOf stn_StationSpotted
                RemoveHandler .StationStatusUpdate, AddressOf stn_StationStatusUpdate
                RemoveHandler .ActiveRadioChanged, AddressOf stn_ActiveRadioChanged
            End With
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Lays the scale out for the window size: the frame across the top, the scale line from
    ''' below it to the bottom, the tick and leader strips beside the line.
    ''' </summary>
    Private Sub GraphicalBandmap_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        If Not IsFormLoaded OrElse WindowState = FormWindowState.Minimized Then Exit Sub
        Try
            FrameRadio1.Width = ClientSize.Width
            ' The labels' width that FixFrequencyWidths gives them (an AutoSize label keeps its text's
            ' width whatever width is set, and label 0 has no text yet on the first paint).
            Dim freqWidth As Integer = Math.Max(_FreqLbl_0.Width + 10, If(Freqlbl.Count > 0, Freqlbl(0).Width, 0))
            Line1X1 = freqWidth + 20
            Line1Y1 = FrameRadio1.Top + FrameRadio1.Height + 10
            Line1.X1 = Line1X1
            Line1.X2 = Line1X1
            Line1.Y1 = Line1Y1
            Line1.Y2 = Math.Max(Line1Y1 + 20, ClientSize.Height - 10)
            Panel1.SetBounds(Line1X1 - 13, Line1Y1, 13, Line1.Y2 - Line1Y1)
            Panel2.SetBounds(Line1X1 + 1, Line1Y1, 23, Line1.Y2 - Line1Y1)
            ScrollLock.Left = ClientSize.Width - ScrollLock.Width
            SetStepSize(StepSize)
            ComputeBaseFreq()
            ResizeBandPanels()
            ForceTicks = True
            ' Invalidate, not Refresh: PaintBandMap calls this on a band change before it
            ' notes the band, so a paint here and now would call it again without end.
            Invalidate()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub GraphicalBandmap_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles Me.Paint
        ' PaintBandMap redraws the window when it ends and clears AlreadyPainting after that,
        ' so the paint that redraw asks for is skipped here.
        If Not IsFormLoaded OrElse AlreadyPainting Then Exit Sub
        AlreadyPainting = True
        PaintBandMap(e)
    End Sub

    Private Sub Panel1_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles Panel1.Paint
        If Not IsFormLoaded OrElse BandmapRadio Is Nothing OrElse StepSize <= 0 Then Exit Sub
        Drawticks(CShort(Math.Min(StepSize, Short.MaxValue)), e.Graphics)
        ForceTicks = False
    End Sub

    Private Sub Panel2_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles Panel2.Paint
        If Not IsFormLoaded OrElse BandmapRadio Is Nothing OrElse ClickIndex >= 0 Then Exit Sub
        ShowCalls(baseFreq, MaxFreq, e.Graphics)
    End Sub

    Private Sub Appstyler_ColorsChanged() Handles Appstyler.ColorsChanged
        If Appstyler Is Nothing Then Exit Sub
        BackColor = Appstyler.FormBackColor
        ForeColor = Appstyler.FormForeColor
        blackPen.Color = ForeColor
        OutOfBandPen.Color = Appstyler.OutOfBandColor
        CWPen.Color = Appstyler.CWColor
        SSBPen.Color = Appstyler.SSBColor
        DigiPen.Color = Appstyler.DigiColor
        NetworkedStationPen.Color = Appstyler.InfoColor
        AltColorPen.Color = Appstyler.HighlightColor
        TxColorPen.Color = Appstyler.XmitColor
        ' The sub-band strips and the labels on them take a tint of the sub-band's colour.
        CWPanel.BackColor = Tint(Appstyler.CWColor)
        SSBPanel.BackColor = Tint(Appstyler.SSBColor)
        DigiPanel.BackColor = Tint(Appstyler.DigiColor)
        OutofBandPanel.BackColor = Tint(Appstyler.OutOfBandColor)
        For Each l As Label In Callsign
            l.BackColor = BackColor
        Next
        FrameRadio1.BackColor = Color.Empty
        If BandmapRadio IsNot Nothing Then ChangeBackgrounds()
        SchedulePaintBandMap()
    End Sub

    ''' <summary>A quarter of c over the form's back colour.</summary>
    Private Function Tint(ByVal c As Color) As Color
        Return Color.FromArgb((c.R + 3 * BackColor.R) \ 4, (c.G + 3 * BackColor.G) \ 4, (c.B + 3 * BackColor.B) \ 4)
    End Function

    Private Sub Appstyler_FontsChanged() Handles Appstyler.FontsChanged
        If Appstyler Is Nothing Then Exit Sub
        AdjustedSmallFont = Appstyler.AdjustedFont(Name, Appstyler.SmallFont)
        AdjustedBoldFont = Appstyler.CreateOrGetFont(AdjustedSmallFont, FontStyle.Bold)
        FontSizer.Visible = IsShowFontSizers
        FontSizer.Value = Math.Max(FontSizer.Minimum, Math.Min(FontSizer.Maximum, Appstyler.GetFontSizeAdjustment(Name)))
        _Callsign_0.Font = AdjustedSmallFont
        _FreqLbl_0.Font = AdjustedSmallFont
        For Each l As Label In Callsign
            l.Font = AdjustedSmallFont
        Next
        For Each l As Label In Freqlbl
            l.Font = AdjustedSmallFont
        Next
        If IsFormLoaded AndAlso BandmapRadio IsNot Nothing Then
            FixFrequencyWidths()
            GraphicalBandmap_Resize(Me, EventArgs.Empty)
        End If
    End Sub

#End Region

#Region "Context menus"

    Private Sub BandmapContextMenu_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles BandmapContextMenu.Opening
        ' The spot items apply only when the menu opens over a call label (ClickIndex set by its right click).
        Dim onSpot As Boolean = ClickIndex >= 0 AndAlso ClickIndex < Callsign.Count
        For Each item As ToolStripMenuItem In {mnu_ViewRemove, mnu_ViewShowLast10, mnu_ViewShowBuckPacket, mnu_ViewShowStation,
                                              mnu_ViewShowSunriseSunset, mnu_TurnRotor, mnu_ShowHistory}
            item.Enabled = onSpot
        Next
        If Not onSpot Then
            mnu_BlacklistSpot.Enabled = False
            mnu_BlacklistSpotter.Enabled = False
        End If
        RightClickTimer.Enabled = False
    End Sub

    Private Sub BandmapContextMenu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BandmapContextMenu.Click
        IsMenuItemInProgress = True
    End Sub

    ''' <summary>
    ''' The chosen item runs after the menu closes; the timer then lets the map move again.
    ''' </summary>
    Private Sub BandmapContextMenu_Closing(ByVal sender As Object, ByVal e As ToolStripDropDownClosingEventArgs) Handles BandmapContextMenu.Closing
        RightClickTimer.Enabled = True
    End Sub

    Private Sub RightClickTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles RightClickTimer.Tick
        RightClickTimer.Enabled = False
        If ClickIndex >= 0 AndAlso ClickIndex < Callsign.Count Then Callsign(ClickIndex).Font = AdjustedSmallFont
        ClickIndex = -1
        IsMenuItemInProgress = False
        SchedulePaintBandMap()
    End Sub

    ''' <summary>The band-plan row (BandIndexFor) of the frequency label the menu opened on, and its frequency.</summary>
    Private Function ClickedScaleFrequency(ByRef row As Integer) As Double
        Dim src As Control = FrequencyContextMenu.SourceControl
        If src Is Nothing OrElse Not IsNumeric(src.Text) Then Return 0
        Dim f As Double = Val(src.Text)
        row = BandIndexFor(f)
        Return f
    End Function

    Private Sub FrequencyContextMenu_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles FrequencyContextMenu.Opening
        Dim row As Integer
        Dim f As Double = ClickedScaleFrequency(row)
        If f = 0 OrElse row <= 0 Then
            e.Cancel = True
            Exit Sub
        End If
        For Each item As ToolStripItem In FrequencyContextMenu.Items
            If TypeOf item Is ToolStripMenuItem Then item.Text = Split(item.Text, " at ")(0) & " at " & Format(f, "0")
        Next
        RemoveDigiSubband.Enabled = DigiBands(row, 1) > 0
    End Sub

    ''' <summary>
    ''' Moves a sub-band edge of this band to the frequency clicked and stores the band plan.
    ''' </summary>
    Private Sub FrequencyContextMenu_ItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs) Handles FrequencyContextMenu.ItemClicked
        Try
            Dim row As Integer
            Dim f As Double = ClickedScaleFrequency(row)
            If f = 0 OrElse row <= 0 Then Exit Sub
            If e.ClickedItem Is SetCWTop Then
                CWBands(row, 1) = f
                SaveCWBands()
            ElseIf e.ClickedItem Is SetDigiBottom Then
                DigiBands(row, 0) = f
                If DigiBands(row, 1) < f Then DigiBands(row, 1) = f
                SaveDigiBands()
            ElseIf e.ClickedItem Is SetDigiTop Then
                DigiBands(row, 1) = f
                If DigiBands(row, 0) = 0 OrElse DigiBands(row, 0) > f Then DigiBands(row, 0) = f
                SaveDigiBands()
            ElseIf e.ClickedItem Is RemoveDigiSubband Then
                DigiBands(row, 0) = 0
                DigiBands(row, 1) = 0
                SaveDigiBands()
            ElseIf e.ClickedItem Is SetSSBTop Then
                SSBBands(row, 1) = f
                AdminDb.LookupTable.DeleteByType("SSBBANDS")
                For i As Integer = 1 To 27
                    AdminDb.LookupTable.InsertInto("SSBBANDS", CStr(SSBBands(i, 0)), CStr(SSBBands(i, 1)))
                Next
            Else
                Exit Sub
            End If
            ForceTicks = True
            ResizeBandPanels()
            Refresh()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub mnu_CWNarrow_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_CWNarrow.Click
        RadioCodes.SetCWNarrow(RadioNR())
    End Sub

    Private Sub mnu_CWWide_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_CWWide.Click
        RadioCodes.SetCWWide(RadioNR())
    End Sub

    Private Sub mnu_DigiNarrow_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_DigiNarrow.Click
        RadioCodes.SetDigiNarrow(RadioNR())
    End Sub

    Private Sub mnu_DigiWide_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_DigiWide.Click
        RadioCodes.SetDigiWide(RadioNR())
    End Sub

    Private Sub mnu_BringToForeground_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_BringToForeground.Click
        mnu_BringToForeground.Checked = Not mnu_BringToForeground.Checked
        SaveCYRETECSetting("BringToForeground " & RadioNR(), mnu_BringToForeground.Checked)
    End Sub

    Private Sub mnuDisableMouseWheel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuDisableMouseWheel.Click
        mnuDisableMouseWheel.Checked = Not mnuDisableMouseWheel.Checked
        SaveCYRETECSetting("BandmapDisableMouseWheel " & RadioNR(), mnuDisableMouseWheel.Checked)
    End Sub

    ''' <summary>The wheel moves the view along the band (one kHz a notch) unless switched off.</summary>
    Private Sub GraphicalBandmap_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseWheel
        If mnuDisableMouseWheel.Checked OrElse BandmapRadio Is Nothing Then Exit Sub
        Dim notches As Integer = e.Delta \ 120
        If notches = 0 Then Exit Sub
        ScrollLock.Text = "🔒"
        CenterFreq += If(IsReverse(), notches, -notches)
        Refresh()
    End Sub

    Private Sub mnu_ShowHistory_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_ShowHistory.Click
        If ClickIndex < 0 OrElse ClickIndex >= Callsign.Count Then Exit Sub
        ShowSpotHistory(FirstToken(Callsign(ClickIndex).Text, " "))
    End Sub

    Private Sub mnu_ShowMyCallHistory_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_ShowMyCallHistory.Click
        ShowSpotHistory(Station.MyCall)
    End Sub

    ''' <summary>The last spots of a call from the spot database, newest first, in the message box.</summary>
    Private Sub ShowSpotHistory(ByVal aCall As String)
        Try
            If String.IsNullOrEmpty(aCall) Then Exit Sub
            Dim text As New System.Text.StringBuilder
            Dim sql As String = "SELECT TS, Freq, Spotter, Comment from PacketSpots where Call = @call order by TS desc limit 50"
            Using reader As SQLiteDataReader = PacketDb.ExecuteQuery(sql, New List(Of SQLiteParameter) From {New SQLiteParameter("@call", aCall)})
                While reader.Read()
                    text.AppendLine(NullsOk(reader(0)) & "  " & Format(Val(NullsOk(reader(1))), "0.0") & "  " & NullsOk(reader(2)) & "  " & NullsOk(reader(3)))
                End While
            End Using
            If text.Length = 0 Then text.Append("No spots of " & aCall)
            aNIMB.Title.Text = "Spots of " & aCall
            aNIMB.AppendText(text.ToString(), ForeColorFor(AppStyles.GridAlternateColor), True)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

#End Region

#Region "Frame, buttons, timers"

    Private Sub FrameRadio1_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles FrameRadio1.MouseDown
        If BandmapRadio Is Nothing Then Exit Sub
        FrameRadio1_Click()
        Station.FocusWindowNr = BandmapRadio.RadioNr
        SetFocusMain(True)
    End Sub

    Private Sub ResetRadioButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ResetRadioButton.Click
        ResetRadioButton.Visible = False
        CountdownLabel.Visible = False
        SilentSeconds = 0
        mnu_ResetRadios_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Once a second: while the radio answers nothing, the reset button shows with the seconds of
    ''' silence counted beside it.
    ''' </summary>
    Private Sub ResetRadioButtonTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles ResetRadioButtonTimer.Tick
        If Not IsFormLoaded OrElse BandmapRadio Is Nothing Then Exit Sub
        If BandmapRadio.IsDead() AndAlso BandmapRadio.RadioType <> RadioInterface.ManufacturerType.None Then
            SilentSeconds += 1
            CountdownLabel.Text = CStr(SilentSeconds)
            CountdownLabel.Visible = True
            ResetRadioButton.Visible = True
            ResetRadioButton.BringToFront()
        Else
            SilentSeconds = 0
            ResetRadioButton.Visible = False
        End If
    End Sub

    ''' <summary>Locks the view where it is, or lets it follow the radio's dial again.</summary>
    Private Sub ScrollLock_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ScrollLock.Click
        If ScrollLock.Text = "🔓" Then
            ScrollLock.Text = "🔒"
        Else
            ScrollLock.Text = "🔓"
            CenterFreq = CurrentDisplayFrequency()
        End If
        Refresh()
        SetFocusMain(True)
    End Sub

    ''' <summary>Up zooms in, down zooms out; the box then returns to 0.</summary>
    Private Sub ZoomUpDown_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ZoomUpDown.ValueChanged
        Static busy As Boolean
        If busy OrElse ZoomUpDown.Value = 0 Then Exit Sub
        busy = True
        Try
            If ZoomUpDown.Value > 0 Then ZoomIn() Else ZoomOut()
            ZoomUpDown.Value = 0
        Finally
            busy = False
        End Try
    End Sub

#End Region

End Class
End Namespace
