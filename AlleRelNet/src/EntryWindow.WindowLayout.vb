Option Explicit On

Imports System.ComponentModel
Imports System.Net.Sockets
Imports System.Data.SQLite
Imports Microsoft.VisualBasic.PowerPacks
Imports System.Drawing.Printing
Imports AlleRel.FormFieldBase


Namespace AlleRel.Net
Partial Public Class EntryWindow
    Inherits CYRETECBaseForm

    ''' <summary>
    ''' Set only by the radio 1 minimize branch. While it is True, any later layout pass runs the
    ''' restore loop, and it is cleared only once a pass reaches the sizing steps on a non-minimized
    ''' window.
    ''' </summary>
    Private AreOtherWindowsMinimized As Boolean

    ''' <summary>
    ''' Order matters: fonts are applied first, the minimize branch exits before any sizing, the
    ''' restore branch runs next, and sizing is skipped while this window is still minimized. Any
    ''' exception ends the pass early and goes to HandleError, so later sizing steps may not run.
    ''' </summary>
    Private Sub UpdateWindowLayout()
        Try
            SetControlFonts(Me)

            Dim sfm = New SkedFontsChange(Me)

            ' Font changes for every non-entry form are queued with BeginInvoke on that form's
            ' message loop instead of running inline.
            For FormIndex As Integer = My.Application.OpenForms.Count - 1 To 0 Step -1
                Dim frm As Form = My.Application.OpenForms(FormIndex)

                If Not TypeOf frm Is EntryWindow Then
                    frm.BeginInvoke(Sub() sfm.ApplySkedFontChanges())
                End If
            Next

            SetFonts(Controls)

            ' Status labels take 59%, 20% and 20% of the client width; at 1000 px that gives 590,
            ' 200 and 200.
            ToolStripStatusLabel1.Width = CInt(ClientSize.Width * 0.59)
            ToolStripStatusLabel2.Width = CInt(ClientSize.Width * 0.2)
            ToolStripStatusLabel3.Width = CInt(ClientSize.Width * 0.2)

            ' Placeholder text from the form's string indexer is set only when the label is empty,
            ' so text already shown is kept.
            If Len(BearingInfo.Text) = 0 Then
                BearingInfo.Text = Me("HDINHEREWHENENA")
            End If

            If Len(UserInfo.Text) = 0 Then
                UserInfo.Text = Me("CALLHISTHERE")
            End If

            ' Only the radio 1 window minimizes the companion windows. AreOtherWindowsMinimized
            ' records that it did, so the next non-minimized pass restores them and then clears it.
            If RadioNr = 1 And WindowState = FormWindowState.Minimized Then
                ' Each spectrum window is minimized by invoking its SetMinimized method by name.
                Dim tempSpectrumWindow As KeyValuePair(Of String, SpectrumWindow)
                For Each tempSpectrumWindow In SpectrumWindowDictionary
                    GenericInvoker(tempSpectrumWindow.Value, "SetMinimized")
                Next

                ' For each form, forms that are not yet minimized get the queued font change, and
                ' MMTTYWindowState is called with 0 for each listed engine window name. SO2RWindow
                ' is hidden and minimized on every pass when IsNotObject reports that it exists.
                For FormIndex As Integer = My.Application.OpenForms.Count - 1 To 0 Step -1
                    Dim frm As Form = My.Application.OpenForms(FormIndex)

                    If Not TypeOf frm Is EntryWindow Then
                        If frm.WindowState <> FormWindowState.Minimized Then
                            frm.BeginInvoke(Sub() sfm.ApplySkedFontChanges())
                        End If
                        MMTTYWindowState("RTTY Engine 1", 0)
                        MMTTYWindowState("RTTY Engine 2", 0)
                        MMTTYWindowState("DI1 RX Window  1 RTTY Engine", 0)
                        MMTTYWindowState("DI1 RX Window  2 RTTY Engine", 0)
                        MMTTYWindowState("DI1 RX Window  3 RTTY Engine", 0)
                        MMTTYWindowState("DI1 RX Window  4 RTTY Engine", 0)
                        MMTTYWindowState("DI2 RX Window  1 RTTY Engine", 0)
                        MMTTYWindowState("DI2 RX Window  2 RTTY Engine", 0)
                        MMTTYWindowState("DI2 RX Window  3 RTTY Engine", 0)
                        MMTTYWindowState("DI2 RX Window  4 RTTY Engine", 0)

                    End If

                    If Not IsNotObject(SO2RWindow) Then
                        SO2RWindow.Visible = False
                        SO2RWindow.WindowState = FormWindowState.Minimized
                    End If
                Next

                ' Recorded so the next pass knows to bring these windows back.
                AreOtherWindowsMinimized = True

                ' Leaves before the sizing code, because a minimized window has nothing to lay
                ' out.
                Exit Sub
            End If

            If AreOtherWindowsMinimized Then
                For FormIndex As Integer = My.Application.OpenForms.Count - 1 To 0 Step -1
                    Dim frm As Form = My.Application.OpenForms(FormIndex)

                    ' And binds tighter than Or, so only a form named DigitalMultiRXWindow is
                    ' skipped, and only while either attached RX flag is on; every other form gets
                    ' the font change.
                    If Not (frm.Name = "DigitalMultiRXWindow" And EnableAttachedRXWins1 Or frm.Name = "DigitalMultiRXWindow" And EnableAttachedRXWins2) Then
                        frm.BeginInvoke(Sub() sfm.ApplySkedFontChanges())
                    End If
                    ' WSJTCode1 is placed at 90% of screen width and 60% of height; on a 1920x1080
                    ' screen that is (1728, 648). WSJTCode2 below uses 65%, giving (1728, 702).
                    If frm.Text = "WSJTCode1" Then
                        frm.BeginInvoke(Sub()
                                            WSJTCode1.StartPosition = FormStartPosition.Manual
                                            WSJTCode1.Location = New Point((0.9 * My.Computer.Screen.Bounds.Width), (0.6 * My.Computer.Screen.Bounds.Height))

                                        End Sub)

                    End If
                    If frm.Text = "WSJTCode2" Then
                        frm.BeginInvoke(Sub()
                                            WSJTCode2.StartPosition = FormStartPosition.Manual
                                            WSJTCode2.Location = New Point((0.9 * My.Computer.Screen.Bounds.Width), (0.65 * My.Computer.Screen.Bounds.Height))

                                        End Sub)
                    End If

                    ' MMTTYWindowState is called with 2 for the same engine window names in the
                    ' restore pass.
                    MMTTYWindowState("RTTY Engine 1", 2)
                    MMTTYWindowState("RTTY Engine 2", 2)
                    MMTTYWindowState("DI1 RX Window  1 RTTY Engine", 2)
                    MMTTYWindowState("DI1 RX Window  2 RTTY Engine", 2)
                    MMTTYWindowState("DI1 RX Window  3 RTTY Engine", 2)
                    MMTTYWindowState("DI1 RX Window  4 RTTY Engine", 2)
                    MMTTYWindowState("DI2 RX Window  1 RTTY Engine", 2)
                    MMTTYWindowState("DI2 RX Window  2 RTTY Engine", 2)
                    MMTTYWindowState("DI2 RX Window  3 RTTY Engine", 2)
                    MMTTYWindowState("DI2 RX Window  4 RTTY Engine", 2)

                    ' Only forms whose Name equals this form's Name are checked here. An entry
                    ' window other than radio 1 is set back to normal and shown with its position
                    ' and size restored under key "2".
                    If frm.Name = Me.Name Then
                        If TypeOf frm Is EntryWindow Then
                            Dim EWindow = CType(frm, EntryWindow)
                            If EWindow.RadioNr <> 1 Then
                                EWindow.WindowState = FormWindowState.Normal
                                RestoreFormPosition(EWindow, "2", "")
                                RestoreFormSize(EWindow, "2", "")
                                EWindow.Visible = True
                                EWindow.Show()
                            End If
                        End If
                    End If

                    ' This second queued call runs after the location call above on the same form
                    ' and sets the window state stored for that name.
                    If frm.Text = "WSJTCode1" Then
                        frm.BeginInvoke(Sub()
                                            WSJTCode1.StartPosition = FormStartPosition.Manual
                                            WSJTCode1.WindowState = GetWindowStateByName("WSJTCode1")
                                        End Sub)

                    End If
                    If frm.Text = "WSJTCode2" Then
                        frm.BeginInvoke(Sub()
                                            WSJTCode2.StartPosition = FormStartPosition.Manual
                                            WSJTCode2.WindowState = GetWindowStateByName("WSJTCode2")
                                        End Sub)
                    End If
                Next

                ' Both branches restore both bandmaps; the active radio only decides which one is
                ' restored first. TypeName returns "Nothing" when the variable holds no instance.
                If Station.leftRadio.IsActive Then
                    If TypeName(RightBandmap) <> "Nothing" Then
                        RightBandmap.WindowState = FormWindowState.Normal
                    End If

                    If TypeName(LeftBandMap) <> "Nothing" Then
                        LeftBandMap.WindowState = FormWindowState.Normal
                    End If
                Else
                    If TypeName(LeftBandMap) <> "Nothing" Then
                        LeftBandMap.WindowState = FormWindowState.Normal
                    End If

                    If TypeName(RightBandmap) <> "Nothing" Then
                        RightBandmap.WindowState = FormWindowState.Normal
                    End If
                End If

                ' The grayline form is activated and raised through method-name invocation.
                If GraylineForm IsNot Nothing Then
                    GenericInvoker(GraylineForm, "Activate")
                    GenericInvoker(GraylineForm, "Bringtofront")
                End If
            End If

            ' A window that is still minimized after the restore pass, such as one other than
            ' radio 1, stops here and leaves AreOtherWindowsMinimized unchanged.
            If WindowState = FormWindowState.Minimized Then Exit Sub  'Don't resize stuff if minimized

            ' Clamps the form to at least 400 px wide; a 380 px form becomes 400 and the two info
            ' labels become 375.
            Width = Max(400, Me.Width)

            BearingInfo.Width = Width - 25
            UserInfo.Width = Width - 25
            AreOtherWindowsMinimized = False
            ShowEntryControls()
            RedrawBandLabels()
            SetToolTipStyle(ToolTip1)
            ' Select Case True takes the first case that holds: font height under 20 gives 28,
            ' over 20 gives TopOfUsableWindowConst, and exactly 20 falls to 32.
            Select Case True
                Case CallSign.Font.Height < 20
                    Dot_Running_CW_LayoutPanel.Height = 28
                Case CallSign.Font.Height > 20
                    Dot_Running_CW_LayoutPanel.Height = TopOfUsableWindowConst
                Case Else
                    Dot_Running_CW_LayoutPanel.Height = 32
            End Select

            CurrentBandModeLabelVar = CurrentBandModeLabel()

            If TlpBandLabels IsNot Nothing Then
                TlpBandLabels.Refresh()
            End If

            ' Both controls are placed 10 px past the form's right edge and sent behind other
            ' controls.
            EntryWindowIdentifier.Left = Width + 10
            EntryWindowIdentifier.SendToBack()

            EntryWindowRadioInfo.Left = Width + 10
            EntryWindowRadioInfo.SendToBack()

            ' Only radio 1 sets the time box.
            If RadioNr = 1 Then
                SetTimeBox()
            End If

            SetAntBox()
            ' aNIMB spans the form with a 3 px margin on each side.
            aNIMB.Left = 3
            aNIMB.Width = Width - 6


        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    ''' <summary>
    ''' Builds the displayed exchange after the contest's Exchange1Changed updates these fields. CK
    ''' of -1 drops the check part and NR of 0 drops the number. Contests whose name begins with
    ''' "RR" put Name where Prec would go. Values below 0 for NR or below -1 for CK match no case
    ''' and leave Exchange1 unchanged.
    ''' </summary>
    Private Sub UpdateCallSignInfoButton_Click()
        ct.CallSign = CallSign.Text

        Station.CurrentContest.Exchange1Changed(ct, SSExchange)

        Select Case True
            Case (ct.CK > -1 And ct.NR > 0)
                ' A one-digit CK is zero-padded: NR 123, Prec "A", CK 5, Sect "CT" gives "123A 05
                ' CT".
                If ct.CK > 9 Then
                    ct.Exchange1 = CStr(ct.NR) & ct.Prec & " " & CStr(ct.CK) & " " & ct.Sect
                Else
                    ct.Exchange1 = CStr(ct.NR) & ct.Prec & " 0" & CStr(ct.CK) & " " & ct.Sect
                End If
            Case (ct.CK > -1 And ct.NR = 0)
                If ct.CK > 9 Then
                    If Strings.Left(Station.CurrentContest.Name, 2) = "RR" Then
                        ct.Exchange1 = ct.Name & " " & CStr(ct.CK) & " " & ct.Sect
                    Else
                        ct.Exchange1 = ct.Prec & " " & CStr(ct.CK) & " " & ct.Sect
                    End If
                Else
                    If Strings.Left(Station.CurrentContest.Name, 2) = "RR" Then
                        ct.Exchange1 = ct.Name & " 0" & CStr(ct.CK) & " " & ct.Sect
                    Else
                        ct.Exchange1 = ct.Prec & " 0" & CStr(ct.CK) & " " & ct.Sect
                    End If
                End If
            Case (ct.CK = -1 And ct.NR > 0)
                ct.Exchange1 = CStr(ct.NR) & ct.Prec & " " & ct.Sect
            Case (ct.CK = -1 And ct.NR = 0)
                If Strings.Left(Station.CurrentContest.Name, 2) = "RR" Then
                    ct.Exchange1 = ct.Name & " " & ct.Sect
                Else
                    ct.Exchange1 = ct.Prec & " " & ct.Sect
                End If
        End Select

        ' Removes the space left in front when Prec or Name is empty, so " 05 CT" becomes "05 CT".
        ct.Exchange1 = Trim(ct.Exchange1)
        CType(DXLOGFrame, GroupBox).Text = Station.CurrentContest.FrameText()
        ' The special color applies only to a two-digit NR (10 to 99); any other NR gets a color
        ' contrasting with the frame background.
        If ct.NR > 9 And ct.NR < 100 Then
            DXLOGFrame.ForeColor = AppStyles.QColor
        Else

            DXLOGFrame.ForeColor = ForeColorFor(DXLOGFrame.BackColor)
        End If

        UpdateContactInfo(False, True)

        ' Needed multipliers are looked up only when the callsign is longer than two characters.
        If Len(CallSign.Text) > 2 Then
            ShowNeededMultsForContest()
        End If

        SetBearingText("", False)
    End Sub

    Private Sub FSBandLockoutToolStripMenuItem_Click()
        BandLockOut(FSBandLockout)
    End Sub

    ''' <summary>
    ''' Subclasses a text box's window through AssignHandle so its paint and command messages pass
    ''' through WndProc. The focused box in the active EntryWindow is recorded as that form's last
    ''' focused box. When a different EntryWindow is active, the recorded box draws a gray caret so
    ''' the inactive window still shows where typing was.
    ''' </summary>
    Private Class TextBoxMessageListener
        Inherits NativeWindow
        Implements IDisposable

        Private Const WM_PAINT As Integer = 15
        Private Const WM_NCPAINT As Integer = 133
        Private Const WM_COMMAND As Integer = 273
        Private Const WM_USER As Integer = 1024
        ''' <summary>
        ''' WM_REFLECT is added to WM_COMMAND to match the command message that Windows Forms
        ''' reflects back to the control.
        ''' </summary>
        Private Const WM_REFLECT As Integer = 8192

        Private targetTextBox As TextBox
        Private parentForm As Form
        Private ReadOnly caretWidthInPixel As UShort = 3
        ''' <summary>
        ''' An unbounded size, so text measurement is never wrapped or clipped.
        ''' </summary>
        Private ReadOnly proposedSize As Size = New Size(Integer.MaxValue, Integer.MaxValue)
        Private ReadOnly emptySizeLeftAligned As Size = New Size(0, 0)
        ''' <summary>
        ''' For right-aligned text with the caret at the end, the caret width serves as the measured
        ''' width, putting the caret just inside the right edge.
        ''' </summary>
        Private ReadOnly emptySizeRightAligned As Size = New Size(caretWidthInPixel, 0)
        Private ReadOnly flags As TextFormatFlags = TextFormatFlags.NoPadding
        ''' <summary>
        ''' Created on first paint and reused; it is released only in Dispose.
        ''' </summary>
        Private caretGraphics As Graphics = Nothing
        Private caretBrush As SolidBrush = Nothing
        Private caretPen As Pen = Nothing
        Private disposedValue As Boolean

        Public Sub New(ByVal tb As TextBox)
            targetTextBox = tb
            parentForm = targetTextBox.FindForm()
            AssignHandle(tb.Handle)
        End Sub

        Protected Overrides Sub WndProc(ByRef m As Message)
            ' The base handler runs first so the box paints itself before the caret is drawn on
            ' top.
            MyBase.WndProc(m)

            Select Case m.Msg
                Case WM_PAINT, WM_NCPAINT, WM_REFLECT + WM_COMMAND
                    Dim currentForm As Form = Form.ActiveForm
                    If TypeOf currentForm Is EntryWindow Then
                        If currentForm Is parentForm Then
                            If targetTextBox.Focused Then
                                CType(currentForm, EntryWindow).lastFocussedEntryTextBox = targetTextBox
                                Return
                            End If
                        ElseIf CType(parentForm, EntryWindow).lastFocussedEntryTextBox Is targetTextBox Then
                            PaintFakeCaret(m.HWnd)
                        End If
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' Left-aligned text places the caret at the width of the text before SelectionStart; for
        ''' "W1AW" with SelectionStart 2, only "W1" is measured. Right-aligned text places it at the
        ''' box width minus the width of the text after the caret, minus 1. The caret height is the
        ''' measured height of one space minus 1. For centered text caretRect stays the default
        ''' empty rectangle.
        ''' </summary>
        Private Sub PaintFakeCaret(ByVal windowHandle As IntPtr)
            Dim currentText As String = targetTextBox.Text
            Dim selectionStart As UInteger = CUInt(targetTextBox.SelectionStart)
            Dim textSize As Size
            Dim caretRect As Rectangle = New Rectangle()

            If caretGraphics Is Nothing Then
                caretGraphics = Graphics.FromHwnd(windowHandle)
            End If

            Dim caretSize As Size = TextRenderer.MeasureText(caretGraphics, " ", targetTextBox.Font, proposedSize, flags)
            caretSize.Width = caretWidthInPixel

            If targetTextBox.TextAlign = HorizontalAlignment.Left Then
                If selectionStart = 0 Then
                    textSize = emptySizeLeftAligned
                End If
                If selectionStart > 0 Then
                    textSize = TextRenderer.MeasureText(caretGraphics, currentText.Substring(0, CInt(selectionStart)), targetTextBox.Font, proposedSize, flags)
                End If
                caretRect = New Rectangle(textSize.Width, 0, caretSize.Width, caretSize.Height - 1)
            ElseIf targetTextBox.TextAlign = HorizontalAlignment.Right Then
                If selectionStart = currentText.Length Then
                    textSize = emptySizeRightAligned
                End If
                If selectionStart < currentText.Length Then
                    textSize = TextRenderer.MeasureText(caretGraphics, currentText.Substring(CInt(selectionStart), CInt(currentText.Length - selectionStart)), targetTextBox.Font, proposedSize, flags)
                End If
                caretRect = New Rectangle(targetTextBox.Width - textSize.Width - 1, 0, caretSize.Width, caretSize.Height - 1)
            End If

            If caretPen Is Nothing Then
                caretPen = New Pen(Color.Gray)
            End If

            caretGraphics.DrawRectangle(caretPen, caretRect)
        End Sub

        ''' <summary>
        ''' Drawing objects are released only when called with disposing True. The handle is
        ''' released and the references cleared in either case, and disposedValue makes repeat calls
        ''' do nothing.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not disposedValue Then
                If disposing Then
                    If caretGraphics IsNot Nothing Then
                        caretGraphics.Dispose()
                        caretGraphics = Nothing
                    End If
                    If caretBrush IsNot Nothing Then
                        caretBrush.Dispose()
                        caretBrush = Nothing
                    End If
                    If caretPen IsNot Nothing Then
                        caretPen.Dispose()
                        caretPen = Nothing
                    End If
                End If
                ReleaseHandle()
                targetTextBox = Nothing
                parentForm = Nothing
            End If
            disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
        End Sub
    End Class

    ''' <summary>
    ''' Indx is reduced modulo 120, so 125 maps to button 5; only buttons 0 to 11 are handled.
    ''' </summary>
    Private Sub UpdateSerialnumberIfNecessary(ByVal Indx As Short)
        Dim IndxMod120 As Integer = Indx Mod 120

        If IndxMod120 >= 12 Then Return

        Dim MsgTxt As String = CStr(SendBtn(IndxMod120).Tag)

        Try
            ' While a hide task is still running, the current serial message is left alone.
            If _hideSerialTask IsNot Nothing AndAlso _hideSerialTask.Status = TaskStatus.Running Then
                Return
            End If

            ' {EXCH} is expanded case-insensitively before the checks below, so a sent exchange
            ' containing "#" or "001" also triggers them.
            If InStr(1, MsgTxt, "{EXCH}", vbTextCompare) > 0 Then
                MsgTxt = Replace$(MsgTxt, "{EXCH}", Station.CurrentContestInstance.SentExchange, 1, -1, vbTextCompare)
            End If

            If IndxMod120 = ExchangeButton Then
                ' A non-zero length converts to True, so this returns whenever a callsign is
                ' already typed.
                If CallSign.Text.Length Then Return

                If (MsgTxt.Contains("#")) OrElse (MsgTxt.Contains("001")) Then
                    SerialNrMsg = ""
                    ' A non-zero RadioInterfaceType counts as having a radio.
                    Dim HasRadio As Boolean = CBool(Station.FocusRadio().RadioInterfaceType)

                    ' Without a radio, a gap of more than 30 seconds since the last QSO resets the
                    ' allowed reuse window to SN_Normal_Time_Value.
                    If Not HasRadio AndAlso (DateDiff(DateInterval.Second, LastQSOTimestamp, GMTNow) > 30) Then
                        NoRadioSerialNumberTimer = SN_Normal_Time_Value
                    End If

                    ' A frequency within 0.1 of the last QSO's frequency counts as the same spot.
                    Dim RadioFreqAndLastFreqAreClose As Boolean = (Math.Abs(MyRadio.Frequency - LastQSOFrequency) <= 0.1)

                    Select Case HasRadio
                        Case True
                            ' With a radio, frequency alone decides: same spot reuses the old
                            ' number, otherwise the callsign becomes "?" and is selected for
                            ' overtyping.
                            If RadioFreqAndLastFreqAreClose Then
                                SerialNrMsg = " OLD #"
                            Else
                                CallSign.Text = "?"
                                SerialNrMsg = " New #"
                                CallSign.SelectAll()
                            End If

                        Case Else
                            ' Without a radio, the old number also needs the last QSO to fall
                            ' inside the timer window, and the timestamp is refreshed so repeated
                            ' presses keep it valid.
                            If RadioFreqAndLastFreqAreClose AndAlso Not (DateDiff(DateInterval.Second, LastQSOTimestamp, GMTNow) > NoRadioSerialNumberTimer) Then
                                SerialNrMsg = " OLD #"
                                LastQSOTimestamp = GMTNow
                            Else
                                CallSign.Text = "?"
                                SerialNrMsg = " New #"
                                CallSign.SelectAll()
                            End If
                    End Select

                    BuildDupeSplitQTCLabel()

                    ' Only one hide task is started at a time; a pending one will clear the
                    ' message.
                    If (Not _hideSerialTask Is Nothing) AndAlso (Not _hideSerialTask.IsCompleted) Then
                        Return
                    End If

                    ' After 3 seconds the message is cleared off the UI thread, and the label is
                    ' rebuilt back on it through Invoke.
                    _hideSerialTask = Task.Run(Async Function()
                                                   Await Task.Delay(3000)
                                                   SerialNrMsg = ""
                                                   Invoke(Sub() BuildDupeSplitQTCLabel())
                                               End Function)
                End If
            End If

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub


End Class
End Namespace
