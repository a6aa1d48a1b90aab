' Ends a digital-mode transmission on this form. The first Select Case on InterfaceType stops the
' keying device: MMTTY through its PTT call, Fldigi through its TX buffer, Winkey through its
' keyer object, Dxp38 through the station, and the serial interfaces by writing expanded macro 25
' to DigitalPort or DigitalPort2. Each branch then resets the transmit state, the prompt and the
' TX text. Interfaces not caught by the early exit go on to a second Select Case on MyInterfacenr,
' which restores focus, rearms repeat timers and may hand a dueling CQ to the other radio. That
' part also calls MyRadio.DigitalXmitStopped_Renamed, restarts SCQ and ends with SetFocusMain. The
' work relies on shared form fields such as xmit, the RTTY sending flags, CommandPrompt1/2 and
' EndSubstitutions.
Imports System.Net.Sockets
Imports System.Data.SQLite
Imports System.IO.Ports
Imports System.CodeDom.Compiler

Namespace AlleRel.Net
Partial Public Class DigitalInterface
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every exit from transmit goes through two stages. The first Select Case works per
    ''' InterfaceType and runs for all interfaces. The second Select Case works per MyInterfacenr
    ''' and runs only for interfaces that pass the early-exit test after the callsign check.
    ''' </summary>
    Public Sub XmitOff()
        ' Holds the length of the callsign text in the window that has focus. It stays 0 when
        ' FocusWindowNr is neither 1 nor 2, and a value of 0 is one of the conditions for handing
        ' a dueling CQ to the other radio.
        Dim i As Integer
        ' Always True; it serves as the Case label in Select Case IsTwoWindow further down, so
        ' that Case matches when IsTwoWindow is True.
        Dim ct As Boolean

        ct = True
        ' A file send in progress is flagged as stopped whatever the interface.
        If SendingFile = True Then SendingFile = False

        Select Case InterfaceType
            Case "MMTTY"
                ' MMTTY gets no macro, button, font or flag reset here, and the method returns
                ' right after the callsign length check below.
                WaitingforPTTOff = True

                DigitalMMTYIo.xmit = False
                XMMR.SetMmttyPTT(1)
            Case "Fldigi"
                ' With no Fldigi connection this branch does nothing; otherwise " ^R" is added to
                ' Fldigi's TX buffer and no serial port is written.
                If Fldigi1 Is Nothing Then Exit Select
                Fldigi1.sAddStringtoTXBuffer(" ^R")
            Case "Other", "TinyFSK"

                ' Interface 1 uses MacroSetName1 and DigitalPort. Interface 2 uses the same pair
                ' when IsSO2V is set, and otherwise uses MacroSetName2 with a port chosen below.
                Select Case MyInterfacenr
                    Case 1

                        LoadMacros(MacroSetName1)
                        ' macrostr(25) is overwritten with its expanded form, and that text is
                        ' what goes to the port's Output as the end-of-send string.
                        macrostr(25) = StringSubstitutions(macrostr(25))

                        ' Exit Select leaves the Select Case MyInterfacenr, so with no DigitalPort
                        ' none of the prompt, font, text, colour or xmit resets below run for this
                        ' interface.
                        If TypeName(DigitalPort) = "Nothing" Then Exit Select
                        If DigitalPort IsNot Nothing Then
                            DigitalPort.CYRETECCommPort.Output = macrostr(25)
                        End If
                        CommandPrompt1 = False
                        ' Macro(25) is shown in bold and Macro(24) in normal weight.
                        Macro(24).Font = fNormal8
                        Macro(25).Font = fBold8
                        rtfTX.Text = ""


                        MainEntryWindow.SetDotColors(False)

                        ' EndSubstitutions is run and then emptied, so a later XmitOff does not
                        ' process the same text again.
                        If Len(EndSubstitutions) > 0 Then
                            StringSubstitutions(EndSubstitutions)
                            EndSubstitutions = ""
                        End If
                        cmdTX.BackColor = SystemColors.Control
                        ' Val(&HC000) turns the hex literal into a number, which FromWin32
                        ' converts to the colour of the idle Abort button.
                        cmdAbort.BackColor = System.Drawing.ColorTranslator.FromWin32(Val(&HC000))
                        ' Clears xmit for interface 1; the interface 2 branch of this case does
                        ' not touch xmit.
                        xmit = False
                    Case 2
                        ' With IsSO2V, interface 2 reuses interface 1's macro set and DigitalPort
                        ' but updates the dots on SO2RWindow instead of MainEntryWindow.
                        If IsSO2V Then

                            LoadMacros(MacroSetName1)
                            macrostr(25) = StringSubstitutions(macrostr(25))

                            ' Leaves the Select Case MyInterfacenr when DigitalPort is missing,
                            ' skipping every reset below in this branch.
                            If TypeName(DigitalPort) = "Nothing" Then Exit Select
                            If DigitalPort IsNot Nothing Then
                                DigitalPort.CYRETECCommPort.Output = macrostr(25)
                            End If
                            CommandPrompt1 = False
                            Macro(24).Font = fNormal8
                            Macro(25).Font = fBold8
                            rtfTX.Text = ""

                            SO2RWindow.SetDotColors(False)

                            If Len(EndSubstitutions) > 0 Then
                                StringSubstitutions(EndSubstitutions)
                                EndSubstitutions = ""
                            End If
                            cmdTX.BackColor = SystemColors.Control
                            cmdAbort.BackColor = System.Drawing.ColorTranslator.FromWin32(Val(&HC000))
                        Else
                            ' Without IsSO2V the second macro set is expanded, and the port is
                            ' picked by the Select Case True that follows.
                            LoadMacros(MacroSetName2)
                            macrostr(25) = StringSubstitutions(macrostr(25))

                            ' Select Case True runs only the first Case whose expression is True.
                            ' A TinyFSK interface 2 whose sType(1) is "Mortty2R" writes to
                            ' DigitalPort; otherwise DigitalPort2 is used if it exists. With
                            ' neither, no macro is sent and the prompt, fonts and TX text are left
                            ' as they are.
                            Select Case True
                                Case (MyInterfacenr = 2) And (InterfaceType = "TinyFSK") And (sType(1) = "Mortty2R")

                                    If DigitalPort IsNot Nothing Then
                                        DigitalPort.CYRETECCommPort.Output = macrostr(25)
                                    End If
                                    CommandPrompt2 = False
                                    Macro(24).Font = fNormal8
                                    Macro(25).Font = fBold8
                                    ' Marks the radio as receiving and drops the station's
                                    ' transmit state before the TX text is cleared.
                                    MyRadio().isRX = True
                                    Station.SetXmit(False)
                                    rtfTX.Text = ""
                                    If Len(EndSubstitutions) > 0 Then
                                        StringSubstitutions(EndSubstitutions)
                                        EndSubstitutions = ""
                                    End If

                                ' Reached only when the first Case is False. TypeName returns
                                ' "Nothing" for a Nothing reference, so this Case tests that
                                ' DigitalPort2 exists.
                                Case TypeName(DigitalPort2) <> "Nothing"

                                    If DigitalPort2 IsNot Nothing Then
                                        DigitalPort2.CYRETECCommPort.Output = macrostr(25)
                                    End If
                                    CommandPrompt2 = False
                                    Macro(24).Font = fNormal8
                                    Macro(25).Font = fBold8
                                    MyRadio().isRX = True
                                    Station.SetXmit(False)
                                    rtfTX.Text = ""
                                    If Len(EndSubstitutions) > 0 Then
                                        StringSubstitutions(EndSubstitutions)
                                        EndSubstitutions = ""
                                    End If


                            End Select

                            ' These two flags and the button colours are reset even when neither
                            ' Case matched and nothing was sent.
                            RTTYIsSending = False
                            RTTY2isSending = False

                            cmdTX.BackColor = SystemColors.Control
                            cmdAbort.BackColor = System.Drawing.ColorTranslator.FromWin32(Val(&HC000))
                        End If
                End Select

            ' nanoIO follows the same macro-to-port sequence as the serial interfaces. It then
            ' also calls Station.SetXmit(False), resets the macro button colours, updates the
            ' active radio's red dot and repeat timer, and may restart SCQ.
            Case "nanoIO"
                Select Case MyInterfacenr
                    Case 1
                        LoadMacros(MacroSetName1)
                        macrostr(25) = StringSubstitutions(macrostr(25))

                        ' Exit Select here also skips the red dot, the timer rearm and SCQStart
                        ' for this interface, though the focus and timer handling after the first
                        ' Select Case still runs.
                        If TypeName(DigitalPort) = "Nothing" Then Exit Select
                        If DigitalPort IsNot Nothing Then
                            DigitalPort.CYRETECCommPort.Output = macrostr(25)
                        End If

                        CommandPrompt1 = False
                        Macro(24).Font = fNormal8
                        Macro(25).Font = fBold8
                        Station.SetXmit(False)
                        rtfTX.Text = ""
                        If Len(EndSubstitutions) > 0 Then
                            StringSubstitutions(EndSubstitutions)
                            EndSubstitutions = ""
                        End If
                        ' Interface 1 clears RTTYIsSending, while interface 2 below clears
                        ' RTTY2isSending; both clear xmit and IsSending.
                        xmit = False
                        RTTYIsSending = False
                        IsSending = False

                        cmdTX.BackColor = SystemColors.Control
                        cmdAbort.BackColor = System.Drawing.ColorTranslator.FromWin32(Val(&HC000))

                        Macro(24).BackColor = SystemColors.Control
                        Macro(25).BackColor = System.Drawing.ColorTranslator.FromOle(&HC000)

                        If Len(EndSubstitutions) > 0 Then
                            StringSubstitutions(EndSubstitutions)
                            EndSubstitutions = ""
                        End If

                        ' Only the active radio's window is updated, and its red dot takes
                        ' AppStyles.MultColor. Its RepeatTimer is enabled when the Tag is numeric
                        ' and at least 0, and is left as it is when the Tag is not numeric.
                        ' Example: Tag "32" enables the timer, Tag "-1" disables it, Tag "" leaves
                        ' it unchanged.
                        Select Case Station.ActiveRadio.RadioNr
                            Case 1
                                MainEntryWindow.Reddot.ForeColor = AppStyles.MultColor
                                If IsNumeric(MainEntryWindow.RepeatTimer.Tag) Then
                                    MainEntryWindow.RepeatTimer.Enabled = (Val(MainEntryWindow.RepeatTimer.Tag) >= 0)
                                End If
                            Case 2
                                SO2RWindow.Reddot.ForeColor = AppStyles.MultColor
                                If IsNumeric(SO2RWindow.RepeatTimer.Tag) Then
                                    SO2RWindow.RepeatTimer.Enabled = (Val(SO2RWindow.RepeatTimer.Tag) >= 0)
                                End If
                        End Select

                        If MainEntryWindow IsNot Nothing Then
                            MainEntryWindow.SetDotColors(False)
                        End If

                        ' When SCQ is set, SCQStart is called only after the send has been closed
                        ' down.
                        If SCQ = True Then
                            SCQStart()
                        End If

                    Case 2

                        ' Interface 2 mirrors interface 1 using MacroSetName2, DigitalPort2 and
                        ' CommandPrompt2.
                        LoadMacros(MacroSetName2)
                        macrostr(25) = StringSubstitutions(macrostr(25))

                        ' A missing DigitalPort2 skips every reset, the timer rearm and SCQStart
                        ' for interface 2.
                        If TypeName(DigitalPort2) = "Nothing" Then Exit Select
                        If DigitalPort2 IsNot Nothing Then
                            DigitalPort2.CYRETECCommPort.Output = macrostr(25)
                        End If

                        CommandPrompt2 = False
                        Macro(24).Font = fNormal8
                        Macro(25).Font = fBold8
                        Station.SetXmit(False)
                        rtfTX.Text = ""

                        If Len(EndSubstitutions) > 0 Then
                            StringSubstitutions(EndSubstitutions)
                            EndSubstitutions = ""
                        End If
                        xmit = False
                        RTTY2isSending = False
                        IsSending = False

                        cmdTX.BackColor = SystemColors.Control
                        cmdAbort.BackColor = System.Drawing.ColorTranslator.FromWin32(Val(&HC000))

                        Macro(24).BackColor = SystemColors.Control
                        Macro(25).BackColor = System.Drawing.ColorTranslator.FromOle(&HC000)


                        If Len(EndSubstitutions) > 0 Then
                            StringSubstitutions(EndSubstitutions)
                            EndSubstitutions = ""
                        End If

                        Select Case Station.ActiveRadio.RadioNr
                            Case 1
                                MainEntryWindow.Reddot.ForeColor = AppStyles.MultColor
                                If IsNumeric(MainEntryWindow.RepeatTimer.Tag) Then
                                    MainEntryWindow.RepeatTimer.Enabled = (Val(MainEntryWindow.RepeatTimer.Tag) >= 0)
                                End If
                            Case 2
                                SO2RWindow.Reddot.ForeColor = AppStyles.MultColor
                                If IsNumeric(SO2RWindow.RepeatTimer.Tag) Then
                                    SO2RWindow.RepeatTimer.Enabled = (Val(SO2RWindow.RepeatTimer.Tag) >= 0)
                                End If
                        End Select

                        If MainEntryWindow IsNot Nothing Then
                            MainEntryWindow.SetDotColors(False)
                        End If

                        If SCQ = True Then
                            SCQStart()
                        End If

                End Select


            ' Winkey stops keying through the CW port's Winkey object rather than a macro, and
            ' clears both the general and the per-radio sending flags.
            Case "Winkey"
                Select Case MyInterfacenr
                    Case 1

                        CommandPrompt1 = False
                        Macro(24).Font = fNormal8
                        Macro(25).Font = fBold8

                        ' PTT on the Winkey is released before the station is marked as not
                        ' transmitting.
                        CW.CWPort.WinkeyObj.SetBufPTT(False, True)
                        Station.SetXmit(False)
                        rtfTX.Text = ""

                        Macro(24).BackColor = SystemColors.Control
                        Macro(25).BackColor = System.Drawing.ColorTranslator.FromOle(&HC000)

                        If Len(EndSubstitutions) > 0 Then
                            StringSubstitutions(EndSubstitutions)
                            EndSubstitutions = ""
                        End If

                        xmit = False
                        RTTYIsSending = False
                        RTTY1isSending = False

                        IsSending = False

                    Case 2

                        CommandPrompt2 = False
                        Macro(24).Font = fNormal8
                        Macro(25).Font = fBold8

                        ' Interface 2 uses the same CW.CWPort.WinkeyObj as interface 1.
                        CW.CWPort.WinkeyObj.SetBufPTT(False, True)

                        Station.SetXmit(False)
                        rtfTX.Text = ""


                        xmit = False
                        RTTYIsSending = False
                        RTTY2isSending = False
                        IsSending = False


                        Macro(24).BackColor = SystemColors.Control
                        Macro(25).BackColor = System.Drawing.ColorTranslator.FromOle(&HC000)

                        If Len(EndSubstitutions) > 0 Then
                            StringSubstitutions(EndSubstitutions)
                            EndSubstitutions = ""
                        End If

                End Select

                ' These steps run after the inner Select for any MyInterfacenr, including values
                ' other than 1 or 2.
                EntryWindow.SetDotColors(False)

                Select Case Station.ActiveRadio.RadioNr
                    Case 1
                        MainEntryWindow.Reddot.ForeColor = AppStyles.MultColor
                        If IsNumeric(MainEntryWindow.RepeatTimer.Tag) Then
                            MainEntryWindow.RepeatTimer.Enabled = (Val(MainEntryWindow.RepeatTimer.Tag) >= 0)
                        End If
                    Case 2
                        SO2RWindow.Reddot.ForeColor = AppStyles.MultColor
                        If IsNumeric(SO2RWindow.RepeatTimer.Tag) Then
                            SO2RWindow.RepeatTimer.Enabled = (Val(SO2RWindow.RepeatTimer.Tag) >= 0)
                        End If
                End Select

                If SCQ = True Then
                    SCQStart()
                End If


            ' Dxp38 loads the macro set but sends no macro. Interface 1 also calls
            ' MainEntryWindow.StopSending, while interface 2 only resets the station and the
            ' flags.
            Case "Dxp38"
                Select Case MyInterfacenr
                    Case 1

                        LoadMacros(MacroSetName1)


                        CommandPrompt1 = False
                        Station.SetXmit(False)

                        ' Only the interface 1 Dxp38 path calls StopSending on the main entry
                        ' window.
                        MainEntryWindow.StopSending(False, True)

                        rtfTX.Text = ""
                        If Len(EndSubstitutions) > 0 Then
                            StringSubstitutions(EndSubstitutions)
                            EndSubstitutions = ""
                        End If


                        xmit = False
                        RTTYIsSending = False
                        RTTY1isSending = False
                        IsSending = False

                        cmdTX.BackColor = SystemColors.Control
                        cmdAbort.BackColor = System.Drawing.ColorTranslator.FromWin32(Val(&HC000))
                    Case 2

                        LoadMacros(MacroSetName2)

                        CommandPrompt2 = False

                        Station.SetXmit(False)
                        rtfTX.Text = ""
                        If Len(EndSubstitutions) > 0 Then
                            StringSubstitutions(EndSubstitutions)
                            EndSubstitutions = ""
                        End If


                        xmit = False
                        IsSending = False
                        RTTYIsSending = False
                        RTTY2isSending = False
                        IsSending = False

                End Select


            ' Mortty2R is handled only for interface 1 here; with interface 2 this branch does
            ' nothing before the early exit below.
            Case "Mortty2R"

                Select Case MyInterfacenr
                    Case 1
                        LoadMacros(MacroSetName1)
                        macrostr(25) = StringSubstitutions(macrostr(25))


                        ' With no DigitalPort the Exit Select skips the prompt, fonts, text, dots
                        ' and flags for this interface.
                        If TypeName(DigitalPort) = "Nothing" Then Exit Select
                        If DigitalPort IsNot Nothing Then
                            DigitalPort.CYRETECCommPort.Output = macrostr(25)
                        End If

                        CommandPrompt1 = False
                        Macro(24).Font = fNormal8
                        Macro(25).Font = fBold8

                        rtfTX.Text = ""
                        MainEntryWindow.SetDotColors(False)

                        If Len(EndSubstitutions) > 0 Then
                            StringSubstitutions(EndSubstitutions)
                            EndSubstitutions = ""
                        End If

                        RTTYIsSending = False
                        RTTY1isSending = False

                        cmdTX.BackColor = SystemColors.Control
                        cmdAbort.BackColor = System.Drawing.ColorTranslator.FromWin32(Val(&HC000))
                        xmit = False
                End Select


            ' WSJTX-JTTY only resets the prompt, text, flags and buttons; nothing is written to a
            ' port or keyer.
            Case "WSJTX-JTTY"
                Select Case MyInterfacenr
                    Case 1

                        CommandPrompt1 = False
                        Macro(24).Font = fNormal8
                        Macro(25).Font = fBold8

                        rtfTX.Text = ""

                        If Len(EndSubstitutions) > 0 Then
                            StringSubstitutions(EndSubstitutions)
                            EndSubstitutions = ""
                        End If

                        xmit = False
                        RTTYIsSending = False
                        RTTY1isSending = False

                        cmdTX.BackColor = SystemColors.Control
                        cmdAbort.BackColor = System.Drawing.ColorTranslator.FromWin32(Val(&HC000))
                        xmit = False

                    Case 2
                        CommandPrompt2 = False

                        rtfTX.Text = ""

                        If Len(EndSubstitutions) > 0 Then
                            StringSubstitutions(EndSubstitutions)
                            EndSubstitutions = ""
                        End If

                        xmit = False
                        RTTYIsSending = False
                        RTTY2isSending = False


                        cmdTX.BackColor = SystemColors.Control
                        cmdAbort.BackColor = System.Drawing.ColorTranslator.FromWin32(Val(&HC000))
                        xmit = False
                End Select
        End Select

        ' The callsign length is recorded before the early exit, for the dueling-CQ test that only
        ' the later interfaces reach.
        Select Case Station.FocusWindowNr
            Case 1
                ' An empty callsign gives 0, which lets the dueling-CQ condition below pass.
                i = Len(MainEntryWindow.CallSign.Text)
            Case 2
                i = Len(SO2RWindow.CallSign.Text)
        End Select

        ' These interfaces finish here. Focus restoration, the repeat timer rearm, dueling CQ,
        ' DigitalXmitStopped_Renamed and SetFocusMain therefore run only for nanoIO, Winkey, Dxp38
        ' or an InterfaceType that none of the cases above matched.
        If (InterfaceType = "MMTTY") Or (InterfaceType = "Other") Or (InterfaceType = "TinyFSK") Or (InterfaceType = "Fldigi") Or (InterfaceType = "Mortty2R") _
            Or (InterfaceType = "WSJTX-JTTY") Then
            Exit Sub
        End If

        Select Case MyInterfacenr

            Case 1

                If IsSO2R Then
                    ' 1800 is the fallback when the setting is absent. Both windows get the same
                    ' interval, so either radio repeats at the same rate; SO2R (the default) runs
                    ' without the second window until it is opened.
                    RepeatTime = GetCYRETECSetting("Repeat time Digi", 1800)
                    MainEntryWindow.RepeatTimer.Interval = RepeatTime
                    If SO2RWindow IsNot Nothing Then SO2RWindow.RepeatTimer.Interval = RepeatTime
                End If


                ' While CTRLF1 is set, focus is left alone for this stop. It is cleared only when
                ' the active radio is this RadioNr, so a stop on the other radio keeps it set.
                If CTRLF1 = False Then
                    ' In two-window mode, focus returns to the active window only when that window
                    ' is enabled and visible, both callsigns are blank and IsFocusOther is off.
                    ' With IsSo2VRadio, the active radio must also match the focused window
                    ' number.
                    If (IsTwoWindow = True) Then
                        If Station.ActiveWindow.Enabled Then
                            If Station.AreBothCallsBlank And Not IsFocusOther Then
                                If (Station.ActiveWindow.Visible = True) Then
                                    If Not IsSo2VRadio Then
                                        Station.ActiveWindow.SetFocus()
                                    Else
                                        If Station.ActiveRadio.RadioNr = Station.FocusWindowNr Then
                                            Station.ActiveWindow.SetFocus()
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' IsFocusOther swaps focus to the other window. With IsFocusOtherAlwaysSwap it
                    ' swaps whenever SendingRadioNr differs from RadioNr; otherwise it swaps only
                    ' when both callsigns are blank and the numbers differ. Example:
                    ' SendingRadioNr 2, RadioNr 1 and always-swap on gives a swap even with a call
                    ' typed in.
                    If IsFocusOther = True Then
                        If IsFocusOtherAlwaysSwap = True Then
                            If SendingRadioNr = RadioNr Then
                            Else
                                MainEntryWindow.SwapFocus(True)
                            End If
                        Else
                            If Station.AreBothCallsBlank Then
                                If SendingRadioNr <> RadioNr Then
                                    MainEntryWindow.SwapFocus(True)
                                End If
                            End If
                        End If

                    End If
                Else
                    ' Clearing CTRLF1 only for the matching radio keeps focus frozen until the
                    ' radio it was set for stops.
                    If Station.ActiveRadio.RadioNr = RadioNr Then
                        CTRLF1 = False
                    End If
                End If

                ' In SO2R the main window's red dot and timer are updated regardless of the active
                ' radio; otherwise the active radio's window is chosen. Either way, FromOle(&HC0S)
                ' overwrites the red dot colour that the nanoIO and Winkey branches set earlier in
                ' the same window.
                If IsSO2R Then
                    MainEntryWindow.Reddot.ForeColor = System.Drawing.ColorTranslator.FromOle(&HC0S)
                    If IsNumeric(MainEntryWindow.RepeatTimer.Tag) Then
                        MainEntryWindow.RepeatTimer.Enabled = (Val(MainEntryWindow.RepeatTimer.Tag) >= 0)
                    End If
                Else
                    Select Case Station.ActiveRadio.RadioNr
                        Case 1
                            MainEntryWindow.Reddot.ForeColor = System.Drawing.ColorTranslator.FromOle(&HC0S)
                            If IsNumeric(MainEntryWindow.RepeatTimer.Tag) Then
                                MainEntryWindow.RepeatTimer.Enabled = (Val(MainEntryWindow.RepeatTimer.Tag) >= 0)
                            End If
                        Case 2
                            SO2RWindow.Reddot.ForeColor = System.Drawing.ColorTranslator.FromOle(&HC0S)
                            If IsNumeric(SO2RWindow.RepeatTimer.Tag) Then
                                SO2RWindow.RepeatTimer.Enabled = (Val(SO2RWindow.RepeatTimer.Tag) >= 0)
                            End If
                    End Select
                End If


                ' A dueling CQ passes to the other radio only when all of these hold: dueling CQs
                ' are on and not suppressed, the focused callsign is empty (i = 0), the last
                ' message was the CQ button, the user has not swapped focus, and IsSO2R is set.
                ' Example: with radio 1 active after a CQ and an empty call, the right radio
                ' becomes active and SO2RWindow's timer is armed with DuelingCQTime.
                If IsDuelingCQs And Not IsDontStartAnotherCQ _
                    And i = 0 And LastMessageNumber = CQButton And DigitalUserSwappedFocus = False And IsSO2R Then

                    If Station.ActiveRadio.RadioNr = 1 Then
                        Station.rightRadio.MakeActiveRadio()
                        MainEntryWindow.SetFocus()

                        If Not IsSO2R Then
                            Application.DoEvents()
                            sSleep(350)
                            Application.DoEvents()
                        End If

                        ' DIO_InterfaceVariable is passed 2, the number of the radio just made
                        ' active, and DoEvents lets pending window messages run before the timer
                        ' is armed.
                        DIO_InterfaceVariable(2)
                        Application.DoEvents()

                        SO2RWindow.RepeatMode.Visible = IsDuelingCQs
                        SO2RWindow.RepeatMode.Text = "D"
                        ' Tag 32 is numeric and at least 0, so the Tag test used earlier in this
                        ' method keeps this timer enabled on later stops.
                        SO2RWindow.RepeatTimer.Tag = 32
                        SO2RWindow.RepeatTimer.Interval = DuelingCQTime
                        SO2RWindow.RepeatTimer.Enabled = True

                    Else
                        ' The reverse hand-off: the left radio becomes active and
                        ' DIO_InterfaceVariable gets 1.
                        Station.leftRadio.MakeActiveRadio()
                        SO2RWindow.SetFocus()

                        If Not IsSO2R Then
                            Application.DoEvents()
                            sSleep(350)
                            Application.DoEvents()
                        End If
                        DIO_InterfaceVariable(1)
                        Application.DoEvents()

                        MainEntryWindow.RepeatMode.Visible = IsDuelingCQs
                        MainEntryWindow.RepeatMode.Text = "D"
                        ' The main window's Tag takes SWP_SHOWWINDOW rather than 32; the Tag test
                        ' elsewhere enables this timer only if that value is numeric and at least
                        ' 0.
                        MainEntryWindow.RepeatTimer.Tag = SWP_SHOWWINDOW
                        MainEntryWindow.RepeatTimer.Interval = DuelingCQTime
                        MainEntryWindow.RepeatTimer.Enabled = True

                    End If
                End If
                ' MyRadio is told the digital send stopped after focus and timers are settled and
                ' before SCQ may restart.
                MyRadio.DigitalXmitStopped_Renamed()

                ' SCQ is not restarted while, in SO2R with last-one-wins lockout, the other radio
                ' is still transmitting (OtherRadio.isRX False). In every other case SCQStart runs
                ' when SCQ is set.
                If SCQ = True And IsSO2R = True And SingleTxLockout = SingleTxLockoutType.LastOneWins And OtherRadio.isRX = False Then
                Else
                    If SCQ = True Then
                        SCQStart()
                    End If
                End If
                ' Clears the interface 1 macro click marker once the stop is handled.
                Macro1Clicked = False

            Case 2

                ' Interface 2 repeats the interface 1 sequence with SO2RWindow as the swap window.
                ' Here SO2RWindow's interval is set without a Nothing check, and the RepeatTime
                ' loaded here is also the interval the dueling CQ below uses.
                If IsSO2R Then
                    RepeatTime = GetCYRETECSetting("Repeat time Digi", 1800)
                    MainEntryWindow.RepeatTimer.Interval = RepeatTime
                    SO2RWindow.RepeatTimer.Interval = RepeatTime
                End If


                If CTRLF1 = False Then
                    If (IsTwoWindow = True) Then
                        If Station.ActiveWindow.Enabled Then
                            If Station.AreBothCallsBlank And Not IsFocusOther Then
                                If (Station.ActiveWindow.Visible = True) Then
                                    If Not IsSo2VRadio Then
                                        Station.ActiveWindow.SetFocus()
                                    Else
                                        If Station.ActiveRadio.RadioNr = Station.FocusWindowNr Then
                                            Station.ActiveWindow.SetFocus()
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If

                    If IsFocusOther = True Then
                        If IsFocusOtherAlwaysSwap = True Then
                            If SendingRadioNr = RadioNr Then
                            Else
                                SO2RWindow.SwapFocus(True)
                            End If
                        Else
                            If Station.AreBothCallsBlank Then
                                If SendingRadioNr <> RadioNr Then
                                    SO2RWindow.SwapFocus(True)
                                End If
                            End If
                        End If

                    End If
                Else
                    If Station.ActiveRadio.RadioNr = RadioNr Then
                        CTRLF1 = False
                    End If
                End If


                ' The timer is chosen by window layout rather than by active radio: two windows
                ' rearm SO2RWindow's timer and one window rearms MainEntryWindow's, using the same
                ' Tag test as above.
                Select Case IsTwoWindow
                    Case ct
                        If SO2RWindow IsNot Nothing Then
                            If IsNumeric(SO2RWindow.RepeatTimer.Tag) Then
                                SO2RWindow.RepeatTimer.Enabled = (Val(SO2RWindow.RepeatTimer.Tag) >= 0)
                            End If
                        End If
                    Case False
                        If MainEntryWindow IsNot Nothing Then
                            If IsNumeric(MainEntryWindow.RepeatTimer.Tag) Then
                                MainEntryWindow.RepeatTimer.Enabled = (Val(MainEntryWindow.RepeatTimer.Tag) >= 0)
                            End If
                        End If
                End Select


                ' The conditions match those for interface 1. Because IsSO2R is required,
                ' RepeatTime was just reloaded from the setting, and it is used here as the
                ' interval instead of DuelingCQTime.
                If IsDuelingCQs And Not IsDontStartAnotherCQ _
                    And i = 0 And LastMessageNumber = CQButton And DigitalUserSwappedFocus = False And IsSO2R Then

                    If Station.ActiveRadio.RadioNr = 1 Then
                        Station.rightRadio.MakeActiveRadio()
                        MainEntryWindow.SetFocus()

                        If Not IsSO2R Then
                            Application.DoEvents()
                            sSleep(350)
                            Application.DoEvents()
                        End If

                        DIO_InterfaceVariable(2)
                        Application.DoEvents()

                        SO2RWindow.RepeatMode.Visible = IsDuelingCQs
                        SO2RWindow.RepeatMode.Text = "D"
                        SO2RWindow.RepeatTimer.Tag = 32
                        SO2RWindow.RepeatTimer.Interval = RepeatTime
                        SO2RWindow.RepeatTimer.Enabled = True

                    Else
                        Station.leftRadio.MakeActiveRadio()
                        SO2RWindow.SetFocus()

                        If Not IsSO2R Then
                            Application.DoEvents()
                            sSleep(350)
                            Application.DoEvents()
                        End If
                        DIO_InterfaceVariable(1)
                        Application.DoEvents()

                        MainEntryWindow.RepeatMode.Visible = IsDuelingCQs
                        MainEntryWindow.RepeatMode.Text = "D"
                        MainEntryWindow.RepeatTimer.Tag = SWP_SHOWWINDOW
                        MainEntryWindow.RepeatTimer.Interval = RepeatTime
                        MainEntryWindow.RepeatTimer.Enabled = True

                    End If
                    Macro2Clicked = False
                End If


                ' Notifies MyRadio after the timers and any dueling hand-off are done, then SCQ
                ' restarts under the same lockout rule as for interface 1.
                MyRadio.DigitalXmitStopped_Renamed()

                If SCQ = True And IsSO2R = True And SingleTxLockout = SingleTxLockoutType.LastOneWins And OtherRadio.isRX = False Then
                Else
                    If SCQ = True Then
                        SCQStart()
                    End If
                End If
                ' Clears the interface 2 macro click marker whether or not the dueling block ran.
                Macro2Clicked = False

        End Select
        ' Reached only by interfaces past the early exit; a MyInterfacenr other than 1 or 2 comes
        ' straight here after the first Select Case.
        SetFocusMain(True)
    End Sub

End Class
End Namespace
