' Draws the graphical bandmap's frequency scale and spot call labels onto a supplied Graphics
' surface, reusing pooled Label controls rather than creating new ones on each paint. Drawticks
' lays out the scale and its frequency labels. ShowCalls (or ShowCallsReverse when the scale is
' reversed) draws the receive, transmit and tuning-tolerance bars, merges networked-station
' entries into the spot list and passes each displayed spot to ShowCall. The routines share
' StepSize (pixels per frequency unit) with the form's label pools Freqlbl and Callsign. After
' each pass they hide every pooled label they did not reuse.
Imports System.Collections.Concurrent
Imports System.Drawing.Drawing2D
Imports System.Text
Imports AlleRel.Net.GraphicalBandmap
Imports AlleRel.Net.RadioNamespace
Imports AlleRel.Net.GlobalVariables
Imports AlleRel.Net.AlleRelCommon


Namespace AlleRel.Net
Partial Public Class GraphicalBandmap
	Inherits CYRETECBaseForm
    ''' <summary>
    ''' Supplies the mode, the narrow-filter flag and the current frequency used to size and
    ''' position the bandwidth bars and to build the spot tooltips.
    ''' </summary>
    Public WithEvents BandmapRadio As RadioInterface

    ''' <summary>
    ''' Supplies the colours used for out-of-band labels, networked-station labels and
    ''' preferred-spotter highlighting.
    ''' </summary>
    Private WithEvents Appstyler As ApplicationStyles

    ''' <summary>
    ''' Draws one tick per whole frequency unit, astep pixels apart, and places a pooled frequency
    ''' label on every nth tick; the labels, like the ticks, take the colour of the segment (out of
    ''' band, digital, CW or SSB).
    ''' </summary>
    Private Sub Drawticks(astep As Short, e As Graphics)

        Dim w2 As New Stopwatch
        Dim LabelIndex As Short
        Dim TickInterval As Double
        Dim y As Integer
        Dim Increment As Integer
        ' nth is the labelling interval, chosen from StepSize: 35 or more gives 1, 25 to 34 gives
        ' 1, 20 to 24 gives 5, 5 to 19 gives 10, and below 5 gives 50. For example, StepSize 12
        ' labels only ticks whose frequency is a multiple of 10.
        Dim nth As Integer = 0
        TickInterval = 0
        LabelIndex = 0
        nth = 1
        If StepSize < 35 Then nth = 1
        If StepSize < 25 Then nth = 5
        If StepSize < 20 Then nth = 10
        If StepSize < 5 Then nth = 50

        Try

            w2.Start()

            SetDrawingModes(e)
            With e
                Dim YStart As Integer
                Dim YFinish As Integer
                ' In reverse mode the scale starts at the bottom with the first whole frequency at
                ' or above baseFreq and moves up the panel, so higher frequencies appear higher on
                ' screen.
                If IsReverse() Then
                    TickInterval = Math.Ceiling(baseFreq)
                    Increment = -astep
                    ' Example: baseFreq 14010.4, astep 10 and a panel height H give TickInterval
                    ' 14011 and YStart = H - 6, which is 0.6 of a step above the bottom edge.
                    YStart = (Line1.Y2 - Line1.Y1) - ((TickInterval - baseFreq) * astep)
                    YFinish = 0
                Else
                    TickInterval = Int(baseFreq)
                    Increment = astep
                    ' In normal mode the first tick is the whole frequency at or below baseFreq,
                    ' so YStart is zero or slightly negative. baseFreq 14010.4 with astep 10 gives
                    ' -4, so that tick lies just above the visible area.
                    YStart = (TickInterval - baseFreq) * astep
                    YFinish = Line1.Y2 - Line1.Y1
                End If

                ' TickInterval rises by 1 on every pass in both directions; only the sign of
                ' Increment decides whether y moves down or up.
                For y = YStart To YFinish Step Increment
                    If CLng(TickInterval) Mod nth = 0 Then
                        ' Labels are created on demand and reused in order, so LabelIndex is also
                        ' the count of labels used in this pass.
                        If LabelIndex > Freqlbl.Count - 1 Then AddFreq(LabelIndex)
                        ' Centres the label on the tick and sets Top only when it changes, which
                        ' avoids needless layout work on each repaint.
                        If Freqlbl(LabelIndex).Top <> Line1Y1 + y - Freqlbl(0).Height / 2 Then Freqlbl(LabelIndex).Top = Line1Y1 + y - Freqlbl(0).Height / 2
                        Freqlbl(LabelIndex).Text = TickInterval
                        If Freqlbl(LabelIndex).Visible = False Then Freqlbl(LabelIndex).Visible = True
                        If IsOutOfBand(TickInterval) Then
                            ' When BandBottom returns 0 for the tick, the out-of-band label takes
                            ' the CW panel's background; otherwise it takes the SSB panel's
                            ' background.
                            If 0 = BandBottom(TickInterval, "") Then
                                Freqlbl(LabelIndex).ForeColor = Appstyler.OutOfBandColor
                                Freqlbl(LabelIndex).BackColor = CWPanel.BackColor
                            Else
                                Freqlbl(LabelIndex).ForeColor = Appstyler.OutOfBandColor
                                Freqlbl(LabelIndex).BackColor = SSBPanel.BackColor
                            End If
                            .DrawLine(OutOfBandPen, 0, y, 12, y)
                        Else
                            If IsDigi(TickInterval) Then
                                Freqlbl(LabelIndex).ForeColor = AppStyles.DigiColor
                                Freqlbl(LabelIndex).BackColor = DigiPanel.BackColor
                                .DrawLine(DigiPen, 0, y, 12, y)
                            Else
                                If IsCW(TickInterval) Then
                                    Freqlbl(LabelIndex).ForeColor = AppStyles.CWcolor
                                    Freqlbl(LabelIndex).BackColor = CWPanel.BackColor
                                    .DrawLine(CWPen, 0, y, 12, y)
                                Else
                                    Freqlbl(LabelIndex).ForeColor = AppStyles.SSBColor
                                    Freqlbl(LabelIndex).BackColor = SSBPanel.BackColor
                                    .DrawLine(SSBPen, 0, y, 12, y)
                                End If
                            End If
                        End If

                        ' These listed frequencies get an extra red major tick drawn over the
                        ' coloured one.
                        Select Case TickInterval
                            Case 3700, 3800, 7175, 14175, 14225, 21225, 21275, 3525, 7025, 14025, 21025
                                .DrawLine(redPen, 0, y, 12, y)
                        End Select
                        LabelIndex = LabelIndex + 1
                    Else
                        ' Unlabelled ticks are drawn shorter (x 4 to 10). They use the out-of-band
                        ' pen when BandBottom of the previous unit is 0, or when BandTop of this
                        ' tick equals BandTop of the fixed high reference value.
                        If 0 = BandBottom(CDbl(TickInterval - 1), "") Or BandTop(TickInterval, "") = BandTop(20000000000.0, "") Then
                            .DrawLine(OutOfBandPen, 4, y, 10, y)
                        Else
                            ' At small scales (StepSize 4 or less) in-band minor ticks are drawn
                            ' only where y is a multiple of 100, which thins them out; SSB minor
                            ' ticks also start at x 6 instead of 4.
                            If StepSize > 4 OrElse y Mod 100 = 0 Then
                                If IsDigi(TickInterval) Then
                                    .DrawLine(DigiPen, 4, y, 10, y)
                                Else
                                    If IsCW(TickInterval) Then
                                        .DrawLine(CWPen, 4, y, 10, y)
                                    Else
                                        .DrawLine(SSBPen, 6, y, 10, y)
                                    End If
                                End If
                            End If
                        End If
                    End If
                    TickInterval = TickInterval + 1
                Next y
            End With
            ' Hides the leftover labels. This stops at the first label already hidden, which
            ' relies on the visible labels always forming an unbroken run from index 0.
            For y = LabelIndex To Freqlbl.Count - 1
                If Freqlbl(y).Visible = False Then Exit For
                Freqlbl(y).Visible = False
            Next y
            Arrow2.BringToFront()

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Applies speed-first rendering settings at the start of every drawing routine here.
    ''' SourceCopy makes drawn pixels replace the background instead of blending with it.
    ''' </summary>
    Private Sub SetDrawingModes(e As Graphics)
        With e
            .SmoothingMode = SmoothingMode.HighSpeed
            .InterpolationMode = InterpolationMode.Low
            .CompositingMode = CompositingMode.SourceCopy

            .PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed
            .CompositingQuality = CompositingQuality.HighSpeed

        End With

    End Sub

    ''' <summary>
    ''' Returns the tuning-tolerance bar length in pixels: twice StepSize scaled by
    ''' TuningTolerance(). For example, StepSize 10 with a tolerance of 0.5 gives 10 pixels.
    ''' </summary>
    Private Function TTLength() As Double

        Return (StepSize * 2) * TuningTolerance()

    End Function

    ''' <summary>
    ''' Converts the assumed receive filter width into pixels by multiplying StepSize by the width
    ''' in frequency units. As a side effect it records that width, in Hz, in AssumedBandwidth.
    ''' </summary>
    Private Function BandwidthLength() As Double
        Dim narrowFilter As Boolean = True
        Dim returnValue As Double = 0.5
        Select Case BandmapRadio.IsBandwidthNarrow
            Case narrowFilter
                Select Case BandmapRadio.Mode
                    Case "LSB", "USB"
                        ' Example: StepSize 10 in narrow LSB or USB gives 20 pixels, while wide
                        ' USB gives 27 pixels with AssumedBandwidth "2700". The 0.5 initial value
                        ' is always overwritten by one of the four branches.
                        AssumedBandwidth = "2000"
                        returnValue = StepSize * 2.0
                    Case Else
                        AssumedBandwidth = "250"
                        returnValue = StepSize * 0.25
                End Select
            Case Else
                Select Case BandmapRadio.Mode
                    Case "LSB", "USB"
                        AssumedBandwidth = "2700"
                        returnValue = StepSize * 2.7
                    Case Else
                        AssumedBandwidth = "500"
                        returnValue = StepSize * 0.5
                End Select
        End Select
        Return returnValue

    End Function

    ''' <summary>
    ''' Returns the top y of a bandwidth bar of length len for the marker label ctl, measured
    ''' relative to Panel2.
    ''' </summary>
    Private Function BandwidthPosition(ctl As Label, len As Integer) As Integer

        Dim scrPos As Integer = ctl.Top + ctl.Height / 2 - Panel2.Top ' screen position of right click

        ' The side of the marker the bar extends to depends on lbl_Mode.Text and the scale
        ' direction. For USB in normal orientation the bar runs down from the marker, and in
        ' reverse it runs up; LSB is the mirror image.
        Select Case lbl_Mode.Text
            Case "USB"
                If IsReverse() Then
                    Return scrPos - len
                Else
                    Return scrPos
                End If
            Case "LSB"
                If IsReverse() Then
                    Return scrPos
                Else
                    Return scrPos - len
                End If
            Case Else
                ' Other modes centre the bar on the marker. With scrPos 200 and len 27 the result
                ' 186.5 is converted to 186 by the Integer return.
                Return scrPos - len / 2
        End Select

    End Function

    ''' <summary>
    ''' Draws the receive, transmit and tolerance bars, then lays out one call label per displayed
    ''' spot between baseFreq and MaxFreq in ascending frequency order. The ByRef parameters are
    ''' only read.
    ''' </summary>
    Private Sub ShowCalls(ByRef baseFreq As Double, ByRef MaxFreq As Double, ByRef e As Graphics)

        Dim w3 As New Stopwatch
        w3.Start()

        ' The reverse layout is handled entirely by ShowCallsReverse, and nothing below runs in
        ' that case.
        If IsReverse() Then
            ShowCallsReverse(baseFreq, MaxFreq, e)
            Return
        End If


        Dim CallIndex As Short
        Dim spotTime As Date

        Try
            SetDrawingModes(e)
            CallIndex = 0
            ' The receive bar is drawn at x 0 beside Arrow2. A transmit bar of the same length is
            ' added only while TXArrow is visible.
            Dim bwlen As Integer = CInt(BandwidthLength())
            Dim bwpos As Integer = BandwidthPosition(Arrow2, bwlen)
            e.DrawLine(RxColorPen, 0, bwpos, 0, bwpos + bwlen)
            If TXArrow.Visible Then
                bwpos = BandwidthPosition(TXArrow, bwlen)
                e.DrawLine(TxColorPen, 0, bwpos, 0, bwpos + bwlen)
            End If

            ' The tolerance bar is centred on Arrow2's vertical midpoint, unlike the
            ' mode-dependent placement of the bandwidth bars.
            bwlen = CInt(TTLength())
            bwpos = CInt(Arrow2.Top + Arrow2.Height / 2 - Panel2.Top - bwlen / 2)
            e.DrawLine(AltColorPen, 0, bwpos, 0, bwpos + bwlen)

            spotTime = GMTNow()
            ' LastFrequencyPainted defaults to the top of the range and is lowered only if the
            ' loop below runs off the bottom of the form.
            LastFrequencyPainted = MaxFreq
            ' An empty range returns before the call labels from the previous paint are hidden.
            If baseFreq > MaxFreq Then
                Return
            End If

            Dim fullRadioList As List(Of PacketSpot) = PacketManager.GetAllSpotsForFrequencyRange(baseFreq, MaxFreq, Nothing)

            ' make all remote station arrow labels invisible
            For Each kvp As KeyValuePair(Of String, Label) In dictRemoteStationArrowLabel
                If kvp.Value IsNot Nothing Then
                    kvp.Value.Visible = False
                End If
            Next

            ' Networked stations are merged in as synthetic spots, flagged
            ' SpecialSpotForNetworkedStation. In them the computer name is carried in CallSign,
            ' the IP address in name and the operator in Comment.
            If MultiOpMgr IsNot Nothing AndAlso mnu_ShowNetworkStationNames.Checked Then
                For Each multiStat In MultiOpMgr.StationsAsArray()

                    If IsOtherMultiStationFreqInBandMapInterval(multiStat) Then

                        Dim NewPacketSpotForRemoteStation As New PacketSpot
                        NewPacketSpotForRemoteStation.Freq = multiStat.Freq
                        NewPacketSpotForRemoteStation.name = multiStat.IPAddress
                        NewPacketSpotForRemoteStation.Comment = Trim(multiStat.Operator_Renamed)
                        If multiStat.IsRunning Then
                            NewPacketSpotForRemoteStation.MiscText = "Run"
                        Else
                            NewPacketSpotForRemoteStation.MiscText = "S&&P"
                        End If
                        NewPacketSpotForRemoteStation.CallSign = Trim(multiStat.ComputerName)
                        NewPacketSpotForRemoteStation.SpecialSpotForNetworkedStation = True

                        ' Add to list already sorted by frequency. Need to find proper position to avoid the sort
                        Dim found = fullRadioList.FindLastIndex(Function(ps) ps.Freq <= multiStat.Freq)
                        ' FindLastIndex returns -1 when no spot is at or below the station
                        ' frequency, so the entry goes to index 0. Example: frequencies 14010,
                        ' 14020, 14020, 14030 with a station on 14020 give index 2, so the entry
                        ' is inserted at 3, after the equal frequencies.
                        fullRadioList.Insert(found + 1, NewPacketSpotForRemoteStation)

                    End If

                Next
            End If

            ' Every spot is shown when non-workable spots are enabled or the spot is a CQ.
            ' Otherwise only workable non-dupes are shown, except that workable dupes are also
            ' shown when the contest name starts with "WAE". CallIndex advances only for shown
            ' spots.
            For Each ps As PacketSpot In fullRadioList
                If IsShowNonWorkableSpots OrElse ps.IsCQ() Then
                    ShowCall(ps, baseFreq, CallIndex, spotTime, e)
                    CallIndex = CallIndex + 1
                Else
                    If ps.IsWorkable AndAlso Not ps.IsDupe Then
                        ShowCall(ps, baseFreq, CallIndex, spotTime, e)
                        CallIndex = CallIndex + 1
                    Else
                        If ps.IsWorkable AndAlso Strings.Left(Station.CurrentContest.Name, 3) = "WAE" Then
                            ShowCall(ps, baseFreq, CallIndex, spotTime, e)
                            CallIndex = CallIndex + 1
                        End If
                    End If
                End If

                ' Stops once the previous label's Top is below the form's height, recording that
                ' spot's frequency as the last one painted. The check is skipped when CallIndex
                ' has reached the last pooled label.
                If CallIndex < Callsign.Count - 1 AndAlso CallIndex > 0 AndAlso Callsign(CallIndex - 1).Top > Me.Height Then
                    LastFrequencyPainted = ps.Freq
                    Exit For
                End If
            Next

            ' Hides the unused call labels up to the first one already hidden, which assumes the
            ' visible labels form an unbroken run from index 0.
            For CallIndex = CallIndex To Callsign.Count - 1
                If Callsign(CallIndex).Visible = False Then Exit For
                Callsign(CallIndex).Visible = False
            Next

            Arrow2.BringToFront()
            If aNIMB.Visible Then aNIMB.BringToFront()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    ''' <summary>
    ''' Fills pooled label Callsign(Index) for one spot and draws a connector line from the label to
    ''' the spot's frequency on the scale.
    ''' </summary>
    Private Sub ShowCall(ByRef ps As PacketSpot, ByRef baseFreq As Double, ByRef Index As Short, ByRef GMTTime As Date, ByRef e As Graphics)
        ' The Static builder is kept between calls to this method and cleared on entry, so the
        ' label text is built without allocating a new builder each time.
        Static returnValue As New Text.StringBuilder(100)
        Dim Offset As Integer
        Dim fOffset As Double

        Try
            returnValue.Clear()
            fOffset = ps.Freq - baseFreq
            ' Pool indexes are used consecutively from 0, so at most one label needs to be added
            ' here.
            If Index > Callsign.Count - 1 Then
                AddCallsign(Index)
            End If

            ' The connector colour follows the spot frequency's segment. Digital is checked first,
            ' so a frequency matching both IsDigi and IsCW gets the digital pen.
            Dim ColorPen As Pen = Nothing
            Select Case True
                Case IsDigi(ps.Freq)
                    ColorPen = DigiPen
                Case IsCW(ps.Freq)
                    ColorPen = CWPen
                Case Else
                    ColorPen = SSBPen
            End Select
            With Callsign(Index)
                ' Tag keeps the label's current spot frequency.
                If .Tag <> ps.Freq Then
                    .Tag = ps.Freq
                End If

                Select Case ps.SpecialSpotForNetworkedStation

                    Case True
                        'Show this station in a special way different from normal spots.


                        If .Left <> Line1X1 + 24 Then .Left = Line1X1 + 24
                        Offset = CalculateOffset(fOffset, Index)
                        ' The text is shortened in steps to fit 20 characters. For example, a
                        ' 24-character "name operator Run" drops the operator, and if the result
                        ' is still over 20 characters only the name remains.
                        Dim c As String = String.Format("{0} {1} {2}", ps.CallSign, ps.Comment, ps.MiscText)
                        If c.Length > 20 Then
                            c = String.Format("{0} {1}", ps.CallSign, ps.MiscText)
                        End If
                        If c.Length > 20 Then
                            c = ps.CallSign
                        End If
                        returnValue.Append(Trim(c))

                        ' Networked-station labels are always painted in the multiplier background
                        ' with a contrasting foreground, which sets them apart from ordinary
                        ' spots.
                        .BackColor = Appstyler.MultBackColor
                        .ForeColor = ForeColorFor(Appstyler.MultBackColor)
                        If .Top <> Offset + Line1Y1 Then .Top = Offset + Line1Y1
                        If .Text <> returnValue.ToString Then
                            .Text = returnValue.ToString
                        End If
                        If .Visible = False Then
                            .Visible = True
                        End If
                        ' MiscText holds "&&" so the label shows a single ampersand, as a WinForms
                        ' Label displays "&&" as "&". The tooltip replaces it with a single "&"
                        ' because tooltips show the text literally.
                        Dim tip As String = String.Format("Computer: {0}({1}), Operator: {2}{3}Tuned to: {4} kHz, Running mode: {5}", ps.CallSign, ps.name, ps.Comment, vbCrLf, Format$(ps.Freq, "0.00"), ps.MiscText.Replace("&&", "&"))
                        If ToolTip1.Active Then
                            If ToolTip1.GetToolTip(Callsign(Index)) <> tip Then
                                ToolTip1.SetToolTip(Callsign(Index), tip)
                            End If
                        End If

                        Dim bwlen As Integer = CInt(BandwidthLength())
                        Dim bwpos As Integer = BandwidthPosition(Callsign(Index), bwlen)
                        e.DrawLine(NetworkedStationPen, 0, bwpos, 0, bwpos + bwlen)

                        ' One extra arrow label per networked station is created on first sight,
                        ' added to the form and cached by CallSign. ShowCalls hides all of them
                        ' before each pass, and only the stations drawn again are made visible.
                        Dim netStationArrowLabel As Label
                        If dictRemoteStationArrowLabel.ContainsKey(ps.CallSign) Then
                            netStationArrowLabel = dictRemoteStationArrowLabel(ps.CallSign)
                        Else
                            netStationArrowLabel = New Label()
                            Me.Controls.Add(netStationArrowLabel)

                            netStationArrowLabel.Font = New Font("Wingdings 3", 11.25!, FontStyle.Regular, GraphicsUnit.Point, CType(2, Byte))
                            netStationArrowLabel.Margin = New Padding(0)
                            netStationArrowLabel.Name = "Arrow3"
                            netStationArrowLabel.Size = New Size(14, 17)
                            netStationArrowLabel.Text = "u"


                            dictRemoteStationArrowLabel(ps.CallSign) = netStationArrowLabel
                        End If

                        netStationArrowLabel.SendToBack()
                        netStationArrowLabel.Left = Arrow2.Left
                        netStationArrowLabel.BackColor = Arrow2.BackColor
                        ' The arrow is placed on the scale at the station's own frequency
                        ' (StepSize times the distance from baseFreq), not at the label's offset
                        ' position.
                        Dim Top = StepSize * (ps.Freq - baseFreq)
                        netStationArrowLabel.Top = CInt(Line1Y1 + Top - netStationArrowLabel.Height / 2)
                        netStationArrowLabel.ForeColor = Color.Black
                        netStationArrowLabel.Visible = True
                        netStationArrowLabel.BringToFront()

                    Case False

                        Dim QSXFreq As Double = ps.QSXFreq
                        If .Left <> Line1X1 + 24 Then .Left = Line1X1 + 24
                        Offset = CalculateOffset(fOffset, Index)
                        returnValue.Append(Trim(ps.CallSign))
                        Dim tip As String = ps.CallSign & " - " & ps.SpotDescription(GMTTime, True)

                        ' When the radio is within 4 units of the spot, the tooltip adds the tuned
                        ' frequency and the offset in Hz. Example: radio 14025.30 and spot
                        ' 14025.00 give "Offset: 300 Hz".
                        If IsNear(ps.Freq, BandmapRadio.Frequency(), 4) Then tip = tip & vbCrLf & "Tuned to: " & Format(BandmapRadio.Frequency(), "0.00") & ", Offset: " & Format$(1000 * (BandmapRadio.Frequency() - ps.Freq), "0") & " Hz"
                        If ToolTip1.Active Then

                            If ToolTip1.GetToolTip(Callsign(Index)) <> tip Then
                                ToolTip1.SetToolTip(Callsign(Index), tip)
                            End If
                        End If

                        ' SetCallColor sets the label's foreground, and the dupe test below reads
                        ' it back to choose the text layout.
                        SetCallColor(ps, Index)

                        If .ForeColor <> AppStyles.DupeColor Then

                            ' do not add qsx frequency for dupes
                            If ps.QSXFreq > 0 Then
                                returnValue.Append(" ")
                                ' Below 29000 the QSX frequency is shortened to the last three
                                ' digits of its rounded value, so 14195.4 shows as "195". At 29000
                                ' and above the full value is appended.
                                If ps.QSXFreq < 29000 Then
                                    returnValue.Append(Strings.Right(Format$(ps.QSXFreq, "0"), 3))
                                Else
                                    returnValue.Append(ps.QSXFreq)
                                End If
                            End If

                            returnValue.Append(" ")
                            ' And binds tighter than Or here, so this branch is taken for
                            ' same-country spots outside the K and VE prefixes, or for
                            ' "CQ-Frequency". In that branch the bearing is shown only when the
                            ' grid has more than three characters; every other spot always shows
                            ' its bearing.
                            If ps.CountryPrefix <> "K" And ps.CountryPrefix <> "VE" And ps.CountryPrefix = Station.MyCountry.CountryPrefix Or ps.CallSign = "CQ-Frequency" Then
                                returnValue.Append(" ")
                                If Len(ps.GridSquare) > 3 Then
                                    returnValue.Append(CShort(ps.Bearing) & "°")
                                End If
                            Else
                                returnValue.Append(CShort(ps.Bearing) & "°")
                            End If
                            ' Appends the "¤" marker when GMTTimeAsDouble() is within 1 of the
                            ' spot's sunrise or sunset value.
                            If Math.Abs(ps.SunRise - GMTTimeAsDouble()) < 1 Or Math.Abs(ps.SunSet - GMTTimeAsDouble()) < 1 Then returnValue.Append(" ¤")



                            ' The grid square is added only for spots above 30000 whose grid has
                            ' more than three characters.
                            If Len(ps.GridSquare) > 3 AndAlso ps.Freq > 30000 Then

                                returnValue.Append(" " & ps.GridSquare)

                            End If
                            ' Spots up to 2 minutes old, in either direction, get " New" unless
                            ' the text starts with "CQ-" or the spot has a quality tag.
                            Dim minutes = Math.Abs(DateDiff(DateInterval.Minute, GMTTime, ps.Timestamp))
                            If minutes >= 0 AndAlso minutes <= 2 Then
                                If Strings.Left(returnValue.ToString, 3) <> "CQ-" And ps.QualityTag().Length = 0 Then returnValue.Append(" New")
                            End If

                            ' For spotters containing "#", " !" marks spots whose spotter also
                            ' contains the station's own call. Otherwise a "?" or busted quality
                            ' tag is shown, and an untagged spot gets " #"; other tags add
                            ' nothing.
                            If InStr(ps.Spotter, "#") > 0 Then
                                If InStr(ps.Spotter, Station.MyCall) > 0 Then
                                    returnValue.Append(" !")
                                Else
                                    If ps.QualityTag().Length > 0 Then
                                        If ps.QualityTag = "?" OrElse ps.IsBustedSpot Then
                                            returnValue.Append(" ")
                                            returnValue.Append(ps.QualityTag)
                                        End If
                                    Else
                                        returnValue.Append(" " & "#")
                                    End If
                                End If
                            End If

                        Else

                            ' Dupes get a shorter text: the full QSX frequency and a bearing, with
                            ' no marker, grid, New or spotter flags.
                            If ps.QSXFreq > 0 Then
                                returnValue.Append(" " & ps.QSXFreq)
                            End If
                            ' The bearing needs a grid longer than three characters when one of
                            ' these holds: a K or VE spot with a short grid while the station is
                            ' in the US or Canada, a same-country spot, or "CQ-Frequency". Every
                            ' other dupe gets the bearing unconditionally.
                            If (ps.CountryPrefix = "K" Or ps.CountryPrefix = "VE") And Station.IsUSVE And Len(ps.GridSquare) < 3 Or ps.CountryPrefix = Station.MyCountry.CountryPrefix Or ps.CallSign = "CQ-Frequency" Then
                                If Len(ps.GridSquare) > 3 Then
                                    returnValue.Append(" " & CShort(ps.Bearing) & "°")
                                End If
                            Else
                                returnValue.Append(" " & CShort(ps.Bearing) & "°")
                            End If

                        End If

                        If .Top <> Offset + Line1Y1 Then .Top = Offset + Line1Y1
                        If .Text <> returnValue.ToString Then
                            .Text = returnValue.ToString
                        End If
                        ' The background is reset on every call because the label may last have
                        ' held a networked-station or highlighted spot. The preferred-spotter
                        ' highlight is then applied on top.
                        If .BackColor <> Me.BackColor Then
                            .BackColor = Me.BackColor
                        End If
                        If ps.SpottedByPreferredSpotter Then
                            .BackColor = Appstyler.HighlightColor
                        End If

                        If .Visible = False Then
                            .Visible = True
                        End If

                End Select
            End With

            ' The connector runs from the right edge of Panel2, at the label's vertical centre
            ' relative to Line1Y1, to x 0 at the spot's pixel position fOffset * StepSize.
            e.DrawLine(ColorPen, Panel2.Width, Callsign(Index).Top + CInt(Callsign(Index).Height / 2) - Line1Y1, 0, CInt(fOffset * StepSize))
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors ShowCalls for the reversed scale, passing each displayed spot to ShowCallReverse. It
    ''' applies the same bars, networked-station merge, filtering, stop rule and label hiding.
    ''' </summary>
    Private Sub ShowCallsReverse(ByRef baseFreq As Double, ByRef MaxFreq As Double, ByRef e As Graphics)

        Dim w3 As New Stopwatch
        w3.Start()

        Dim CallIndex As Short
        Dim spotTime As Date

        Try
            SetDrawingModes(e)
            CallIndex = 0
            Dim bwlen As Integer = CInt(BandwidthLength())
            Dim bwpos As Integer = BandwidthPosition(Arrow2, bwlen)
            e.DrawLine(RxColorPen, 0, bwpos, 0, bwpos + bwlen)
            If TXArrow.Visible Then
                bwpos = BandwidthPosition(TXArrow, bwlen)
                e.DrawLine(TxColorPen, 0, bwpos, 0, bwpos + bwlen)
            End If

            bwlen = CInt(TTLength())
            bwpos = CInt(Arrow2.Top + Arrow2.Height / 2 - Panel2.Top - bwlen / 2)
            e.DrawLine(AltColorPen, 0, bwpos, 0, bwpos + bwlen)

            spotTime = GMTNow()
            LastFrequencyPainted = MaxFreq
            If baseFreq > MaxFreq Then
                Return
            End If


            Dim fullRadioList As List(Of PacketSpot) = PacketManager.GetAllSpotsForFrequencyRange(baseFreq, MaxFreq, Nothing)

            ' make all remote station arrow labels invisible
            For Each kvp As KeyValuePair(Of String, Label) In dictRemoteStationArrowLabel
                If kvp.Value IsNot Nothing Then
                    kvp.Value.Visible = False
                End If
            Next

            If MultiOpMgr IsNot Nothing AndAlso mnu_ShowNetworkStationNames.Checked Then
                For Each multiStat In MultiOpMgr.StationsAsArray()

                    If IsOtherMultiStationFreqInBandMapInterval(multiStat) Then

                        Dim NewPacketSpotForRemoteStation As New PacketSpot
                        NewPacketSpotForRemoteStation.Freq = multiStat.Freq
                        NewPacketSpotForRemoteStation.name = multiStat.IPAddress
                        NewPacketSpotForRemoteStation.Comment = Trim(multiStat.Operator_Renamed)
                        If multiStat.IsRunning Then
                            NewPacketSpotForRemoteStation.MiscText = "Run"
                        Else
                            NewPacketSpotForRemoteStation.MiscText = "S&&P"
                        End If
                        NewPacketSpotForRemoteStation.CallSign = Trim(multiStat.ComputerName)
                        NewPacketSpotForRemoteStation.SpecialSpotForNetworkedStation = True

                        ' Add to list already sorted by frequency. Need to find proper position to avoid the sort
                        Dim found = fullRadioList.FindLastIndex(Function(ps) ps.Freq <= multiStat.Freq)
                        ' The list stays in ascending frequency order here as well, so placing
                        ' spots bottom-up is left to ShowCallReverse.
                        fullRadioList.Insert(found + 1, NewPacketSpotForRemoteStation)

                    End If

                Next
            End If

            ' Uses the same filter as ShowCalls, and CallIndex advances only for spots that are
            ' shown.
            For Each ps As PacketSpot In fullRadioList

                If IsShowNonWorkableSpots OrElse ps.IsCQ() Then
                    ShowCallReverse(ps, baseFreq, CallIndex, spotTime, e)
                    CallIndex = CallIndex + 1
                Else
                    If ps.IsWorkable AndAlso Not ps.IsDupe Then
                        ShowCallReverse(ps, baseFreq, CallIndex, spotTime, e)
                        CallIndex = CallIndex + 1
                    Else
                        If ps.IsWorkable AndAlso Strings.Left(Station.CurrentContest.Name, 3) = "WAE" Then
                            ShowCallReverse(ps, baseFreq, CallIndex, spotTime, e)
                            CallIndex = CallIndex + 1
                        End If
                    End If
                End If

                ' Uses the same stopping rule as the normal layout, comparing the previous label's
                ' Top with the form's height.
                If CallIndex < Callsign.Count - 1 AndAlso CallIndex > 0 AndAlso Callsign(CallIndex - 1).Top > Me.Height Then
                    LastFrequencyPainted = ps.Freq
                    Exit For
                End If
            Next

            For CallIndex = CallIndex To Callsign.Count - 1
                If Callsign(CallIndex).Visible = False Then Exit For
                Callsign(CallIndex).Visible = False
            Next


            ' The null-conditional check makes the If condition false when aNIMB is Nothing.
            ' Unlike ShowCalls, this path does not bring Arrow2 to the front.
            If aNIMB?.Visible Then aNIMB.BringToFront()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

End Class
End Namespace
