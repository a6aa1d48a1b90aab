' Handles the bandmap form's clicks, buttons and menu items, and repaints its frequency scale. A
' click on a callsign label can QSY the bandmap radio, delete that spot, or set up the context
' menu for it. Buttons send cluster commands, jump between the CQ frequency and the last search
' frequency, or cycle through radio command sets. PaintBandMap and PaintBandMapReverse share the
' fields lastfreq, LastStepSize, baseFreq and MaxFreq. Each works out the visible range from
' CenterFreq, StepSize and the form height, keeps it inside the band, and invalidates the scale
' only when something changed. Both paint passes run between BeginUpdate and EndUpdate and clear
' AlreadyPainting when they finish.
Option Explicit On
Imports AlleRel.Net.AlleRelCommon
Imports NorveNix
Imports System.Threading
Imports Microsoft.VisualBasic.PowerPacks.ShapeContainer

Namespace AlleRel.Net
Partial Public Class GraphicalBandmap
    Inherits CYRETECBaseForm

    ''' <summary>
    ''' IsResetRadios is set before the prompt, so it is set even when the user cancels. Val gives 0
    ''' for blank, cancelled or non-numeric input, and that leaves the timeout unchanged. Otherwise
    ''' the value is saved, spots older than the new limit are purged, and an open TelnetClient
    ''' window is told the new timeout.
    ''' </summary>
    Public Sub mnu_PacketSpotTimeout_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_PacketSpotTimeout.Click
        IsResetRadios = True
        Dim ReturnValue As String = InputBox("Enter packet spot timeout in minutes", "Packet Spot Timeout", MaxSpotAge.ToString)
        If Val(ReturnValue) = 0 Then Exit Sub
        ' Keeps the value between 1 and 14,400,000 minutes. For example, "-5" becomes 1, "90"
        ' stays 90 and "2e7" becomes 14400000. Because of this cap, the CInt on the next lines
        ' cannot overflow.
        MaxSpotAge = CLng(Math.Max(Math.Min(Val(ReturnValue), 14400000.0), 1))
        SaveCYRETECSetting("Packet Timeout", MaxSpotAge)
        PacketManager.DeleteOldSpots(CInt(MaxSpotAge), False)
        SetFocusMain(True)
        Dim f As TelnetClient = Nothing
        If SharedLib.TryGetFormIfOpen(f) Then f.SetPacketTimeout()
        SetFocusMain(True)
    End Sub


    ''' <summary>
    ''' Wired to Click, so the check mark is flipped by hand here. An Interval of 1 ms makes the
    ''' paint timer fire almost at once, so the new direction shows without waiting for the normal
    ''' period.
    ''' </summary>
    Public Sub mnu_ReverseUpDown_CheckedChanged(eventSender As Object, eventArgs As EventArgs) Handles mnu_ReverseUpDown.Click
        mnu_ReverseUpDown.Checked = Not mnu_ReverseUpDown.Checked
        IsReverseUpDown = mnu_ReverseUpDown.Checked
        PaintBandMapTimer.Interval = 1
        Refresh()
        SetFocusMain(True)
    End Sub

    ''' <summary>
    ''' The label index is read from the label's Name with Val, so names must start with the digits
    ''' of their index. IsWayLeft is true when Shift is held outside SO1V mode, and it makes a left
    ''' click QSY without taking over the active radio or focus.
    ''' </summary>
    Private Sub CallClicked(eventSender As Object, eventArgs As MouseEventArgs)
        Dim Index As Short = CShort(Val(eventSender.name))
        Dim isLeft As Short = CShort(eventArgs.Button \ &H100000)
        Dim IsWayLeft As Boolean = My.Computer.Keyboard.ShiftKeyDown And Not (IsSO1V)

        Try
            Select Case eventArgs.Button
                Case MouseButtons.Left  ' Left Button
                    ' QSY is refused while sending if the bandmap radio is active or uses the old
                    ' ICOM RIT interface. A Shift-click skips this check.
                    If Not IsWayLeft AndAlso IsSending AndAlso (BandmapRadio.IsActive Or BandmapRadio.RadioInterfaceType = RadioInterface.RadioInterfaceTypes.ICOMOldRIT) Then
                        ShowStatus("Can't QSY while sending", True, True, BandmapRadio.RadioNr, False)
                        Exit Sub
                    End If

                    ' Forces and schedules a repaint before the QSY, so the scale follows the new
                    ' frequency.
                    ForcePaintBandmap = True
                    SchedulePaintBandMap()
                    QsyMainReceiver(Index)

                    If IsWayLeft Then Exit Sub

                    BandmapRadio.MakeActiveRadio()
                    Station.FocusWindowNr = BandmapRadio.RadioNr
                    SetFocusMain(True)

                    ' Gets the spot behind the clicked label. When there is none and the tooltip
                    ' starts with "Computer: ", the label stands for another station. The text
                    ' before the first space becomes TalkStn and a talk session opens.
                    SelectedPacketSpot = CType(GetSelectedPacketSpot(Callsign(Index)), PacketSpot)

                    If SelectedPacketSpot Is Nothing Then
                        Dim lbl1 As Label = CType(eventSender, System.Windows.Forms.Label)

                        If ToolTip1.GetToolTip(CType(lbl1, Control)).IndexOf("Computer: ") = 0 Then
                            Dim i As Integer = lbl1.Text.IndexOf(" ")
                            TalkStn = lbl1.Text.Substring(0, i)
                            TalkToAnotherStation()
                        End If
                    End If

                Case MouseButtons.Middle  ' Middle Button
                    ' The spot is matched by the first word of the label text and the frequency
                    ' kept in the label's Tag. After the spot is deleted, a spot check at the
                    ' focus radio's frequency is raised so other windows catch up.
                    Dim spot As PacketSpot = PacketManager.FindExactSpot(Callsign(Index).Text.Split().First(), CDbl(Callsign(Index).Tag))

                    SetFocusMain(True)

                    If spot Is Nothing Then
                        Exit Sub
                    End If

                    PacketManager.DeleteExactSpot(spot.CallSign, spot.Freq)
                    Station.RaiseCheckForSpotAtFrequency(Station.FocusRadio.Frequency, Station.FocusWindowNr, False, True)

                Case MouseButtons.Right  ' Right Button
                    ' While ClickIndex is 0 or more, both paint routines return at once, which
                    ' freezes the labels while the context menu is open. The italic and underline
                    ' mark the label that the menu acts on.
                    ClickIndex = Index
                    Callsign(Index).Font = AppStyles.CreateOrGetFont(Callsign(Index).Font, FontStyle.Italic Or FontStyle.Underline)
                    ' The menu's spot items (Remove, Blacklist, Show) act on the spot clicked.
                    SelectedPacketSpot = CType(GetSelectedPacketSpot(Callsign(Index)), PacketSpot)

                    mnu_ViewRemove.Enabled = True
                    mnu_ViewShowLast10.Enabled = True
                    mnu_ViewShowBuckPacket.Enabled = True
                    mnu_ViewShowStation.Enabled = True
                    mnu_ViewShowSunriseSunset.Enabled = True
                    mnu_ViewShowBuckPacket.Enabled = True

                    mnu_BlacklistSpot.Text = "Blacklist callsign " & FirstToken(Callsign(Index).Text, " ")
                    mnu_BlacklistSpot.Enabled = SpottingFilter.IsBlacklistSpots

                    mnu_BlacklistSpotter.Text = "Blacklist all spots from " & CurrentSpotter()
                    mnu_BlacklistSpotter.Enabled = SpottingFilter.IsBlacklistSpotters

                    IsMenuItemInProgress = False

            End Select
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' When the bandmap belongs to radio 2, the SO2R window is forced first. Then the spot at that
    ''' radio is selected and preloaded.
    ''' </summary>
    Private Sub CallDoubleClicked(eventSender As Object, eventArgs As EventArgs)
        Dim Index As Short = CShort(Val(eventSender.name))
        If BandmapRadio.RadioNr = 2 Then
            ForcedSO2RWindow()
        End If

        Station.RaiseSelectSpotAndPreload(BandmapRadio.RadioNr)

        SetFocusMain(True)
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Mouse movement only asks for a slow repaint, and only while the paint timer is running.
    ''' </summary>
    Private Sub CallMouseMove(eventSender As Object, eventArgs As EventArgs)

        If PaintBandMapTimer.Enabled = False Then Exit Sub

        SchedulePaintBandMapSlow()
    End Sub

    Private Sub FrameRadio1_Click()
        BandmapRadio.MakeActiveRadio()
    End Sub

    ''' <summary>
    ''' Does something only when the TelnetClient window is open and a spot is selected. It asks for
    ''' sunrise and sunset for the spot's country prefix, if there is one, then sends a show-DX
    ''' request in that cluster's syntax. Go gets "SHOW DX n", DXSpider gets "sh/dx/n" plus the
    ''' radio's DXSpider string, and any other cluster gets "sh/dx/n" plus the meter band. The
    ''' Finally restores focus even on the early exits.
    ''' </summary>
    Private Sub GetSpots_Click(eventSender As Object, eventArgs As EventArgs) Handles GetSpots.Click
        Try
            Dim f As TelnetClient = Nothing

            If SharedLib.TryGetFormIfOpen(f) Then
                If f Is Nothing Then Exit Sub
                If SelectedPacketSpot Is Nothing Then Exit Sub

                If SelectedPacketSpot.CountryPrefix IsNot Nothing AndAlso SelectedPacketSpot.CountryPrefix <> "" Then
                    f.Output("sh/sun " & SelectedPacketSpot.CountryPrefix, True)
                End If

                If f.ThisCluster = TelnetClient.ClusterType.Go Then
                    f.Output("SHOW DX " & CStr(DefaultNrSpots), True)

                ElseIf IsDXSpider Then
                    f.Output("sh/dx/" & CStr(DefaultNrSpots) & " " & BandmapRadio.DXSpiderString, True)

                Else
                    f.Output("sh/dx/" & CStr(DefaultNrSpots) & " " & CStr(MeterBandFor(BandmapRadio.Frequency)), True)
                End If
            End If

        Catch ex As Exception
            HandleError(ex, "", "", "")
        Finally
            SetFocusMain(True)
        End Try
    End Sub


    ''' <summary>
    ''' Toggles between CQ and search. A positive CQ frequency from PacketManager refreshes
    ''' LastCQFrequency. Away from the CQ frequency, the radio goes to the "CQ-Frequency" spot on
    ''' this band.
    ''' </summary>
    Private Sub GoCQFrequency_Click(eventSender As Object, eventArgs As EventArgs) Handles GoCQFrequency.Click
        Dim spot As PacketSpot = Nothing
        Dim NewFreq As Double

        Try
            NewFreq = PacketManager.CQFrequencyFor(BandmapRadio.Frequency, ModeClass.ContactMode(RadioNR, -1))
            If NewFreq > 0 Then LastCQFrequency = NewFreq

            ' When the radio is already within 1 of the CQ frequency, a selected spot in
            ' AvailableMultsAndQs on another frequency comes first. Without one, the radio returns
            ' to the entry window's LastChangedRadioFreq, unless that is 0.
            If IsNear(BandmapRadio.Frequency, LastCQFrequency, 1) Then
                If IsLoaded("AvailableMultsAndQs") Then
                    spot = CType(WindowNamed("AvailableMultsAndQs"), AvailableMultsAndQs).GrabSelectedMultListSpot()
                End If

                If Not IsNotObject(spot) AndAlso spot.Freq <> LastCQFrequency Then
                    BandmapRadio.QsyMainReceiver(spot, True)

                    Exit Sub

                ElseIf Station.EntryWindowFor(RadioNR).LastChangedRadioFreq = 0 Then
                    Exit Sub
                End If


                BandmapRadio.SetFrequency(Station.EntryWindowFor(RadioNR).LastChangedRadioFreq, True, False, False, True)

            Else
                If LastCQFrequency = 0 Then Exit Sub

                spot = PacketManager.FindspotOnThisBand("CQ-Frequency", BandmapRadio.Frequency, ModeClass.ContactMode(RadioNR, -1))

                If TypeName(spot) = "PacketSpot" Then
                    BandmapRadio.QsyMainReceiver(spot, True)
                End If
            End If

        Catch ex As Exception
            HandleError(ex, "", "", "")
        Finally
            SetFocusMain(True)
        End Try
    End Sub

    ''' <summary>
    ''' LastSearchFrequency is static, so it keeps the last frequency seen away from the CQ
    ''' frequency between calls. While on the CQ frequency, the button offers to go back there and
    ''' shows the callsign of the best spot found at it. "S&amp;&amp;P" shows as "S&amp;P", because
    ''' a single &amp; marks a mnemonic.
    ''' </summary>
    Private Sub SetGoCQFrequencyLabel()
        Static LastSearchFrequency As Double

        If IsNear(PacketManager.CQFrequencyFor(BandmapRadio.Frequency, ModeClass.ContactMode(RadioNR, -1)), BandmapRadio.Frequency, 1) Then
            Dim ps As PacketSpot = PacketManager.TryFindBestSpotAtFrequency(LastSearchFrequency, False)
            If ps Is Nothing Then
                GoCQFrequency.Text = "S&&P"
            Else
                GoCQFrequency.Text = ps.CallSign
            End If

        Else
            LastSearchFrequency = BandmapRadio.Frequency()

            GoCQFrequency.Text = "CQ"
        End If

        ' Puts the button 2 pixels to the right of the bandwidth button on every call.
        GoCQFrequency.Left = btn_Bandwidth.Left + btn_Bandwidth.Width + 2

    End Sub

    ''' <summary>
    ''' Clicking the main frequency toggles split and makes this radio active. Clicking the split
    ''' frequency only turns split off.
    ''' </summary>
    Private Sub lbl_Frequency_Click(eventSender As Object, eventArgs As EventArgs) Handles lbl_Frequency.Click
        BandmapRadio.SetSplit(Not BandmapRadio.IsSplit)
        BandmapRadio.MakeActiveRadio()
    End Sub

    Private Sub lbl_SplitFrequency_Click(eventSender As Object, eventArgs As EventArgs) Handles lbl_SplitFrequency.Click
        BandmapRadio.SetSplit(False)
    End Sub


    ''' <summary>
    ''' Holds 129 caption lists, indexes 0 to 128, one per button. Each list is split on "|" and
    ''' lines up position by position with the command sets in that button's Tag.
    ''' </summary>
    Private Shared RadButtonLabels(128) As String
    ''' <summary>
    ''' The button number comes from the last character of sender.ToString(). Digits are used as
    ''' they are, and letters map through Asc - 55, so "A" gives 10 and "B" gives 11. RadButtonState
    ''' remembers each button's current command set, and ActiveRadButtonNr remembers which button is
    ''' highlighted.
    ''' </summary>
    Public Sub RadButton_Click(ByVal sender As Object)
        Static RadButtonState(128) As String                 'the current command set of each button
        Static ActiveRadButtonNr As Short = -1               'the (one and only) pressable button

        Dim ButtonNr As Integer
        Dim ButtonChar As String, i As Integer

        Try
            ButtonChar = Microsoft.VisualBasic.Right(sender.ToString(), 1)
            If ButtonChar >= "A" Then
                ButtonNr = Asc(ButtonChar) - 55
            Else
                ButtonNr = CInt(ButtonChar)
            End If

            If Len(RadButton(ButtonNr).Tag) = 0 Then Exit Sub   'you can use this to disable buttons.

            Dim NewCaptions() As String
            Dim CommandSets() As String 'Tag
            Dim j As Short
            Dim NewIndex As Short
            Dim ModeString As String
            Dim Command As String
            '
            CommandSets = Split(RadButton(ButtonNr).Tag.ToString(), "|", -1, CompareMethod.Text)
            NewCaptions = Split(RadButtonLabels(ButtonNr), "|", -1, CompareMethod.Text)

            ' Moves the button to its next command set. With Tag "CW|USB|LSB" and state "USB", the
            ' match is at j=1, so the state becomes "LSB" and NewIndex 2. On the next click j=2 is
            ' the last entry, so the state wraps to "CW" and NewIndex stays 0. A state not in the
            ' list also resets to the first entry with caption 0.
            NewIndex = 0
            For j = 0 To CShort(UBound(CommandSets))
                If CommandSets(j) = RadButtonState(ButtonNr) Then
                    'our current state was found at index j, so now we are going to make the button show state at index j + 1 (if any)
                    If j = UBound(CommandSets) Then
                        'this was already the last label, wraparound to start
                        RadButtonState(ButtonNr) = CommandSets(0)
                    Else
                        RadButtonState(ButtonNr) = CommandSets(j + 1)
                        NewIndex = CShort(j + 1)
                    End If
                    Exit For
                ElseIf j = UBound(CommandSets) Then
                    'Our current state was not found, so set the state back to the first state in the list.
                    RadButtonState(ButtonNr) = CommandSets(0)
                End If
            Next

            ' The caption changes only when a caption exists at that position, so a short caption
            ' list leaves the old text.
            If NewIndex <= UBound(NewCaptions) Then
                RadButton(ButtonNr).Text = NewCaptions(NewIndex)
            End If

            ' Only one button is highlighted: the previous one goes back to the GetSpots colour
            ' before this one takes the form colour.
            If ActiveRadButtonNr >= 0 Then
                RadButton(ActiveRadButtonNr).BackColor = GetSpots.BackColor
            End If

            RadButton(ButtonNr).BackColor = AppStyler.FormBackColor
            ActiveRadButtonNr = CShort(ButtonNr)

            ModeString = RadButtonState(ButtonNr)

            ' A {SPOTME} token posts a self-spot and is then removed, ignoring case. What is left
            ' is run as a radio command through this radio's entry window.
            i = (InStr(1, ModeString, "{SPOTME}", CompareMethod.Text))
            If i > 0 Then
                SpotMe(True)
                ModeString = Replace(ModeString, "{SPOTME}", "", 1, -1, CompareMethod.Text)
            End If

            Command = ModeString
            Station.EntryWindowFor(BandmapRadio.RadioNr).DoRadioCommand(Command)

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub
    ''' <summary>
    ''' When reverse mode is on, the work goes to PaintBandMapReverse. The statics here belong to
    ''' this routine only, while lastfreq and LastStepSize are shared with the reverse routine.
    ''' </summary>
    Public Sub PaintBandMap(ByVal e As System.Windows.Forms.PaintEventArgs)
        Static LastBaseFreq As Double
        Static LastBand As Double = 0

        If IsReverse() Then
            PaintBandMapReverse(e)
            Exit Sub
        End If

        ' Redraw is turned off before the Try. The Exit Subs inside the Try still run the Finally,
        ' so EndUpdate and the AlreadyPainting reset always follow.
        BeginUpdate(Me)

        Try
            Me.SuspendLayout()

            ' Returns early while a context menu holds ClickIndex, when BandmapRadio is not a
            ' RadioInterface, or when CenterFreq is above the band top.
            If ClickIndex >= 0 Then Exit Sub
            If TypeName(BandmapRadio) <> "RadioInterface" Then Exit Sub
            If CenterFreq > BandTop(CenterFreq, "") Then Exit Sub

            ' With no centre frequency, lastfreq at 0.0001 and a real radio set up, the band
            ' panels are hidden. Setting Top to 10000 pushes both arrows off the form.
            If CenterFreq = 0 And lastfreq = 0.0001 And BandmapRadio.RadioType <> RadioInterface.ManufacturerType.None Then
                OutofBandPanel.Visible = False
                CWPanel.Visible = False
                SSBPanel.Visible = False
                DigiPanel.Visible = False
                Arrow2.Top = 10000
                TXArrow.Top = 10000
                lbl_Frequency.BackColor = BackColor
                lbl_RIT.BackColor = BackColor
                lbl_RITFrequency.BackColor = BackColor
            End If

            ' Below 30 no scale is drawn.
            If CenterFreq < 30 Then Exit Sub

            baseFreq = CenterFreq

            Dim LenTest As Short = CShort(Len(Trim$(Str$(Int(baseFreq)))))

            ' On a band change, the frequency labels are resized and the resize handler runs
            ' again. An empty first label gets the band times 1000 as its text.
            If LastBand <> BandmapRadio.Band Then
                FixFrequencyWidths()
                GraphicalBandmap_Resize(Me, New System.EventArgs)
                LastBand = BandmapRadio.Band
                If Freqlbl(0).Text = "" Then
                    Freqlbl(0).Text = CStr(LastBand * 1000)
                End If
            End If
            Arrow2.Left = Freqlbl(0).Left + Freqlbl(0).Width - 5
            '
            If e Is Nothing Then Exit Sub

            TXArrow.Visible = False
            TXArrow.Left = Arrow2.Left

            SetRITVis()
            ChangeBackgrounds()
            ' ComputeBaseFreq replaces the baseFreq set earlier with one that centres CenterFreq.
            ComputeBaseFreq()

            ' StepSize is pixels per frequency unit. For example, a height of 700, Line1Y1 of 35
            ' and StepSize of 2 give (700-35-65)/2 = 300, so MaxFreq is baseFreq + 300.
            MaxFreq = baseFreq + CDbl((Me.Height - Line1Y1 - 65)) / StepSize

            ' When the range would pass the band top, MaxFreq is capped and baseFreq is pulled
            ' down. If that leaves baseFreq below the band bottom while the top is reached,
            ' baseFreq is pinned to the bottom. MaxFreq is then worked out again from the full
            ' height.
            If MaxFreq > BandTop(CenterFreq, "") Then
                MaxFreq = Math.Min(MaxFreq, BandTop(CenterFreq, ""))
                baseFreq = Math.Min(baseFreq, MaxFreq - CDbl((Me.Height - Line1Y1 - 650)) / StepSize)

                If baseFreq < BandBottom(CenterFreq, "") And MaxFreq >= BandTop(CenterFreq, "") Then
                    baseFreq = BandBottom(CenterFreq, "")
                End If

                MaxFreq = baseFreq + CDbl((Me.Height - Line1Y1)) / StepSize
            End If

            ' A lastfreq of 0 is replaced by CenterFreq + 0.0001, so the comparison below sees a
            ' change and the radio frequency marker is drawn on the first pass.
            If lastfreq = 0 Then lastfreq = CenterFreq + 0.0001

            If CenterFreq <> lastfreq Then
                DrawRadioFreq(baseFreq, CurrentDisplayFrequency)
                ResizeBandPanels()
            End If

            'Invalidate whole bandmap if necessary
            If (LastBaseFreq <> baseFreq) Or (LastStepSize <> StepSize) Or (CenterFreq <> lastfreq) Or ForceTicks Then
                Me.Invalidate(New System.Drawing.Rectangle(0, Line1Y1, Me.Width, Me.Height - (Line1Y1)))
            End If

            ' These values must be stored after the comparisons above; storing them earlier would
            ' hide every change.
            LastBaseFreq = baseFreq
            LastStepSize = StepSize
            lastfreq = CenterFreq

            ' In split, the TX arrow is drawn at the split frequency. It was hidden earlier, so
            ' otherwise it stays hidden.
            If BandmapRadio.IsSplit Then
                DrawTXFreq(baseFreq, BandmapRadio.SplitFrequency)
            End If
            ShowMessageLabel()
            LastPaint = CInt(TimeGetTime())

        Catch ex As Exception
            HandleError(ex, "", "", "")
        Finally
            Me.ResumeLayout(False)
            EndUpdate(Me)
            AlreadyPainting = False
        End Try
    End Sub


    ''' <summary>
    ''' WM_SETREDRAW (&amp;HB) with wParam 0 stops the control from redrawing. EndUpdate sends 1 to
    ''' turn redraw back on and then Refresh forces a full repaint. The calls do not nest.
    ''' </summary>
    Private Sub BeginUpdate(ByVal ctl As Control)
        Const WM_SETREDRAW As UInteger = &HB
        SafeNativeMethods.SendMessage(ctl.Handle, WM_SETREDRAW, IntPtr.Zero, IntPtr.Zero)
    End Sub

    Private Sub EndUpdate(ByVal ctl As Control)
        Const WM_SETREDRAW As UInteger = &HB
        SafeNativeMethods.SendMessage(ctl.Handle, WM_SETREDRAW, New IntPtr(1), IntPtr.Zero)
        ctl.Refresh()
    End Sub

    ''' <summary>
    ''' An empty message does nothing. A message expires 3000 ms after MessageLabelLastShown, a
    ''' TimeGetTime value that this method sets only when it clears the label. A message still in
    ''' time is placed left of ScrollLock, level with FontSizer, and another paint is scheduled so
    ''' the expiry is checked again.
    ''' </summary>
    Public Sub ShowMessageLabel()
        Dim lbl1 As Label

        ScrollLock.BringToFront()
        lbl1 = MessageLabel
        If lbl1.Text.Length = 0 Then Exit Sub
        If MessageLabelLastShown + 3000 < TimeGetTime() Then
            MessageLabelLastShown = CInt(TimeGetTime())
            MessageLabel.Text = ""
            MessageLabel.Visible = False
            Exit Sub
        End If

        lbl1.Parent = Me
        lbl1.Font = Appstyler.SmallFont
        lbl1.ForeColor = Me.ForeColor
        lbl1.BackColor = Me.BackColor
        lbl1.Top = FontSizer.Top
        lbl1.Left = ScrollLock.Left - lbl1.Width
        lbl1.Visible = True
        lbl1.BringToFront()
        lbl1 = Nothing

        SchedulePaintBandMap()

    End Sub

    ''' <summary>
    ''' A copy of PaintBandMap with three differences: it has its own LastBaseFreqReverse, it also
    ''' invalidates Panel2, and it brings Arrow2 to the front in the Finally. lastfreq and
    ''' LastStepSize are shared, so switching direction does not make the other routine see a change
    ''' in them.
    ''' </summary>
    Public Sub PaintBandMapReverse(ByVal e As System.Windows.Forms.PaintEventArgs)
        Static LastBaseFreqReverse As Double
        Static LastBand As Double = 0

        BeginUpdate(Me)

        Try
            Me.SuspendLayout()

            If ClickIndex >= 0 Then Exit Sub
            If TypeName(BandmapRadio) <> "RadioInterface" Then Exit Sub
            If CenterFreq > BandTop(CenterFreq, "") Then Exit Sub

            If CenterFreq = 0 And lastfreq = 0.0001 And BandmapRadio.RadioType <> RadioInterface.ManufacturerType.None Then
                OutofBandPanel.Visible = False
                CWPanel.Visible = False
                SSBPanel.Visible = False
                DigiPanel.Visible = False
                Arrow2.Top = 10000
                TXArrow.Top = 10000
                lbl_Frequency.BackColor = BackColor
                lbl_RIT.BackColor = BackColor
                lbl_RITFrequency.BackColor = BackColor
            End If

            If CenterFreq < 30 Then Exit Sub

            baseFreq = CenterFreq

            Dim LenTest As Short = CShort(Len(Trim$(Str$(Int(baseFreq)))))

            If LastBand <> BandmapRadio.Band Then
                FixFrequencyWidths()
                GraphicalBandmap_Resize(Me, New System.EventArgs)
                LastBand = BandmapRadio.Band
                If Freqlbl(0).Text = "" Then
                    Freqlbl(0).Text = CStr(LastBand * 1000)
                End If
            End If

            Arrow2.Left = Freqlbl(0).Left + Freqlbl(0).Width - 5

            If e Is Nothing Then Exit Sub

            TXArrow.Visible = False
            TXArrow.Left = Arrow2.Left

            SetRITVis()
            ChangeBackgrounds()
            ComputeBaseFreq()

            MaxFreq = baseFreq + CDbl((Me.Height - Line1Y1 - 65)) / StepSize

            If MaxFreq > BandTop(CenterFreq, "") Then
                MaxFreq = Math.Min(MaxFreq, BandTop(CenterFreq, ""))
                baseFreq = Math.Min(baseFreq, MaxFreq - CDbl((Me.Height - Line1Y1 - 650)) / StepSize)

                If baseFreq < BandBottom(CenterFreq, "") And MaxFreq >= BandTop(CenterFreq, "") Then
                    baseFreq = BandBottom(CenterFreq, "")
                End If

                MaxFreq = baseFreq + CDbl((Me.Height - Line1Y1)) / StepSize
            End If

            If lastfreq = 0 Then lastfreq = CenterFreq + 0.0001

            If CenterFreq <> lastfreq Then
                DrawRadioFreq(baseFreq, CurrentDisplayFrequency)
                ResizeBandPanels()
            End If

            'Invalidate whole bandmap if necessary
            If (LastBaseFreqReverse <> baseFreq) Or (LastStepSize <> StepSize) Or (CenterFreq <> lastfreq) Or ForceTicks Then
                Me.Invalidate(New System.Drawing.Rectangle(0, Line1Y1, Me.Width, Me.Height - (Line1Y1)))
            End If

            LastBaseFreqReverse = baseFreq
            LastStepSize = StepSize
            lastfreq = CenterFreq

            If BandmapRadio.IsSplit Then
                DrawTXFreq(baseFreq, BandmapRadio.SplitFrequency)
            End If

            Me.Panel2.Invalidate()

            ShowMessageLabel()
            LastPaint = CInt(TimeGetTime())

        Catch ex As Exception
            HandleError(ex, "", "", "")
        Finally
            Me.Arrow2.BringToFront()
            Me.ResumeLayout(False)
            EndUpdate(Me)
            AlreadyPainting = False
        End Try
    End Sub

    ''' <summary>
    ''' baseFreq is CenterFreq minus half the span of the scale line. With Line1.Y2 - Line1Y1 = 600
    ''' and StepSize 2, that is 600/2/2 = 150, so CenterFreq 14025 gives 13875. If BandBottom
    ''' returns 14000, baseFreq is raised to 14000.
    ''' </summary>
    Private Sub ComputeBaseFreq()
        baseFreq = CenterFreq - CDbl((Line1.Y2 - Line1Y1)) / StepSize / 2
        baseFreq = Math.Max(baseFreq, BandBottom(CenterFreq, ""))
    End Sub

    ''' <summary>
    ''' Label 0 is set to the current frequency with no decimals. Every frequency label then gets
    ''' label 0's width plus 10 pixels, so all labels share one width.
    ''' </summary>
    Private Sub FixFrequencyWidths()
        _FreqLbl_0.Text = Format$(BandmapRadio.Frequency, "0")
        Dim MaxWidth As Integer = _FreqLbl_0.Width + 10
        For Each lbl1 As Label In Freqlbl
            lbl1.Width = MaxWidth
        Next
    End Sub


End Class
End Namespace
