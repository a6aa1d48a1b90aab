' Lays out the digital interface form's controls each time it is resized, and handles mouse clicks
' in its receive text boxes. The resize handler first places the figures strip and splitter under
' the menu. It then uses the interface number, 1 or 2, to decide whether the attached receive
' windows in the splitter's first panel are shown and sized, sizes the main receive boxes by
' interface type, and finally lays out the transmit box and macro frames below. The click handler
' turns the sender into a receive index; a left click calls ChannelpauseRtn, and a right click
' highlights and copies text, shows the clear menu, or sends Enter to the matching entry window.
' Positions computed early in the resize feed later ones, so the order of steps matters.
Option Strict On
Option Explicit On
Imports AlleRel.Net.N1MMCAT
Imports AlleRel.Net.DigitalMMTYIo
Imports Microsoft.Win32
Imports System.Net.Sockets
Imports AlleRel.Net.NorveNix.RTFComponent

Namespace AlleRel.Net
Partial Public Class DigitalInterface
    Inherits System.Windows.Forms.Form

#Region "Private Sub FrmDigital_Resize"

    Private Sub FrmDigital_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize

#Region "RXWindows"

#Region "Tab container setup"

        ' The figures strip sits 1 pixel below the menu and spans the form width less 15; its two
        ' halves split that width. Example: a form 815 wide gives FigsTxt 800, FigsText 395, and
        ' MouseOver 390, placed 5 pixels right of FigsText.
        FigsTxt.Top = MenuStrip1.Top + MenuStrip1.Height + 1
        FigsTxt.Left = 0
        FigsTxt.Width = Me.Width - 15
        FigsText.Width = CInt((FigsTxt.Width / 2) - 5)
        MouseOver.Width = CInt((FigsTxt.Width / 2) - 10)
        MouseOver.Left = FigsText.Left + FigsText.Width + 5
        lblMO.Left = MouseOver.Left
        lblfigs.Left = TXDot.Left + TXDot.Width + 3
        ' The splitter height subtracts the figures strip, Panel2 and 70 more from the form
        ' height; Panel2 is then positioned from the splitter's bottom further down.
        PanelSplitter.Height = Me.Height - FigsTxt.Height - Panel2.Height - 70
        PanelSplitter.Left = 0
        PanelSplitter.Top = FigsTxt.Top + FigsTxt.Height + 2
        PanelSplitter.Width = Me.Width - 15
        SetNumberofMacros()

#End Region

#Region "Resize"
        'Panel 1 is for RX windows and "other" interface
        'Panel 2 is for the normal windows.


        Select Case MyInterfacenr
            ' Interface 1 lays out attached receive windows 11 to 14, and interface 2 lays out 21
            ' to 24.
            Case 1
                ' The first panel opens only when attached windows are enabled and at least one is
                ' counted as used; otherwise it collapses and the holder moves to the top left.
                If EnableAttachedRXWins1 AndAlso Dig1RXWindowsUsed > 0 Then
                    PanelSplitter.Panel1Collapsed = False
                    FraContainer.Visible = True
                    FraContainer.Left = 1
                    FraContainer.Top = 1
                    FraContainer.Width = PanelSplitter.Panel1.Width
                    FraContainer.Height = PanelSplitter.Panel1.Height - 2
                    RXWindowHolder.Height = PanelSplitter.Panel2.Height - 2
                    RXWindowHolder.Left = 1
                    ' A slot is laid out only when its text box, pause strip and frame all exist,
                    ' so empty indexes are skipped. Example: a frame 300 wide gives a 15-pixel
                    ' strip at left 2, and a text box at left 18 with width 300 - 15 - 6 = 279.
                    For i = 11 To 14
                        If rtfRX(i) IsNot Nothing AndAlso Channelpause(i) IsNot Nothing AndAlso FraRX(i) IsNot Nothing Then
                            rtfRX(i).Top = 1
                            Channelpause(i).Top = 1
                            Channelpause(i).Left = 2
                            ' Val on an Integer yields a Double, and CStr turns it back into "11"
                            ' to "14", so each strip is labelled with its own index.
                            Channelpause(i).Text = CStr(Val(i))
                            Channelpause(i).TextAlign = ContentAlignment.MiddleCenter
                            ' CType(-1, AnchorStyles) sets every bit, which includes all four edge
                            ' flags, so the control stretches with its frame.
                            Channelpause(i).Anchor = CType(-1, AnchorStyles)
                            Channelpause(i).BackColor = Color.Lime
                            Channelpause(i).Height = FraRX(i).Height - 3
                            Channelpause(i).Width = 15
                            rtfRX(i).Left = Channelpause(i).Left + Channelpause(i).Width + 1
                            rtfRX(i).Anchor = CType(-1, AnchorStyles)
                            rtfRX(i).Height = FraRX(i).Height - 2
                            rtfRX(i).Width = FraRX(i).Width - Channelpause(i).Width - 6
                        End If
                    Next

                Else
                    PanelSplitter.Panel1Collapsed = True
                    FraContainer.Visible = False
                    RXWindowHolder.Top = 1
                    RXWindowHolder.Height = PanelSplitter.Panel2.Height - 2
                    RXWindowHolder.Left = 0
                End If

            ' Unlike interface 1, this branch calls SetupRXWindowcontrols first, uses the full
            ' panel heights without the 2-pixel margin, and leaves FraContainer.Top as it is.
            Case 2
                If EnableAttachedRXWins2 AndAlso Dig2RXWindowsUsed > 0 Then
                    PanelSplitter.Panel1Collapsed = False
                    SetupRXWindowcontrols()
                    FraContainer.Visible = True
                    FraContainer.Left = 1
                    FraContainer.Width = PanelSplitter.Panel1.Width
                    FraContainer.Height = PanelSplitter.Panel1.Height
                    RXWindowHolder.Height = PanelSplitter.Panel2.Height
                    RXWindowHolder.Left = 1
                    For i = 21 To 24
                        If rtfRX(i) IsNot Nothing AndAlso Channelpause(i) IsNot Nothing AndAlso FraRX(i) IsNot Nothing Then
                            rtfRX(i).Top = 1
                            Channelpause(i).Top = 1
                            Channelpause(i).Left = 2
                            Channelpause(i).Text = CStr(Val(i))
                            Channelpause(i).TextAlign = ContentAlignment.MiddleCenter
                            Channelpause(i).Anchor = CType(-1, AnchorStyles)
                            Channelpause(i).BackColor = Color.Lime
                            Channelpause(i).Height = FraRX(i).Height - 3
                            Channelpause(i).Width = 15
                            rtfRX(i).Left = Channelpause(i).Left + Channelpause(i).Width + 1
                            rtfRX(i).Anchor = CType(-1, AnchorStyles)
                            rtfRX(i).Height = FraRX(i).Height - 2
                            rtfRX(i).Width = FraRX(i).Width - Channelpause(i).Width - 6
                        End If
                    Next

                Else
                    PanelSplitter.Panel1Collapsed = True
                    FraContainer.Visible = False
                    RXWindowHolder.Top = 1
                    RXWindowHolder.Height = PanelSplitter.Panel2.Height - 2
                    RXWindowHolder.Left = 0
                End If

        End Select

        ' Panel2 is placed 9 pixels above the splitter's bottom edge, so the two overlap slightly.
        Panel2.Top = PanelSplitter.Top + PanelSplitter.Height - 9
        Panel2.Left = 0
        Panel2.Width = Me.Width - 20

        If Me.InterfaceType = "Other" Or Me.InterfaceType = "TinyFSK" Or Me.InterfaceType = "Winkey" Or Me.InterfaceType = "nanoIO" Or Me.InterfaceType = "Mortty2R" Then
            rtfRX(0).Visible = True
            rtfRX(0).Height = CInt(RXWindowHolder.Height / 3)
            rtfRX(0).Left = Channelpause(4).Left
            rtfRX(4).Height = RXWindowHolder.Height - rtfRX(0).Height
            Channelpause(4).Height = RXWindowHolder.Height - rtfRX(0).Height
            rtfRX(4).Width = PanelSplitter.Panel2.Width - Channelpause(4).Width - 4
            rtfRX(0).Width = PanelSplitter.Panel2.Width - 4
            rtfRX(4).Top = RXWindowHolder.Top
            rtfRX(0).Top = Channelpause(4).Top + Channelpause(4).Height
            rtfRX(4).Left = Channelpause(4).Left + Channelpause(4).Width + 1
            ' MyRTBInnerSize is the outer width minus the client width, which is the space taken
            ' by borders and scroll bar.
            MyRTBInnerSize = rtfRX(4).Width - rtfRX(4).ClientSize.Width
            Tuningind.Top = RXWindowHolder.Height - Tuningind.Height - 8
            Tuningind.Width = Channelpause(4).Width + rtfRX(4).Width
            Channelpause(4).Left = 1
            Channelpause(4).Top = RXWindowHolder.Top
            ' Each resize resets the insertion point, selection start and rtbindex to 0.
            InsertionPoint = 0
            rtfRX(4).SelectionStart = 0
            rtbindex = 0
            rtfRX(6).Top = RXWindowHolder.Top
            ' Box 6 fills the same area as box 4 and is shortened by the tuning indicator plus 10
            ' when the indicator is visible.
            If Tuningind.Visible Then
                rtfRX(6).Height = RXWindowHolder.Height - 10 - Tuningind.Height
            Else
                rtfRX(6).Height = RXWindowHolder.Height - 4
            End If
            rtfRX(6).Width = PanelSplitter.Panel2.Width - Channelpause(4).Width - 4
            rtfRX(6).Left = Channelpause(4).Left + Channelpause(4).Width + 1
        End If

        ' Here box 4 has the whole holder to itself. Example: holder height 300 with a visible
        ' tuning indicator 40 high gives box 4 and its pause strip a height of 250.
        If Me.InterfaceType = "MMTTY" Or Me.InterfaceType = "Fldigi" Or Me.InterfaceType = "Dxp38" Or Me.InterfaceType = "WSJTX-JTTY" Then
            If Tuningind.Visible Then
                rtfRX(4).Height = RXWindowHolder.Height - 10 - Tuningind.Height
                Channelpause(4).Height = RXWindowHolder.Height - 10 - Tuningind.Height
            Else
                rtfRX(4).Height = RXWindowHolder.Height
                Channelpause(4).Height = RXWindowHolder.Height
            End If
            rtfRX(4).Width = PanelSplitter.Panel2.Width - Channelpause(4).Width - 4
            rtfRX(4).Top = RXWindowHolder.Top
            rtfRX(4).Left = Channelpause(4).Left + Channelpause(4).Width + 1
            MyRTBInnerSize = rtfRX(4).Width - rtfRX(4).ClientSize.Width
            Tuningind.Top = RXWindowHolder.Height - Tuningind.Height - 8
            Tuningind.Width = Channelpause(4).Width + rtfRX(4).Width
            Channelpause(4).Left = 1
            Channelpause(4).Top = RXWindowHolder.Top
            InsertionPoint = 0
            rtfRX(4).SelectionStart = 0
            rtbindex = 0
            rtfRX(6).Top = RXWindowHolder.Top
            If Tuningind.Visible Then
                rtfRX(6).Height = RXWindowHolder.Height - 10 - Tuningind.Height
            Else
                rtfRX(6).Height = RXWindowHolder.Height - 4
            End If
            rtfRX(6).Width = PanelSplitter.Panel2.Width - Channelpause(4).Width - 4
            rtfRX(6).Left = Channelpause(4).Left + Channelpause(4).Width + 1
        End If

        ' MMVARI skips both layouts above and relies on SetUpPSKInterfaceWindows.
        If Me.InterfaceType = "MMVARI" Then
            SetUpPSKInterfaceWindows()
        End If

#End Region


#End Region

        FontSizer.Top = 0
        FontSizer.Visible = IsShowFontSizers
        ' The font sizer is pinned to the top right corner, 17 pixels in from the form's width.
        FontSizer.Left = Me.Width - FontSizer.Width - 17

#Region "TX Window and frames"

        'TX Window
        rtfTX.Width = Panel2.Width - Calltext.Width - 2
        ' The transmit box keeps a fixed height of 40, whatever the form size.
        rtfTX.Height = 40

        ' The transmit box width leaves room for Calltext plus a 2-pixel gap, so when rtfTX starts
        ' at 0, Calltext ends at Panel2's width.
        Calltext.Left = rtfTX.Left + rtfTX.Width + 2

        Callsend.Left = Calltext.Left
        ' Callsend and cmdClear share the row directly under Calltext, with cmdClear 2 pixels
        ' right of Callsend.
        Callsend.Top = Calltext.Top + Calltext.Height + 0

        cmdClear.Left = Callsend.Left + Callsend.Width + 2
        cmdClear.Top = Calltext.Top + Calltext.Height + 0

        TxRxframe.Left = 0
        TxRxframe.Width = rtfTX.Width

        ' Each macro frame's top is the bottom of the one above, so the frames must be placed in
        ' this order.
        Macroframe1.Left = 1
        Macroframe1.Width = TxRxframe.Width
        Macroframe1.Top = TxRxframe.Top + TxRxframe.Height
        Macroframe2.Top = Macroframe1.Top + Macroframe1.Height
        Macroframe2.Left = 1
        Macroframe2.Width = TxRxframe.Width
        Macroframe3.Top = Macroframe2.Top + Macroframe2.Height

        Macroframe3.Left = 1
        Macroframe3.Width = TxRxframe.Width


#End Region

    End Sub

#End Region


#Region "Private Sub RX Text Box Handlers"


    ''' <summary>
    ''' Modifier states are supplied by the caller and passed through to HandleKey, with
    ''' shiftPressed passed by reference; holdCopyText is the text that is highlighted and copied in
    ''' RQTC mode.
    ''' </summary>
    Private Sub rtfRX_MouseClick(ByVal eventSender As Object, ByVal eventArgs As MouseEventArgs, ByRef shiftPressed As Boolean, ByVal ctrlPressed As Boolean, ByVal altPressed As Boolean, ByVal holdCopyText As String)

        Dim index As Integer = RXIndex(eventSender)

        Select Case eventArgs.Button

            Case System.Windows.Forms.MouseButtons.Left

                ' A left click always calls ChannelpauseRtn with "True" for the clicked box.
                ChannelpauseRtn(index, "True")


            Case System.Windows.Forms.MouseButtons.Right

#Region "Click enable/disable"

                ' A right click calls ChannelpauseRtn with "False" only when this interface's
                ' pause flag for the index is set, the mode is QSO and the window is scrolling.
                If ((MyInterfacenr = 1 AndAlso DI1Pause(index) = True AndAlso QTCMode = "QSO") = True) Then
                    If WindowScroll = "Scrolling" Then
                        ChannelpauseRtn(index, "False")
                    End If
                End If

                If ((MyInterfacenr = 2 AndAlso DI2Pause(index) = True AndAlso QTCMode = "QSO") = True) Then
                    If WindowScroll = "Scrolling" Then
                        ChannelpauseRtn(index, "False")
                    End If
                End If

#End Region

                ' In RQTC mode the text is highlighted in green and copied to the clipboard, and
                ' the handler ends. Empty text is still passed to HighlightWords but is not
                ' copied.
                If QTCMode = "RQTC" Then
                    oDigi.HighlightWords(rtfRX(index), holdCopyText, Color.Green, Len(holdCopyText) + 5, False, False)
                    If holdCopyText = "" Then Exit Sub
                    System.Windows.Forms.Clipboard.SetText(holdCopyText)
                    Exit Sub
                End If

                ' With RtClicked set, a right click acts as Enter in the entry window; otherwise
                ' it opens the clear menu at the click point.
                If RtClicked Then

                    ' For these interface types, right-clicking box 0 always opens the clear menu
                    ' instead of sending Enter.
                    If (InterfaceType = "Other" Or InterfaceType = "TinyFSK" Or InterfaceType = "Winkey" Or InterfaceType = "nanoIO" Or InterfaceType = "Mortty2R") And index = 0 Then

                        mnuClearCommand.Show(rtfRX(index), New Point(eventArgs.X, eventArgs.Y))

                        Exit Sub
                    End If

                    ' In SO2R with the other radio not receiving, FirstOneWins leaves the handler
                    ' so no Enter is sent, while LastOneWins aborts transmission on both
                    ' interfaces and then continues.
                    If IsSO2R AndAlso Not OtherRadio.isRX Then
                        Select Case SingleTxLockout
                            Case SingleTxLockoutType.FirstOneWins
                                If OtherRadio.isRX Then
                                    Exit Select
                                End If
                                Exit Sub

                            Case SingleTxLockoutType.LastOneWins
                                If DigitalInterface1 IsNot Nothing Then DigitalInterface1.AbortXmit()
                                If DigitalInterface2 IsNot Nothing Then DigitalInterface2.AbortXmit()
                        End Select
                    End If


                    ' The focus window number is set before the Enter key is sent. When
                    ' RtClickDontDropCall is set, the interface's RtClicked flag is raised first
                    ' so that the Enter is handled as a right click.
                    Select Case MyInterfacenr
                        Case 1

                            Station.FocusWindowNr = 1
                            If RtClickDontDropCall Then
                                DigitalMMTYIo.DI1RtClicked = True
                            End If
                            MainEntryWindow.HandleKey(CShort(Keys.Enter), shiftPressed, ctrlPressed, altPressed, True)

                        Case 2
                            Station.FocusWindowNr = 2
                            If RtClickDontDropCall Then
                                DigitalMMTYIo.DI2RtClicked = True
                            End If
                            SO2RWindow.HandleKey(CShort(Keys.Enter), shiftPressed, ctrlPressed, altPressed, True)
                    End Select


                Else

                    mnuClearCommand.Show(rtfRX(index), New Point(eventArgs.X, eventArgs.Y))

                End If

        End Select


    End Sub

#End Region

End Class
End Namespace
