' Reads the saved options for one digital-mode window, selected by MyInterfacenr, and applies them
' to DigitalMMTYIo, the menus and the receive and transmit text boxes. Values come from
' CommonWithPost.GetCYRETECSetting, each with a default, and most keys end in the interface number
' so windows 1 and 2 keep separate settings. The receive-pane layout is then sized from
' RXWindowHolder and the form width. Finally InterfaceType decides which buttons, macros and menus
' are shown for the attached decoder or keyer. Everything runs inside one Try, so an exception
' skips every step after the failing line.
Imports System.Data.SqlClient
Imports System.Threading


Namespace AlleRel.Net
Partial Public Class DigitalInterface
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the whole window state in a fixed order: colours and call-stack options first, then
    ''' per-interface flags, then layout, then interface-specific controls. Later steps read values
    ''' set earlier, such as DigitalMMTYIo.TextColor and rtfRX(4).BackColor.
    ''' </summary>
    Public Sub LoadRTTYini()
        Dim i As Integer

        Try
            ' Set first because every SelectionColor and ForeColor assignment further down copies
            ' this value.
            DigitalMMTYIo.TextColor = AppStyler.DiRxForeColor

            DigitalMMTYIo.DigitalCallStacking = CBool(CommonWithPost.GetCYRETECSetting("EnableDigCallstack", False))
            DigitalMMTYIo.GrabMasterandPrevCalls = CBool(CommonWithPost.GetCYRETECSetting("GrabMasterandPrevCalls", True))
            ' The stored value is converted to a number and kept in the Integer i. The default of
            ' 3 selects the Disabled branch. Values outside 0 to 3 match no Case, so the stack
            ' mode and menu stay as they were.
            i = Val(CommonWithPost.GetCYRETECSetting("DCSLastInFirstOut", 3)) '0 = 1st in first out, 1 = last in first out, Actually now takes on 4 values (0,1,2,3)
            Select Case i
                Case 0 'First in First out
                    ' Cases 0 to 2 only act when call stacking is enabled. For example, a stored 1
                    ' with EnableDigCallstack False changes nothing.
                    If DigitalMMTYIo.DigitalCallStacking Then
                        DigitalMMTYIo.DigitalCallStackMode = DigitalMMTYIo.CallStackMode.FIFO
                        mnuEnableDigCallstack_Click(0)

                    End If
                Case 1 'Last in first out
                    If DigitalMMTYIo.DigitalCallStacking Then
                        DigitalMMTYIo.DigitalCallStackMode = DigitalMMTYIo.CallStackMode.LIFO
                        mnuEnableDigCallstack_Click(1)
                    End If
                Case 2 'FIFO with Mults First
                    If DigitalMMTYIo.DigitalCallStacking Then
                        DigitalMMTYIo.DigitalCallStackMode = DigitalMMTYIo.CallStackMode.FIFOWithMultsFirst
                        mnuEnableDigCallstack_Click(2)
                    End If
                Case 3
                    ' Case 3 is the reverse of the other cases: Disabled mode is applied only when
                    ' stacking is off, so a stored 3 with stacking on leaves the mode untouched.
                    If DigitalMMTYIo.DigitalCallStacking = False Then
                        DigitalMMTYIo.DigitalCallStackMode = DigitalMMTYIo.CallStackMode.Disabled
                        mnuEnableDigCallstack_Click(3)
                    End If
            End Select
            ' These three mode-display menu entries are always hidden, whatever the interface
            ' type.
            mnumodedisplay4.Visible = False
            mnumodedisplay5.Visible = False
            mnumodedisplay6.Visible = False

            ' The key is the base name plus the interface number, for example UseHoverMode2 for
            ' the second window. Trim removes any leading or trailing spaces from the joined key.
            HoverMode = CBool(CommonWithPost.GetCYRETECSetting(Trim("UseHoverMode" & MyInterfacenr), False))
            Select Case HoverMode 'Hover mode on the RX Windows generates a bunch of flickering as the CW window shows/hides on different windows. It also allows highlighting of the RX window/frequency
                Case True
                    ' The menu check mark only mirrors the loaded HoverMode value and does not
                    ' call the menu handler.
                    mnuHoverMode.Checked = True
                Case False
                    mnuHoverMode.Checked = False
            End Select
            ' Pumps pending window messages before the text-output handler runs, so other queued
            ' events may also run at this point during loading.
            System.Windows.Forms.Application.DoEvents()
            ' The handler is only called when the option is on. When it is off, the menu is left
            ' in its design-time state.
            If CBool(CommonWithPost.GetCYRETECSetting("DITextOutput" & MyInterfacenr, False)) Then mnuTextOutput1_Click()

            mnuBringToForeground.Checked = CBool(CommonWithPost.GetCYRETECSetting("DIBringToForground", False))
            ' Default False means a left click sends. The same value drives both the field and the
            ' menu check mark.
            RtClicked = CBool(CommonWithPost.GetCYRETECSetting("DigitalRightClick" & CStr(MyInterfacenr), False)) 'default to left click send
            mnuRtClick.Checked = RtClicked

            DigitalMMTYIo.SFCEnabled1 = CBool(CommonWithPost.GetCYRETECSetting("DigitalSFCEnabled" & MyInterfacenr, False))
            ' The frequency is kept as text because it may start with a letter prefix that is
            ' rewritten further down.
            SFCFrequency = (CommonWithPost.GetCYRETECSetting("DigitalSFCFrequency" & MyInterfacenr, "0"))
            GrabWindSortOrder = CommonWithPost.GetCYRETECSetting("DIGrabWindSortOrder" & MyInterfacenr, 0)
            ' Only interface numbers 1 and 2 have an auto TX-offset flag. Any other number leaves
            ' both flags and the radio offset unchanged.
            Select Case MyInterfacenr
                Case 1

                    DigitalMMTYIo.AutoTXOffset = CBool(CommonWithPost.GetCYRETECSetting("AutoTRXOfsetUpdate1", "False"))
                    mnuAutoTRXUpdate.Checked = DigitalMMTYIo.AutoTXOffset
                    ' When automatic offset update is off, the radio's digital offset is reset to
                    ' 0 so a stale offset is not kept.
                    If DigitalMMTYIo.AutoTXOffset = False Then MyRadio.DigiOffset = 0
                Case 2
                    DigitalMMTYIo.AutoTXOffset2 = CBool(CommonWithPost.GetCYRETECSetting("AutoTRXOfsetUpdate2", "False"))
                    mnuAutoTRXUpdate.Checked = DigitalMMTYIo.AutoTXOffset2
                    If DigitalMMTYIo.AutoTXOffset2 = False Then MyRadio.DigiOffset = 0
            End Select
            ' The setting may be stored as the text True or False or as a number. True maps to 1
            ' and False to 0, and a numeric value is used as is. For example, 2 selects the
            ' combine option.
            Dim DTASetting As Object = CommonWithPost.GetCYRETECSetting("UseMasterDTAFile", 0)
            If DTASetting = "True" Then i = 1
            If DTASetting = "False" Then i = 0
            ' If the value is neither True, False nor numeric, i still holds the call-stack value
            ' read earlier, and that value picks the branch below.
            If (IsNumeric(DTASetting)) Then i = DTASetting
            ' Cases 1 and 2 read the same four match flags and differ only in UseDTACombo. Case 0
            ' leaves those four flags at their previous values, and any value above 2 changes
            ' nothing.
            Select Case i
                Case 0 'no dta file being used
                    DigitalMMTYIo.UseDTAFile = False
                    DigitalMMTYIo.UseDTACombo = False
                Case 1 'use individual dta file options
                    DigitalMMTYIo.UseDTAFile = True
                    DigitalMMTYIo.UseTelnetMatch = CBool(CommonWithPost.GetCYRETECSetting("UseTelnetMatch", "False"))
                    DigitalMMTYIo.UseCallHistoryMatch = CBool(CommonWithPost.GetCYRETECSetting("UseCallHistoryMatch", "False"))
                    DigitalMMTYIo.UseMasterMatch = CBool(CommonWithPost.GetCYRETECSetting("UseMasterMatch", "False"))
                    DigitalMMTYIo.UseLogMatch = CBool(CommonWithPost.GetCYRETECSetting("UseLogMatch", "False"))
                    DigitalMMTYIo.UseDTACombo = False
                Case 2 'use combine option
                    DigitalMMTYIo.UseDTAFile = True
                    DigitalMMTYIo.UseTelnetMatch = CBool(CommonWithPost.GetCYRETECSetting("UseTelnetMatch", "False"))
                    DigitalMMTYIo.UseCallHistoryMatch = CBool(CommonWithPost.GetCYRETECSetting("UseCallHistoryMatch", "False"))
                    DigitalMMTYIo.UseMasterMatch = CBool(CommonWithPost.GetCYRETECSetting("UseMasterMatch", "False"))
                    DigitalMMTYIo.UseLogMatch = CBool(CommonWithPost.GetCYRETECSetting("UseLogMatch", "False"))
                    DigitalMMTYIo.UseDTACombo = True
            End Select

            ' The master-file highlight uses the same colour as the user's own call sign.
            DigitalMMTYIo.MasterDtaHighlightColor = AppStyler.MyCallSignColor

            DigitalMMTYIo.FindinGarbage = CBool(CommonWithPost.GetCYRETECSetting("FindCallsinGarbage", False))

            ' Applies the sort order loaded earlier through the menu handler, so the menu check
            ' state and the grab window agree.
            mnuSortOrder_Click(GrabWindSortOrder)
            ' A leading B becomes a plus sign and a leading A a minus sign, for example B150
            ' becomes +150. Replace changes every matching letter in the string, not only the
            ' first one.
            If Strings.Left(SFCFrequency, 1) = "B" Then SFCFrequency = Replace(SFCFrequency, "B", "+")
            If Strings.Left(SFCFrequency, 1) = "A" Then SFCFrequency = Replace(SFCFrequency, "A", "-")

            '***************************************************************************************
            '*********** Set up the arrays of Rich text boxes and buttons for the Multi-RX Windows*******
            SetControlArray()
            ' All four secondary receive panes and their pause buttons start hidden. Only pane 4
            ' and its pause button are shown in both layouts below.
            FigsTxt.Visible = True
            rtfRX(0).Visible = False
            rtfRX(1).Visible = False
            rtfRX(2).Visible = False
            rtfRX(3).Visible = False
            Channelpause(0).Visible = False
            Channelpause(1).Visible = False
            Channelpause(2).Visible = False
            Channelpause(3).Visible = False
            mnuSendTextFile.Visible = True
            mnuOpenRXWindows.Visible = True
            Channelpause(4).Visible = True
            ' These options are read as the text True or False and default to off when missing.
            CallSignSpace = CBool(CommonWithPost.GetCYRETECSetting("DigitalSendSpaceonCallClick", "False"))
            DigitalMMTYIo.GrabSpace = CBool(CommonWithPost.GetCYRETECSetting("DigitalSendSpaceonGrab", "False"))
            DigitalMMTYIo.GrabnoDupes = CBool(CommonWithPost.GetCYRETECSetting("DigitalGrabnoDupes", "False"))


            ClearGrabOnCQ = CBool(CommonWithPost.GetCYRETECSetting("ClearGrabOnCQ", "False"))
            AltGBandmap = CBool(CommonWithPost.GetCYRETECSetting("SendAltOwithAltG", "False"))

            DigitalMMTYIo.HighlightInsertionLine = CBool(CommonWithPost.GetCYRETECSetting("UseGreyInsertion", "False"))

            i = CInt(Val(CommonWithPost.GetCYRETECSetting("Digiwindowfontsize", 10)))
            Dim FontName As String = CommonWithPost.GetCYRETECSetting("Digiwindowfont", "Microsoft Sans Serif")
            AppStyler.AdjustedFont(Me.Name & MyInterfacenr, AppStyler.FixedFont)
            ' AdjustedFont is keyed by form name plus interface number, so each window can keep
            ' its own font adjustment.
            normalFont = AppStyler.AdjustedFont(Me.Name & MyInterfacenr, AppStyler.FixedFont)


            ' These five keyer or TNC-style types get a split layout: pane 0 takes the top third
            ' and pane 4 the rest. The same list is tested again further down and in the interface
            ' Select Case.
            If InterfaceType = "Other" Or InterfaceType = "TinyFSK" Or InterfaceType = "Winkey" Or InterfaceType = "nanoIO" Or InterfaceType = "Mortty2R" Then

                rtfRX(4).Font = AppStyler.AdjustedFont(Me.Name & MyInterfacenr, AppStyler.FixedFont)
                rtfRX(4).BackColor = AppStyler.DiRxBackColor
                rtfRX(4).MaxLength = 2000
                rtfRX(4).SelectionColor = DigitalMMTYIo.TextColor
                rtfRX(4).Visible = True


                rtfRX(0).BackColor = AppStyler.DiRxBackColor
                rtfRX(0).Visible = True
                ' Integer height split, for example a holder 300 pixels high gives pane 0 a height
                ' of 100, and pane 4 plus its pause button a height of 200.
                rtfRX(0).Height = RXWindowHolder.Height / 3

                rtfRX(0).Left = Channelpause(4).Left

                rtfRX(4).Height = RXWindowHolder.Height - rtfRX(0).Height

                Channelpause(4).Height = RXWindowHolder.Height - rtfRX(0).Height

                ' Pane 4 sits beside the pause button. For example, a Panel2 600 pixels wide and a
                ' button 20 wide give 576, while pane 0 spans 596 because nothing sits beside it.
                rtfRX(4).Width = PanelSplitter.Panel2.Width - Channelpause(4).Width - 4

                rtfRX(0).Width = PanelSplitter.Panel2.Width - 4

                rtfRX(4).Top = RXWindowHolder.Top
                rtfRX(4).Left = Channelpause(4).Left + Channelpause(4).Width + 1

                ' Places pane 0 directly below the pause button, so it sits under the main receive
                ' pane.
                rtfRX(0).Top = Channelpause(4).Top + Channelpause(4).Height
            Else

                rtfRX(4).Font = AppStyler.AdjustedFont(Me.Name & MyInterfacenr, AppStyler.FixedFont)
                rtfRX(4).BackColor = AppStyler.DiRxBackColor
                rtfRX(4).MaxLength = 2000
                rtfRX(4).SelectionColor = DigitalMMTYIo.TextColor
                rtfRX(4).Visible = True
                ' Single-pane layout: pane 4 fills the holder height less 4 pixels. Its width is
                ' the form width less the button and 19 pixels, for example 800 − 20 − 19 = 761.
                rtfRX(4).Height = RXWindowHolder.Height - 4
                Channelpause(4).Height = RXWindowHolder.Height - 4
                rtfRX(4).Width = Me.Width - Channelpause(4).Width - 19
                rtfRX(4).Top = RXWindowHolder.Top
                ' Left is worked out from the pause button's current position before the button is
                ' moved to x = 2. The next block runs the same steps again, and that second pass
                ' uses the moved position, for example 2 + 20 + 1 = 23.
                rtfRX(4).Left = Channelpause(4).Left + Channelpause(4).Width + 1
                Channelpause(4).Left = 2
                Channelpause(4).Top = RXWindowHolder.Top
      
            End If ' end if to type test for Winkey

            ' For non-keyer types this repeats the Else layout, so pane 4's Left ends up based on
            ' the button at x = 2. Keyer types skip this block and keep the split layout.
            If Not (InterfaceType = "Other" Or InterfaceType = "TinyFSK" Or InterfaceType = "Winkey" Or InterfaceType = "nanoIO" Or InterfaceType = "Mortty2R") Then
            rtfRX(4).Font = AppStyler.AdjustedFont(Me.Name & MyInterfacenr, AppStyler.FixedFont)
            rtfRX(4).BackColor = AppStyler.DiRxBackColor
            rtfRX(4).MaxLength = 2000
            rtfRX(4).SelectionColor = DigitalMMTYIo.TextColor
            rtfRX(4).Visible = True
            rtfRX(4).Height = RXWindowHolder.Height - 4
            Channelpause(4).Height = RXWindowHolder.Height - 4
            rtfRX(4).Width = Me.Width - Channelpause(4).Width - 19
            rtfRX(4).Top = RXWindowHolder.Top
            rtfRX(4).Left = Channelpause(4).Left + Channelpause(4).Width + 1
            Channelpause(4).Left = 2
            Channelpause(4).Top = RXWindowHolder.Top
            End If


            ' Pane 6 gets the same font, colours and single-pane geometry as pane 4 but stays
            ' hidden here.
            rtfRX(6).Font = AppStyler.AdjustedFont(Me.Name & MyInterfacenr, AppStyler.FixedFont)
            rtfRX(6).BackColor = AppStyler.DiRxBackColor
            rtfRX(6).MaxLength = 2000
            rtfRX(6).Visible = False
            rtfRX(6).Height = RXWindowHolder.Height - 4
            rtfRX(6).Width = Me.Width - Channelpause(4).Width - 19
            rtfRX(6).Top = RXWindowHolder.Top
            rtfRX(6).Left = Channelpause(4).Left + Channelpause(4).Width + 1

            rtfRX(6).SelectionColor = DigitalMMTYIo.TextColor

            FontSizer.Top = 0
            ' Panel2 starts 10 pixels above the bottom edge of the receive holder, so it overlaps
            ' the holder slightly.
            Panel2.Top = RXWindowHolder.Top + RXWindowHolder.Height - 10
            Panel2.Left = 0

            ' The font sizer follows a global option and is pinned to the right edge of the form
            ' with the same 19-pixel margin used for the panes.
            FontSizer.Visible = AlleRelCommon.IsShowFontSizers
            FontSizer.Left = Me.Width - FontSizer.Width - 19


            ' The transmit box uses the regular style of the fixed font rather than the per-window
            ' adjusted font used for the receive panes.
            rtfTX.Font = AlleRelCommon.AppStyles.CreateOrGetFont(AppStyler.FixedFont, System.Drawing.FontStyle.Regular)
            rtfTX.BackColor = AppStyler.DiRxBackColor

            GiveMMTTYHelp = CBool(CommonWithPost.GetCYRETECSetting("GiveMMTTYHelp", False))


            ' The FIGS indicator and the mouse-over label copy pane 4's background and the receive
            ' text colour, so they blend into the receive area.
            FigsText.BackColor = rtfRX(4).BackColor
            MouseOver.BackColor = rtfRX(4).BackColor
            FigsText.ForeColor = DigitalMMTYIo.TextColor
            MouseOver.ForeColor = DigitalMMTYIo.TextColor

            ' Defaults to Exact when no caption-frequency option is stored.
            DisplayCaptionFreq = CommonWithPost.GetCYRETECSetting("DisplayCaptionFreq", "Exact")

            ' Hidden for every type here. Only the TinyFSK, Mortty2R, nanoIO and Winkey branches
            ' below show it again.
            TinyFSKSetup.Visible = False

            ' Each interface type sets its own set of buttons and menus. A type not listed here
            ' leaves those controls in whatever state they already had.
            Select Case InterfaceType
                Case "MMTTY"
                    cmdTX.Visible = True
                    cmdAbort.Visible = True
                    cmdTX.BackColor = SystemColors.Control
                    ' The abort button colour is converted from a Win32 colour value. The same
                    ' conversion is used for the other stop-style buttons below.
                    cmdAbort.BackColor = System.Drawing.ColorTranslator.FromWin32(Val(&HC000))

                    mnuSetupMMTTY.Visible = True
                    mnuNetOnOffwithRun.Visible = True
                    mnuTNC.Visible = False
                    mnuSound.Visible = True
                    Macro(24).Visible = False
                    Macro(25).Visible = False

                    FldigiLockCtrl.Visible = True
                    FldigiLockCtrl.Text = "AFC"
                    ToolTip.SetToolTip(FldigiLockCtrl, "Turns the AFC in MMTTY Off and On")
                    FldigiRevCtrl.Visible = True
                    FldigiRevCtrl.Text = "REV"
                    ToolTip.SetToolTip(FldigiRevCtrl, "Turns MMTTY Reverse Off and On")
                    MMTTYHamDefault.Visible = True
                    MMTTYHamDefault.Text = "HAM"
                    ToolTip.SetToolTip(MMTTYHamDefault, "Resets MMTTY to the Ham Default Profile")

                    Alignbtn.Visible = True
                    Tuningind.Visible = False

                    mnuAFCwithCQ.Visible = True
                    ' Both toggles are stored per interface number, with the key suffix added to
                    ' the base name.
                    mnuAFCwithCQ.Checked = CBool(CommonWithPost.GetCYRETECSetting("AFC Toggle w/ CQ" & MyInterfacenr, "False"))
                    mnuNetOnOffwithRun.Checked = CBool(CommonWithPost.GetCYRETECSetting("Net Toggle w/ Run" & MyInterfacenr, "False"))

                    ' With Net-toggle-with-Run on, a checked Run box turns the MMTTY NET option
                    ' off and an unchecked one turns it on. Window 1 follows EntryWindow and
                    ' window 2 follows SO2RWindow. An indeterminate check state triggers neither
                    ' call.
                    Select Case MyInterfacenr
                        Case 1
                            If mnuNetOnOffwithRun.Checked = True AndAlso EntryWindow.RunBox.CheckState = CheckState.Checked Then TurnMTYNetOff()
                            If mnuNetOnOffwithRun.Checked = True AndAlso EntryWindow.RunBox.CheckState = CheckState.Unchecked Then TurnMTYNetOn()
                        Case 2
                            If mnuNetOnOffwithRun.Checked = True AndAlso SO2RWindow.RunBox.CheckState = CheckState.Checked Then TurnMTYNetOff()
                            If mnuNetOnOffwithRun.Checked = True AndAlso SO2RWindow.RunBox.CheckState = CheckState.Unchecked Then TurnMTYNetOn()
                    End Select
                    DigitalMMTYIo.SendHamDefault = CBool(CommonWithPost.GetCYRETECSetting("MMTTYSendHamDefault", False))
                    DigitalMMTYIo.AFCoffWithSP = CBool(CommonWithPost.GetCYRETECSetting("MMTTYTurnAFCoffWithSP", False))
                    mnuClearCommandWindow.Visible = False
                    InterfaceMenu.Enabled = True
                Case "Fldigi"
                    cmdTX.Visible = True
                    cmdAbort.Visible = True
                    cmdTX.BackColor = SystemColors.Control
                    cmdAbort.BackColor = System.Drawing.ColorTranslator.FromWin32(Val(&HC000))
                    Macro(24).Visible = False
                    Macro(25).Visible = False
                    mnuTNC.Visible = False
                    ' Only the menu's visibility is set here. The comment notes that mnuSound is
                    ' also used for JTDX setup.
                    mnuSound.Visible = False ' Got to use mnuSound for JTDX setup too.
                    mnuSetupMMTTY.Visible = False

                    Tuningind.Visible = False
                    Alignbtn.Visible = True
                    FldigiLockCtrl.Visible = True
                    FldigiLockCtrl.Text = "Lock"
                    ToolTip.SetToolTip(FldigiLockCtrl, "Turns the Frequecy Lock in Fldigi Off and On")
                    MMTTYHamDefault.Visible = True
                    ' Under Fldigi the MMTTYHamDefault button is relabelled to act as the AFC
                    ' control.
                    MMTTYHamDefault.Text = "AFC"
                    mnuSendTextFile.Visible = True
                    mnuNetOnOffwithRun.Visible = False
                    mnuAFCwithCQ.Visible = False
                    mnuClearCommandWindow.Visible = False
                    InterfaceMenu.Enabled = True
                Case "Other", "TinyFSK", "Winkey", "nanoIO", "Mortty2R"

                    ' These types send through a serial keyer or TNC-style path. That is why
                    ' macros 24 and 25 are shown as transmit and stop buttons instead of cmdAbort.
                    SwitchRXTXButtons("TNC")
                    cmdTX.Visible = True
                    cmdAbort.Visible = False
                    mnuSound.Visible = False
                    mnuSetupMMTTY.Visible = False
                    FldigiLockCtrl.Visible = False
                    FldigiRevCtrl.Visible = False
                    MMTTYHamDefault.Visible = False

                    Macro(24).Visible = True
                    Macro(25).Visible = True
                    Macro(24).BackColor = SystemColors.Control
                    Macro(25).BackColor = System.Drawing.ColorTranslator.FromWin32(Val(&HC000))
                    Tuningind.Visible = False
                    Alignbtn.Visible = False
                    mnuSendTextFile.Visible = True
                    mnuNetOnOffwithRun.Visible = False
                    mnuAFCwithCQ.Visible = False
                    mnuTNC.Visible = False
                    mnuClearCommandWindow.Visible = True

                    ' TinyFSK, Mortty2R and nanoIO share the same settings apart from the setup
                    ' button caption: Winkey-only menus are hidden, high/low FSK polarity is
                    ' shown, and the Winkey TX monitor is disabled.
                    If InterfaceType = "TinyFSK" Then
                        TinyFSKSetup.Visible = True
                        TinyFSKSetup.Text = "TinyFSK Setup"
                        BaudRate3.Visible = False
                        mnuWinkeyDiddle.Visible = False
                        mnuWinkeyUOS.Visible = False
                        mnuWinkeyAutoCRLF.Visible = False
                        FSKPolarityNormal.Visible = False
                        FSKPolarityReversed.Visible = False
                        CW.CWPort.IsWinkeyTxMonitorEnabled = False
                        mnuConfigMenu.Visible = True
                        FSKPolarityHigh.Visible = True
                        FSKPolarityLow.Visible = True
                    End If

                    If InterfaceType = "Mortty2R" Then
                        TinyFSKSetup.Visible = True
                        TinyFSKSetup.Text = "MorttyV5 Setup"
                        BaudRate3.Visible = False
                        mnuWinkeyDiddle.Visible = False
                        mnuWinkeyUOS.Visible = False
                        mnuWinkeyAutoCRLF.Visible = False
                        FSKPolarityNormal.Visible = False
                        FSKPolarityReversed.Visible = False
                        CW.CWPort.IsWinkeyTxMonitorEnabled = False
                        mnuConfigMenu.Visible = True
                        FSKPolarityHigh.Visible = True
                        FSKPolarityLow.Visible = True
                    End If

                    If InterfaceType = "nanoIO" Then
                        TinyFSKSetup.Visible = True
                        TinyFSKSetup.Text = "nanoIO Setup"
                        BaudRate3.Visible = False
                        mnuWinkeyDiddle.Visible = False
                        mnuWinkeyUOS.Visible = False
                        mnuWinkeyAutoCRLF.Visible = False
                        FSKPolarityNormal.Visible = False
                        FSKPolarityReversed.Visible = False
                        CW.CWPort.IsWinkeyTxMonitorEnabled = False
                        mnuConfigMenu.Visible = True
                        FSKPolarityHigh.Visible = True
                        FSKPolarityLow.Visible = True
                    End If

                    ' Winkey is the inverse case: it shows the baud rate, Winkey menus and
                    ' normal/reversed polarity, enables the TX monitor, and hides the config menu
                    ' and high/low polarity.
                    If InterfaceType = "Winkey" Then
                        TinyFSKSetup.Visible = True
                        TinyFSKSetup.Text = "Winkey Setup"
                        BaudRate3.Visible = True
                        mnuWinkeyDiddle.Visible = True
                        mnuWinkeyUOS.Visible = True
                        mnuWinkeyAutoCRLF.Visible = True
                        FSKPolarityNormal.Visible = True
                        FSKPolarityReversed.Visible = True
                        CW.CWPort.IsWinkeyTxMonitorEnabled = True
                        mnuConfigMenu.Visible = False
                        FSKPolarityHigh.Visible = False
                        FSKPolarityLow.Visible = False

                        ' The decoder paired with the Winkey keyer chooses which tuning controls
                        ' appear. MMVARI, and any value not listed, adds no controls, so those
                        ' buttons stay hidden from the earlier branch step.
                        Select Case CommonWithPost.GetCYRETECSetting("TinyFSKReciever", "MMTTY")
                            Case "MMTTY"
                                Alignbtn.Visible = True
                                FldigiLockCtrl.Visible = True
                                FldigiLockCtrl.Text = "AFC"
                                ToolTip.SetToolTip(FldigiLockCtrl, "Turns the AFC in MMTTY Off and On")
                                FldigiRevCtrl.Visible = True
                                FldigiRevCtrl.Text = "REV"
                                ToolTip.SetToolTip(FldigiRevCtrl, "Turns MMTTY Reverse Off and On")
                                MMTTYHamDefault.Visible = True
                                MMTTYHamDefault.Text = "HAM"
                                ToolTip.SetToolTip(MMTTYHamDefault, "Resets MMTTY to the Ham Default Profile")
                            Case "MMVARI"

                            Case "Fldigi"
                                Alignbtn.Visible = True
                                FldigiLockCtrl.Visible = True
                                FldigiLockCtrl.Text = "Lock"
                                ToolTip.SetToolTip(FldigiLockCtrl, "Turns the Frequecy Lock in Fldigi Off and On")
                                MMTTYHamDefault.Visible = True
                                MMTTYHamDefault.Text = "AFC"
                                ToolTip.SetToolTip(MMTTYHamDefault, "Turns the AFC in Fldigi Off and On")
                                FldigiRevCtrl.Visible = True
                                FldigiRevCtrl.Text = "Rev"
                                ToolTip.SetToolTip(FldigiRevCtrl, "Turns the Reverse in Fldigi Off and On")
                                ' The saved reverse state is loaded even when no Fldigi connection
                                ' exists. It is only pushed to Fldigi and shown as a green button
                                ' when Fldigi1 is set.
                                FldigiRev = CBool(CommonWithPost.GetCYRETECSetting("FldigiRevStatus", False))
                                If Not Fldigi1 Is Nothing Then
                                    If FldigiRev = False Then
                                        FldigiRevCtrl.BackColor = SystemColors.Control
                                        Fldigi1.bSetReverseStatus(False)
                                    Else
                                        FldigiRevCtrl.BackColor = System.Drawing.Color.ForestGreen
                                        Fldigi1.bSetReverseStatus(True)
                                    End If

                                End If

                        End Select
                    End If

                    ' Among the keyer types, only Other disables the interface menu. The other
                    ' four keep it at its previous enabled state.
                    If InterfaceType = "Other" Then InterfaceMenu.Enabled = False

                Case "Dxp38"
                    cmdTX.Visible = True
                    cmdAbort.Visible = True
                    Macro(24).Visible = False
                    Macro(25).Visible = False
                    ' The macro colours are set even though both macros are hidden for this type.
                    Macro(24).BackColor = SystemColors.Control
                    Macro(25).BackColor = System.Drawing.ColorTranslator.FromWin32(Val(&HC000))
                    FldigiLockCtrl.Visible = False
                    FldigiRevCtrl.Visible = False
                    MMTTYHamDefault.Visible = False
                    mnuTNC.Visible = True
                    mnuSound.Visible = False
                    mnuSetupMMTTY.Visible = False
                    Alignbtn.Visible = False
                    mnuSendTextFile.Visible = True
                    mnuNetOnOffwithRun.Visible = False
                    mnuAFCwithCQ.Visible = False
                    mnuClearCommandWindow.Visible = False
                    InterfaceMenu.Enabled = False

                ' This branch only sets the transmit and abort buttons, the macros and three
                ' menus. Controls such as FldigiLockCtrl, Alignbtn and InterfaceMenu keep whatever
                ' state they already had.
                Case "WSJTX-JTTY"
                    cmdTX.Visible = True
                    cmdAbort.Visible = True
                    cmdTX.BackColor = SystemColors.Control
                    cmdAbort.BackColor = System.Drawing.ColorTranslator.FromWin32(Val(&HC000))

                    Macro(24).Visible = False
                    Macro(25).Visible = False
                    mnuTNC.Visible = False

                    mnuSound.Visible = False
                    mnuSetupMMTTY.Visible = False


                    Tuningind.Visible = False

            End Select


        Catch ex As Exception
            ' Any exception ends loading at the failing step. The settings already applied are
            ' kept, and those after it are not applied.
            HandleError(ex, "", "", "")
        End Try


    End Sub
End Class
End Namespace
