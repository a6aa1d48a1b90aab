' Handles a mouse press on one received-text channel window of the digital interface, turning the
' clicked word or line into input for the logging windows. Nothing happens unless the form's Txt
' holds something other than an empty string or a bare line break. A Select Case True then takes
' the first matching action: capture a whole line for the QTC window, resume scrolling on a right
' click, copy a selection out of a paused channel, or run the general path. The general path
' targets the main entry window when MyInterfacenr is 1 and the SO2R window when it is 2, with the
' same logic in both, and chooses between filling a field, stacking a call, loading a call, or
' passing exchange text to stn_NextDigitalElementReceived. Several actions end by resuming a
' paused channel through ChannelpauseRtn.
Option Explicit On

Imports System.Data.SQLite
Imports System.Xml.Serialization
Imports Microsoft.VisualBasic.PowerPacks
Imports System.IO.Ports
Imports AlleRel.Net.DigitalMMTYIo




Namespace AlleRel.Net
Partial Public Class DigitalInterface
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The channel argument picks which rtfRX box and which pause flag the click belongs to, and is
    ''' passed on unchanged to ChannelpauseRtn. The word itself is not read from the event but from
    ''' Me.Txt, so Txt must already hold the word under the mouse when this runs.
    ''' </summary>
    Private Sub rtfradio_MouseDown(sender As Object, e As MouseEventArgs, channel As Integer)

        ' Working copy of the clicked word. It may be replaced by its scrubbed form before it is
        ' written into a log field or stacked.
        Dim txt1 As String
        Dim ControlName As String
        ' Holds the call that was in the CallSign box before a stacking click, so it can be pushed
        ' onto the stack or written back afterwards.
        Dim lastcallsign As String
        ' Exchange text derived from Me.Txt on the Shift and plain-click paths, trimmed of report,
        ' colon and time markers before analysis.
        Dim output As String

        ' A click on blank space or a bare line break does nothing at all, not even a resume,
        ' because every action below sits inside this test.
        If Txt IsNot Nothing AndAlso Not (Txt = "" Or Txt = vbCr Or Txt = vbLf Or Txt = vbCrLf Or Txt = vbNewLine) _
            Then

            ' Txt comes from GetWordUnderMouse already upper-cased, so the Shift and plain-click
            ' exchange paths below, which read Me.Txt directly, see the same case as txt1.
            txt1 = SharedCode.UCase(Txt)
            ' The modifier state is read from the form when the handler runs, not from the event
            ' arguments. Ctrl, Alt and Shift select separate branches inside the general path.
            Dim shift As Boolean = (ModifierKeys And Keys.Shift) <> 0
            Dim ctrl As Boolean = (ModifierKeys And Keys.Control) <> 0
            Dim alt As Boolean = (ModifierKeys And Keys.Alt) <> 0


            ' Select Case True runs only the first case whose condition is true. A left click in
            ' RQTC mode therefore takes the line-capture path even when the channel is paused and
            ' text is selected.
            Select Case True
                Case (AlleRelCommon.QTCMode = "RQTC") AndAlso (e.Button = Windows.Forms.MouseButtons.Left)
                    ' using a function here to compare cursor mouse down position versus lines and line locations instead of rtb selection. 

                    Dim rtb As RichTextBox = CType(sender, RichTextBox)
                    ' The whole clicked line is taken from the press position rather than from the
                    ' user's selection, so one click is enough to pick a QTC line.
                    Dim i1 = rtb.GetCharIndexFromPosition(e.Location)           ' Get Char position & line from that position.  e is set from the mouse down event to get that position.
                    Dim line = rtb.GetLineFromCharIndex(i1)
                    Dim first = rtb.GetFirstCharIndexFromLine(line) 'grab start position of that line
                    ' GetFirstCharIndexFromLine returns -1 past the last line, so this gives -2
                    ' there and the next test catches it. Example: a line starting at 10 with the
                    ' next line starting at 25 gives second = 24, the index of the break, so the
                    ' selection covers characters 10 to 23 and leaves the break out.
                    Dim second = rtb.GetFirstCharIndexFromLine(line + 1) - 1 'grab end position of that line.
                    ' The last line has no next line, so its end is the end of the text.
                    If second < 0 Then second = rtb.TextLength

                    ' The selection is set first so SelectedText below returns exactly the clicked
                    ' line.
                    rtb.SelectionStart = first
                    ' For an empty line second equals first, so the length is set to zero.
                    rtb.SelectionLength = Math.Max(0, second - first)

                    ' Empty lines and lines holding only a break are ignored. Only real text is
                    ' handed to the QTC window, which then takes focus and the channel resumes.
                    If Not (rtb.SelectedText = "" Or rtb.SelectedText = vbCr Or rtb.SelectedText = vbCrLf Or rtb.SelectedText = vbLf) Then
                        DigitalMMTYIo.QTCWindow1.AddRXQTC(rtb.SelectedText)

                        DigitalMMTYIo.QTCWindow1.Focus()
                        Me.ChannelpauseRtn(channel, "False")
                    End If

                ' When a QTC window exists, every right click lands here and the next case is
                ' never reached. Scrolling resumes only if the window scroll setting is
                ' "Scrolling".
                Case (e.Button = Windows.Forms.MouseButtons.Right) AndAlso Not (DigitalMMTYIo.QTCWindow1 Is Nothing)
                    If DigitalMMTYIo.WindowScroll = "Scrolling" Then Me.ChannelpauseRtn(channel, "False")

                ' Without a QTC window, a right click resumes only when no right-click flag is set
                ' and the clear-command menu item is hidden. This stops it from resuming while the
                ' context menu is in use.
                Case (e.Button = Windows.Forms.MouseButtons.Right)
                    If _
                        (Me.RtClicked = False AndAlso Me.mnuClearCommand.Visible = False AndAlso DigitalMMTYIo.WindowScroll = "Scrolling") Then Me.ChannelpauseRtn(channel, "False")

                ' Left-clicking a paused channel of interface 1 that has selected text copies that
                ' text to the clipboard and resumes. The short sleep comes before the resume, so
                ' the copy is made while the text is still selected.
                Case (MyInterfacenr = 1 AndAlso DigitalMMTYIo.DI1Pause(channel) AndAlso e.Button = Windows.Forms.MouseButtons.Left AndAlso Len(rtfRX(channel).SelectedText) > 0 AndAlso DigitalMMTYIo.WindowScroll = "Scrolling")
                    Clipboard.SetText(rtfRX(channel).SelectedText)
                    CW.sSleep(100)
                    Me.ChannelpauseRtn(channel, "False")

                ' Same as the interface 1 case, but it checks the DI2Pause flags for the second
                ' interface.
                Case (MyInterfacenr = 2 AndAlso DigitalMMTYIo.DI2Pause(channel) AndAlso e.Button = Windows.Forms.MouseButtons.Left AndAlso Len(rtfRX(channel).SelectedText) > 0 AndAlso DigitalMMTYIo.WindowScroll = "Scrolling")
                    Clipboard.SetText(rtfRX(channel).SelectedText)
                    CW.sSleep(100)
                    Me.ChannelpauseRtn(channel, "False")

                ' The general path. Its branches are ElseIf chains tested in order, so one click
                ' runs at most one of them.
                Case Else

                    Select Case MyInterfacenr

                        Case 1

                            ' Ctrl-click fills whichever entry field last had focus, matched by
                            ' control name. Names not listed leave every field unchanged, although
                            ' clicked is still set.
                            If ctrl = True Then
                                ControlName = CStr(My.Forms.EntryWindow.LastControl.name)
                                Me.clicked = True
                                'need to filter out any junk in the text.

                                txt1 = Me.oDigi.ScrubSelectedData(txt1)
                                ' The names are compared as exact strings, so a field is filled
                                ' only when its Name equals one of these literals.
                                Select Case ControlName
                                    Case "Callsign"
                                        AlleRelCommon.MainEntryWindow.CallSign.Text = txt1
                                    Case "CommentText"
                                        AlleRelCommon.MainEntryWindow.CommentText.Text = txt1
                                    Case "Exchange1Text"
                                        AlleRelCommon.MainEntryWindow.Exchange1Text.Text = txt1
                                    Case "GridSquareText"
                                        AlleRelCommon.MainEntryWindow.GridSquareText.Text = txt1
                                    Case "MiscText"
                                        AlleRelCommon.MainEntryWindow.MiscText.Text = txt1
                                    Case "NameText"
                                        AlleRelCommon.MainEntryWindow.NameText.Text = txt1
                                    Case "PowerText"
                                        AlleRelCommon.MainEntryWindow.PowerText.Text = txt1
                                    Case "RcvNrText"
                                        AlleRelCommon.MainEntryWindow.RcvNrText.Text = txt1
                                    Case "RCVText"
                                        AlleRelCommon.MainEntryWindow.RCVText.Text = txt1
                                    Case "SectionText"
                                        AlleRelCommon.MainEntryWindow.SectionText.Text = txt1
                                    Case "SntNrText"
                                        AlleRelCommon.MainEntryWindow.SntNrText.Text = txt1
                                    Case "SNTText"
                                        AlleRelCommon.MainEntryWindow.SNTText.Text = txt1
                                    Case "CQZoneText"
                                        AlleRelCommon.MainEntryWindow.CQZoneText.Text = txt1
                                End Select

                            Else


                                ' Alt-click in run mode with call stacking on only stacks the
                                ' call. A valid call that is not the station's own and differs
                                ' from both the current call and the CalFrame text is stacked. In
                                ' hover mode, a call equal to the current one is stacked as well.
                                If alt = True AndAlso AlleRelCommon.MainEntryWindow.RunBox.CheckState = CheckState.Checked AndAlso DigitalMMTYIo.DigitalCallStacking = True Then
                                    If (AlleRelCommon.IsValidCall(txt1)) AndAlso (InStr(txt1, AlleRelCommon.Station.MyCall) = 0) AndAlso (txt1 <> AlleRelCommon.MainEntryWindow.CallSign.Text) AndAlso (txt1 <> AlleRelCommon.MainEntryWindow.CalFrame.Text) Then

                                        AlleRelCommon.MainEntryWindow.DigitalCallStack(txt1)
                                    ElseIf (AlleRelCommon.IsValidCall(txt1)) AndAlso (InStr(txt1, AlleRelCommon.Station.MyCall) = 0) AndAlso (txt1 = AlleRelCommon.MainEntryWindow.CallSign.Text) AndAlso (Me.HoverMode = True) Then
                                        AlleRelCommon.MainEntryWindow.DigitalCallStack(txt1)
                                    End If

                                ElseIf Len(AlleRelCommon.MainEntryWindow.CallSign.Text) > 0 AndAlso Me.HoverCall = AlleRelCommon.MainEntryWindow.CallSign.Text Then
                                    ' A spot is deleted at the radio's current frequency only when
                                    ' calls are stacked and IsSpotAtFreq finds one for this call.
                                    If (Me.IsSpotAtFreq(txt1) AndAlso (My.Forms.EntryWindow.CallsStacked)) Then
                                        AlleRelCommon.PacketManager.DeleteSpot(txt1, Me.MyRadio().Frequency())
                                    End If

                                    Me.clicked = True
                                    Me.oDigi.RemoveCallfromList(Me.HoverCall)
                                    ' ListReposition works out the new selected index from the
                                    ' current one after the hovered call has left the list.
                                    Me.Calltext.SelectedIndex = Me.ListReposition(Me.Calltext, Me.Calltext.SelectedIndex, Me)
                                    ' When CallSignSpace is on, a synthetic Space keypress is sent
                                    ' to the CallSign box, as if the operator had pressed Space
                                    ' there.
                                    If Me.CallSignSpace = True Then AlleRelCommon.MainEntryWindow.CallSign_KeyPress(sender, New KeyPressEventArgs(ChrW(Keys.Space)))

                                ElseIf Len(AlleRelCommon.MainEntryWindow.CallSign.Text) > 0 AndAlso DigitalMMTYIo.DigitalCallStacking = True AndAlso AlleRelCommon.MainEntryWindow.RunBox.CheckState = CheckState.Checked AndAlso (AlleRelCommon.IsValidCall(txt1)) AndAlso (AlleRelCommon.MainEntryWindow.IsExchangeAlreadySent = False) Then
                                    If InStr(txt1, AlleRelCommon.Station.MyCall) = 0 AndAlso txt1 <> AlleRelCommon.MainEntryWindow.CallSign.Text Then
                                        Me.clicked = True
                                        ' Only clicks of 3 to 12 characters are acted on. For
                                        ' example, a 2-character word or a 13-character word sets
                                        ' clicked but changes nothing else.
                                        If Len(txt1) >= 3 AndAlso Len(txt1) < 13 Then
                                            lastcallsign = AlleRelCommon.MainEntryWindow.CallSign.Text
                                            txt1 = Me.oDigi.ScrubSelectedData(txt1)
                                            ' In LIFO mode the call in the box is pushed onto the
                                            ' stack and the clicked call takes its place. For
                                            ' example, with K1AB loaded, clicking W2CD stacks K1AB
                                            ' and loads W2CD.
                                            If DigitalMMTYIo.DigitalCallStackMode = DigitalMMTYIo.CallStackMode.LIFO Then

                                                AlleRelCommon.MainEntryWindow.DigitalCallStack(lastcallsign)
                                                AlleRelCommon.MainEntryWindow.CallSign.Focus()
                                                AlleRelCommon.MainEntryWindow.CallSign.Text = txt1
                                                Me.oDigi.RemoveCallfromList(txt1)
                                            ElseIf DigitalMMTYIo.DigitalCallStackMode = DigitalMMTYIo.CallStackMode.FIFOWithMultsFirst Then
                                                AlleRelCommon.MainEntryWindow.DigitalCallStack(txt1)
                                                AlleRelCommon.MainEntryWindow.CallSign.Focus()
                                                Me.oDigi.RemoveCallfromList(txt1)
                                            Else
                                                AlleRelCommon.MainEntryWindow.DigitalCallStack(txt1)
                                                AlleRelCommon.MainEntryWindow.CallSign.Focus()
                                                AlleRelCommon.MainEntryWindow.CallSign.Text = lastcallsign
                                                Me.oDigi.RemoveCallfromList(txt1)
                                            End If
                                            If Me.CallSignSpace = True Then AlleRelCommon.MainEntryWindow.CallSign_KeyPress(sender, New KeyPressEventArgs(ChrW(Keys.Space)))
                                        End If
                                    End If
                                ElseIf Len(AlleRelCommon.MainEntryWindow.CallSign.Text) > 0 AndAlso DigitalMMTYIo.DigitalCallStacking = True AndAlso InStr(txt1, AlleRelCommon.Station.MyCall) = 0 AndAlso AlleRelCommon.MainEntryWindow.RunBox.CheckState = CheckState.Checked AndAlso (AlleRelCommon.IsValidCall(txt1)) AndAlso (AlleRelCommon.MainEntryWindow.IsExchangeAlreadySent = True) Then
                                    AlleRelCommon.MainEntryWindow.DigitalCallStack(txt1)  ' in this call we are going to call the digicallstack purely to stack it as the next QSO

                                ElseIf Len(AlleRelCommon.MainEntryWindow.CallSign.Text) = 0 Then
                                    If (AlleRelCommon.IsValidCall(txt1)) AndAlso (InStr(txt1, AlleRelCommon.Station.MyCall) = 0) Then
                                        Me.clicked = True
                                        ' The same 3 to 12 character limit applies. The call is
                                        ' scrubbed before the spot lookup, so the lookup and the
                                        ' removal from the list both use the cleaned form.
                                        If Len(txt1) >= 3 AndAlso Len(txt1) < 13 Then
                                            txt1 = Me.oDigi.ScrubSelectedData(txt1)
                                            If (Me.IsSpotAtFreq(txt1) AndAlso My.Forms.EntryWindow.CallsStacked) Then
                                                AlleRelCommon.PacketManager.DeleteSpot(txt1, Me.MyRadio().Frequency())

                                            End If
                                            Me.oDigi.RemoveCallfromList(txt1)
                                            ' Focus moves to the CallSign box before its text is
                                            ' set, so the box is active when the optional Space
                                            ' keypress arrives.
                                            AlleRelCommon.MainEntryWindow.CallSign.Focus()
                                            AlleRelCommon.MainEntryWindow.CallSign.Text = txt1
                                            If Me.CallSignSpace = True Then AlleRelCommon.MainEntryWindow.CallSign_KeyPress(sender, New KeyPressEventArgs(ChrW(Keys.Space)))
                                        End If
                                    End If

                                ElseIf shift = True AndAlso DigitalMMTYIo.DigitalMode = 1 Then
                                    output = DigitalMMTYIo.Letters_Figs(Me.Txt)

                                    ' Text that equals the loaded call, or looks like any valid
                                    ' call, is not sent on as exchange data.
                                    If Not (output = AlleRelCommon.MainEntryWindow.CallSign.Text Or AlleRelCommon.IsValidCall(output)) Then
                                        ' The report is removed only from longer words. For
                                        ' example, "59905" becomes "05", while a lone "599" stays
                                        ' because its length is exactly 3.
                                        If InStr(output, "599") > 0 AndAlso Len(output) > 3 Then output = Replace(output, "599", "")
                                        If InStr(output, ":") > 0 Then output = Replace(output, ":", "")
                                        ' When the contest uses the time routine, a word whose
                                        ' first four characters are numeric and which ends in Z
                                        ' loses its Z. For example, "1234Z" becomes "1234".
                                        If (AlleRelCommon.UsesDigitalTimeRoutine) AndAlso IsNumeric(Strings.Left(output, 4)) AndAlso InStr(Strings.Right(output, 1), "Z") > 0 Then
                                            output = Replace(output, "Z", "")
                                        End If

                                        '****   Analyze the call   *** 
                                        AlleRelCommon.MainEntryWindow.stn_NextDigitalElementReceived(output)

                                    End If

                                Else
                                    ' This path uses the unscrubbed Me.Txt rather than txt1. The
                                    ' call-length test is always true here, because an empty box
                                    ' was handled above.
                                    output = Me.Txt
                                    ' When the grid field is shown and the word passes
                                    ' IsValidGridCheck for its own length, it goes straight to
                                    ' analysis with no trimming.
                                    If (Len(AlleRelCommon.MainEntryWindow.CallSign.Text) > 0 AndAlso AlleRelCommon.MainEntryWindow.GridSquareText.Visible = True AndAlso
                                        AlleRelCommon.IsValidGridCheck(output, Len(output))) Then 'Grid Square Entry and Acquisition

                                        AlleRelCommon.MainEntryWindow.stn_NextDigitalElementReceived(output)

                                    Else ' must be missing a call or something like that so just process the next thing thats data normally.

                                        ' Otherwise the word gets the same checks and trimming as
                                        ' the Shift path before being analysed as exchange data.
                                        If Not (output = AlleRelCommon.MainEntryWindow.CallSign.Text Or AlleRelCommon.IsValidCall(output)) Then
                                            If InStr(output, "599") > 0 AndAlso Len(output) > 3 Then output = Replace(output, "599", "")
                                            If InStr(output, ":") > 0 Then output = Replace(output, ":", "")
                                            If (AlleRelCommon.UsesDigitalTimeRoutine) AndAlso IsNumeric(Strings.Left(output, 4)) AndAlso InStr(Strings.Right(output, 1), "Z") > 0 Then
                                                output = Replace(output, "Z", "")

                                            End If
                                            AlleRelCommon.MainEntryWindow.stn_NextDigitalElementReceived(output)

                                        End If
                                    End If
                                End If

                            End If

                        ' Interface 2 repeats the interface 1 logic step for step, but reads and
                        ' writes SO2RWindow and takes CallsStacked from that window.
                        Case 2
                            If ctrl = True Then
                                ' LastControl comes from the SO2R window, so Ctrl-click fills the
                                ' field last focused there.
                                ControlName = CStr(AlleRelCommon.SO2RWindow.LastControl.name)
                                Me.clicked = True
                                'need to filter out any junk in the text.

                                txt1 = Me.oDigi.ScrubSelectedData(txt1)
                                Select Case ControlName
                                    Case "Callsign"
                                        AlleRelCommon.SO2RWindow.CallSign.Text = txt1
                                    Case "CommentText"
                                        AlleRelCommon.SO2RWindow.CommentText.Text = txt1
                                    Case "Exchange1Text"
                                        AlleRelCommon.SO2RWindow.Exchange1Text.Text = txt1
                                    Case "GridSquareText"
                                        AlleRelCommon.SO2RWindow.GridSquareText.Text = txt1
                                    Case "MiscText"
                                        AlleRelCommon.SO2RWindow.MiscText.Text = txt1
                                    Case "NameText"
                                        AlleRelCommon.SO2RWindow.NameText.Text = txt1
                                    Case "PowerText"
                                        AlleRelCommon.SO2RWindow.PowerText.Text = txt1
                                    Case "RcvNrText"
                                        AlleRelCommon.SO2RWindow.RcvNrText.Text = txt1
                                    Case "RCVText"
                                        AlleRelCommon.SO2RWindow.RCVText.Text = txt1
                                    Case "SectionText"
                                        AlleRelCommon.SO2RWindow.SectionText.Text = txt1
                                    Case "SntNrText"
                                        AlleRelCommon.SO2RWindow.SntNrText.Text = txt1
                                    Case "SNTText"
                                        AlleRelCommon.SO2RWindow.SNTText.Text = txt1
                                    Case "CQZoneText"
                                        AlleRelCommon.SO2RWindow.CQZoneText.Text = txt1
                                End Select

                            Else
                                ' Alt-click stacking for the SO2R window, with the same rules as
                                ' interface 1.
                                If alt = True AndAlso AlleRelCommon.SO2RWindow.RunBox.CheckState = CheckState.Checked AndAlso DigitalMMTYIo.DigitalCallStacking = True Then
                                    If (AlleRelCommon.IsValidCall(txt1)) AndAlso (InStr(txt1, AlleRelCommon.Station.MyCall) = 0) AndAlso (txt1 <> AlleRelCommon.SO2RWindow.CallSign.Text) AndAlso (txt1 <> AlleRelCommon.SO2RWindow.CalFrame.Text) Then
                                        AlleRelCommon.SO2RWindow.DigitalCallStack(txt1)
                                    ElseIf (AlleRelCommon.IsValidCall(txt1)) AndAlso (InStr(txt1, AlleRelCommon.Station.MyCall) = 0) AndAlso (txt1 = AlleRelCommon.SO2RWindow.CallSign.Text) AndAlso (Me.HoverMode = True) Then
                                        AlleRelCommon.SO2RWindow.DigitalCallStack(txt1)
                                    End If
                                ElseIf Len(AlleRelCommon.SO2RWindow.CallSign.Text) > 0 AndAlso Me.HoverCall = AlleRelCommon.SO2RWindow.CallSign.Text Then
                                    If (Me.IsSpotAtFreq(txt1) AndAlso AlleRelCommon.SO2RWindow.CallsStacked) Then
                                        AlleRelCommon.PacketManager.DeleteSpot(txt1, Me.MyRadio().Frequency())

                                    End If

                                    Me.clicked = True
                                    Me.oDigi.RemoveCallfromList(Me.HoverCall)
                                    Me.Calltext.SelectedIndex = Me.ListReposition(Me.Calltext, Me.Calltext.SelectedIndex, Me)
                                    If Me.CallSignSpace = True Then AlleRelCommon.SO2RWindow.CallSign_KeyPress(sender, New KeyPressEventArgs(ChrW(Keys.Space)))
                                ElseIf Len(AlleRelCommon.SO2RWindow.CallSign.Text) > 0 AndAlso DigitalMMTYIo.DigitalCallStacking = True AndAlso AlleRelCommon.SO2RWindow.RunBox.CheckState = CheckState.Checked AndAlso (AlleRelCommon.IsValidCall(txt1)) AndAlso (AlleRelCommon.SO2RWindow.IsExchangeAlreadySent = False) Then
                                    If InStr(txt1, AlleRelCommon.Station.MyCall) = 0 AndAlso txt1 <> AlleRelCommon.SO2RWindow.CallSign.Text Then
                                        Me.clicked = True
                                        If Len(txt1) >= 3 AndAlso Len(txt1) < 13 Then
                                            lastcallsign = AlleRelCommon.SO2RWindow.CallSign.Text
                                            txt1 = Me.oDigi.ScrubSelectedData(txt1)
                                            ' In LIFO mode the loaded SO2R call is pushed onto the
                                            ' stack and the clicked call takes its place.
                                            If DigitalMMTYIo.DigitalCallStackMode = DigitalMMTYIo.CallStackMode.LIFO Then

                                                AlleRelCommon.SO2RWindow.DigitalCallStack(lastcallsign)
                                                AlleRelCommon.SO2RWindow.CallSign.Focus()
                                                AlleRelCommon.SO2RWindow.CallSign.Text = txt1
                                                Me.oDigi.RemoveCallfromList(txt1)
                                            ElseIf DigitalMMTYIo.DigitalCallStackMode = DigitalMMTYIo.CallStackMode.FIFOWithMultsFirst Then
                                                AlleRelCommon.SO2RWindow.DigitalCallStack(txt1)
                                                AlleRelCommon.SO2RWindow.CallSign.Focus()
                                                Me.oDigi.RemoveCallfromList(txt1)
                                            Else
                                                AlleRelCommon.SO2RWindow.DigitalCallStack(txt1)
                                                AlleRelCommon.SO2RWindow.CallSign.Focus()
                                                AlleRelCommon.SO2RWindow.CallSign.Text = lastcallsign
                                                Me.oDigi.RemoveCallfromList(txt1)
                                            End If
                                            If Me.CallSignSpace = True Then AlleRelCommon.SO2RWindow.CallSign_KeyPress(sender, New KeyPressEventArgs(ChrW(Keys.Space)))
                                        End If
                                    End If
                                ElseIf Len(AlleRelCommon.SO2RWindow.CallSign.Text) > 0 AndAlso DigitalMMTYIo.DigitalCallStacking = True AndAlso InStr(txt1, AlleRelCommon.Station.MyCall) = 0 AndAlso AlleRelCommon.SO2RWindow.RunBox.CheckState = CheckState.Checked AndAlso (AlleRelCommon.IsValidCall(txt1)) AndAlso (AlleRelCommon.SO2RWindow.IsExchangeAlreadySent = True) Then
                                    AlleRelCommon.SO2RWindow.DigitalCallStack(txt1)  ' in this call we are going to call the digicallstack purely to stack it as the next QSO

                                ElseIf Len(AlleRelCommon.SO2RWindow.CallSign.Text) = 0 Then
                                    If (AlleRelCommon.IsValidCall(txt1)) AndAlso (InStr(txt1, AlleRelCommon.Station.MyCall) = 0) Then
                                        Me.clicked = True
                                        If Len(txt1) >= 3 AndAlso Len(txt1) < 13 Then
                                            txt1 = Me.oDigi.ScrubSelectedData(txt1)

                                            If (Me.IsSpotAtFreq(txt1) AndAlso AlleRelCommon.SO2RWindow.CallsStacked) Then
                                                AlleRelCommon.PacketManager.DeleteSpot(txt1, Me.MyRadio().Frequency())

                                            End If

                                            Me.oDigi.RemoveCallfromList(txt1)
                                            AlleRelCommon.SO2RWindow.CallSign.Focus()
                                            AlleRelCommon.SO2RWindow.CallSign.Text = txt1
                                            If Me.CallSignSpace = True Then AlleRelCommon.SO2RWindow.CallSign_KeyPress(sender, New KeyPressEventArgs(ChrW(Keys.Space)))
                                        End If
                                    End If

                                ElseIf shift = True AndAlso DigitalMMTYIo.DigitalMode = 1 Then
                                    output = DigitalMMTYIo.Letters_Figs(Me.Txt)

                                    If Not (output = AlleRelCommon.SO2RWindow.CallSign.Text Or AlleRelCommon.IsValidCall(output)) Then
                                        If InStr(output, "599") > 0 AndAlso Len(output) > 3 Then output = Replace(output, "599", "")
                                        If InStr(output, ":") > 0 Then output = Replace(output, ":", "")
                                        If (AlleRelCommon.UsesDigitalTimeRoutine) AndAlso IsNumeric(Strings.Left(output, 4)) AndAlso InStr(Strings.Right(output, 1), "Z") > 0 Then
                                            output = Replace(output, "Z", "")
                                        End If

                                        '****   Analyze the call   *** 
                                        AlleRelCommon.SO2RWindow.stn_NextDigitalElementReceived(output)

                                    End If

                                Else
                                    ' Plain-click exchange handling for the SO2R window, again
                                    ' using the unscrubbed Me.Txt.
                                    output = Me.Txt
                                    If (Len(AlleRelCommon.SO2RWindow.CallSign.Text) > 0 AndAlso AlleRelCommon.SO2RWindow.GridSquareText.Visible = True AndAlso
                                        AlleRelCommon.IsValidGridCheck(output, Len(output))) Then 'Grid Square Entry and Acquisition

                                        AlleRelCommon.SO2RWindow.stn_NextDigitalElementReceived(output)

                                    Else ' must be missing a call or something like that so just process the next thing thats data normally.

                                        ' Non-call text is trimmed of report, colons and the time
                                        ' Z before it is passed to the SO2R window's analysis.
                                        If Not (output = AlleRelCommon.SO2RWindow.CallSign.Text Or AlleRelCommon.IsValidCall(output)) Then
                                            If InStr(output, "599") > 0 AndAlso Len(output) > 3 Then output = Replace(output, "599", "")
                                            If InStr(output, ":") > 0 Then output = Replace(output, ":", "")
                                            If (AlleRelCommon.UsesDigitalTimeRoutine) AndAlso IsNumeric(Strings.Left(output, 4)) AndAlso InStr(Strings.Right(output, 1), "Z") > 0 Then
                                                output = Replace(output, "Z", "")

                                            End If
                                            AlleRelCommon.SO2RWindow.stn_NextDigitalElementReceived(output)

                                        End If
                                    End If
                                End If

                            End If


                    End Select

                    ' After any general-path action, a left click on a paused channel resumes it.
                    ' This runs even when no branch above changed anything.
                    If MyInterfacenr = 1 AndAlso (DI1Pause(channel)) AndAlso e.Button = MouseButtons.Left Then
                        Me.ChannelpauseRtn(channel, "False")
                    ElseIf MyInterfacenr = 2 AndAlso (DI2Pause(channel)) AndAlso e.Button = MouseButtons.Left Then
                        Me.ChannelpauseRtn(channel, "False")
                    End If
            End Select

        End If


    End Sub
End Class
End Namespace
