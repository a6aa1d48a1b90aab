' Keeps the bandmap's radio display in step with the radio: the frequency arrow, the status
' labels, callsign colours and repaint timing. BandMapRadio_RadioInterrupt is the main path. It
' refreshes the labels through UpdateRadioControls, the tooltips and the step size, then chooses
' between an immediate Refresh and SchedulePaintBandMap, using fields such as oldradiofreq,
' OldQSXFreq and oldfreq that persist between interrupts. DrawRadioFreq places Arrow2 against
' Line1 and then lets SetArrowColors swap in ArrowUp or ArrowDown when the arrow falls off the
' line. Station events hop to the UI thread or request a scheduled repaint, and most click
' handlers forward to the radio and then hand focus back with SetFocusMain.
Imports System.Collections.Concurrent
Imports AlleRel.Net
Imports AlleRel
Imports AlleRel.AlleRelCommon
Imports System.Drawing.Drawing2D
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms.Form
Imports System.Threading

Namespace AlleRel.Net
Partial Public Class GraphicalBandmap
    Inherits CYRETECBaseForm

    ''' <summary>
    ''' RadioInterrupt sets this timer's Interval to 1 before scheduling a paint when the up/down
    ''' orientation flips, so that repaint comes almost at once.
    ''' </summary>
    Public WithEvents PaintBandMapTimer As System.Windows.Forms.Timer

    ''' <summary>
    ''' Places Arrow2 at the pixel row for AFreq, measured from baseFreq at StepSize pixels per
    ''' frequency unit, then colours it by the segment the frequency falls in.
    ''' </summary>
    Private Sub DrawRadioFreq(ByRef baseFreq As Double, ByRef AFreq As Double)

        Dim intdiff As Integer
        Dim intNewTop As Integer

        ' The Double product is converted to Integer when assigned. For example, StepSize 2,
        ' baseFreq 14000 and AFreq 14010.4 give 20.8, which is stored as 21.
        intdiff = StepSize * (AFreq - baseFreq)

        ' In reverse orientation the offset counts upward from the line's bottom end; otherwise it
        ' counts down from the top. Half the arrow height is subtracted in both cases so the
        ' arrow's middle sits on the frequency.
        If IsReverse() Then
            intNewTop = Line1.Y2 - intdiff - Arrow2.Height / 2
        Else
            intNewTop = Line1Y1 + intdiff - Arrow2.Height / 2
        End If
        Arrow2.Top = intNewTop
        Arrow2.SendToBack()
        ' Select Case True takes the first test that matches. A frequency that passes both IsSSB
        ' and IsCW is therefore coloured as SSB.
        Select Case True
            Case IsSSB(AFreq)
                Arrow2.ForeColor = Appstyler.SSBColor
                RxColorPen.Color = Appstyler.SSBColor
            Case IsCW(AFreq)
                Arrow2.ForeColor = Appstyler.CWcolor
                RxColorPen.Color = Appstyler.CWcolor
            Case IsDigi(AFreq)
                Arrow2.ForeColor = Appstyler.DigiColor
                RxColorPen.Color = Appstyler.DigiColor
            Case Else
                Arrow2.ForeColor = Appstyler.OutOfBandColor
                RxColorPen.Color = Appstyler.OutOfBandColor
        End Select
        ' This must come after Arrow2.Top is set, because SetArrowColors decides which arrow to
        ' show from that position.
        SetArrowColors()
    End Sub

    ''' <summary>
    ''' Exactly one of Arrow2, ArrowUp and ArrowDown is left visible. When Arrow2's top is past
    ''' either end of Line1, an edge arrow pinned at that end takes Arrow2's colour and column,
    ''' pointing to a radio frequency that is off screen.
    ''' </summary>
    Private Sub SetArrowColors()

        Select Case (Arrow2.Top > Line1.Y2)
            Case True
                With ArrowDown
                    .Parent = Me
                    .ForeColor = Arrow2.ForeColor
                    .BackColor = Color.Transparent
                    .Top = Line1.Y2 - ArrowDown.Height
                    .Left = Arrow2.Left
                    .BringToFront()
                    .Show()
                End With
                ArrowUp.Hide()
                Arrow2.Hide()

            Case False
                Select Case (Arrow2.Top < Line1.Y1)
                    Case True
                        With ArrowUp
                            .Parent = Me
                            .ForeColor = Arrow2.ForeColor
                            .BackColor = Color.Transparent
                            ' The up arrow sits one arrow height below Y1, pulled back by 15
                            ' pixels, rather than exactly at the line end.
                            .Top = Line1.Y1 + ArrowUp.Height - 15
                            .Left = Arrow2.Left
                            .BringToFront()
                            .Show()
                        End With
                        ArrowDown.Hide()
                        Arrow2.Hide()
                    Case False
                        ArrowDown.Hide()
                        ArrowUp.Hide()
                        Arrow2.Show()
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' For SO2V, UcxLog, CYRETECDirect, TCP and None radio types the bandwidth button is hidden.
    ''' For MRC it is shown only outside SSB mode, and every other type shows it.
    ''' </summary>
    Private Sub ShowBandWidthButton()

        Select Case BandmapRadio.RadioType
            Case RadioType.SO2V_Mode, RadioType.UcxLog, RadioType.CYRETECDirect, RadioType.TCP, RadioType.None
                btn_Bandwidth.Visible = False
            Case RadioType.MRC
                btn_Bandwidth.Visible = Not BandmapRadio.IsSSBMode
            Case Else
                btn_Bandwidth.Visible = True
        End Select

    End Sub

    ''' <summary>
    ''' Runs on each radio status interrupt. Labels, the title and the bandwidth button are updated
    ''' on every call, while the repaint work below is skipped when neither frequency has moved.
    ''' </summary>
    Public Sub BandMapRadio_RadioInterrupt() Handles BandmapRadio.RadioInterrupt

        ' The Static is initialised once, from the orientation at the first interrupt, and keeps
        ' the last seen orientation from one call to the next.
        Static oldstate As Boolean = IsReverseUpDown
        Dim NewBand As Integer

        Try

            CountdownLabel.Visible = False

            UpdateRadioControls()
            Text = BandmapRadio.Description
            ShowBandWidthButton()

            ' Returns early when both the main and the split frequency are within 1 of the values
            ' recorded on the previous pass, as judged by IsNear.
            If IsNear(BandmapRadio.Frequency(), oldradiofreq, 1) AndAlso IsNear(OldQSXFreq, BandmapRadio.SplitFrequency, 1) Then
                Return
            End If

            oldradiofreq = BandmapRadio.Frequency()


            ' While the scroll lock shows the unlocked symbol, the display centre follows the
            ' radio. When it is locked, CenterFreq stays where it is.
            If ScrollLock.Text = "🔓" Then
                CenterFreq = CurrentDisplayFrequency()
            End If

            SetArrowTooltip()
            If ToolTip1.Active Then
                ToolTip1.SetToolTip(TXArrow, "The QSX freq is: " + Format(BandmapRadio.TXFreq, "0.00"))
            End If

            SetGoCQFrequencyLabel()

            NewBand = BandmapRadio.MHz()
            ' Only a change of the MHz value triggers a step-size recalculation. SetStepSize is
            ' not called while StepSize is 0 or negative.
            If NewBand <> OldFreqBand Then
                OldFreqBand = NewBand
                If StepSize > 0 Then
                    SetStepSize(StepSize)
                End If
            End If

            ' A moved centre repaints at once unless the station is sending. Otherwise a repaint
            ' happens only when more than 250 TimeGetTime units have passed since LastPaint, which
            ' limits how often frequent interrupts redraw.
            If CenterFreq <> oldfreq And IsSending = False Then
                Refresh()
            ElseIf LastPaint + 250 < TimeGetTime Then
                Refresh()
            End If

            SchedulePaintBandMap() 'Some spots may have passed away...

            ' These values are recorded after the repaint decision so that the next interrupt
            ' compares against this one.
            oldfreq = CenterFreq
            OldQSXFreq = BandmapRadio.SplitFrequency

            ' A change of orientation needs a full repaint, so the timer is set to fire as soon as
            ' possible.
            If IsReverseUpDown <> oldstate Then
                oldstate = IsReverseUpDown
                PaintBandMapTimer.Interval = 1
                SchedulePaintBandMap()
            End If

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    ''' <summary>
    ''' Builds Arrow2's tooltip. TuningTolerance is multiplied by 1000 for the Hz text, so a value
    ''' of 0.2 shows as 200 Hz.
    ''' </summary>
    Private Sub SetArrowTooltip()

        Dim w As Double
        Dim v As Double

        v = BandmapRadio.Frequency()
        w = BandwidthLength()

        If ToolTip1.Active Then
            ToolTip1.SetToolTip(Arrow2, "The radio is tuned to: " & Format(v, "0.00") & vbCrLf & _
                                "Tuning tolerance is " & TuningTolerance() * 1000 & " Hz" & vbCrLf & _
                                "Assumed bandwidth is " & AssumedBandwidth & " Hz")
        End If
    End Sub

    ''' <summary>
    ''' When the radio is dead, the frame is hidden and no label is touched, so the labels keep
    ''' their last values.
    ''' </summary>
    Private Sub UpdateRadioControls()

        FrameRadio1.Visible = Not BandmapRadio.IsDead

        If Not BandmapRadio.IsDead Then

            lbl_Frequency.Text = Format(BandmapRadio.Frequency(), "0.00")
            lbl_SplitFrequency.Visible = BandmapRadio.IsSplit
            lbl_SplitFrequency.Text = Format(BandmapRadio.SplitFrequency, "0.00")

            lbl_RITFrequency.Text = Format(BandmapRadio.RITFrequency, "0.00")

            If BandmapRadio.IsSplit Then
                ' AutoSize lets the QSX column take space only while split is on; Absolute
                ' collapses it back to its fixed width.
                QSXRowPanel.ColumnStyles(0).SizeType = SizeType.AutoSize
            Else
                QSXRowPanel.ColumnStyles(0).SizeType = SizeType.Absolute
            End If

            ' A frequency counts as out of band when BandBottom returns 0, or when BandTop gives
            ' the same result as it does for the constant 20000000000. Otherwise the test order is
            ' Digi, then CW, then SSB, which is not the same order DrawRadioFreq uses. This colour
            ' follows CenterFreq, not the radio frequency.
            If BandBottom(CenterFreq, "") = 0 Or BandTop(CenterFreq, "") = (BandTop(20000000000, "")) Then
                lbl_Frequency.ForeColor = AppStyles.OutOfBandColor
            Else
                If IsDigi(CenterFreq) Then
                    lbl_Frequency.ForeColor = AppStyles.DigiColor
                Else
                    If IsCW(CenterFreq) Then
                        lbl_Frequency.ForeColor = AppStyles.CWcolor
                    Else
                        lbl_Frequency.ForeColor = AppStyles.SSBColor
                    End If
                End If
            End If

            ' The split label uses the same out-of-band test and colour order, applied to the
            ' split frequency.
            If BandBottom(BandmapRadio.SplitFrequency, "") = 0 Or BandTop(BandmapRadio.SplitFrequency, "") = (BandTop(20000000000, "")) Then
                lbl_SplitFrequency.ForeColor = AppStyles.OutOfBandColor
            Else
                If IsDigi(BandmapRadio.SplitFrequency) Then
                    lbl_SplitFrequency.ForeColor = AppStyles.DigiColor
                Else
                    If IsCW(BandmapRadio.SplitFrequency) Then
                        lbl_SplitFrequency.ForeColor = AppStyles.CWcolor
                    Else
                        lbl_SplitFrequency.ForeColor = AppStyles.SSBColor
                    End If
                End If
            End If

            With BandmapRadio
                lbl_Mode.Text = .Mode
                ' LSB above 8000 and USB below 10000 are highlighted. For example, LSB at 14200 or
                ' USB at 7100 is highlighted, and between 8000 and 10000 both sidebands are.
                If (.Mode = "LSB" And .Frequency > 8000) Or (.Mode = "USB" And .Frequency < 10000) Then
                    lbl_Mode.ForeColor = AppStyles.MultColor
                Else
                    lbl_Mode.ForeColor = ForeColorFor(lbl_Mode.BackColor)
                End If
            End With

            If BandmapRadio.IsBandwidthNarrow Then
                btn_Bandwidth.Text = "Nar"
            Else
                btn_Bandwidth.Text = "Wide"
            End If

            If BandmapRadio.IsRITOn Then
                lbl_RIT.ForeColor = AppStyles.MultColor
            Else
                lbl_RIT.ForeColor = ForeColorFor(lbl_RIT.BackColor)
            End If

            If BandmapRadio.IsXITOn Then
                lbl_XIT.ForeColor = AppStyles.MultColor
            Else
                lbl_XIT.ForeColor = ForeColorFor(lbl_XIT.BackColor)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Without a radio, each click moves the label's mode one step through the cycle CW, SSB, RTTY,
    ''' PSK, AM, FM, and FM falls to Case Else to return to CW. With a radio, a Static step counter
    ''' runs through SSB, RTTY, PSK and AFSK, then back to CW.
    ''' </summary>
    Private Sub lbl_Mode_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lbl_Mode.Click
        Dim NewMode As String
        If BandmapRadio.IsNoRadio Then
            Select Case lbl_Mode.Text
                Case "CW", "CW-R"
                    ' SSB side is chosen by CenterFreq: above 13999 it is USB, otherwise LSB.
                    If CenterFreq > 13999 Then
                        BandmapRadio.SetMode("USB", IsUsePhoneticModeOverride)
                    Else
                        BandmapRadio.SetMode("LSB", IsUsePhoneticModeOverride)
                    End If
                Case "USB", "LSB"
                    BandmapRadio.SetMode("RTTY", IsUsePhoneticModeOverride)
                Case "RTTY", "RTTY-R"
                    BandmapRadio.SetMode("PSK", IsUsePhoneticModeOverride)
                Case "PSK", "PSK-R"
                    BandmapRadio.SetMode("AM", IsUsePhoneticModeOverride)
                Case "AM"
                    BandmapRadio.SetMode("FM", IsUsePhoneticModeOverride)
                Case Else
                    BandmapRadio.SetMode("CW", IsUsePhoneticModeOverride)
            End Select
        Else
            ' State and state are the same variable, since Visual Basic ignores case. Being
            ' Static, it remembers the cycle position between clicks.
            Static State As Short
            If State = 0 Then
                If BandmapRadio.Frequency > 13999 Then
                    BandmapRadio.SetMode("USB", IsUsePhoneticModeOverride)
                Else
                    BandmapRadio.SetMode("LSB", IsUsePhoneticModeOverride)
                End If
                NewMode = BandmapRadio.Mode
                State = state + 1
                SetFocusMain()
                Exit Sub
            End If
            If state = 1 Then
                ' A step whose mode code the radio lacks only increments state and falls through,
                ' so one click can skip to the next mode. For example, with no RTTY, PSK or AFSK
                ' codes the second click moves state from 1 to 4 and sets CW.
                If BandmapRadio.IsRadioCode(sRTTYMode(BandmapRadio.RadioNr)) = True Then
                    ' The reversed variant is used only when it is the configured RTTY mode and
                    ' the radio also has a code for it.
                    If ModeClass.RTTYRadioMode(BandmapRadio.RadioNr) = "RTTY-R" And BandmapRadio.IsRadioCode(sRTTYrMode(BandmapRadio.RadioNr)) Then
                        BandmapRadio.SetMode("RTTY-R", IsUsePhoneticModeOverride)
                    Else
                        BandmapRadio.SetMode("RTTY", IsUsePhoneticModeOverride)
                    End If
                    state = state + 1
                    SetFocusMain()
                    Exit Sub
                Else
                    state = state + 1
                End If
            End If
            If state = 2 Then
                If BandmapRadio.IsRadioCode(sPSKMode(BandmapRadio.RadioNr)) = True Then
                    If ModeClass(BandmapRadio.RadioNr) = "PSK-R" And BandmapRadio.IsRadioCode(sPSKrMode(BandmapRadio.RadioNr)) Then
                        BandmapRadio.SetMode("PSK-R", IsUsePhoneticModeOverride)
                    Else
                        BandmapRadio.SetMode("PSK", IsUsePhoneticModeOverride)
                    End If
                    state = state + 1
                    SetFocusMain()
                    Exit Sub
                Else
                    state = state + 1
                End If
            End If
            If state = 3 Then
                If BandmapRadio.IsRadioCode(sAFSKMode(BandmapRadio.RadioNr)) = True Then
                    ' When the configured RTTY mode is an AFSK variant it decides between AFSK-R
                    ' and AFSK. Otherwise ModeClass(RadioNr) is consulted instead.
                    If ModeClass.RTTYRadioMode(BandmapRadio.RadioNr) = "AFSK-R" Or ModeClass.RTTYRadioMode(BandmapRadio.RadioNr) = "AFSK" Then
                        If ModeClass.RTTYRadioMode(BandmapRadio.RadioNr) = "AFSK-R" And BandmapRadio.IsRadioCode(sAFSKrMode(BandmapRadio.RadioNr)) Then
                            BandmapRadio.SetMode("AFSK-R", IsUsePhoneticModeOverride)
                        Else
                            BandmapRadio.SetMode("AFSK", IsUsePhoneticModeOverride)
                        End If
                    Else
                        If ModeClass(BandmapRadio.RadioNr) = "AFSK-R" And BandmapRadio.IsRadioCode(sAFSKrMode(BandmapRadio.RadioNr)) Then
                            BandmapRadio.SetMode("AFSK-R", IsUsePhoneticModeOverride)
                        Else
                            BandmapRadio.SetMode("AFSK", IsUsePhoneticModeOverride)
                        End If
                    End If
                    state = state + 1
                    SetFocusMain()
                    Exit Sub
                Else
                    state = state + 1
                End If
            End If
            ' Reached after the AFSK step or after skipped steps. It sets CW and resets the cycle
            ' to its start.
            If state > 3 Then
                BandmapRadio.SetMode("CW", IsUsePhoneticModeOverride)
                state = 0
                SetFocusMain()
            End If
        End If
    End Sub

    Private Sub btn_Bandwidth_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btn_Bandwidth.Click

        Try

            BandmapRadio.ToggleBandwidth()
            ' BandmapRadio_ModeChange is called directly after the toggle, as a mode change would
            ' trigger it, so the display reflects the new bandwidth.
            BandmapRadio_ModeChange()
            SetFocusMain(True)

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    Private Sub lbl_RIT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lbl_RIT.Click

        BandmapRadio.ToggleRIT()
        SetFocusMain(True)

    End Sub

    ''' <summary>
    ''' Clicking the offset value clears the RIT offset, while clicking the RIT label only switches
    ''' RIT on or off.
    ''' </summary>
    Private Sub lbl_RITFrequency_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lbl_RITFrequency.Click

        BandmapRadio.ClearRIT()
        SetFocusMain(True)

    End Sub

    Private Sub lbl_XIT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lbl_XIT.Click

        BandmapRadio.ToggleXIT()
        SetFocusMain(True)

    End Sub

    ''' <summary>
    ''' Sets the colour and font of callsign label Index from the spot. The first matching rule
    ''' wins: BUSY or BUST marks, the CQ-Frequency marker, dupe, not workable, then multiplier
    ''' count. The font is reset to the small font first, so bold survives only for self spots in
    ''' the branches that set it.
    ''' </summary>
    Private Sub SetCallColor(ByRef ps As PacketSpot, ByRef Index As Short)

        Dim dcnt As Short
        Dim s As String

        With Callsign.Item(Index)
            .Font = AdjustedSmallFont
            s = Mid(ps.CallSign, 1, 4)
            ' The BUSY test is case-insensitive on the first four characters, while the BUST test
            ' is a case-sensitive search anywhere in the callsign.
            If UCase(s) = "BUSY" Then
                .ForeColor = AppStyles.DupeColor
            Else
                If InStr(ps.CallSign, "BUST") > 0 Then
                    .ForeColor = AppStyles.DupeColor
                Else
                    If ps.CallSign = "CQ-Frequency" Then
                        .ForeColor = AppStyles.CQColor
                        If ps.IsSelfSpot Then
                            .Font = AdjustedBoldFont
                        End If
                    Else
                        If ps.IsDupe Then
                            .ForeColor = AppStyles.DupeColor
                            ' In contests whose name starts with WAE, a dupe gets QTCColor when
                            ' SetIsQTCSR leaves IsQTCSR False.
                            If Strings.Left(Station.CurrentContest.Name, 3) = "WAE" Then
                                ps.SetIsQTCSR()
                                If ps.IsQTCSR = False Then
                                    .ForeColor = AppStyles.QTCColor
                                End If
                            End If
                        Else
                            If ps.IsWorkable = False Then
                                .ForeColor = AppStyles.DupeColor
                            Else
                                dcnt = ps.CachedMultCount()
                                ' A count of 1 gives MultColor and more than 1 gives
                                ' MultiMultColor. Comparing before assigning avoids resetting
                                ' ForeColor to the value it already has.
                                If dcnt = 1 Then
                                    If .ForeColor <> AppStyles.MultColor Then
                                        .ForeColor = AppStyles.MultColor
                                    End If
                                    If ps.IsSelfSpot Then
                                        .Font = AdjustedBoldFont
                                    End If
                                Else
                                    If dcnt > 1 Then
                                        If .ForeColor <> AppStyles.MultiMultColor Then
                                            .ForeColor = AppStyles.MultiMultColor
                                        End If
                                        If ps.IsSelfSpot Then
                                            .Font = AdjustedBoldFont
                                        End If
                                    Else
                                        ' With no multiplier, stations from the operator's own
                                        ' country show in DupeColor when the contest hides them.
                                        ' All other stations show in QColor.
                                        If Station.CurrentContest.IsShowMyCountryStations = False And ps.CountryPrefix = Station.MyCountry.CountryPrefix Then
                                            If .ForeColor <> AppStyles.DupeColor Then
                                                .ForeColor = AppStyles.DupeColor
                                            End If
                                        Else
                                            If .ForeColor <> AppStyles.QColor Then
                                                .ForeColor = AppStyles.QColor
                                            End If
                                            If ps.IsSelfSpot Then
                                                .Font = AdjustedBoldFont
                                            End If
                                            'In WAE, mults do not count for Qs.  If the spot is a Q, check to see if it is also a QTC source.  If it is,
                                            'change its color to Mult/Q
                                            If Strings.Left(Station.CurrentContest.Name, 3) = "WAE" Then
                                                ps.SetIsQTCSR()
                                                If ps.IsQTCSR = False Then
                                                    .ForeColor = AppStyles.MultiMultColor
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End With

    End Sub

    ''' <summary>
    ''' Buttons are reloaded while layout is suspended, so the form arranges itself once rather than
    ''' after each button.
    ''' </summary>
    Private Sub stn_ContestChanged(ByRef c As Contest, IsClearSerialNumbers As Boolean)
        DoWhileSuspendLayout(Me, Sub()
                                     LoadButtons()
                                 End Sub)
    End Sub

    Private Sub stn_SpotSelected(p As PacketSpot, RadioNR As Integer, MakeActive As Boolean)

        ' The spot and radio arguments are not used. Any selection only requests a repaint,
        ' marshalled onto the UI thread if needed.
        NorveNix.SharedCode.InvokeIfRequired(Me, Sub() SchedulePaintBandMap())

    End Sub

    Public Sub stn_SpotsRefreshed()
        NorveNix.SharedCode.InvokeIfRequired(Me, Sub()
                                                        DoWhileSuspendLayout(Me, Sub()
                                                                                     Refresh()
                                                                                 End Sub)
                                                    End Sub)
    End Sub

    ''' <summary>
    ''' The first space-separated word of the label is taken as the callsign, and the label's Tag
    ''' goes along to FindExactSpot.
    ''' </summary>
    Private Sub QsyMainReceiver(ByRef Index As Short)
        Dim CallSignOnly As String
        Dim FoundSpot As PacketSpot

        CallSignOnly = Callsign(Index).Text.Split.First
        FoundSpot = PacketManager.FindExactSpot(CallSignOnly, Callsign(Index).Tag)

        ' A CQ-Frequency label first wipes the entry window of RadioNR before the QSY.
        If Callsign(Index).Text.Contains("CQ-Frequency") Then
            Station.EntryWindowFor(RadioNR).Wipe_Click(New Object, New EventArgs)
        End If

        ' TypeName gives "Nothing" for a missing result, so the QSY happens only when the found
        ' object's runtime type name is exactly PacketSpot.
        If TypeName(FoundSpot) = "PacketSpot" Then
            BandmapRadio.QsyMainReceiver(FoundSpot, True)
        End If

    End Sub

    ''' <summary>
    ''' The active radio uses the form colour. An inactive one uses white on light themes and black
    ''' on dark ones, making the two radio windows easy to tell apart.
    ''' </summary>
    Private Sub ChangeBackgrounds()

        Dim mycolor As Color

        If BandmapRadio.IsActive Then
            mycolor = AppStyles.FormBackColor
        Else
            If Islightcolor(AppStyles.FormBackColor) Then
                mycolor = Color.White
            Else
                mycolor = Color.Black
            End If
        End If

        ' Controls are recoloured and the frame refreshed only when the colour actually changes,
        ' so repeated calls with the same state cost nothing.
        If FrameRadio1.BackColor <> mycolor Then
            SetArrowColors()

            FrameRadio1.BackColor = mycolor

            lbl_Frequency.BackColor = mycolor
            lbl_SplitFrequency.BackColor = mycolor

            lbl_Frequency.BackColor = mycolor
            lbl_RITFrequency.BackColor = mycolor
            lbl_RITFrequency.ForeColor = ForeColorFor(mycolor)
            lbl_RIT.BackColor = mycolor
            lbl_RIT.ForeColor = ForeColorFor(mycolor)
            lbl_XIT.BackColor = mycolor
            lbl_XIT.ForeColor = ForeColorFor(mycolor)
            lbl_Mode.BackColor = mycolor
            lbl_Mode.ForeColor = ForeColorFor(mycolor)
            FrameRadio1.Refresh()

        End If

    End Sub


    Private Sub stn_StationSpotted(ByVal spots As IEnumerable(Of PacketSpot))

        ' TypeName returns "Nothing" when no radio is attached, so spot events before that are
        ' ignored.
        If TypeName(BandmapRadio) = "Nothing" Then
            Exit Sub
        End If

        DoWhileSuspendLayout(Me, Sub()
                                 End Sub)

    End Sub

    ''' <summary>
    ''' Requests a repaint when another station inside the painted range has moved more than
    ''' TuningTolerance from where it was last drawn, or has left the range after being drawn inside
    ''' it. AndAlso binds tighter than OrElse, giving exactly these two cases.
    ''' </summary>
    Private Sub stn_StationStatusUpdate(ByRef multiStn As MultiStation)
        If TypeName(BandmapRadio) = "Nothing" Then Exit Sub

        Dim IsInBandMap As Boolean
        Dim PreviousFreq As Double
        IsInBandMap = IsOtherMultiStationFreqInBandMapInterval(multiStn)
        ' A station not yet recorded reads as 0. If it is inside the range, the difference exceeds
        ' the tolerance, so it is painted and recorded on its first update. The operator's own
        ' station also reads 0 and is never inside the range.
        PreviousFreq = OtherMultiStationPreviousPaintedFreq(multiStn)
        If IsInBandMap AndAlso Math.Abs(PreviousFreq - multiStn.Freq) > TuningTolerance() OrElse
                Not IsInBandMap AndAlso IsInFreqInterval(baseFreq, LastFrequencyPainted, PreviousFreq) Then
            dictRemoteStationPreviouslyPaintedAtFreq(multiStn.ComputerName) = multiStn.Freq
            SchedulePaintBandMap()
        End If
    End Sub

    Private Sub stn_ActiveRadioChanged(r As RadioInterface)
        Try

            If Not Visible Then Exit Sub

            ' The window is brought forward only when it shows the active radio and the menu
            ' option is checked. Backgrounds are recoloured on every visible change of the active
            ' radio.
            If BandmapRadio.RadioNr = Station.ActiveRadio.RadioNr And mnu_BringToForeground.Checked Then
                If Enabled Then
                    Activate()
                End If

                If IsSO2V Then
                    SetFocusMain(True)
                End If
            End If
            ChangeBackgrounds()

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    ''' <summary>
    ''' Both ends are excluded, so a frequency exactly at start or at end counts as outside.
    ''' </summary>
    Private Function IsInFreqInterval(start As Double, [end] As Double, freq As Double) As Boolean
        Return freq > start AndAlso freq < [end]
    End Function

    ''' <summary>
    ''' The operator's own station is always reported as outside, so it never triggers a
    ''' remote-station repaint.
    ''' </summary>
    Private Function IsOtherMultiStationFreqInBandMapInterval(multiStn As MultiStation) As Boolean
        Return Not multiStn.IsMyStation AndAlso IsInFreqInterval(baseFreq, LastFrequencyPainted, multiStn.Freq)
    End Function

    ''' <summary>
    ''' Gives 0 for the operator's own station and for any station not yet in the dictionary.
    ''' </summary>
    Private Function OtherMultiStationPreviousPaintedFreq(multiStn As MultiStation) As Double
        Return If(Not multiStn.IsMyStation AndAlso dictRemoteStationPreviouslyPaintedAtFreq.ContainsKey(multiStn.ComputerName), dictRemoteStationPreviouslyPaintedAtFreq(multiStn.ComputerName), 0)
    End Function
End Class
End Namespace
