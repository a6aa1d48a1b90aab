' Recolors the band/mode label panels from a query of logged contacts, steps the radio to the next
' or previous band button, and handles the entry window's mouse-wheel tuning, several menu items,
' audio panning and label painting. ShowNeededMults2 reads the query rows and marks which tagged
' labels are already covered. IncrementColor then advances the colour slot in BandPanelColorArray
' for each remaining label. SetButtonFreq walks ButtonTags circularly from the radio's current
' band, can skip the other radio's band in SO2R, and then picks a frequency for the new band in
' the current mode. PaintBandLabels draws the labels using those colours.
Imports System.IO
Imports AlleRel.FileData
Imports AlleRel.Database
Imports System.Data.SQLite
Imports AlleRel
Imports AlleRel.KeysAndButtons
Imports AlleRel.Options
Imports NorveNix.ClusterClass
Imports NorveNix.SharedLib
Imports System.Security.Cryptography
Imports System.Runtime.Caching
Imports System.Net.NetworkInformation.IPStatus


Namespace AlleRel.Net
Partial Public Class EntryWindow
    Inherits CYRETECBaseForm

    ''' <summary>
    ''' Returns without changes for an empty or "EXIT" query, a missing label table, or a contest
    ''' whose multiplier type is 0. Otherwise it starts with every tagged label flagged for a colour
    ''' step and clears the flag of each label that a returned row covers. Flagged labels are then
    ''' advanced one step by IncrementColor.
    ''' </summary>
    Private Sub ShowNeededMults2(ByRef MultSqlString As String, ByRef MPer As Int16)

        Try
            If (MultSqlString.ToUpper = "EXIT") Or Len(MultSqlString) = 0 Then Exit Sub
            If TlpBandLabels Is Nothing Then Exit Sub
            Dim MpValue As MultiplierValues = Station.CurrentContest.IsMultPer(MPer)
            If MpValue = 0 Then Exit Sub

            ' Reset on every call, so flags left over from an earlier query never carry into this
            ' one.
            For i As Int16 = 0 To UBound(IncrBtnColor)
                IncrBtnColor(i) = True
            Next

            Dim NumberOfModes As Int16 = UBound(ButtonModes) + 1
            ' The reader is disposed by the Using block even when an exit or an exception leaves
            ' early.
            Dim SqlDataReader As SQLiteDataReader = HaveByBandMode(MultSqlString)
            Using SqlDataReader
                ' No matching contacts means nothing is covered, so every tagged label steps one
                ' colour. PanelIndex counts all controls, because BandPanelColorArray is indexed
                ' by position in the control collection, not by tag order.
                If SqlDataReader.HasRows = False Then
                    Dim PanelIndex = -1
                    For Each ctl In TlpBandLabels.Controls
                        PanelIndex = PanelIndex + 1
                        If ctl.Tag <> "" Then
                            BandPanelColorArray(PanelIndex) = IncrementColor(BandPanelColorArray(PanelIndex))
                        End If
                    Next
                    Exit Sub
                End If

                ' For a once-per-contest multiplier, any existing row means it is already worked,
                ' so no label changes colour.
                If MpValue = MultiplierValues.ONCE Then
                    Exit Sub
                End If
                Do While SqlDataReader.Read
                    ' PSK and QPSK variants are collapsed so that, for example, "PSK63" and
                    ' "QPSK31" both match a label whose mode part is "PSK".
                    Dim ModeStr As String = NullsOk(SqlDataReader("mode"))
                    If Strings.Left(ModeStr, 3) = "PSK" Or Strings.Left(ModeStr, 4) = "QPSK" Then
                        ModeStr = "PSK"
                    End If
                    Dim PanelBand As Single = SqlDataReader("band")
                    Select Case MpValue
                        Case MultiplierValues.BYMODE
                            ' Idx counts only tagged controls, which is how IncrBtnColor is
                            ' indexed. It is advanced even for skipped labels so the two stay
                            ' aligned.
                            Dim Idx As Int16 = 0
                            For Each ctl In TlpBandLabels.Controls
                                If ctl.Tag <> "" Then
                                    If Not IncrBtnColor(Idx) Then
                                        Idx = Idx + 1
                                        Continue For
                                    End If
                                    Dim LabelParts As String()
                                    ' Tags have the form band_mode. For example, "14_CW" gives
                                    ' band 14 and mode "CW", while a tag without "_" has no mode
                                    ' part.
                                    LabelParts = Split(CStr(ctl.Tag), "_", -1, CompareMethod.Text)
                                    Dim ControlMode = If(UBound(LabelParts) > 0, LabelParts(1), "")
                                    If ControlMode <> "" Then
                                        ' Phone sidebands and AM/FM all count as one phone mode,
                                        ' so a USB contact clears every label whose mode part
                                        ' equals PhoneStringConst, on any band.
                                        If ModeStr = "LSB" OrElse ModeStr = "USB" OrElse ModeStr = "FM" OrElse ModeStr = "AM" Then
                                            If ControlMode = PhoneStringConst Then
                                                IncrBtnColor(Idx) = False
                                            End If
                                        Else
                                            If ControlMode = ModeStr Then
                                                IncrBtnColor(Idx) = False
                                            End If
                                        End If
                                    End If
                                    Idx = Idx + 1
                                End If
                            Next
                        Case MultiplierValues.BYBAND
                            Dim Idx As Int16 = 0
                            For Each ctl In TlpBandLabels.Controls
                                If ctl.Tag <> "" Then
                                    If Not IncrBtnColor(Idx) Then
                                        Idx = Idx + 1
                                        Continue For
                                    End If
                                    Dim LabelParts As String()
                                    LabelParts = Split(CStr(ctl.Tag), "_", -1, CompareMethod.Text)
                                    ' The band text is converted to Single. A row with band 14
                                    ' clears both "14_CW" and "14_PH" style labels, because the
                                    ' mode is ignored here.
                                    Dim ControlBand As Single = LabelParts(0)
                                    If ControlBand = PanelBand Then
                                        IncrBtnColor(Idx) = False
                                    End If
                                    Idx = Idx + 1
                                End If
                            Next
                        Case MultiplierValues.BYBANDMODE
                            Dim Idx As Int16 = 0
                            For Each ctl In TlpBandLabels.Controls
                                If ctl.Tag <> "" Then
                                    If Not IncrBtnColor(Idx) Then
                                        Idx = Idx + 1
                                        Continue For
                                    End If
                                    Dim LabelParts As String()
                                    LabelParts = Split(CStr(ctl.Tag), "_", -1, CompareMethod.Text)
                                    ' Both parts must match. For a row with band 7 and mode "LSB",
                                    ' only a 7 label whose mode is the phone constant is cleared.
                                    Dim ControlBand As Single = LabelParts(0)
                                    If ControlBand = PanelBand Then
                                        Dim ControlMode = If(UBound(LabelParts) > 0, LabelParts(1), "")
                                        If Trim(ControlMode) <> "" Then
                                            If ModeStr = "LSB" OrElse ModeStr = "USB" OrElse ModeStr = "FM" OrElse ModeStr = "AM" Then
                                                If ControlMode = PhoneStringConst Then
                                                    IncrBtnColor(Idx) = False
                                                    ' Leaves the label scan after the first match,
                                                    ' because one row covers at most one band/mode
                                                    ' label.
                                                    Exit For
                                                End If
                                            Else
                                                If ControlMode = ModeStr Then
                                                    IncrBtnColor(Idx) = False
                                                    Exit For
                                                End If
                                            End If
                                        End If
                                    End If
                                    Idx = Idx + 1
                                End If
                            Next
                    End Select
                Loop
                ' Final pass: each label still flagged after all rows were read has no covering
                ' contact and gets its colour stepped. It keeps the same two indexes, one over all
                ' controls and one over tagged controls only.
                Dim Idx2 As Int16 = 0
                Dim PanelIndex2 = -1
                For Each ctl In TlpBandLabels.Controls
                    PanelIndex2 = PanelIndex2 + 1
                    If ctl.Tag <> "" Then
                        If IncrBtnColor(Idx2) Then
                            BandPanelColorArray(PanelIndex2) = IncrementColor(BandPanelColorArray(PanelIndex2))
                        End If
                        Idx2 = Idx2 + 1
                    End If
                Next
            End Using
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Moves a colour one step along QBackColor, then MultBackColor, then MultiMultBackColor. Any
    ''' other input, including MultiMultBackColor itself, yields MultiMultBackColor, so repeated
    ''' calls settle there.
    ''' </summary>
    Private Function IncrementColor(ByRef CurrentColor As System.Drawing.Color)
        Dim NewColor As Object = AppStyles.MultiMultBackColor

        Select Case CurrentColor
            Case AppStyles.QBackColor
                NewColor = AppStyles.MultBackColor
            Case AppStyles.MultBackColor
                NewColor = AppStyles.MultiMultBackColor
        End Select
        Return NewColor


    End Function

    ''' <summary>
    ''' Finds the current band's index in ButtonTags. The For loop leaves BIdx at UBound + 1 when no
    ''' tag matches the radio's band. UpFreq picks the next button and otherwise the previous one,
    ''' wrapping at both ends.
    ''' </summary>
    Friend Sub SetButtonFreq(UpFreq As Boolean, Optional ByVal MakeActive As Boolean = True)
        Try
            Dim BIdx As Int16
            For BIdx = 0 To UBound(ButtonTags)
                If ButtonTags(BIdx) = BandFor(MyRadio().Frequency) Then
                    Exit For
                End If
            Next
            If UpFreq Then
                ' At the last button, or past it when no tag matched, stepping up wraps to index
                ' 0.
                If BIdx >= UBound(ButtonBands) Then
                    BIdx = 0
                    If IsSO2R Then
                        ' In SO2R, the other radio's band is skipped by one more step. The new
                        ' index is not checked against the other radio again.
                        If ButtonTags(BIdx) = BandFor(OtherRadio.Frequency) Then
                            BIdx = BIdx + 1
                        End If
                    End If
                Else
                    BIdx = BIdx + 1
                    If BIdx > UBound(ButtonBands) Then
                        BIdx = 0
                    End If
                    If IsSO2R Then
                        If ButtonTags(BIdx) = BandFor(OtherRadio.Frequency) Then
                            BIdx = BIdx + 1
                            If BIdx > UBound(ButtonBands) Then
                                BIdx = 0
                            End If
                        End If
                    End If
                End If
            Else
                If BIdx = 0 Then
                    BIdx = UBound(ButtonBands)
                    If IsSO2R Then
                        If ButtonTags(BIdx) = BandFor(OtherRadio.Frequency) Then
                            BIdx = BIdx - 1
                        End If
                    End If
                Else
                    ' When no tag matched, stepping down starts from the last button.
                    If BIdx > UBound(ButtonBands) Then
                        BIdx = UBound(ButtonBands)
                        If IsSO2R Then
                            If ButtonTags(BIdx) = BandFor(OtherRadio.Frequency) Then
                                BIdx = BIdx - 1
                            End If
                        End If
                    Else
                        BIdx = BIdx - 1
                        If BIdx < 0 Then
                            BIdx = UBound(ButtonBands)
                        End If
                        If IsSO2R Then
                            If ButtonTags(BIdx) = BandFor(OtherRadio.Frequency) Then
                                BIdx = BIdx - 1
                                If BIdx < 0 Then
                                    BIdx = UBound(ButtonBands)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            Dim FRow As BandModeFrequency = Nothing

            ' Tags are multiplied by 1000 and compared against kHz thresholds. For example, tag 14
            ' gives 14000, which is treated as the 14 MHz band.
            Dim FFrequency As Single = ButtonTags(BIdx) * 1000
            Dim FModeString As String = ModeClass.ContactMode(Station.FocusWindowNr, -1)
            ' Applies the sideband convention for the target band. LSB becomes USB at 14000 and
            ' above, and USB becomes LSB at 7000 and below. A 10000 target keeps whichever
            ' sideband is set.
            If FModeString = "LSB" AndAlso FFrequency >= 14000 Then
                FModeString = "USB"
                MyRadio.SetMode(FModeString, False, True)
            ElseIf FModeString = "USB" AndAlso FFrequency <= 7000 Then
                FModeString = "LSB"
                MyRadio.SetMode(FModeString, False, True)
            End If
            ' Asks the radio's frequency manager for a stored frequency for this band and mode.
            ' The value is passed through a Double and copied back into FFrequency after the call.
            With MyRadio()
                Select Case FModeString
                    Case ""
                        Dim Dblfreq As Double
                        Dblfreq = FFrequency
                        FRow = .FreqMgr.BandModeFrequencyFor(Dblfreq, ModeClass.ContactMode(Station.FocusWindowNr, -1))
                        FFrequency = Dblfreq
                    Case "CW", "LSB", "USB", "SSB"
                        Dim Dblfreq As Double
                        Dblfreq = FFrequency
                        FRow = .FreqMgr.BandModeFrequencyFor(Dblfreq, FModeString)
                        FFrequency = Dblfreq
                    Case "RTTY", "PSK31"
                        Dim Dblfreq As Double
                        Dblfreq = FFrequency
                        FRow = .FreqMgr.BandModeFrequencyFor(Dblfreq, FModeString)
                        FFrequency = Dblfreq
                        ' For the digital modes listed here, the focused entry window also
                        ' reinitialises its digital port or load for that mode.
                        Station.EntryWindowFor(Station.FocusWindowNr).ReInitializeDigitalPortorLoad(FModeString)
                    Case Else
                        LogError("SetButtonFreq() Unknown ModeStr = " & FModeString)
                End Select
                ' A returned row is clamped into the band limits computed from FFrequency. For
                ' example, a stored frequency below BandBottom is replaced by BandBottom.
                If TypeName(FRow) <> "Nothing" Then
                    If FRow.Frequency < BandBottom(FFrequency) Then
                        .SetFrequency(BandBottom(FFrequency), MakeActive, False, True, True)
                    ElseIf FRow.Frequency > BandTop(FFrequency) Then
                        .SetFrequency(BandTop(FFrequency), MakeActive, False, True, True)
                    Else
                        .SetFrequency(FRow.Frequency, MakeActive, False, True, True)
                    End If
                Else
                    ' Without a stored row, the first column of the mode's band table is used.
                    ' Digital modes fall back to the CW table when the digital entry is 0. This
                    ' path always passes True for activation, whatever MakeActive is.
                    Select Case FModeString
                        Case "CW", "CW-R"
                            .SetFrequency(CWBands(BandIndexFor(FFrequency), 0), True, False, False, True)
                        Case "LSB", "USB", "SSB"
                            .SetFrequency(SSBBands(BandIndexFor(FFrequency), 0), True, False, False, True)
                        Case Else
                            If DigiBands(BandIndexFor(FFrequency), 0) = 0 Then
                                .SetFrequency(CWBands(BandIndexFor(FFrequency), 0), True, False, False, True)
                            Else
                                .SetFrequency(DigiBands(BandIndexFor(FFrequency), 0), True, False, False, True)
                            End If
                    End Select
                End If
            End With
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Sub mnu_SetSkin_Click(sender As Object, e As EventArgs) Handles mnu_SetSkin.Click

        ShowAWindow("ApplicationStylesEditor")
    End Sub

    Private Sub mnu_MultiOpMode_Click_1(sender As Object, e As EventArgs) Handles mnu_MultiOpMode.Click
        ' Reuses the network status handler.
        mnu_NetworkStatus_Click(Me, New EventArgs)
    End Sub

    Private Sub EntryWindow_MouseWheel(sender As Object, e As MouseEventArgs) Handles Me.MouseWheel
        ' Builds a one-pixel rectangle at the cursor's screen position. Only wheel turns while the
        ' cursor is over this window tune this radio. Other turns are handed to Station.
        Dim mp As Point = Control.MousePosition
        Dim Sr As New Rectangle
        Sr.X = mp.X
        Sr.Y = mp.Y
        Sr.Width = 1
        Sr.Height = 1
        Dim IsWithBounds As Boolean = Me.Bounds.IntersectsWith(Sr)
        If IsWithBounds Then
            ' A positive Delta tunes down unless IsReverseUpDown is set, which swaps the two
            ' directions.
            If e.Delta > 0 Then
                If IsReverseUpDown Then
                    MyRadio.TuneUp()
                Else
                    MyRadio.TuneDown()
                End If
            Else
                If IsReverseUpDown Then
                    MyRadio.TuneDown()
                Else
                    MyRadio.TuneUp()
                End If
            End If
        Else
            Station.RaiseMouseWheel(sender, e)
        End If
    End Sub

    Private Sub MainMenu1_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles MainMenu1.ItemClicked
        ' Refreshed each time a top-level menu item is clicked, so the enabled states follow the
        ' current network, multi-op and rotor settings.
        mnu_HelpAbout.Text = "About V" & SharedLib.AppVersion
        mnu_ToolsTalk.Enabled = (IsMultiUserAndMultiOpMgrMyStation())
        mnu_Rotors.Enabled = IsDisplayMyRotors Or IsDisplayNetworkRotors
    End Sub

    Private Sub mnu_AudioSetup_Click(sender As Object, e As EventArgs) Handles mnu_AudioSetup.Click
        ShowAWindow(Of Audio)()
    End Sub

    ''' <summary>
    ''' Sends wave playback to this radio's TX audio device and pans it by SO2RNaudioOption. In the
    ''' split options, radio 2 takes the opposite channel to radio 1. Failures show an error box
    ''' instead of being rethrown.
    ''' </summary>
    Public Sub SetWavePlayerDeviceNr()
        Try
            NAudioPlayer.WaveOutputDeviceNumber = GetTxAudioDeviceNumber(RadioNr)
            Select Case SO2RNaudioOption
                Case DualWinradioAudio.EACH_RADIO_OWN_AUDIODEVICE, DualWinradioAudio.MIX_ONE_AUDIODEVICE
                    NAudioPlayer.PlayCenter()
                Case DualWinradioAudio.RADIO1_LEFT_RADIO2_RIGHT
                    If RadioNr = 2 Then
                        NAudioPlayer.PlayRight()
                    Else
                        NAudioPlayer.PlayLeft()
                    End If
                Case DualWinradioAudio.RADIO1_RIGHT_RADIO2_LEFT
                    If RadioNr = 2 Then
                        NAudioPlayer.PlayLeft()
                    Else
                        NAudioPlayer.PlayRight()
                    End If
            End Select
        Catch ex As Exception
            MsgBox(Me("ERRORPLAYINGWAV"), MsgBoxStyle.Critical, "Error Sending Wave File")
        End Try
    End Sub

    Private Sub MainMenu1_MenuActivate(sender As Object, e As EventArgs) Handles MainMenu1.MenuActivate
        Me.Focus()
    End Sub

    Private Sub EnableSqliteDBProfilingToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EnableSqliteDBProfilingToolStripMenuItem.Click
        ' The menu check mark follows the flag. The profiler is closed on every toggle, whether
        ' profiling was just turned on or off.
        IsSqliteDbProfilingEnabled = Not IsSqliteDbProfilingEnabled
        EnableSqliteDBProfilingToolStripMenuItem.Checked = IsSqliteDbProfilingEnabled
        SqliteDbProfiler.Close()
    End Sub

    ''' <summary>
    ''' Paint handler for band labels, bound late through sender. Every label's text colour is set
    ''' from its back colour. Only the label held in CurrentBandModeLabelVar also gets a rounded
    ''' outline, inset 2 pixels with corner size 12, in that same text colour.
    ''' </summary>
    Private Sub PaintBandLabels(sender As Object, e As PaintEventArgs)

        Try
            sender.forecolor = ForeColorFor(sender.backcolor)
            If CurrentBandModeLabelVar IsNot sender Then
                Exit Sub
            End If
            DrawRoundedRectangle(e.Graphics, sender.DisplayRectangle.x + 2, sender.displayrectangle.y + 2,
                                 sender.displayrectangle.width - 5, sender.displayrectangle.height - 4, 12,
                                 ForeColorFor(sender.backcolor))

        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

End Class

End Namespace
