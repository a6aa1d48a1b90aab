' Connects the waterfall display control to the rest of the engine. Its mouse events set the
' receive carrier, delete notches and open the context menu, and in bandpass mode they also drag
' out a custom filter. A polling timer copies the radio's frequency and sideband into the display,
' and the form's size and channel count drive the panel layout. The view's own mouse events only
' store the pointed frequency in the shared WFFreq, and the OnWindows* handlers read that field
' rather than their own arguments. Drag state is kept in XmviewMouseDown, XmviewDragging and the
' start frequency: button down sets it, movement promotes it to a drag and button up consumes it.
Option Explicit On
Imports AlleRel.Net.CommonWithPost
Imports AlleRel.Net.ApplicationStyles
Imports AxMMVARILib
Imports NAudio.CoreAudioApi
Imports NAudio.Wave
Imports RawInput
Imports System.Drawing
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Timers

Namespace AlleRel.Net
Partial Public Class PSKEngine
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One-shot start-up step: it forces FFT type 0, reapplies the saved FFT scale (default 0)
    ''' through the menu handler, then switches itself off. If either call throws, the timer stays
    ''' enabled and the step is retried on the next tick.
    ''' </summary>
    Private Sub Timer2_Timer(sender As Object, e As EventArgs) Handles Timer2.Tick

        Try

            MMVARI.wFFTType = 0
            mnuFFTScaleType_Click(CInt(Val(GetCYRETECSetting("MMVARIFFTScale", 0))))
            Timer2.Enabled = False
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    Private Sub UpdateFreq_Tick(sender As Object, e As EventArgs) Handles UpdateFreq.Tick
        Dim OutputStr2 As String = ""
        Dim OutputStr As String = ""
        Dim fRadioFrequency As Double
        ' Rounding to three decimals limits the fraction to three digits, which the length table
        ' below relies on. The 10000 threshold shows the value is read as kHz, and it becomes
        ' whole Hz by padding the fraction to three digits and removing the point.
        fRadioFrequency = Math.Round(MyRadio.RadioFrequency(), 3)
        Try
            ' The timer is stopped while it works and restarted only at the end of the Try.
            ' Leaving early because the view is missing, or any exception, leaves polling off
            ' until something re-enables it, as the left-button-up handler does.
            UpdateFreq.Enabled = False
            If XMMVView Is Nothing Then Exit Sub
            OutputStr = fRadioFrequency.ToString
            Select Case MyRadio.Mode
                Case "USB", "RTTY-R", "PSK", "AFSK-R", "CW-R"
                    XMMVView.bLSB = False
                Case "LSB", "RTTY", "PSK-R", "AFSK", "CW"
                    XMMVView.bLSB = True
            End Select
            oldfreq = OutputStr
            ' Worked cases: 7070 (length 4) becomes 7070000, and 14070 (length 5) becomes
            ' 14070000. 14070.5 (length 7) gets two zeros and ends as 14070500. 7070.123 (length
            ' 8) gets no padding and ends as 7070123, and 14070.123 (length 9) ends as 14070123.
            ' Lengths outside 4 to 9 end as 0 Hz.
            Select Case Len(OutputStr)
                Case 4    '14.07
                    OutputStr2 = Str(OutputStr) + "000"
                    OutputStr2 = Replace(OutputStr2, ".", "")
                Case 5    '14.075
                    OutputStr2 = Str(OutputStr) + "000"
                    OutputStr2 = Replace(OutputStr2, ".", "")
                Case 6    '14.7535
                    ' Texts of the same length can have a four-digit or a five-digit integer part,
                    ' and the 10000 test tells them apart. So 7070.1 gets two zeros and 14070 gets
                    ' three. Exactly 10000 matches neither branch and ends as 0.
                    If fRadioFrequency < 10000 Then
                        OutputStr2 = Str(OutputStr) + "00"
                        OutputStr2 = Replace(OutputStr2, ".", "")
                    ElseIf fRadioFrequency > 10000 Then
                        OutputStr2 = Str(OutputStr) + "000"
                        OutputStr2 = Replace(OutputStr2, ".", "")
                    End If

                Case 7    '14.06555
                    If fRadioFrequency < 10000 Then
                        OutputStr2 = Str(OutputStr) + "0"
                        OutputStr2 = Replace(OutputStr2, ".", "")
                    ElseIf fRadioFrequency > 10000 Then
                        OutputStr2 = Str(OutputStr) + "00"
                        OutputStr2 = Replace(OutputStr2, ".", "")
                    End If
                Case 8    '14.123456
                    If fRadioFrequency < 10000 Then
                        OutputStr2 = Str(OutputStr)
                        OutputStr2 = Replace(OutputStr2, ".", "")
                    ElseIf fRadioFrequency > 10000 Then
                        OutputStr2 = Str(OutputStr) + "0"
                        OutputStr2 = Replace(OutputStr2, ".", "")
                    End If
                Case 9    '14.1234567
                    OutputStr2 = Str(OutputStr)
                    OutputStr2 = Replace(OutputStr2, ".", "")
                Case Else
                    OutputStr2 = 0
            End Select
            If OutputStr2 = "" Then OutputStr2 = "0"
            ' Str puts a leading space before positive numbers, and CLng accepts it. The CStr and
            ' Trim round trip stores the plain digits as text next to the numeric value given to
            ' the view.
            XMMVVIEWRadioFreq = Trim(CStr(CLng(OutputStr2)))

            XMMVView.dwFreqHz = CLng(OutputStr2)


            ' If this interface's Multi-RX browser window can no longer be found by title while
            ' the form is still flagged as loaded, the window is treated as closed: Multi-RX is
            ' reset and the flag is cleared. This check is skipped during shutdown.
            If UseMultiRX AndAlso Not CWIFMain.IsShuttingDown Then
                MultiRXhWnd = FindWindowContaining("MMVARI Multi-RX Browser-" & MyInterfaceNr, False)
                If MultiRXFormLoaded And MultiRXhWnd = 0 Then
                    ResetMultiRX()
                    MultiRXFormLoaded = False
                End If
            End If

            UpdateFreq.Enabled = True
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    Private Sub XMMVLvl_OnLMouseDown(sender As Object, e As _DXMMVLvlEvents_OnLMouseDownEvent) Handles XMMVLvl0.OnLMouseDown

    End Sub

    ''' <summary>
    ''' Records the clicked frequency. With the Multi-RX browser open, it clears channel
    ''' highlighting in the browser for interface 1 or 2; any other interface number skips that
    ''' call.
    ''' </summary>
    Private Sub XMMVView_OnLMouseDown(sender As Object, e As _DXMMVViewEvents_OnLMouseDownEvent) Handles XMMVView.OnLMouseDown
        Try
            WFFreq = e.wFreq
            If MultiRXFormLoaded Then

                Select Case MyInterfaceNr
                    Case 1
                        DigitalMMTYIo.frmMultiRXBrowser1.HighlightChannelNumber(0, False)
                    Case 2
                        DigitalMMTYIo.frmMultiRXBrowser2.HighlightChannelNumber(0, False)
                End Select

            End If


        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Keeps WFFreq following the pointer so the OnWindows* handlers can read the frequency under
    ''' the mouse.
    ''' </summary>
    Private Sub XMMVView_OnLMouseMove(sender As Object, e As _DXMMVViewEvents_OnLMouseMoveEvent) Handles XMMVView.OnLMouseMove
        WFFreq = e.wFreq
    End Sub

    Private Sub XMMVView_OnLMouseUp(sender As Object, e As _DXMMVViewEvents_OnLMouseUpEvent) Handles XMMVView.OnLMouseUp
        WFFreq = e.wFreq
    End Sub

    Private Sub XMMVView_OnRMouseDown(sender As Object, e As _DXMMVViewEvents_OnRMouseDownEvent) Handles XMMVView.OnRMouseDown
        Try
            ' wMouseNotch is nonzero when the pointer is on a notch and counts from 1, so it is
            ' shifted before deletion. Otherwise the clicked frequency is kept in g_wPopupFreq for
            ' later use.
            If XMMVView.wMouseNotch Then
                MMVARI.DeleteNotch(XMMVView.wMouseNotch - 1) 'API notches are 0 based,
            Else
                g_wPopupFreq = e.wFreq
                XMMVView.wCursorFreq = e.wFreq
                XMMVView.wCursorFreq = 0
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Opens the context menu at the pointer on release, except in bandpass mode while
    ''' XmviewDragging is set.
    ''' </summary>
    Private Sub XMMVView_OnWindowsRMouseUp(sender As Object, e As _DXMMVViewEvents_OnWindowsRMouseUpEvent) Handles XMMVView.OnWindowsRMouseUp
        Try
            If BandpassOnOff Then
                If Not XmviewDragging Then ContextMenuStrip1.Show(XMMVView, New Point(e.wX, e.wY))
            Else
                ContextMenuStrip1.Show(XMMVView, New Point(e.wX, e.wY))
            End If

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    ''' <summary>
    ''' Bandpass mode splits the view at y = 21. A press in the top strip attaches the mouse to the
    ''' view. A press below it starts a possible filter drag and records the start frequency from
    ''' WFFreq. With bandpass off, this handler ignores the press.
    ''' </summary>
    Private Sub XMMVView_OnWindowsLMouseDown(sender As Object, e As _DXMMVViewEvents_OnWindowsLMouseDownEvent) Handles XMMVView.OnWindowsLMouseDown
        Try
            If BandpassOnOff Then
                If e.wY < 21 Then
                    XMMVView.bAttachMouse = True
                Else
                    XMMVView.bAttachMouse = False
                    Dim Freq = WFFreq
                    XmviewMouseDown = True
                    XmviewStdragFreq = Freq
                End If
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub XMMVView_OnWindowsLMouseUp(sender As Object, e As _DXMMVViewEvents_OnWindowsLMouseUpEvent) Handles XMMVView.OnWindowsLMouseUp
        Try
            If BandpassOnOff Then
                If e.wY < 21 Then
                    XMMVView.bAttachMouse = False
                Else
                    XMMVView.bAttachMouse = False
                    XmviewEndragFreq = WFFreq
                    ' A finished drag builds the custom filter between the start and end
                    ' frequencies in drag order and selects only the fifth filter menu item. It
                    ' saves that choice and both edges under keys for this interface. The early
                    ' exit means a filter drag never moves the receive carrier.
                    If XmviewMouseDown And XmviewDragging Then
                        MMVARI.CreateCustomFilterByKW(2, 402, XmviewStdragFreq, XmviewEndragFreq, 80)
                        XmviewMouseDown = False
                        XmviewDragging = False
                        mnuFilter0.Checked = False
                        mnuFilter1.Checked = False
                        mnuFilter2.Checked = False
                        mnuFilter3.Checked = False
                        mnuFilter4.Checked = False
                        mnuFilter4.Enabled = True
                        mnuFilter4.Checked = True
                        SaveCYRETECSetting("MMVARInBPF", BandPassWidth.Filter5)
                        SaveCYRETECSetting("BPFStartFreq" & MyInterfaceNr, XmviewStdragFreq)
                        SaveCYRETECSetting("BPFEndFreq" & MyInterfaceNr, XmviewEndragFreq)
                        Exit Sub
                    End If
                    XmviewMouseDown = False
                End If
            End If

            ' The rest runs in either mode for releases that are not filter drags. Releases in the
            ' top strip never retune; any other release moves receive carrier 0 to the pointer
            ' frequency.
            If e.wY < 21 Then Exit Sub
            MMVARI.wRxCarrier(0) = WFFreq

            If AlignafterLeftClick = True Then
                Alignbtn_OnLButtonClick()
            End If
            ' Turning Enabled off and on restarts the polling interval so the display refresh
            ' follows the click. It also turns polling back on if an earlier tick left it off.
            UpdateFreq.Enabled = False
            UpdateFreq.Enabled = True

            AlleRelCommon.SetFocusMain(True)

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    ''' <summary>
    ''' A press becomes a drag only once the pointer moves more than 50 frequency units from the
    ''' start in either direction. From 1500, reaching 1551 sets XmviewDragging but 1550 does not.
    ''' The flag then stays set until a release below the strip ends the drag, so moving back toward
    ''' the start does not clear it.
    ''' </summary>
    Private Sub XMMVView_OnWindowsMouseMove(sender As Object, e As _DXMMVViewEvents_OnWindowsMouseMoveEvent) Handles XMMVView.OnWindowsMouseMove
        Try
            If BandpassOnOff Then
                If e.wY < 21 Then
                    XMMVView.bAttachMouse = True
                Else
                    XMMVView.bAttachMouse = False
                    Dim Freq = WFFreq
                    If XmviewMouseDown Then
                        Select Case (Freq > XmviewStdragFreq)
                            Case True
                                If Freq - XmviewStdragFreq > 50 Then
                                    XmviewDragging = True
                                End If
                            Case False
                                If XmviewStdragFreq - Freq > 50 Then
                                    XmviewDragging = True
                                End If
                        End Select
                    End If
                End If
            End If

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Maps the stored mode code (default 4) to a mode in pairs: 1 or 2 is PSK31, 3 or 4 FSK, 5 or
    ''' 6 RTTY, 7 or 8 AFSK, and 0 is CW. The default therefore gives FSK. Any other code leaves the
    ''' mode unchanged, but it is still saved back. Interface 1 writes DigitalMode and interface 2
    ''' writes DigitalMode2; other interface numbers change nothing.
    ''' </summary>
    Public Sub SetDigitalMode()

        Try

            Select Case MyInterfaceNr
                Case 1
                    Select Case CInt(Val(GetCYRETECSetting("PSKMODE" & MyInterfaceNr & "1", 4)))
                        Case 1, 2
                            DigitalMMTYIo.DigitalMode = ModeEnum.PSK31
                        Case 3, 4
                            DigitalMMTYIo.DigitalMode = ModeEnum.FSK
                        Case 5, 6
                            DigitalMMTYIo.DigitalMode = ModeEnum.RTTY
                        Case 7, 8
                            DigitalMMTYIo.DigitalMode = ModeEnum.AFSK
                        Case 0
                            DigitalMMTYIo.DigitalMode = ModeEnum.CW
                    End Select
                    SaveCYRETECSetting("DigitalMode" & MyInterfaceNr, DigitalMMTYIo.DigitalMode)
                Case 2
                    Select Case CInt(Val(GetCYRETECSetting("PSKMODE" & MyInterfaceNr & "1", 4)))
                        Case 1, 2
                            DigitalMMTYIo.DigitalMode2 = ModeEnum.PSK31
                        Case 3, 4
                            DigitalMMTYIo.DigitalMode2 = ModeEnum.FSK
                        Case 5, 6
                            DigitalMMTYIo.DigitalMode2 = ModeEnum.RTTY
                        Case 7, 8
                            DigitalMMTYIo.DigitalMode2 = ModeEnum.AFSK
                        Case 0
                            DigitalMMTYIo.DigitalMode2 = ModeEnum.CW
                    End Select
                    SaveCYRETECSetting("DigitalMode" & MyInterfaceNr, DigitalMMTYIo.DigitalMode2)
            End Select
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try


    End Sub

    Public Sub SetFSKSettings()
        Try

            ' Exit Sub inside this lambda leaves only the lambda, so the outer method still
            ' finishes normally.
            DoWhileSuspendLayout(Me, Sub()
                                         Select Case MyInterfaceNr
                                             Case 1
                                                 ' FSK hardware with a mode value of 1 pins the
                                                 ' transmit carrier to the saved RTTY align frequency
                                                 ' (default 2210) and turns NET off. It also locks
                                                 ' the NET button and the TX-carrier menu. Any other
                                                 ' case unlocks them and reapplies the saved NET
                                                 ' state, which defaults to on.
                                                 If MMVARIType = "FSK" AndAlso DigitalMMTYIo.DigitalMode = 1 Then
                                                     BtnNET.TextColor = Color.Black
                                                     Dim AlignFrequency As Integer = CInt(Val(GetCYRETECSetting("MMVARIAlignFreqRTTY", 2210)))
                                                     MMVARI.wTxCarrier = CShort(AlignFrequency)
                                                     mnuTxCarrier.Enabled = False
                                                     BtnNET.Enabled = False
                                                     MMVARI.bNET = False
                                                     Exit Sub
                                                 Else
                                                     BtnNET.Enabled = True
                                                     Dim NETState As Boolean = CBool(GetCYRETECSetting("PSKNetState" & MyInterfaceNr, True))
                                                     NetTriggerswitch(NETState)
                                                     mnuTxCarrier.Enabled = True
                                                 End If
                                             Case 2
                                                 ' Same rule as interface 1, tested against
                                                 ' DigitalMode2.
                                                 If MMVARIType = "FSK" AndAlso DigitalMMTYIo.DigitalMode2 = 1 Then
                                                     BtnNET.TextColor = Color.Black
                                                     Dim AlignFrequency As Integer = CInt(Val(GetCYRETECSetting("MMVARIAlignFreqRTTY", 2210)))
                                                     MMVARI.wTxCarrier = CShort(AlignFrequency)
                                                     mnuTxCarrier.Enabled = False
                                                     BtnNET.Enabled = False
                                                     MMVARI.bNET = False
                                                     Exit Sub
                                                 Else
                                                     BtnNET.Enabled = True
                                                     Dim NETState As Boolean = CBool(GetCYRETECSetting("PSKNetState" & MyInterfaceNr, True))
                                                     NetTriggerswitch(NETState)
                                                     mnuTxCarrier.Enabled = True
                                                 End If
                                         End Select
                                     End Sub)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try


    End Sub

    ''' <summary>
    ''' Does nothing while loading or starting, or when the form is minimized or maximized.
    ''' Otherwise it enforces a minimum width of 410 and a minimum height that grows with the
    ''' channel count: 173 for one channel up to 252 for four, and 3500 for five. It then stretches
    ''' the top bar and panels to the width less 20 and rebuilds the vertical layout.
    ''' </summary>
    Private Sub PSKEngine_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Try
            If LOADING = True Then Exit Sub
            If Starting = True Then Exit Sub
            If Me.WindowState = FormWindowState.Minimized Then Exit Sub
            If Me.WindowState = FormWindowState.Maximized Then Exit Sub

            Select Case NumberChannels
                Case 1
                    Me.Width = Max(410, Me.Width)
                    Me.Height = Max(173, Me.Height)

                Case 2
                    Me.Width = Max(410, Me.Width)
                    Me.Height = Max(199, Me.Height)

                Case 3
                    Me.Width = Max(410, Me.Width)
                    Me.Height = Max(225, Me.Height)

                Case 4
                    Me.Width = Max(410, Me.Width)
                    Me.Height = Max(252, Me.Height)

                Case 5
                    Me.Width = Max(410, Me.Width)
                    Me.Height = Max(3500, Me.Height)
            End Select
            TopBtnBar.Left = 1
            TopBtnBar.Width = Me.Width - 20
            SpectrumPanel.Left = 1

            SpectrumPanel.Width = Me.Width - 20
            Channel1Panel.Left = 1

            Channel1Panel.Width = Me.Width - 20
            Channel2Panel.Left = 1

            Channel2Panel.Width = Me.Width - 20
            Channel3Panel.Left = 1

            Channel3Panel.Width = Me.Width - 20

            ' Must run after the width clamp above, since the panel heights it computes come from
            ' the clamped form height.
            SetupPSKChannels()

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' A NumberChannels of 1 to 4 shows 0 to 3 channel panels. The spectrum panel, view and level
    ''' meter get the height left after the top bar, the visible panels and a fixed 71, and the
    ''' panels stack below the spectrum with 1-pixel gaps. For example, with 3 channels,
    ''' Channel1Panel starts at the spectrum bottom plus 1, and Channel2Panel starts
    ''' Channel1Panel.Height plus 1 lower. Any other count, 5 included, leaves the layout untouched.
    ''' </summary>
    Public Sub SetupPSKChannels()
        Try
            Select Case NumberChannels
                Case 1

                    Channel1Panel.Visible = False
                    Channel2Panel.Visible = False
                    Channel3Panel.Visible = False
                    SpectrumPanel.Height = Me.Height - TopBtnBar.Height - 71
                    XMMVView.Height = SpectrumPanel.Height
                    XMMVLvl0.Height = SpectrumPanel.Height
                Case 2
                    Channel1Panel.Visible = True
                    Channel2Panel.Visible = False
                    Channel3Panel.Visible = False
                    SpectrumPanel.Height = Me.Height - TopBtnBar.Height - Channel1Panel.Height - 71
                    XMMVView.Height = SpectrumPanel.Height
                    XMMVLvl0.Height = SpectrumPanel.Height
                    Channel1Panel.Top = SpectrumPanel.Top + SpectrumPanel.Height + 1
                Case 3
                    Channel1Panel.Visible = True
                    Channel2Panel.Visible = True
                    Channel3Panel.Visible = False
                    SpectrumPanel.Height = Me.Height - TopBtnBar.Height - Channel1Panel.Height - Channel2Panel.Height - 71
                    XMMVView.Height = SpectrumPanel.Height
                    XMMVLvl0.Height = SpectrumPanel.Height
                    Channel1Panel.Top = SpectrumPanel.Top + SpectrumPanel.Height + 1
                    Channel2Panel.Top = SpectrumPanel.Top + SpectrumPanel.Height + 1 + Channel1Panel.Height + 1
                Case 4
                    Channel1Panel.Visible = True
                    Channel2Panel.Visible = True
                    Channel3Panel.Visible = True
                    SpectrumPanel.Height = Me.Height - TopBtnBar.Height - Channel1Panel.Height - Channel2Panel.Height - Channel3Panel.Height - 71
                    XMMVView.Height = SpectrumPanel.Height
                    XMMVLvl0.Height = SpectrumPanel.Height
                    Channel1Panel.Top = SpectrumPanel.Top + SpectrumPanel.Height + 1
                    Channel2Panel.Top = SpectrumPanel.Top + SpectrumPanel.Height + 1 + Channel1Panel.Height + 1
                    Channel3Panel.Top = SpectrumPanel.Top + SpectrumPanel.Height + 1 + Channel1Panel.Height + 1 + Channel2Panel.Height + 1

            End Select
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

End Class
End Namespace
