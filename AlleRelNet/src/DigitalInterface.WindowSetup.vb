' Lays out the digital-mode form from stored settings, and switches network triggering on or off.
' The helpers read per-interface settings keyed by MyInterfacenr and then show or hide macro
' frames, interface-menu items and receive panes. SetUpPSKInterfaceWindows stacks the visible
' rtfRX panes inside RXWindowHolder, one per decoding channel, each with its Channelpause label on
' the left. It also records MyRTBInnerSize and resets the insertion fields rtbindex and
' InsertionPoint. SetFldigiWindowInformation moves the external window held in FldigiHwnd to a
' saved rectangle.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Namespace AlleRel.Net
Partial Public Class DigitalInterface
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Win32 flag passed to SetWindowPos so the repositioned window is also shown.
    ''' </summary>
    Const SWP_SHOWWINDOW As Integer = &H40
    ''' <summary>
    ''' One label per receive pane, indexed in step with rtfRX (0 to 4); the layout code keeps each
    ''' label beside its pane with the same top and height.
    ''' </summary>
    Public Channelpause() As Label

    ''' <summary>
    ''' Set by the layout code as a pane's outer width minus its client width, so it holds the width
    ''' taken by the pane's border and scroll bar.
    ''' </summary>
    Private MyRTBInnerSize As Integer
    ''' <summary>
    ''' Holds the macro count read from settings; after a recognised value it is 0, 8, 16 or 24.
    ''' </summary>
    Private NumMacros As Short
    Private rtbindex As Integer
    Private InsertionPoint As Integer

    ''' <summary>
    ''' Its visibility is decided last in SetupInterfaceMenu, by the station callsign alone.
    ''' </summary>
    Friend WithEvents mnumodedisplay7 As System.Windows.Forms.ToolStripMenuItem

    Private Sub SetFldigiWindowInformation()
        Dim nMyline As String = ""
        ' The stored value is expected as left/top/width/height, for example "100/50/800/600".
        ' Without a slash, nothing is moved.
        nMyline = CommonWithPost.GetCYRETECSetting("FldigiWindowInformation" & MyInterfacenr, "Not Set")
        If InStr(nMyline, "/") Then
            Dim words() As String = Split(nMyline, "/")
            ' Val gives 0 for a part that is not numeric, so a bad field becomes a zero coordinate
            ' or size. At least four parts are needed.
            Dim nleft As Integer = Val(words(0))
            Dim ntop As Integer = Val(words(1))
            Dim nwidth As Integer = Val(words(2))
            Dim nheight As Integer = Val(words(3))
            SafeNativeMethods.SetWindowPos(FldigiHwnd, -2, nleft, ntop, nwidth, nheight, SWP_SHOWWINDOW)
            CW.sSleep(200)
            ' The window is minimised and then restored after the move, with a pause between each
            ' step.
            SafeNativeMethods.ShowWindow(FldigiHwnd, SafeNativeMethods.SHOW_WINDOW.SW_MINIMIZE)
            CW.sSleep(200)
            SafeNativeMethods.ShowWindow(FldigiHwnd, SafeNativeMethods.SHOW_WINDOW.SW_RESTORE)
        End If
    End Sub

    Public Sub SetNetStatus(ByVal Index As Integer)

        ' Index 0 turns network triggering on and 1 turns it off; any other index does nothing.
        Select Case Index
            Case 0
                Select Case InterfaceType
                    Case "MMTTY", "Fldigi"
                        TurnMTYNetOn()
                    Case "MMVARI"
                        ' Only interface numbers 1 and 2 have a PSK engine here; any other number
                        ' leaves MMVARI untouched.
                        Select Case MyInterfacenr
                            Case 1
                                DigitalMMTYIo.PSKEngine1.NetTriggerswitch(True)
                            Case 2
                                DigitalMMTYIo.PSKEngine2.NetTriggerswitch(True)
                        End Select
                End Select
            Case 1
                Select Case InterfaceType
                    Case "MMTTY", "Fldigi"
                        TurnMTYNetOff()
                    Case "MMVARI"
                        Select Case MyInterfacenr
                            Case 1
                                DigitalMMTYIo.PSKEngine1.NetTriggerswitch(False)
                            Case 2
                                DigitalMMTYIo.PSKEngine2.NetTriggerswitch(False)
                        End Select
                End Select
        End Select

    End Sub

    Private Sub SetNumberofMacros()

        ' Defaults to 24 macros when the setting is absent. A value other than 0, 8, 16 or 24
        ' matches no case, so the frames and heights stay as they were.
        NumMacros = Val(CommonWithPost.GetCYRETECSetting("NumberofMacros", "24"))
        Select Case NumMacros
            Case "0"
                Macroframe1.Visible = False
                Macroframe2.Visible = False
                Macroframe3.Visible = False
                NumMacros = 0
                ' Heights are measured from the full 24-macro layout (Calltext 107, Panel2 160),
                ' taking off one Macroframe3 height per hidden frame. With a frame height of 30,
                ' this gives Calltext 47 and Panel2 85.
                Calltext.Height = 107 - (Macroframe3.Height * 2)
                Panel2.Height = 160 - (Macroframe3.Height * 3) + 15

            Case "8"
                Macroframe1.Visible = True
                Macroframe2.Visible = False
                Macroframe3.Visible = False
                NumMacros = 8
                ' With one frame showing and a frame height of 30, Calltext becomes 58 and Panel2
                ' becomes 100.
                Calltext.Height = 107 - (Macroframe3.Height * 1) - 19
                Panel2.Height = 160 - (Macroframe3.Height * 2)

            Case "16"
                Macroframe1.Visible = True
                Macroframe2.Visible = True
                Macroframe3.Visible = False
                NumMacros = 16
                Calltext.Height = 107 - (Macroframe3.Height * 1) + 2.5
                Panel2.Height = 160 - (Macroframe3.Height)

            Case "24"
                Macroframe1.Visible = True
                Macroframe2.Visible = True
                Macroframe3.Visible = True
                NumMacros = 24
                Calltext.Height = 107
                Panel2.Height = 160
        End Select

    End Sub

    Private Sub SetupInterfaceMenu()

        ' Every mode item starts hidden; each setting below can only reveal or re-hide items, and
        ' later blocks override earlier ones.
        mnumodedisplay0.Visible = False
        mnumodedisplay1.Visible = False
        mnumodedisplay2.Visible = False
        mnumodedisplay3.Visible = False

        Dim mline As String

        mline = CommonWithPost.GetCYRETECSetting("FldigiPath" & MyInterfacenr, "Not Set")
        If mline <> "Not Set" Then
            mnumodedisplay2.Visible = True
        End If

        mline = CommonWithPost.GetCYRETECSetting("MMTTYPath" & MyInterfacenr, "Not Set")
        If mline <> "Not Set" Then
            mnumodedisplay1.Visible = True
            ' The match ignores case. If the path somehow contains both names, the 2tone test runs
            ' second and wins.
            If InStr(1, mline, "mmtty.exe", CompareMethod.Text) Then mnumodedisplay1.Text = "MMTTY"
            If InStr(1, mline, "2tone.exe", CompareMethod.Text) Then mnumodedisplay1.Text = "2Tone"
        End If


        mline = CommonWithPost.GetCYRETECSetting("DigitalType" & MyInterfacenr, "None")
        If mline = "Soundcard" Then mnumodedisplay0.Visible = True

        ' Any digital type other than None or Soundcard is treated as hardware at first: only item
        ' 3 stays visible.
        If mline = "None" Or mline = "Soundcard" Then
        Else
            mnumodedisplay3.Visible = True
            mnumodedisplay2.Visible = False
            mnumodedisplay1.Visible = False
            mnumodedisplay0.Visible = False
            mnumodedisplay7.Visible = False
        End If

        ' These four hardware types reverse the previous block, showing items 0 to 2 even when no
        ' Fldigi or MMTTY path was found above.
        If mline = "TinyFSK" Or mline = "nanoIO" Or mline = "Winkey" Or mline = "Mortty2R" Then
            mnumodedisplay3.Visible = False
            mnumodedisplay2.Visible = True
            mnumodedisplay1.Visible = True
            mnumodedisplay0.Visible = True
            mnumodedisplay7.Visible = False
        End If

        ' This test runs last, so it overrides every earlier setting of mnumodedisplay7. The item
        ' is shown only for two specific station callsigns.
        If (AlleRelCommon.Station.MyCall = "K0XYZ") Or (AlleRelCommon.Station.MyCall = "W0QRS") Then
            mnumodedisplay7.Visible = True
        Else
            mnumodedisplay7.Visible = False

        End If


    End Sub
    Public Sub SetUpPSKInterfaceWindows()
        MenuStrip1.Top = 0
        MenuStrip1.Left = 0
        RXWindowHolder.Top = 1
        ' The holder is one pixel down and two pixels shorter than the splitter panel, leaving a
        ' one-pixel margin above and below.
        RXWindowHolder.Height = PanelSplitter.Panel2.Height - 2
        RXWindowHolder.Left = 1

        ' These hardware interfaces use only the single pane at index 4, whatever the channel
        ' count, and leave early. That is why the FontSizer placement is repeated here.
        If InterfaceType = "TinyFSK" Or InterfaceType = "Winkey" Or InterfaceType = "nanoIO" Or InterfaceType = "Mortty2R" Then
            rtfRX(4).Visible = True
            rtfRX(1).Visible = False
            rtfRX(2).Visible = False
            rtfRX(3).Visible = False
            rtfRX(0).Visible = False
            Channelpause(4).Visible = True
            Channelpause(1).Visible = False
            Channelpause(2).Visible = False
            Channelpause(3).Visible = False
            Channelpause(0).Visible = False
            rtfRX(4).Height = RXWindowHolder.Height
            rtfRX(4).Width = Me.Width - Channelpause(0).Width - 19
            rtfRX(4).Top = RXWindowHolder.Top
            rtfRX(4).Left = Channelpause(4).Left + Channelpause(4).Width + 1
            ' The border width is measured after the pane's width has been set, so it reflects the
            ' new size.
            MyRTBInnerSize = rtfRX(4).Width - rtfRX(4).ClientSize.Width
            Channelpause(4).Left = 0
            Channelpause(4).Top = RXWindowHolder.Top
            Channelpause(4).Height = RXWindowHolder.Height
            ' A new layout starts text insertion at the beginning of the pane.
            InsertionPoint = 0
            rtfRX(4).SelectionStart = 0
            rtbindex = 0
            ' rtfRX(6) is given the same bounds as the single visible pane, so it overlays that
            ' pane exactly.
            rtfRX(6).Height = RXWindowHolder.Height
            rtfRX(6).Width = Me.Width - Channelpause(4).Width - 19
            rtfRX(6).Top = RXWindowHolder.Top
            rtfRX(6).Left = Channelpause(4).Left + Channelpause(4).Width + 1
            FontSizer.Top = 0
            FontSizer.Visible = AlleRelCommon.IsShowFontSizers
            FontSizer.Left = Me.Width - FontSizer.Width - 19

            Exit Sub
        End If
        ' A count of 1 or 5 gives one full-height pane. Counts of 2 to 4 split the holder height
        ' evenly. Any other count leaves the panes as they were, but FontSizer is still placed.
        Select Case DigitalMMTYIo.NumberChannels

            Case 5, 1
                rtfRX(0).Visible = True
                rtfRX(1).Visible = False
                rtfRX(2).Visible = False
                rtfRX(3).Visible = False
                rtfRX(4).Visible = False
                Channelpause(0).Visible = True
                Channelpause(1).Visible = False
                Channelpause(2).Visible = False
                Channelpause(3).Visible = False
                Channelpause(4).Visible = False
                rtfRX(0).Height = RXWindowHolder.Height
                rtfRX(0).Width = Me.Width - Channelpause(0).Width - 19
                rtfRX(0).Top = RXWindowHolder.Top
                rtfRX(0).Left = Channelpause(0).Left + Channelpause(0).Width + 1
                MyRTBInnerSize = rtfRX(0).Width - rtfRX(0).ClientSize.Width
                Channelpause(0).Left = 0
                Channelpause(0).Top = RXWindowHolder.Top
                Channelpause(0).Height = RXWindowHolder.Height
                InsertionPoint = 0
                rtfRX(0).SelectionStart = 0
                rtbindex = 0
                rtfRX(6).Height = RXWindowHolder.Height
                rtfRX(6).Width = Me.Width - Channelpause(0).Width - 19
                rtfRX(6).Top = RXWindowHolder.Top
                rtfRX(6).Left = Channelpause(0).Left + Channelpause(0).Width + 1

            Case 2
                rtfRX(4).Visible = False
                Channelpause(4).Visible = False
                rtfRX(0).Visible = True
                rtfRX(1).Visible = True
                rtfRX(2).Visible = False
                Channelpause(0).Visible = True
                Channelpause(1).Visible = True
                Channelpause(2).Visible = False
                rtfRX(3).Visible = False
                Channelpause(3).Visible = False
                Channelpause(0).Left = 0
                Channelpause(0).Top = RXWindowHolder.Top
                ' Each pane's Top is chained from the heights already set above it, so the heights
                ' must be assigned before the tops.
                Channelpause(0).Height = RXWindowHolder.Height / 2 - 1
                rtfRX(0).Height = RXWindowHolder.Height / 2 - 1
                rtfRX(0).Width = Me.Width - Channelpause(0).Width - 19
                rtfRX(0).Top = RXWindowHolder.Top
                rtfRX(0).Left = Channelpause(0).Left + Channelpause(0).Width + 1
                MyRTBInnerSize = rtfRX(0).Width - rtfRX(0).ClientSize.Width
                ' The bottom pane is trimmed a few extra pixels so it ends inside the holder. With
                ' a holder height of 400: pane 0 is 199 high at top 1, and pane 1 is 193 high at
                ' top 201.
                rtfRX(1).Height = RXWindowHolder.Height / 2 - 7
                rtfRX(1).Width = Me.Width - Channelpause(1).Width - 19
                rtfRX(1).Top = rtfRX(0).Top + rtfRX(0).Height + 1
                rtfRX(1).Left = Channelpause(1).Left + Channelpause(1).Width + 1

                Channelpause(1).Left = 0
                Channelpause(1).Top = rtfRX(0).Top + rtfRX(0).Height + 1
                Channelpause(1).Height = RXWindowHolder.Height / 2 - 6

            Case 3
                rtfRX(4).Visible = False
                Channelpause(4).Visible = False
                rtfRX(0).Visible = True
                rtfRX(1).Visible = True
                rtfRX(2).Visible = True
                Channelpause(0).Visible = True
                Channelpause(1).Visible = True
                Channelpause(2).Visible = True
                rtfRX(3).Visible = False
                Channelpause(3).Visible = False
                Channelpause(0).Left = 0
                Channelpause(0).Top = RXWindowHolder.Top
                Channelpause(0).Height = RXWindowHolder.Height / 3 - 1
                rtfRX(0).Height = RXWindowHolder.Height / 3 - 1
                rtfRX(0).Width = Me.Width - Channelpause(0).Width - 19
                rtfRX(0).Top = RXWindowHolder.Top
                rtfRX(0).Left = Channelpause(0).Left + Channelpause(0).Width + 1
                MyRTBInnerSize = rtfRX(0).Width - rtfRX(0).ClientSize.Width
                rtfRX(1).Height = RXWindowHolder.Height / 3 - 1
                rtfRX(1).Width = Me.Width - Channelpause(1).Width - 19
                rtfRX(1).Top = rtfRX(0).Top + rtfRX(0).Height + 1
                rtfRX(1).Left = Channelpause(1).Left + Channelpause(1).Width + 1
                ' The last of three panes is trimmed by 7 instead of 1, keeping the stack within
                ' RXWindowHolder.Height.
                rtfRX(2).Height = RXWindowHolder.Height / 3 - 7
                rtfRX(2).Width = Me.Width - Channelpause(2).Width - 19
                rtfRX(2).Top = rtfRX(0).Top + rtfRX(0).Height + 1 + rtfRX(1).Height + 1
                rtfRX(2).Left = Channelpause(2).Left + Channelpause(2).Width + 1

                Channelpause(1).Left = 0
                Channelpause(1).Top = rtfRX(0).Top + rtfRX(0).Height + 1
                Channelpause(1).Height = RXWindowHolder.Height / 3 - 1

                Channelpause(2).Left = 0
                Channelpause(2).Top = rtfRX(0).Top + rtfRX(0).Height + 1 + rtfRX(1).Height + 1
                Channelpause(2).Height = RXWindowHolder.Height / 3 - 6

            Case 4
                rtfRX(4).Visible = False
                Channelpause(4).Visible = False
                rtfRX(0).Visible = True
                rtfRX(1).Visible = True
                rtfRX(2).Visible = True
                rtfRX(3).Visible = True
                Channelpause(0).Visible = True
                Channelpause(1).Visible = True
                Channelpause(2).Visible = True
                Channelpause(3).Visible = True

                ' Only in the four-channel case does the first label start at the holder's left
                ' edge rather than at 0. Since the holder's left is 1, the label sits one pixel
                ' in.
                Channelpause(0).Left = RXWindowHolder.Left
                Channelpause(0).Top = RXWindowHolder.Top
                Channelpause(0).Height = RXWindowHolder.Height / 4 - 1
                rtfRX(0).Height = RXWindowHolder.Height / 4 - 1
                rtfRX(0).Width = Me.Width - Channelpause(0).Width - 19
                rtfRX(0).Top = RXWindowHolder.Top
                rtfRX(0).Left = Channelpause(0).Left + Channelpause(0).Width + 1
                MyRTBInnerSize = rtfRX(0).Width - rtfRX(0).ClientSize.Width
                rtfRX(1).Height = RXWindowHolder.Height / 4 - 1
                rtfRX(1).Width = Me.Width - Channelpause(1).Width - 19
                rtfRX(1).Top = rtfRX(0).Top + rtfRX(0).Height + 1
                rtfRX(1).Left = Channelpause(1).Left + Channelpause(1).Width + 1
                rtfRX(2).Height = RXWindowHolder.Height / 4 - 1
                rtfRX(2).Width = Me.Width - Channelpause(2).Width - 19
                rtfRX(2).Top = rtfRX(0).Top + rtfRX(0).Height + 1 + rtfRX(1).Height + 1
                rtfRX(2).Left = Channelpause(2).Left + Channelpause(2).Width + 1
                ' With a holder height of 400, the panes are 99, 99, 99 and 92 pixels high, with
                ' tops at 1, 101, 201 and 301.
                rtfRX(3).Height = RXWindowHolder.Height / 4 - 8
                rtfRX(3).Width = Me.Width - Channelpause(3).Width - 19
                rtfRX(3).Top = rtfRX(0).Top + rtfRX(0).Height + 1 + rtfRX(1).Height + 1 + rtfRX(2).Height + 1
                rtfRX(3).Left = Channelpause(3).Left + Channelpause(3).Width + 1

                Channelpause(1).Left = 0
                Channelpause(1).Top = rtfRX(0).Top + rtfRX(0).Height + 1
                Channelpause(1).Height = RXWindowHolder.Height / 4 - 1

                Channelpause(2).Left = 0
                Channelpause(2).Top = rtfRX(0).Top + rtfRX(0).Height + 1 + rtfRX(1).Height + 1
                Channelpause(2).Height = RXWindowHolder.Height / 4 - 1

                Channelpause(3).Left = 0
                Channelpause(3).Top = rtfRX(0).Top + rtfRX(0).Height + 1 + rtfRX(1).Height + 1 + rtfRX(2).Height + 1
                Channelpause(3).Height = RXWindowHolder.Height / 4 - 8
        End Select
        ' FontSizer sits at the top right, 19 pixels in from the form's width, and is shown only
        ' when the common font-sizer option is set.
        FontSizer.Top = 0
        FontSizer.Visible = AlleRelCommon.IsShowFontSizers
        FontSizer.Left = Me.Width - FontSizer.Width - 19
    End Sub

End Class
End Namespace
