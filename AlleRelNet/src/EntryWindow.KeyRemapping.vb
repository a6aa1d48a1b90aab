' Routes keystrokes through user-defined key mappings for the entry window and handles the
' keyboard and spot actions of one- and two-radio operation. RemapKeyCode matches each key against
' the shared KeyMaps table and sends every item of a matching sequence to HandleKey,
' DoRadioCommand, SendKeys or a wait, on this window or on OtherEntryWindow, then calls
' SetFocusIfRequired to decide whether focus returns here. RawKeyPressed records up to two
' physical keyboards and swaps window focus to the one typed on. GrabSpotFromAMQ takes a spot from
' an Available Mults and Qs window, picks which radio to tune, and uses SwapTheRadios or a focus
' change to follow it.
Imports System.Threading
Imports System.Drawing.Text
Imports System.Media
Imports Microsoft.VisualBasic.Logging
Imports RawInput_dll
Imports AlleRel.Net.AlleRelCommon

Namespace AlleRel.Net
Partial Public Class EntryWindow
    Inherits CYRETECBaseForm

    ''' <summary>
    ''' The ByRef key and modifier arguments are only read, never assigned; the resolved key always
    ''' reaches a handler inside this method rather than returning to the caller.
    ''' </summary>
    Friend Sub RemapKeyCode(ByRef keycode As Int16, ByRef shft As Boolean, ByRef ctl As Boolean, ByRef alt As Boolean, Optional ForceReload As Boolean = False)

        ' Static, so it persists across calls: mappings load on the first call only, or again when
        ' ForceReload is passed, and only the window for radio 1 does the loading.
        Static IsRemapping As Boolean = False

        Dim ResultKeycode As Int16
        Dim ResultShift As Boolean
        Dim ResultControl As Boolean
        Dim ResultAlt As Boolean

        Dim OtherStation As Boolean
        Dim Mapcount As Int32
        Dim Remapped As Boolean

        ' Start from the incoming key so that an unmapped key falls through unchanged to the
        ' pass-through at the end.
        ResultKeycode = keycode
        ResultShift = shft
        ResultControl = ctl
        ResultAlt = alt

        OtherStation = False
        Mapcount = 0
        Remapped = False

        Try
            If Not IsRemapping Or ForceReload Then
                If RadioNr = 1 Then LoadKeyMappings(KeyMaps)

                IsRemapping = True
                ' A forced reload only refreshes the table and processes no key.
                If ForceReload Then Exit Sub
            End If

            Dim ToBeMapped As String
            Dim Mappings() As String
            Dim FromArray() As String
            Dim ToArray() As String
            ' Each KeyMaps entry holds a source key in element 0, such as "Ctl+Shift+K", and a
            ' "|"-separated sequence of target items in element 1; every item of a matching entry
            ' runs in order.
            For Each pair In KeyMaps

                ToBeMapped = pair(0)
                Mappings = pair(1).Split("|"c)

                For Each Item As String In Mappings

                    FromArray = ToBeMapped.Split("+"c)
                    ToArray = Item.Split("+"c)

                    ' Matches when the key name equals the last "+" token of the source, ignoring
                    ' case, and each modifier flag agrees with whether "Shift", "Alt" or "Ctl"
                    ' appears. Those source tokens are compared case-sensitively, unlike the
                    ' target tokens below.
                    If NameForKey(keycode).ToUpper = FromArray(FromArray.Length() - 1).ToUpper AndAlso shft = FromArray.Contains("Shift") AndAlso alt = FromArray.Contains("Alt") AndAlso ctl = FromArray.Contains("Ctl") Then

                        ResultKeycode = KeyForName(ToArray(ToArray.Length() - 1))
                        ResultShift = ToArray.Contains("Shift", StringComparer.OrdinalIgnoreCase)
                        ResultAlt = ToArray.Contains("Alt", StringComparer.OrdinalIgnoreCase)
                        ResultControl = ToArray.Contains("Ctl", StringComparer.OrdinalIgnoreCase)
                        ' An "Other" token in the target sends the result to the other station's
                        ' entry window instead of this one.
                        OtherStation = ToArray.Contains("Other", StringComparer.OrdinalIgnoreCase)

                        ' Counts matched items across the whole table; SetFocusIfRequired compares
                        ' this count with the sequence length to detect the last item.
                        Mapcount += 1
                        Dim DoMap As Boolean = True
                        ' Select Case True runs only the first Case whose expression is True, so
                        ' the order of the cases below sets their priority.
                        Select Case DoMap

                            ' The literal item "F5F2" is sent as keycode 255 with no modifiers,
                            ' not as a normal key.
                            Case Item = "F5F2"

                                InsKeycode = 255
                                If OtherStation Then

                                    OtherEntryWindow.HandleKey(InsKeycode, False, False, False, True)
                                Else

                                    HandleKey(InsKeycode, False, False, False, True)

                                End If

                            ' A bare space is typed with SendKeys, so it lands in whichever window
                            ' has focus. The other window is focused first when needed, and
                            ' DoEvents lets the keystroke be processed before focus comes back.
                            Case ResultKeycode = Keys.Space AndAlso Not ResultShift AndAlso Not ResultControl AndAlso Not ResultAlt
                                AlreadyHandled = True
                                If OtherStation Then
                                    OtherEntryWindow.FocusInvoker()
                                End If
                                SendKeys.Send(" ")
                                Application.DoEvents()

                                If OtherStation Then
                                    Me.Focus()
                                End If

                            Case Item.ToUpper() = "{WAIT}"

                                Dim Timer As Int32 = 0
                                ' Waits while SharedCode.IsSending is set, for at most 2000 passes
                                ' of 5 ms each, roughly 10 seconds plus message-pump time.
                                While SharedCode.IsSending AndAlso Timer < 2000
                                    Application.DoEvents()
                                    CW.sSleep(5)
                                    Timer += 1
                                End While
                                AlreadyHandled = True

                            ' Timed wait such as "{WAIT 1000}". The Case test makes "{WAIT" start
                            ' the item, so LeftBracket is always 1.
                            Case Microsoft.VisualBasic.Left(Item.ToUpper, 5) = "{WAIT"  ' "{WAIT 1000}"

                                Dim msValue As String = ""
                                Dim LeftBracket As Int32 = 0
                                Dim RightBracket As Int32 = 0
                                LeftBracket = InStr(1, Item, "{WAIT", CompareMethod.Text)

                                If LeftBracket > 0 Then
                                    ' For "{WAIT 1000}": the substring from index 2 is "AIT
                                    ' 1000}", which puts "}" at 9. The span length is 9-1-4 = 4,
                                    ' and Substring(6, 4) gives "1000", a sleep of 1000 ms.
                                    msValue = Item.Substring(LeftBracket + 1)
                                    RightBracket = InStr(1, msValue, "}")
                                    If RightBracket - LeftBracket - 4 > 0 Then
                                        msValue = Val((Item.Substring(LeftBracket + 5, RightBracket - LeftBracket - 4)))
                                    End If
                                    If LeftBracket > 0 Then
                                        CW.sSleep(Val(msValue))
                                    End If
                                    ' Keeps the text outside the braces. For "{WAIT 1000}" this is
                                    ' Mid(Item, 12), past the end, so msValue becomes empty and
                                    ' the sleep below is Val("") = 0.
                                    msValue = Mid(Item, 1, LeftBracket - 1) + Mid(Item, RightBracket + LeftBracket + 2)
                                End If
                                Application.DoEvents()
                                CW.sSleep(Val(msValue))
                                AlreadyHandled = True

                            ' A target name for which KeyForName gives 0 is run as a radio
                            ' command. The other station receives only the last "+" token, while
                            ' this window receives the whole item.
                            Case ResultKeycode = 0
                                If OtherStation Then
                                    OtherEntryWindow().DoRadioCommand(ToArray.Last)
                                Else
                                    DoRadioCommand(Item)
                                End If
                                AlreadyHandled = True

                            Case Else
                                'Apply the remapping and let the handlers handle the input

                                AlreadyHandled = True
                                If OtherStation Then
                                    Application.DoEvents()
                                    OtherEntryWindow().HandleKey(ResultKeycode, ResultShift, ResultControl, ResultAlt, True)
                                Else
                                    Application.DoEvents()
                                    HandleKey(ResultKeycode, ResultShift, ResultControl, ResultAlt, True)
                                End If

                        End Select
                        ' Runs after every matched item; SetFocusIfRequired itself acts only once
                        ' the sequence is complete.
                        SetFocusIfRequired(Mapcount, Mappings, ToArray)
                        Remapped = True
                    End If
                Next
            Next

            ' With no mapping matched, the original key and modifiers go to HandleKey, with
            ' NumPadEnter treated as Enter.
            If Remapped = False Then
                If NameForKey(ResultKeycode) = "NumPadEnter" Then ResultKeycode = Keys.Enter
                HandleKey(ResultKeycode, ResultShift, ResultControl, ResultAlt, True)
            End If

        Catch ex As Exception
            ' Any exception during mapping or dispatch is passed to the shared error handler, so a
            ' bad mapping entry does not stop key handling.
            SharedCode.HandleError(ex, "", "", "")
        End Try

    End Sub

    ''' <summary>
    ''' Returns focus to this window after the last item of a mapped sequence, unless the target
    ''' contains "Pause" or is one of the listed combinations, whose actions leave focus where they
    ''' put it.
    ''' </summary>
    Private Sub SetFocusIfRequired(mapcount As Integer, Mappings() As String, ToArray() As String)
        ' Mapcount counts matches across all entries. It equals this sequence's length at the
        ' sequence's final item when one entry matched.
        If mapcount = Mappings.Count() AndAlso Not ToArray.Contains("Pause", StringComparer.OrdinalIgnoreCase) Then
            Select Case ToArray.First

                Case "Ctl"
                    Select Case ToArray.Last

                        ' These Ctl targets keep their own focus; any other Ctl target refocuses
                        ' this window.
                        Case "K" 'Focus for "Spot"
                        Case "LeftArrow" 'Focus for Cursor to Callsign
                        Case "RightArrow" 'Focus for Cursor to Callsign

                        Case Else
                            Application.DoEvents()
                            Me.Focus()

                    End Select

                ' Targets led by Alt, Shift or Other refocus here except when they end in F5.
                Case "Alt", "Shift", "Other" 'Context Menu, Speed Change, Other Radio

                    Select Case ToArray.Last

                        Case "F5" 'Instant QSY
                        Case Else
                            Application.DoEvents()
                            Me.Focus()

                    End Select

                ' A target led by "Pipe" never refocuses.
                Case "Pipe"  'Next SO2R Radio

                Case Else
                    Application.DoEvents()
                    Me.Focus()

            End Select

        End If

    End Sub

    Private Function IsLeftShiftKeyPressed() As Boolean

        Dim k(255) As Byte

        SafeNativeMethods.GetKeyboardState(k)
        ' GetKeyboardState fills 256 bytes, one per virtual key, and the high bit (value over 127)
        ' marks the key as down.
        Return (k(Keys.LShiftKey) > 127)

    End Function
    ''' <summary>
    ''' Raw input handler for SO2R with two keyboards configured. The first keyboard to send a
    ''' key-down becomes keyboard 1 and the next different device becomes keyboard 2.
    ''' </summary>
    Public Sub RawKeyPressed(eventSender As Object, eventArgs As RawInput_dll.RawInputEventArg)


        If IsSO2R AndAlso IsTwoKeyboardsConfiged Then

            ' Only key-down ("MAKE") events from keyboard devices are considered; releases and
            ' other devices are ignored.
            If eventArgs.KeyPressEvent.KeyPressState = "MAKE" AndAlso eventArgs.KeyPressEvent.DeviceType.ToUpper() = "KEYBOARD" Then

                ' An empty slot means no device has been assigned yet, so whichever keyboard is
                ' typed on first takes it.
                If Keyboard_Source(1) = "" Then

                    Keyboard_Source(1) = eventArgs.KeyPressEvent.DeviceName
                    If Station.FocusWindowNr = 2 Then SwapFocus(True, 2)
                    Current_Keyboard = eventArgs.KeyPressEvent.DeviceName

                ElseIf Keyboard_Source(2) = "" AndAlso eventArgs.KeyPressEvent.DeviceName <> Keyboard_Source(1) Then

                    If IsTwoKeyboardsConfiged = False Then Exit Sub

                    ' Once set, Two_Keyboards enables the per-device focus swapping below.
                    Two_Keyboards = True
                    Keyboard_Source(2) = eventArgs.KeyPressEvent.DeviceName
                    If Station.FocusWindowNr = 1 Then SwapFocus(True, 1)
                    Current_Keyboard = eventArgs.KeyPressEvent.DeviceName
                    Two_Keyboards_Detected = True

                End If

                If Two_Keyboards Then

                    ' Pause never triggers a focus swap.
                    If eventArgs.KeyPressEvent.VKey <> Keys.Pause Then

                        ' Typing on keyboard 1 while window 2 has focus swaps focus to window 1
                        ' and closes the CW window if loaded; keyboard 2 works the same way in
                        ' reverse.
                        If eventArgs.KeyPressEvent.DeviceName = Keyboard_Source(1) Then

                            If Station.FocusWindowNr = 2 Then

                                SwapFocus(True, 2)
                                If SharedCode.IsLoaded("CWWindow") Then CWWindow.Close()

                            End If

                        End If

                        If eventArgs.KeyPressEvent.DeviceName = Keyboard_Source(2) Then

                            If Station.FocusWindowNr = 1 Then

                                SwapFocus(True, 1)
                                If SharedCode.IsLoaded("CWWindow") Then CWWindow.Close()

                            End If

                        End If

                    End If

                End If

            End If

        End If

    End Sub
    'Monitor shift key and set button label to "Caps" if it is pressed. 
    'Minimizes accidental toggling.

    Private Sub ToggleFunctionKeys(ByVal e As System.Windows.Forms.KeyEventArgs)

        ' Static across calls, it remembers the last Shift-only state so buttons reload only when
        ' that state changes, not on every key event.
        Static ShiftDown As Boolean = False

        ' True only for Shift with neither Control nor Alt held.
        Dim NewState As Boolean = e.Shift And Not e.Control And Not e.Alt

        If ShiftDown <> NewState Then LoadButtons(NewState, False, False)

        ShiftDown = NewState

    End Sub

    ''' <summary>
    ''' In SO2R, swaps the active radio first. In every mode it then puts the cursor in the
    ''' call-sign box of the active radio's entry window.
    ''' </summary>
    Private Sub SwapTheRadios()

        If IsSO2R Then Station.SwapActiveRadio()
        Station.EntryWindowFor(Station.ActiveRadio.RadioNr).CallSign.Focus()

    End Sub

    ''' <summary>
    ''' Tunes a radio to the spot chosen in Available Mults and Qs window AMQ_Window. Direction and
    ''' TopList are passed unchanged to GrabAMQSpot.
    ''' </summary>
    Private Sub GrabSpotFromAMQ(Direction As Boolean, AMQ_Window As Short, Optional TopList As Boolean = False)

        If IsSO2R OrElse IsSO2V Then

            ' With two-radio operation and only one Available window open, that window must be
            ' number 1, so a lone window 2 is closed and the operator is told why.
            If NumOfAvailableWinOpen() = 1 AndAlso IsAvailableWinNumOpen(2) Then

                Station.EntryWindowFor(2).CloseAvailable()
                aNIMB.Title.Text = ""
                NIMBAppendTextInvoke("When using one Available window, it needs to be the Available window for Radio 1.", Me.ForeColor, True)
            End If

        End If


        ' Window 2 is skipped with two keyboards, because each keyboard then uses the window
        ' matching its own radio.
        If SharedCode.IsLoaded("AvailableMultsAndQs " & AMQ_Window) AndAlso
            Not (Two_Keyboards AndAlso AMQ_Window = 2) Then

            ' Nothing is tuned while the relevant radio is transmitting: this window's radio with
            ' two keyboards, otherwise the window's radio.
            If Two_Keyboards Then

                If Station.RadioFor(RadioNr).isTx() Then Exit Sub

            Else

                If Station.RadioFor(AMQ_Window).isTx() Then Exit Sub

            End If

            ' Per-window guards stop a second grab on the same window from starting while one is
            ' in progress; they are cleared at the end.
            If AMQ_Window = 1 Then

                If AltA_Executing = True Then Exit Sub

                AltA_Executing = True

            Else

                If AltB_Executing = True Then Exit Sub

                AltB_Executing = True

            End If

            Dim QsyRadio As Short
            Dim IsSpotRadio1 As Boolean
            Dim ColPacketData As PacketSpot = Nothing
            ' SO2R with two keyboards: tune whichever radio is already on the spot's band,
            ' checking MyRadio first, and default to MyRadio when neither band matches.
            If IsSO2R AndAlso Two_Keyboards Then

                AMQWinNamed = SharedCode.WindowNamed("AvailableMultsAndQs " & RadioNr)
                ColPacketData = GrabAMQSpot(AMQWinNamed, Direction, TopList)
                If Not AlleRelCommon.IsNotObject(ColPacketData) Then

                    If BandFor(ColPacketData.Freq) = MyRadio.Band Then
                        MyRadio.QsyMainReceiver(ColPacketData, True)

                    ElseIf BandFor(ColPacketData.Freq) = OtherRadio.Band Then
                        OtherRadio.QsyMainReceiver(ColPacketData, True)
                        If IsSo2rFollowSpot Then SwapFocus(True, -1)

                    Else
                        MyRadio.QsyMainReceiver(ColPacketData, True)

                    End If

                End If

            Else

                AMQWinNamed = SharedCode.WindowNamed("AvailableMultsAndQs " & AMQ_Window)
                ColPacketData = GrabAMQSpot(AMQWinNamed, Direction, TopList)
                If Not AlleRelCommon.IsNotObject(ColPacketData) Then

                    ' In SO1V the window's own radio is tuned directly.
                    If Not IsSO1V Then

                        IsSpotRadio1 = IsAMQSpotToRadio(AMQWinNamed)

                        ' Cases are tried in order and the first true one picks the radio.
                        ' Example: radios on different bands, spot on OtherRadio's band, and
                        ' neither of the first two cases applies, so OtherRadio is tuned and
                        ' QsyRadio becomes its RadioNr.
                        Select Case True

                            Case IsSpotRadio1 AndAlso Not Two_Keyboards
                                'On the AMQ '1' window with Spot to Radio1 and one keyboard...
                                Station.RadioFor(AMQ_Window).QsyMainReceiver(ColPacketData, True)
                                QsyRadio = AMQ_Window

                            ' With both radios on one band, the window's radio is tuned whatever
                            ' the spot's band.
                            Case MyRadio.Band = OtherRadio.Band
                                If IsSO2V Then
                                    'When we are in SO2V either the AMQ Window or Mouse-Over contains the keyboard focus
                                    Station.RadioFor(AMQ_Window).QsyMainReceiver(ColPacketData, IsAdvSO2V)
                                Else
                                    'This sets both radios
                                    Station.RadioFor(AMQ_Window).QsyMainReceiver(ColPacketData, True)
                                End If

                                QsyRadio = AMQ_Window

                            Case BandFor(ColPacketData.Freq) = MyRadio.Band AndAlso MyRadio.Band <> OtherRadio.Band
                                'When we are in SO2V either the AMQ Window or Mouse-Over contains the keyboard focus
                                If IsSO2V Then
                                    ' In SO2V the second argument is IsAdvSO2V rather than always
                                    ' True.
                                    MyRadio.QsyMainReceiver(ColPacketData, IsAdvSO2V)
                                Else
                                    MyRadio.QsyMainReceiver(ColPacketData, True)
                                End If

                                QsyRadio = MyRadio.RadioNr

                            Case BandFor(ColPacketData.Freq) = OtherRadio.Band
                                If IsSO2V Then
                                    'When we are in SO2V either the AMQ Window or Mouse-Over contains the keyboard focus
                                    OtherRadio.QsyMainReceiver(ColPacketData, IsAdvSO2V)
                                Else
                                    OtherRadio.QsyMainReceiver(ColPacketData, True)
                                End If


                                QsyRadio = OtherRadio.RadioNr

                            Case Else
                                If IsSO2V Then
                                    'When we are in SO2V either the AMQ Window or Mouse-Over contains the keyboard focus
                                    Station.RadioFor(AMQ_Window).QsyMainReceiver(ColPacketData, IsAdvSO2V)
                                Else
                                    Station.RadioFor(AMQ_Window).QsyMainReceiver(ColPacketData, True)
                                End If

                                QsyRadio = AMQ_Window

                        End Select


                        ' Example: MyRadio is 1, the active radio is 1 and the spot tuned radio 2.
                        ' The first test fails because 2 is not active, so in SO2R with
                        ' follow-spot the radios are swapped.
                        If IsSo2rFollowSpot OrElse IsAdvSO2V Then

                            If QsyRadio <> MyRadio.RadioNr AndAlso
                               QsyRadio = Station.ActiveRadio.RadioNr AndAlso
                               Station.FocusWindowNr <> Station.ActiveRadio.RadioNr Then

                                'We don't want to change the selected radio if it's
                                'already properly focused.  This is particularly
                                'important for the Data windows

                                Station.EntryWindowFor(Station.ActiveRadio.RadioNr).CallSign.Focus()

                            ElseIf IsSO2R AndAlso IsSo2rFollowSpot AndAlso (QsyRadio <> MyRadio.RadioNr OrElse QsyRadio <> Station.ActiveRadio.RadioNr) Then

                                SwapTheRadios()

                            End If

                        End If

                    Else

                        Station.RadioFor(AMQ_Window).QsyMainReceiver(ColPacketData, True)

                    End If

                End If

            End If

            ' Clears this window's guard so the next grab can run.
            If AMQ_Window = 1 Then
                AltA_Executing = False
            Else
                AltB_Executing = False
            End If

        End If

    End Sub


End Class
End Namespace
