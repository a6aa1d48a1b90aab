' Draws one spot on the graphical bandmap when frequencies rise toward the top, and manages the
' per-radio button grid. ShowCallReverse places a pooled callsign label for each spot, builds its
' text and tooltip, and draws a line from the label to the spot's frequency height using
' CalculateOffsetReverse. Repaints are debounced: SchedulePaintBandMap restarts a one-shot timer
' whose tick refreshes the form. The dial-tracking tick also refreshes when the displayed
' frequency moves. LoadButtons fills 36 buttons from lookup-table rows and sizes the grid rows to
' match, and EditButtons chains editing, reloading, brace checking and relayout.
Imports System.Text
Imports System.Runtime.CompilerServices
Imports System.Data.SQLite

Namespace AlleRel.Net
Partial Public Class GraphicalBandmap
    Inherits CYRETECBaseForm

    ''' <summary>
    ''' Index picks the pooled label for this spot, and baseFreq is the frequency at Line1.Y2.
    ''' StepSize is pixels per kHz, so a spot 2.5 kHz above the base with StepSize 10 sits 25 pixels
    ''' above Line1.Y2.
    ''' </summary>
    Private Sub ShowCallReverse(ByRef ps As PacketSpot, ByRef baseFreq As Double, ByRef Index As Short, ByRef GMTTime As DateTime, ByRef e As System.Drawing.Graphics)
        ' Static keeps one builder across every call, so it must be cleared first; otherwise text
        ' from the previous spot would carry over.
        Static MyStringBuilder As New StringBuilder(100)
        Dim LabelTopBuf As Integer
        Dim FOffset As Double
        Dim TunedFrequency As Double
        Dim PacketSpotDesc As String = ""
        Dim timeOffset As Long

        Try
            MyStringBuilder.Clear()
            FOffset = ps.Freq - baseFreq

            ' The label pool grows lazily; an index one past the end adds a label before
            ' Callsign(Index) is read.
            If Index > Callsign.Count - 1 Then
                AddCallsign(Index)
            End If
            Dim MyPen As Pen = Nothing
            ' Select Case True takes the first matching test, so a frequency counted as both
            ' digital and CW gets the digital pen.
            Select Case True
                Case AlleRelCommon.IsDigi(ps.Freq)
                    MyPen = DigiPen
                Case AlleRelCommon.IsCW(ps.Freq)
                    MyPen = CWPen
                Case Else
                    MyPen = SSBPen
            End Select

            Dim MyCallSign As Label = Callsign(Index)
            If (MyCallSign.Tag <> ps.Freq) Then
                MyCallSign.Tag = ps.Freq
            End If


            Select Case ps.SpecialSpotForNetworkedStation
                Case True
                    If MyCallSign.Left <> Line1X1 + 24 Then
                        MyCallSign.Left = Line1X1 + 24
                    End If
                    ' Both branches place labels the same way; CalculateOffsetReverse already
                    ' keeps each label from overlapping the previous one.
                    LabelTopBuf = Line1.Y2 - CalculateOffsetReverse(FOffset, Index)
                    ' The description is shortened in two steps to fit 20 characters. If call,
                    ' comment and text are too long, the comment is dropped, and if that is still
                    ' too long, only the callsign is shown.
                    PacketSpotDesc = $"{ps.CallSign} {ps.Comment} {ps.MiscText}"
                    If PacketSpotDesc.Length > 20 Then
                        PacketSpotDesc = $"{ps.CallSign} {ps.MiscText}"
                    End If
                    If PacketSpotDesc.Length > 20 Then
                        PacketSpotDesc = ps.CallSign
                    End If

                    MyStringBuilder.Append(Trim(PacketSpotDesc))
                    If MyCallSign.BackColor <> Appstyler.MultBackColor Then
                        MyCallSign.BackColor = Appstyler.MultBackColor
                    End If

                    If MyCallSign.ForeColor <> AlleRelCommon.ForeColorFor(Appstyler.MultBackColor) Then
                        MyCallSign.ForeColor = AlleRelCommon.ForeColorFor(Appstyler.MultBackColor)
                    End If

                    Select Case LabelTopBuf
                        Case MyCallSign.Top
                            'Nothing to do
                        Case Else
                            MyCallSign.Top = LabelTopBuf
                    End Select

                    If MyCallSign.Text <> MyStringBuilder.ToString Then
                        MyCallSign.Text = MyStringBuilder.ToString
                    End If
                    If MyCallSign.Visible = False Then
                        MyCallSign.Visible = True
                    End If


                    'Tooltip for special spots shows computer, operator, tuned frequency and running mode
                    Dim sMessage1 As String
                    ' "&&" in the running-mode text is collapsed to a single "&" for display in
                    ' the tooltip.
                    sMessage1 = $"Computer: {ps.CallSign}({ps.name}), Operator: {ps.Comment}{vbCrLf}Tuned to: {Format(ps.Freq, "0.00")} kHz, Running mode: {ps.MiscText.Replace("&&", "&")}"
                    If ToolTip1.Active Then
                        If ToolTip1.GetToolTip(Callsign(Index)) <> sMessage1 Then
                            ToolTip1.SetToolTip(Callsign(Index), sMessage1)
                        End If
                    End If

                    ' Marks the networked station's bandwidth as a vertical bar at x = 0, placed
                    ' relative to its callsign label.
                    Dim length As Integer = CInt(BandwidthLength())
                    Dim position As Integer = BandwidthPosition(Callsign(Index), length)
                    e.DrawLine(NetworkedStationPen, 0, position, 0, position + length)

                    Dim arrowLabel As Label
                    ' Keeps one arrow label per remote callsign in the dictionary, so repeated
                    ' paints move the same control instead of adding a new one to Controls each
                    ' time.
                    If dictRemoteStationArrowLabel.ContainsKey(ps.CallSign) Then
                        arrowLabel = dictRemoteStationArrowLabel(ps.CallSign)
                    Else
                        arrowLabel = New Label
                        Controls.Add(arrowLabel)
                        arrowLabel.Font = New Font("Wingdings 3", 11.25!, FontStyle.Regular, GraphicsUnit.Point, CType(2, Byte))
                        arrowLabel.Margin = New Padding(0)
                        arrowLabel.Name = "Arrow3"
                        arrowLabel.Size = New Size(14, 17)
                        arrowLabel.Text = "u"
                        dictRemoteStationArrowLabel(ps.CallSign) = arrowLabel
                    End If

                    With arrowLabel
                        .SendToBack()
                        .Left = Arrow2.Left
                        .BackColor = Arrow2.BackColor
                        ' Subtracting half the label height centres the arrow on the spot's
                        ' frequency. For example, StepSize 10 and a spot 3 kHz above the base
                        ' gives a top of Line1.Y2 - 30 - Height/2.
                        Dim yDouble As Double = StepSize * (ps.Freq - baseFreq)
                        .Top = Line1.Y2 - yDouble - .Height / 2
                        .ForeColor = Color.Black
                        .Visible = True
                        .BringToFront()
                    End With

                Case Else

                    ' A QSX value of 0 or less means no listening frequency, and nothing is
                    ' appended for it below.
                    TunedFrequency = ps.QSXFreq

                    If MyCallSign.Left <> Line1X1 + 24 Then
                        MyCallSign.Left = Line1X1 + 24
                    End If
                    LabelTopBuf = Line1.Y2 - CalculateOffsetReverse(FOffset, Index)

                    MyStringBuilder.Append(Trim(ps.CallSign))
                    Dim strTooltipText = ps.CallSign + " - " + ps.SpotDescription(GMTTime, True)
                    ' The tuned frequency and offset are added only when the radio is within 4 of
                    ' the spot. For example, radio 14025.10 and spot 14025.00 gives an offset of
                    ' 1000 × 0.10 = 100 Hz.
                    If AlleRelCommon.IsNear(ps.Freq, BandmapRadio.Frequency(), 4) Then
                        strTooltipText += vbCrLf + "Tuned to: " + Format(BandmapRadio.Frequency(), "0.00") + ", Offset: " + Format(1000 * (BandmapRadio.Frequency() - ps.Freq), "0") + " Hz"
                    End If
                    If ToolTip1.Active Then
                        If (ToolTip1.GetToolTip(Callsign(Index)) <> strTooltipText) Then
                            ToolTip1.SetToolTip(Callsign(Index), strTooltipText)
                        End If
                    End If

                    ' SetCallColor runs before the dupe test because the test reads the fore
                    ' colour it sets.
                    SetCallColor(ps, Index)
                    If MyCallSign.ForeColor <> AlleRelCommon.AppStyles.DupeColor Then
                        ' Not Dupe
                        If TunedFrequency > 0 Then
                            MyStringBuilder.Append(" ")
                            ' Below 29000 kHz only the last three digits of the whole-kHz QSX are
                            ' shown, so 14025.3 formats as "14025" and appends "025". Higher
                            ' frequencies are appended in full.
                            If TunedFrequency < 29000 Then
                                MyStringBuilder.Append(Strings.Right(Format(TunedFrequency, "0"), 3))
                            Else
                                MyStringBuilder.Append(TunedFrequency)
                            End If
                        End If
                        MyStringBuilder.Append(" ")
                        ' And binds tighter than Or here. Spots from the operator's own country,
                        ' other than K and VE, and the CQ-Frequency entry show a bearing only when
                        ' their grid has more than three characters; all others always show one.
                        If ps.CountryPrefix <> "K" And ps.CountryPrefix <> "VE" And ps.CountryPrefix = AlleRelCommon.Station.MyCountry.CountryPrefix Or ps.CallSign = "CQ-Frequency" Then
                            MyStringBuilder.Append(" ")
                            If Len(ps.GridSquare) > 3 Then
                                MyStringBuilder.Append(CStr(CShort(ps.Bearing)) & "°")
                            End If

                        Else

                            MyStringBuilder.Append(CStr(CShort(ps.Bearing)) & "°")
                        End If

                        ' Adds the " ¤" marker when either the spot's sunrise or its sunset is
                        ' within 1 of the current GMT time value.
                        If Math.Abs(ps.SunRise - SharedCode.GMTTimeAsDouble) < 1 Or Math.Abs(ps.SunSet - SharedCode.GMTTimeAsDouble) < 1 Then
                            MyStringBuilder.Append(" ¤")
                        End If

                        ' The grid square is appended only above 30000 kHz, and only when it has
                        ' more than three characters.
                        If Len(ps.GridSquare) > 3 Then
                            If ps.Freq > 30000 Then
                                MyStringBuilder.Append(" " & ps.GridSquare)
                            End If
                        End If

                        ' DateDiff counts whole minutes in either direction, and Abs makes it
                        ' non-negative. A spot at most 2 minutes old is tagged " New" unless the
                        ' text starts with "CQ-" or a quality tag is already set.
                        timeOffset = Math.Abs(DateAndTime.DateDiff(DateInterval.Minute, GMTTime, ps.Timestamp))
                        If timeOffset >= 0 AndAlso timeOffset <= 2 Then
                            If Strings.Left(MyStringBuilder.ToString, 3) <> "CQ-" And ps.QualityTag.Length = 0 Then
                                MyStringBuilder.Append(" New")
                            End If
                        ElseIf timeOffset >= 20 Then
                        End If
                        ' These markers apply only to spotters containing "#". " !" is used when
                        ' the spotter string contains the own call. Otherwise a "?" or busted
                        ' quality tag is shown, and with no tag at all " #" is shown.
                        If InStr(ps.Spotter, "#") > 0 Then
                            If InStr(ps.Spotter, AlleRelCommon.Station.MyCall) > 0 Then
                                MyStringBuilder.Append(" !")
                            Else
                                If ps.QualityTag.Length > 0 Then
                                    If ps.QualityTag = "?" OrElse ps.IsBustedSpot Then
                                        MyStringBuilder.Append(" ")
                                        MyStringBuilder.Append(ps.QualityTag)
                                    End If
                                Else
                                    MyStringBuilder.Append(" #")
                                End If
                            End If
                        End If

                    Else
                        ' Is Dupe
                        If ps.QSXFreq > 0 Then
                            MyStringBuilder.Append(" " & CStr(ps.QSXFreq))
                        End If
                        If (ps.CountryPrefix = "K" Or ps.CountryPrefix = "VE") And AlleRelCommon.Station.IsUSVE() And Len(ps.GridSquare) < 3 Or ps.CountryPrefix = AlleRelCommon.Station.MyCountry.CountryPrefix Or ps.CallSign = "CQ-Frequency" Then
                            If Len(ps.GridSquare) > 3 Then
                                MyStringBuilder.Append(" " & CStr(CShort(ps.Bearing)) & "°")
                            End If

                        Else

                            MyStringBuilder.Append(" " & CStr(CShort(ps.Bearing)) & "°")
                        End If
                    End If

                    Select Case LabelTopBuf
                        Case MyCallSign.Top
                        Case Else
                            MyCallSign.Top = LabelTopBuf
                    End Select
                    If MyCallSign.Text <> MyStringBuilder.ToString Then
                        MyCallSign.Text = MyStringBuilder.ToString
                    End If
                    ' The background is reset to the form colour on every paint, so a label reused
                    ' from a preferred-spotter spot loses its highlight unless this spot sets it
                    ' again.
                    If MyCallSign.BackColor <> Me.BackColor Then
                        MyCallSign.BackColor = Me.BackColor
                    End If
                    If ps.SpottedByPreferredSpotter Then
                        MyCallSign.BackColor = Appstyler.HighlightColor
                    End If

                    If MyCallSign.Visible = False Then
                        MyCallSign.Visible = True
                    End If

            End Select

            ' The connecting line runs from the right edge at the label's vertical middle to x = 0
            ' at the spot's frequency height. Line1Y1 and Panel2.Top are subtracted to move both
            ' ends into the drawing surface's coordinates.
            e.DrawLine(MyPen, Panel2.Width, MyCallSign.Top + CInt(MyCallSign.Height / 2) - Line1Y1, 0, Line1.Y2 - Panel2.Top - CInt(FOffset * StepSize))
            MyCallSign = Nothing
        Catch ex As Exception
            ' Any failure in placing or drawing one spot goes to HandleError, so a single bad spot
            ' does not stop the caller.
            HandleError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' In the normal direction the result is measured down from Line1Y1, and reverse mode delegates
    ''' entirely. The label starts half a box above the frequency's offset so it is centred on it.
    ''' If the previous label's bottom would overlap, the label is pushed to 0.5 pixel below that
    ''' bottom.
    ''' </summary>
    Private Function CalculateOffset(ByRef Offset As Double, ByRef Index As Short) As Double
        Dim oldoffset As Double
        If IsReverse() Then Return CalculateOffsetReverse(Offset, Index)

        Dim BoxHeight As Integer = Callsign(Index).Height

        oldoffset = (Offset * StepSize) - BoxHeight / 2

        If Index > 0 Then
            If Callsign(Index - 1).Top + BoxHeight > Line1Y1 + oldoffset Then
                oldoffset = 0.5 + Callsign(Index - 1).Top + BoxHeight - Line1Y1
            End If
        End If

        Return oldoffset
    End Function
    ''' <summary>
    ''' Returns a distance up from Line1.Y2, and the caller uses Line1.Y2 minus this value as the
    ''' label top. With StepSize 10, offset 2.5 and BoxHeight 14 that is 25 + 7 = 32, which centres
    ''' the label on the frequency.
    ''' </summary>
    Private Function CalculateOffsetReverse(ByRef Offset As Double, ByRef Index As Short) As Double
        Dim oldoffset As Double

        Dim BoxHeight As Integer = Callsign(Index).Height

        oldoffset = (Offset * StepSize) + BoxHeight / 2

        ' This relies on labels being placed in index order, each one above the previous. If the
        ' new top would sit below the previous top minus BoxHeight, the value is set so the top
        ' lands exactly at Callsign(Index - 1).Top - BoxHeight.
        If Index > 0 Then
            If Callsign(Index - 1).Top - BoxHeight < Line1.Y2 - oldoffset Then
                oldoffset = Line1.Y2 - Callsign(Index - 1).Top + BoxHeight
            End If
        End If


        Return oldoffset
    End Function


    ''' <summary>
    ''' The tick disables its own timer, so each schedule call gives one repaint. Resetting the
    ''' interval means a 700 ms delay set by SchedulePaintBandMapSlow applies only to that one wait.
    ''' </summary>
    Private Sub PaintBandMapTimer_Tick(sender As Object, e As EventArgs)
        Try
            ' TypeName returns "Nothing" for a null reference, so no painting happens before a
            ' radio is attached.
            If TypeName(BandmapRadio) = "Nothing" Then Exit Sub
            PaintBandMapTimer.Enabled = False
            PaintBandMapTimer.Interval = AlleRelCommon.BandMapPaintTimerVal
            Refresh()
        Catch ex As Exception
            HandleError(ex)
        End Try

    End Sub

    Private Sub DialTrackingTimer_Tick(sender As Object, e As EventArgs)
        Try
            If TypeName(BandmapRadio) = "Nothing" Then Exit Sub

            ' Tracking runs only while the scroll-lock button shows the unlocked glyph and the
            ' radio's shielded target time is less than 300 TimeGetTime units old. A refresh
            ' happens only when the displayed frequency actually changed.
            If ScrollLock.Text = "🔓" AndAlso AlleRelCommon.TimeGetTime - BandmapRadio.ShieldedTargetFrequencyTime < 300 Then
                Dim NewFreq As Double = CurrentDisplayFrequency()
                If NewFreq <> CenterFreq Then
                    ' Dial moved, update Bandmap
                    CenterFreq = NewFreq
                    Refresh()
                End If
            End If
        Catch ex As Exception
            HandleError(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Disabling and then enabling restarts the countdown, so a burst of requests leads to a single
    ''' paint after the last one.
    ''' </summary>
    Public Sub SchedulePaintBandMap()
        If AlleRelCommon.IsNotObject(BandmapRadio) Then Exit Sub
        PaintBandMapTimer.Enabled = False
        PaintBandMapTimer.Enabled = True

    End Sub

    'Slow when the entire display doesn't have to be refreshed
    Public Sub SchedulePaintBandMapSlow()
        If AlleRelCommon.IsNotObject(BandmapRadio) Then Exit Sub

        PaintBandMapTimer.Enabled = False
        PaintBandMapTimer.Interval = 700
        PaintBandMapTimer.Enabled = True

    End Sub

    Private Sub FontSizer_ValueChanged(sender As Object, e As EventArgs) Handles FontSizer.ValueChanged

        ' Changes made while the form is still loading are ignored, so initialising the control
        ' does not save a font size.
        If Not IsFormLoaded Then Exit Sub
        AlleRelCommon.AppStyles.SetAdjustedFont(Me.Name, CInt(FontSizer.Value))
        Appstyler_FontsChanged()
        AlleRelCommon.SetFocusMainInvoker()

    End Sub

    ''' <summary>
    ''' Updates the mode label, RIT visibility and radio controls, then asks for a debounced repaint
    ''' rather than painting at once.
    ''' </summary>
    Private Sub BandmapRadio_ModeChange()
        AlleRelCommon.Trace("BandmapRadio_ModeChange   Radio Nr = " & BandmapRadio.RadioNr, AlleRelCommon.TraceOption.TraceBandmap)
        With BandmapRadio
            lbl_Mode.Text = .Mode
            SetRITVis()
            UpdateRadioControls()

            SchedulePaintBandMap()
            SetArrowTooltip()
        End With
    End Sub

    ''' <summary>
    ''' Reads the spotter from the clicked label's tooltip: the text after the first "[" up to the
    ''' first space, cut at the first "-". For example, "... [X1-2 rest" gives "X1". With no "[" the
    ''' search starts at the first character. An index outside the label pool gives "Unknown".
    ''' </summary>
    Private Function CurrentSpotter() As String
        Dim ToolTip As String
        If ClickIndex < 0 OrElse ClickIndex > Callsign.Count - 1 Then Return ("Unknown")

        ToolTip = Me.ToolTip1.GetToolTip(Callsign(ClickIndex))

        ToolTip = Mid(ToolTip, InStr(ToolTip, "[") + 1)
        ToolTip = AlleRelCommon.FirstToken(ToolTip, " ")

        If InStr(ToolTip, "-") > 0 Then ToolTip = Microsoft.VisualBasic.Left(ToolTip, InStr(ToolTip, "-") - 1)

        Return ToolTip

    End Function



    '_Callsign_0
    Public Function AddCallsign(indx As Integer) As Label
        ' Only label 0 auto-sizes, and later labels copy its height, so every pooled label shares
        ' the height that the offset calculations use as BoxHeight. The label name is the index as
        ' text, and it starts hidden until a spot shows it.
        Dim B1stBufLabel As Label = Callsign.AddNewBox()
        With B1stBufLabel
            .Font = AdjustedSmallFont
            .AutoSize = indx = 0
            .Height = _Callsign_0.Height
            If indx > 0 Then .Height = Callsign(0).Height
            .Width = Me.Width
            .BackColor = Appstyler.FormBackColor
            .Top = indx * 20 + 40
            .Left = 0
            .Visible = False
            .ImageAlign = ContentAlignment.MiddleLeft

            .Image = _Callsign_0.Image
            .Name = CStr(indx)
            AddHandler .MouseDown, AddressOf CallClicked
            AddHandler .DoubleClick, AddressOf CallDoubleClicked
            AddHandler .MouseMove, AddressOf CallMouseMove
        End With
        Return B1stBufLabel
    End Function

    '_FreqLbl_0
    Public Function AddFreq(indx As Integer) As Label
        ' The Tag stores the index plus one as text, and FreqClicked subtracts one to get back to
        ' the Freqlbl item.
        Dim B1stBufLabel As Label = Freqlbl.AddNewBox()

        With B1stBufLabel
            .AutoSize = True
            .Font = AdjustedSmallFont
            .Height = _FreqLbl_0.Height
            .Width = _FreqLbl_0.Width
            .Visible = False
        End With

        With B1stBufLabel
            .SendToBack()
            .Left = 1
            .ContextMenuStrip = FrequencyContextMenu
            .Tag = CStr(indx + 1)
            .BackColor = Appstyler.FormBackColor
            AddHandler .MouseDown, AddressOf FreqClicked
            ToolTip1.SetToolTip(B1stBufLabel, "Left-Click to QSY" & vbCrLf & "Right-click to set sub band")
        End With
        Return B1stBufLabel
    End Function


    ''' <summary>
    ''' Must run before the window and paint methods, since they read BandmapRadio and its radio
    ''' number.
    ''' </summary>
    Public Sub InitRadio(ByRef radio As RadioInterface)
        BandmapRadio = radio
        Me.Text = BandmapRadio.Description

        BandmapRadio.RaiseModeChange()  'Just for setting the lbl_Mode
    End Sub

    Public Sub EditButtons()
        ' The lookup type "Rad<n>Btn" ties each radio's button set to its radio number. After
        ' editing, the buttons are reloaded, checked for brace balance and laid out again through
        ' the resize handler.
        EditALookUpTable("Change Radio " & RadioNR() & " Buttons", "Rad" & RadioNR() & "Btn", "Button Label", "String to send", "", True)
        LoadButtons()
        CheckButtons()
        Me.GraphicalBandmap_Resize(Me, New System.EventArgs())
    End Sub

    Private Sub CheckButtons()
        Dim ButtonReader As SQLiteDataReader = Nothing

        Try
            ' Warns once for each stored button string whose "{" "}" pairs do not balance. Read
            ' errors are ignored, and the reader is always closed in Finally.
            ButtonReader = AlleRelCommon.AdminDb.LookupTable.SelectByType("RAD" & RadioNR() & "BTN", "AutoNR", "")
            Do While ButtonReader.Read()
                If HasBalancedEnclosures(AlleRelCommon.NullsOk(ButtonReader("key")), "{"c) = False Then
                    MessageBox.Show(AlleRelCommon.NullsOk(ButtonReader("abbreviation")) & " - " & AlleRelCommon.NullsOk(ButtonReader("key")) & " " & vbCrLf & "has unbalanced brackets {}. Fix before using it.", "Bad Radio Button", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Loop
        Catch ex As Exception
            'pass
        Finally
            CloseSQLiteDataReader(ButtonReader)
        End Try


    End Sub

    '_RadioBand_0
    Public Sub LoadButtons()
        Dim ButtonReader As SQLiteDataReader = Nothing
        Dim I As Short
        Dim Temp() As String
        Dim B As Button = Nothing

        ' Radio number 0 has no button table, so nothing is loaded.
        If RadioNR() = 0 Then Exit Sub

        Try
            If RadButton(35) Is Nothing Then 'Create them if necessary
                SetUpRadioButtons()
            End If
            'Reset all buttons
            For I = 0 To 35
                B = RadButton(I)
                B.Text = ""
                B.Tag = ""
                ToolTip1.SetToolTip(B, "Button not set.")
            Next I
            ButtonReader = AlleRelCommon.AdminDb.LookupTable.SelectByType("RAD" & RadioNR() & "BTN", "AutoNR", "")
            ' With no rows this exits at once, but Finally still closes the reader and sizes the
            ' rows using the previous Numbuttons value.
            If Not ButtonReader.Read() Then Exit Sub

            ' Rows fill buttons in AutoNR order until rows run out or all 36 are used. Numbuttons
            ' ends as the number filled, but never less than 4.
            For I = 0 To 35
                Numbuttons = Max(4, I + 1)
                B = RadButton(I)
                B.Tag = NullsOk(ButtonReader("key"))
                ToolTip1.SetToolTip(B, NullsOk(ButtonReader("Abbreviation")) & " -" & B.Tag & " - " & "(Ctl+Alt+Shift+" & btnmap(I) & ")")
                ' The button face shows the abbreviation only up to its first "|", while
                ' RadButtonLabels keeps the full string.
                Temp = Split(NullsOk(ButtonReader("abbreviation")), "|", , CompareMethod.Text)
                RadButtonLabels(I) = NullsOk(ButtonReader("abbreviation"))
                B.Text = Temp(0)
                If ButtonReader.Read() = False Then Exit For
            Next I
        Catch ex As Exception
            HandleError(ex)
        Finally
            CloseSQLiteDataReader(ButtonReader)

            For I = 0 To ButtonsPanel.RowCount - 1
                ' Rows up to floor((Numbuttons + 3) / 4) get 30 pixels and higher rows collapse to
                ' 0. For example, 6 buttons give floor(9 / 4) = 2, so rows 0 to 2 stay visible.
                If I > System.Math.Floor((Numbuttons + 3) / 4) Then
                    ButtonsPanel.RowStyles.Item(I).SizeType = SizeType.Absolute
                    ButtonsPanel.RowStyles.Item(I).Height = 0
                Else
                    ButtonsPanel.RowStyles.Item(I).SizeType = SizeType.Absolute
                    ButtonsPanel.RowStyles.Item(I).Height = 30.0!
                End If
            Next I
        End Try

    End Sub

    ''' <summary>
    ''' Gives the shortcut key shown in button tooltips: 0 to 9 map to digits, and 10 to 35 map to
    ''' ChrW(65) to ChrW(90), the letters A to Z.
    ''' </summary>
    Public Function btnmap(i As Integer) As String
        If i < 10 Then
            Return CStr(i)
        End If
        Return CStr(Microsoft.VisualBasic.ChrW(55 + i))
    End Function

    Public Sub InitWindow()
        ' These defaults apply only when no saved size exists. Each setting key ends with a space
        ' and the radio number, so each radio's bandmap keeps its own position, size and state.
        Me.Height = 235
        Me.Width = 250

        RestoreFormPosition(Me, " " & BandmapRadio.RadioNr)
        RestoreFormSize(Me, " " & BandmapRadio.RadioNr)
        RestoreFormWindowState(Me, " " & BandmapRadio.RadioNr)
        SaveIsWindowOpen(True, Me.Name & " " & BandmapRadio.RadioNr)

        GraphicalBandmap_Resize(Me, New System.EventArgs())
        If BandmapRadio IsNot Nothing AndAlso BandmapRadio.RadioNr >= 1 Then
            mnu_BringToForeground.Checked = UCase(GetCYRETECSetting("BringToForeground " & BandmapRadio.RadioNr, "False")) = "TRUE"
            ToolTip1.SetToolTip(GoCQFrequency, "Toggle between CQ (Alt-Q) and Last Non-CQ Frequency (Alt-F8)")
        End If
    End Sub

    Private Sub FreqClicked(eventSender As Object, eventArgs As MouseEventArgs)

        Dim Index As Short = CShort(Val(eventSender.tag) - 1)

        ' Holding Shift, except in SO1V setups, allows a QSY while sending and skips making this
        ' radio active and moving focus.
        Dim shiftOn As Boolean = My.Computer.Keyboard.ShiftKeyDown And Not IsSO1V
        Try
            If eventArgs.Button <> Windows.Forms.MouseButtons.Left Then
                Exit Try
            End If

            ' Without Shift, a click during sending is refused when this radio is active or has
            ' one particular interface type, and a status message is shown instead.
            If Not shiftOn AndAlso SharedCode.IsSending Then
                If BandmapRadio.IsActive() Or (BandmapRadio.RadioInterfaceType = InterfaceType.FTdx101) Then
                    ShowStatus("Can't QSY while sending", True, True, BandmapRadio.RadioNr)
                    Exit Try
                End If
            End If

            If IsSO2R Then
                BandmapRadio.SetFrequency(Val(Freqlbl.Item(Index).Text), False, False, False, True)
            Else


                BandmapRadio.SetFrequency(Val(Freqlbl.Item(Index).Text), True, False, False, True)

            End If
            ' Split is turned off after the jump, and the contest mode is set from the clicked
            ' frequency before the early exit for Shift.
            If BandmapRadio.IsSplit Then BandmapRadio.SetSplit(False)

            AlleRelCommon.Station.CurrentContest.SetMode(Val(Freqlbl.Item(Index).Text), RadioNR())

            If shiftOn Then
                Exit Try
            End If
            BandmapRadio.MakeActiveRadio()

            AlleRelCommon.Station.FocusWindowNr = BandmapRadio.RadioNr
            SetFocusMain(True)

        Catch ex As Exception
            HandleError(ex)
        End Try
        Exit Sub

    End Sub

    ''' <summary>
    ''' The first cap of 2000 always applies. With a radio attached, the step is raised so the whole
    ''' band fills the window, then clamped to 1 through 200. For example, a 400-pixel area and a
    ''' 200 kHz band give a minimum of 2.
    ''' </summary>
    Private Sub SetStepSize(ByRef newSize As Long)
        StepSize = Math.Min(2000, newSize)
        If AlleRelCommon.IsNotObject(BandmapRadio) Then Exit Sub

        Dim windowHeight As Double = (Me.Height - FrameRadio1.Height - 90)
        Dim bandWidth As Double = AlleRelCommon.BandTop(CenterFreq, "") - AlleRelCommon.BandBottom(CenterFreq, "")

        Dim minStepSize As Double = windowHeight / bandWidth

        StepSize = CLng(Math.Max(minStepSize, StepSize))
        StepSize = Math.Min(200, StepSize)
        StepSize = Math.Max(1, StepSize)

    End Sub

    Public Sub DrawTXFreq(ByRef baseFreq As Double, ByRef AFreq As Double)
        TXArrow.Visible = False

        ' If it is outside visible part of bandmap
        If Math.Abs(AFreq - CenterFreq) > 1000 Then
            Exit Sub
        End If

        Dim yDelta As Integer = CInt(CDbl((StepSize)) * (AFreq - baseFreq))

        ' Reverse mode measures up from Line1.Y2 and normal mode measures down from Line1Y1. In
        ' both, half the arrow height is subtracted to centre it on the frequency.
        If IsReverse() Then
            TXArrow.Top = CInt(Line1.Y2 - yDelta - TXArrow.Height / 2)
        Else
            TXArrow.Top = CInt(CDbl(Line1Y1 + yDelta) - CDbl(TXArrow.Height) / 2)
        End If
        TXArrow.Visible = True
        TXArrow.BringToFront()
    End Sub

End Class
End Namespace
