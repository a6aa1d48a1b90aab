' Handles the "all again" button on the QTC window, repeating a QTC exchange in a way that depends
' on the contest mode (RTTY, CW or SSB) and on the QTC mode (RQTC or SQTC). In RTTY with SQTC, it
' sends the header and then each QTC line in turn through HostForm.SendRTTY. After each send it
' pumps Application.DoEvents until the sent text shows up in the chosen digital interface's
' receive box, and it recolours and refocuses the header, line and save controls as it goes. In CW
' it either asks for the header again or resends it, then moves focus to the first unsaved QTC; in
' SSB it only moves focus. DigitalMMTYIo.Macro1Clicked is raised for the RTTY handling, and any
' exception goes to SharedCode.HandleError.
Imports System.Security.Permissions
Imports System.Math
Imports AlleRel.Net.DataModels
Imports AlleRel.Net.XmlLogLib
Imports System.Diagnostics.Eventing.Reader
Imports CYRETECLib.EntityFramework
Imports CYRETECLib.EntityFramework.DataModels

Namespace AlleRel.Net
Partial Public Class QTCWindow
    Inherits System.Windows.Forms.Form


    Private Sub BtnAllAgn_Click(sender As System.Object, _
    e As System.EventArgs) Handles BtnAllAgn.Click

        ' Q gets the index of the first unsaved QTC in the CW send path. QTC holds the text the
        ' wait loops look for in the receive box. t is the text being built for sending, and x
        ' indexes the QTC line controls.
        Dim Q As Short
        Dim QTC As String = ""
        Dim t As String
        Dim x As Integer

        ' An exception at any step, such as an index past the end of the QTC control arrays, skips
        ' every later step and goes to SharedCode.HandleError. In the RTTY path that also skips
        ' the reset of Macro1Clicked at the end.
        Try
            ' Contest modes other than RTTY, CW and SSB fall to the empty Case Else and do
            ' nothing.
            Select Case AlleRelCommon.Station.CurrentContest.Mode
                Case "RTTY"
                    ' Raised before any RTTY text is built and lowered again once the QTC mode
                    ' branch has finished.
                    DigitalMMTYIo.Macro1Clicked = True

                    ' In RQTC the handler only sends a short request for the header. In SQTC it
                    ' retransmits the header and every QTC line. Any other QTC mode sends nothing.
                    Select Case AlleRelCommon.QTCMode
                        Case "RQTC"

                            ' The request is wrapped in {TX} and {RX} tags, the same tags the send
                            ' path puts at the start and end of its whole batch.
                            t = "{TX} AGN Header AGN Header BK{RX}"
                            ' The request goes out through the window that has focus: 1 is the
                            ' entry window and 2 is the SO2R window. Any other value sends
                            ' nothing, but the header field is still cleared.
                            Select Case AlleRelCommon.Station.FocusWindowNr
                                Case 1
                                    EntryWindow.SendRTTY(t, "", 0)

                                Case 2
                                    AlleRelCommon.SO2RWindow.SendRTTY(t, "", 0)

                            End Select
                            ' Cleared so the header that the other station repeats can be entered
                            ' fresh.
                            QTCHeader.Text = ""

                        Case "SQTC"

                            ' MyInterfacenr chooses between DigitalInterface1 and
                            ' DigitalInterface2, and the Case 1 and Case 2 blocks run the same
                            ' sequence against their own interface. For any other value nothing is
                            ' sent and QTCSent is left unchanged.
                            Select Case MyInterfacenr
                                Case 1
                                    ' For TinyFSK the receive box rtfRX(0) is emptied first, so
                                    ' the wait loop below can only match text echoed by this
                                    ' transmission and not text left from earlier.
                                    Select Case DigitalMMTYIo.DigitalInterface1.InterfaceType
                                        Case "TinyFSK"
                                            DigitalMMTYIo.DigitalInterface1.rtfRX(0).Text = ""
                                            ' The header is a line break followed by
                                            ' strSendAllHead, with {QTC} replaced by
                                            ' DigitalMMTYIo.QTCNum.
                                            t = vbCrLf & strSendAllHead
                                            t = Replace(t, "{QTC}", DigitalMMTYIo.QTCNum) ' again buttons fix
                                            QTC = t
                                            ' QTC keeps the tail of the header from its last "QTC"
                                            ' onward, and that tail is the text the wait loop
                                            ' searches for. For example, a header of vbCrLf & "AB
                                            ' QTC 3/10" gives "QTC 3/10". If the header has no
                                            ' "QTC", InStrRev returns 0, Mid raises an exception
                                            ' for a start of 0, and the handler jumps to the Catch
                                            ' block.
                                            QTC = Mid(QTC, InStrRev(QTC, "QTC"))
                                            ' Colours mark progress: the again button goes back to
                                            ' normal, and the header confirm button is green and
                                            ' focused while the header is being sent.
                                            BtnAllAgn.BackColor = SystemColors.Control
                                            HdrCfm.BackColor = Color.LightGreen
                                            HdrCfm.Focus()
                                            t = t & QTCSpacing
                                            ' Only {TX} is added here and no {RX}, so the header
                                            ' and the lines that follow go out as one transmission
                                            ' until the last line adds {RX}.
                                            HostForm.SendRTTY("{TX}" & t, "", 0)
                                            ' This inner test repeats the outer one and is always
                                            ' 1 here, and the interface type is TinyFSK. So only
                                            ' the TinyFSK wait below runs in this branch.
                                            Select Case MyInterfacenr
                                                Case 1
                                                    Select Case DigitalMMTYIo.DigitalInterface1.InterfaceType
                                                        Case "MMTTY", "FLDIGI"
                                                            ' Each wait loop keeps the form and the interface
                                                            ' processing messages until InStr finds the text in
                                                            ' the receive box. There is no timeout, so the
                                                            ' handler stays in the loop until the text appears.
                                                            ' While it waits, other events on the form can run.
                                                            Do Until InStr(DigitalMMTYIo.DigitalInterface1.rtfRX(4).Text, QTC)
                                                                Application.DoEvents()
                                                            Loop
                                                        Case "MMVARI"
                                                            Do Until InStr(DigitalMMTYIo.DigitalInterface1.rtfRX(0).Text, QTC)
                                                                Application.DoEvents()
                                                            Loop
                                                        Case "TinyFSK"
                                                            Do Until InStr(DigitalMMTYIo.DigitalInterface1.rtfRX(0).Text, QTC)
                                                                Application.DoEvents()
                                                            Loop
                                                    End Select
                                            End Select
                                            ' The header has been seen in the receive box, so its
                                            ' highlight is removed before the lines are sent.
                                            HdrCfm.BackColor = SystemColors.Control

                                            For x = 0 To DigitalMMTYIo.Sendingamt - 1
                                                t = ""
                                                ' A line is its three fields joined by hyphens. For
                                                ' example, "1230", "K" and "15" give "1230-K-15". If
                                                ' field A is empty, t stays empty and QTC keeps the
                                                ' previous line's text. That text is already in the
                                                ' receive box, so the wait ends at once.
                                                If Len(QTCLinesA(x).Text) > 0 Then
                                                    t = QTCLinesA(x).Text & "-" & QTCLinesB(x).Text & "-" & QTCLinesC(x).Text
                                                    QTC = t
                                                End If

                                                ' The current line's button is green and focused
                                                ' while that line is being sent.
                                                QTCBtn(x).BackColor = Color.LightGreen
                                                QTCBtn(x).Focus()

                                                If x = DigitalMMTYIo.Sendingamt - 1 Then
                                                    t = t & " " & QTCSpacing & strSendAllEnd & "{RX}"
                                                Else
                                                    t = t & " " & QTCSpacing
                                                End If

                                                Select Case MyInterfacenr
                                                    Case 1
                                                        ' Each line is sent on its own, and the wait that
                                                        ' follows makes sure it has been echoed before the
                                                        ' next line is highlighted and sent.
                                                        HostForm.SendRTTY(t, "", 0)
                                                        Select Case DigitalMMTYIo.DigitalInterface1.InterfaceType
                                                            Case "MMTTY", "FLDIGI"
                                                                Do Until InStr(DigitalMMTYIo.DigitalInterface1.rtfRX(4).Text, QTC)
                                                                    Application.DoEvents()
                                                                Loop
                                                            Case "MMVARI"
                                                                Do Until InStr(DigitalMMTYIo.DigitalInterface1.rtfRX(0).Text, QTC)
                                                                    Application.DoEvents()
                                                                Loop
                                                            Case "TinyFSK"
                                                                Do Until InStr(DigitalMMTYIo.DigitalInterface1.rtfRX(0).Text, QTC)
                                                                    Application.DoEvents()
                                                                Loop
                                                        End Select
                                                End Select
                                                ' Once a line has been echoed, its three fields turn
                                                ' green to show it was sent, and its button goes
                                                ' back to normal.
                                                QTCLinesA(x).BackColor = Color.LightGreen
                                                QTCLinesB(x).BackColor = Color.LightGreen
                                                QTCLinesC(x).BackColor = Color.LightGreen
                                                QTCBtn(x).BackColor = SystemColors.Control
                                            Next
                                            ' RQTCErrorCheck(10) decides the colour of the save
                                            ' button: red when it returns True, green otherwise.
                                            ' Focus moves to the save button in both cases.
                                            If RQTCErrorCheck(10) Then
                                                BtnSaveQTC.BackColor = Color.Red
                                                BtnSaveQTC.Focus()
                                            Else
                                                BtnSaveQTC.BackColor = Color.LightGreen
                                                BtnSaveQTC.Focus()
                                            End If
                                        ' Other interface types follow the same sequence. The receive box
                                        ' that the wait reads is cleared first. No wait is done for
                                        ' types other than MMTTY, FLDIGI and MMVARI.
                                        Case Else
                                            Select Case DigitalMMTYIo.DigitalInterface1.InterfaceType
                                                Case "MMTTY", "FLDIGI"
                                                    DigitalMMTYIo.DigitalInterface1.rtfRX(4).Text = ""
                                                Case "MMVARI"
                                                    DigitalMMTYIo.DigitalInterface1.rtfRX(0).Text = ""
                                            End Select
                                            ' From here the steps match the TinyFSK branch above,
                                            ' except for the extra spacing for MMVARI between
                                            ' lines.
                                            t = vbCrLf & strSendAllHead
                                            t = Replace(t, "{QTC}", DigitalMMTYIo.QTCNum) ' again buttons fix
                                            QTC = t
                                            QTC = Mid(QTC, InStrRev(QTC, "QTC"))
                                            BtnAllAgn.BackColor = SystemColors.Control
                                            HdrCfm.BackColor = Color.LightGreen
                                            HdrCfm.Focus()
                                            t = t & QTCSpacing
                                            HostForm.SendRTTY("{TX}" & t, "", 0)
                                            Select Case MyInterfacenr
                                                Case 1
                                                    Select Case DigitalMMTYIo.DigitalInterface1.InterfaceType
                                                        Case "MMTTY", "FLDIGI"
                                                            Do Until InStr(DigitalMMTYIo.DigitalInterface1.rtfRX(4).Text, QTC)
                                                                Application.DoEvents()
                                                            Loop
                                                        Case "MMVARI"
                                                            Do Until InStr(DigitalMMTYIo.DigitalInterface1.rtfRX(0).Text, QTC)
                                                                Application.DoEvents()
                                                            Loop
                                                    End Select
                                            End Select
                                            HdrCfm.BackColor = SystemColors.Control

                                            For x = 0 To DigitalMMTYIo.Sendingamt - 1
                                                t = ""
                                                If Len(QTCLinesA(x).Text) > 0 Then
                                                    t = QTCLinesA(x).Text & "-" & QTCLinesB(x).Text & "-" & QTCLinesC(x).Text
                                                    QTC = t
                                                End If

                                                QTCBtn(x).BackColor = Color.LightGreen
                                                QTCBtn(x).Focus()

                                                If x = DigitalMMTYIo.Sendingamt - 1 Then
                                                    t = t & " " & QTCSpacing & strSendAllEnd & "{RX}"
                                                Else
                                                    ' Only MMVARI gets an extra trailing space after
                                                    ' QTCSpacing between lines. The last line is built
                                                    ' the same way for every type.
                                                    If DigitalMMTYIo.DigitalInterface1.InterfaceType = "MMVARI" Then
                                                        t = t & " " & QTCSpacing & " "
                                                    Else
                                                        t = t & " " & QTCSpacing
                                                    End If

                                                End If

                                                Select Case MyInterfacenr
                                                    Case 1
                                                        HostForm.SendRTTY(t, "", 0)
                                                        Select Case DigitalMMTYIo.DigitalInterface1.InterfaceType
                                                            Case "MMTTY", "FLDIGI"
                                                                Do Until InStr(DigitalMMTYIo.DigitalInterface1.rtfRX(4).Text, QTC)
                                                                    Application.DoEvents()
                                                                Loop
                                                            Case "MMVARI"
                                                                Do Until InStr(DigitalMMTYIo.DigitalInterface1.rtfRX(0).Text, QTC)
                                                                    Application.DoEvents()
                                                                Loop
                                                        End Select
                                                End Select
                                                QTCLinesA(x).BackColor = Color.LightGreen
                                                QTCLinesB(x).BackColor = Color.LightGreen
                                                QTCLinesC(x).BackColor = Color.LightGreen
                                                QTCBtn(x).BackColor = SystemColors.Control
                                            Next

                                            If RQTCErrorCheck(10) Then
                                                BtnSaveQTC.BackColor = Color.Red
                                                BtnSaveQTC.Focus()
                                            Else
                                                BtnSaveQTC.BackColor = Color.LightGreen
                                                BtnSaveQTC.Focus()
                                            End If

                                    End Select
                                    ' Set after the interface 1 sequence finishes, whichever
                                    ' interface type ran.
                                    QTCSent = True
                                ' This block repeats the interface 1 sequence against
                                ' DigitalInterface2. The inner MyInterfacenr checks here test for
                                ' 2, so their waits run in this block.
                                Case 2
                                    Select Case DigitalMMTYIo.DigitalInterface2.InterfaceType
                                        Case "TinyFSK"
                                            ' As for interface 1, rtfRX(0) is cleared so that the
                                            ' TinyFSK wait matches only newly echoed text.
                                            DigitalMMTYIo.DigitalInterface2.rtfRX(0).Text = ""
                                            t = vbCrLf & strSendAllHead
                                            t = Replace(t, "{QTC}", DigitalMMTYIo.QTCNum) ' again buttons fix
                                            QTC = t
                                            QTC = Mid(QTC, InStrRev(QTC, "QTC"))
                                            BtnAllAgn.BackColor = SystemColors.Control
                                            HdrCfm.BackColor = Color.LightGreen
                                            HdrCfm.Focus()
                                            t = t & QTCSpacing
                                            HostForm.SendRTTY("{TX}" & t, "", 0)
                                            Select Case MyInterfacenr
                                                Case 2
                                                    Select Case DigitalMMTYIo.DigitalInterface2.InterfaceType
                                                        Case "MMTTY", "FLDIGI"
                                                            ' MMTTY and FLDIGI echo into rtfRX(4), while MMVARI
                                                            ' and TinyFSK echo into rtfRX(0). Each wait reads
                                                            ' the box that matches the type.
                                                            Do Until InStr(DigitalMMTYIo.DigitalInterface2.rtfRX(4).Text, QTC)
                                                                Application.DoEvents()
                                                            Loop
                                                        Case "MMVARI"
                                                            Do Until InStr(DigitalMMTYIo.DigitalInterface2.rtfRX(0).Text, QTC)
                                                                Application.DoEvents()
                                                            Loop
                                                        Case "TinyFSK"
                                                            Do Until InStr(DigitalMMTYIo.DigitalInterface2.rtfRX(0).Text, QTC)
                                                                Application.DoEvents()
                                                            Loop
                                                    End Select
                                            End Select
                                            HdrCfm.BackColor = SystemColors.Control

                                            For x = 0 To DigitalMMTYIo.Sendingamt - 1
                                                t = ""
                                                If Len(QTCLinesA(x).Text) > 0 Then
                                                    t = QTCLinesA(x).Text & "-" & QTCLinesB(x).Text & "-" & QTCLinesC(x).Text
                                                    QTC = t
                                                End If

                                                QTCBtn(x).BackColor = Color.LightGreen
                                                QTCBtn(x).Focus()

                                                If x = DigitalMMTYIo.Sendingamt - 1 Then
                                                    t = t & " " & QTCSpacing & strSendAllEnd & "{RX}"
                                                Else
                                                    t = t & " " & QTCSpacing
                                                End If
                                                Select Case MyInterfacenr
                                                    Case 2
                                                        HostForm.SendRTTY(t, "", 0)
                                                        Select Case DigitalMMTYIo.DigitalInterface2.InterfaceType
                                                            Case "MMTTY", "FLDIGI"
                                                                Do Until InStr(DigitalMMTYIo.DigitalInterface2.rtfRX(4).Text, QTC)
                                                                    Application.DoEvents()
                                                                Loop
                                                            Case "MMVARI"
                                                                Do Until InStr(DigitalMMTYIo.DigitalInterface2.rtfRX(0).Text, QTC)
                                                                    Application.DoEvents()
                                                                Loop
                                                            Case "TinyFSK"
                                                                Do Until InStr(DigitalMMTYIo.DigitalInterface2.rtfRX(0).Text, QTC)
                                                                    Application.DoEvents()
                                                                Loop
                                                        End Select
                                                End Select
                                                QTCLinesA(x).BackColor = Color.LightGreen
                                                QTCLinesB(x).BackColor = Color.LightGreen
                                                QTCLinesC(x).BackColor = Color.LightGreen
                                                QTCBtn(x).BackColor = SystemColors.Control
                                            Next
                                            If RQTCErrorCheck(10) Then
                                                BtnSaveQTC.BackColor = Color.Red
                                                BtnSaveQTC.Focus()
                                            Else
                                                BtnSaveQTC.BackColor = Color.LightGreen
                                                BtnSaveQTC.Focus()
                                            End If

                                        ' Other types on interface 2 clear the box their wait
                                        ' reads, then follow the same header and line sequence as
                                        ' interface 1.
                                        Case Else
                                            Select Case DigitalMMTYIo.DigitalInterface2.InterfaceType
                                                Case "MMTTY", "FLDIGI"
                                                    DigitalMMTYIo.DigitalInterface2.rtfRX(4).Text = ""
                                                Case "MMVARI"
                                                    DigitalMMTYIo.DigitalInterface2.rtfRX(0).Text = ""
                                            End Select
                                            t = vbCrLf & strSendAllHead
                                            t = Replace(t, "{QTC}", DigitalMMTYIo.QTCNum) ' again buttons fix
                                            QTC = t
                                            QTC = Mid(QTC, InStrRev(QTC, "QTC"))
                                            BtnAllAgn.BackColor = SystemColors.Control
                                            HdrCfm.BackColor = Color.LightGreen
                                            HdrCfm.Focus()
                                            t = t & QTCSpacing
                                            HostForm.SendRTTY("{TX}" & t, "", 0)
                                            Select Case MyInterfacenr
                                                Case 2
                                                    Select Case DigitalMMTYIo.DigitalInterface2.InterfaceType
                                                        Case "MMTTY", "FLDIGI"
                                                            Do Until InStr(DigitalMMTYIo.DigitalInterface2.rtfRX(4).Text, QTC)
                                                                Application.DoEvents()
                                                            Loop
                                                        Case "MMVARI"
                                                            Do Until InStr(DigitalMMTYIo.DigitalInterface2.rtfRX(0).Text, QTC)
                                                                Application.DoEvents()
                                                            Loop
                                                    End Select
                                            End Select
                                            HdrCfm.BackColor = SystemColors.Control

                                            For x = 0 To DigitalMMTYIo.Sendingamt - 1
                                                t = ""
                                                If Len(QTCLinesA(x).Text) > 0 Then
                                                    t = QTCLinesA(x).Text & "-" & QTCLinesB(x).Text & "-" & QTCLinesC(x).Text
                                                    QTC = t
                                                End If

                                                QTCBtn(x).BackColor = Color.LightGreen
                                                QTCBtn(x).Focus()

                                                If x = DigitalMMTYIo.Sendingamt - 1 Then
                                                    t = t & " " & QTCSpacing & strSendAllEnd & "{RX}"
                                                Else
                                                    ' The same extra MMVARI spacing between lines as for
                                                    ' interface 1.
                                                    If DigitalMMTYIo.DigitalInterface2.InterfaceType = "MMVARI" Then
                                                        t = t & " " & QTCSpacing & " "
                                                    Else
                                                        t = t & " " & QTCSpacing
                                                    End If

                                                End If

                                                Select Case MyInterfacenr
                                                    Case 2
                                                        HostForm.SendRTTY(t, "", 0)
                                                        Select Case DigitalMMTYIo.DigitalInterface2.InterfaceType
                                                            Case "MMTTY", "FLDIGI"
                                                                Do Until InStr(DigitalMMTYIo.DigitalInterface2.rtfRX(4).Text, QTC)
                                                                    Application.DoEvents()
                                                                Loop
                                                            Case "MMVARI"
                                                                Do Until InStr(DigitalMMTYIo.DigitalInterface2.rtfRX(0).Text, QTC)
                                                                    Application.DoEvents()
                                                                Loop
                                                        End Select
                                                End Select
                                                QTCLinesA(x).BackColor = Color.LightGreen
                                                QTCLinesB(x).BackColor = Color.LightGreen
                                                QTCLinesC(x).BackColor = Color.LightGreen
                                                QTCBtn(x).BackColor = SystemColors.Control
                                            Next
                                            If RQTCErrorCheck(10) Then
                                                BtnSaveQTC.BackColor = Color.Red
                                                BtnSaveQTC.Focus()
                                            Else
                                                BtnSaveQTC.BackColor = Color.LightGreen
                                                BtnSaveQTC.Focus()
                                            End If
                                    End Select
                                    ' Set after the interface 2 sequence finishes.
                                    QTCSent = True

                            End Select


                        ' Other QTC modes send nothing, but Macro1Clicked is still lowered below.
                        Case Else
                    End Select
                    ' Lowered only when the RTTY branch finishes without an exception.
                    DigitalMMTYIo.Macro1Clicked = False


                ' In CW, RQTC sends a fixed header-again request, and SQTC resends the header and
                ' then guides focus to the next QTC still to be sent.
                Case "CW"

                    Select Case AlleRelCommon.QTCMode
                        Case "RQTC"

                            t = "HDR  AGN"
                            ' HdrAgnClears decides whether the received header is thrown away
                            ' before asking for it again.
                            If HdrAgnClears Then QTCHeader.Text = ""

                            ' The request is sent through HostForm with the again-button setting.
                            HostForm.SendInfo(AlleRelCommon.AgainButton, t)


                            ' Waits without a timeout until SharedCode.IsSending turns False, so
                            ' focus only moves back to the header field after the request has
                            ' finished sending.
                            Do Until SharedCode.IsSending = False
                                Application.DoEvents()
                            Loop

                            QTCHeader.Focus()

                        Case "SQTC"

                            ' A header typed into QTCHeader is reused as it stands. Otherwise one
                            ' is built from the last sent number plus one and the batch size. For
                            ' example, LastSQTCSent(ct) = 4 and QTCSendCount = 10 give "QTC 5/10".
                            If Len(QTCHeader.Text) > 0 Then
                                t = QTCHeader.Text
                            Else
                                t = "QTC " & CStr(AlleRelCommon.LastSQTCSent(ct) + 1) & "/" & CStr(DigitalMMTYIo.QTCSendCount)
                            End If

                            ' The count is reset and the header is shown in the status bar. The
                            ' header is also kept in LastWAEString, whether or not it is then
                            ' sent.
                            QTCCount = 0
                            AlleRelCommon.ShowStatus(t, False, False, 1, False)
                            LastWAEString = t
                            ' The header is sent only when the batch holds at least one QTC. It
                            ' goes out through the entry window for interface 1 or the SO2R window
                            ' for interface 2, and any other MyInterfacenr value sends nothing.
                            If ct.Mode = "CW" Then
                                If DigitalMMTYIo.QTCSendCount > 0 Then
                                    Select Case MyInterfacenr
                                        Case 1
                                            EntryWindow.SendInfo(AlleRelCommon.AgainButton, t)
                                        Case 2
                                            AlleRelCommon.SO2RWindow.SendInfo(AlleRelCommon.AgainButton, t)

                                    End Select
                                End If
                            End If

                            BtnAllAgn.BackColor = SystemColors.Control
                            ' flag stays True only when every entry from 0 to QTCSendCount - 1 has
                            ' a nonzero QTCSaved. Otherwise Q is the first entry that is zero. For
                            ' example, QTCSaved values of 1, 1, 0, 0 give Q = 2.
                            Dim flag As Boolean = True
                            For x = 0 To DigitalMMTYIo.QTCSendCount - 1
                                If QTCSaved(x) = 0 Then
                                    flag = False
                                    Q = CShort(x)
                                    Exit For
                                End If
                            Next
                            ' When every QTC is saved, focus goes to the save button. Otherwise
                            ' the first unsaved QTC's button gets a tooltip, focus and a green
                            ' highlight, so the operator can send it next.
                            If flag Then
                                BtnSaveQTC.Focus()
                            Else
                                ToolTip1.SetToolTip(QTCBtn(Q), _
                                "Press Enter,Space or Tab or Click to send this QTC message")
                                QTCBtn(Q).Focus()
                                QTCBtn(Q).BackColor = Color.LightGreen
                            End If

                            Exit Sub
                    End Select

                ' In SSB nothing is sent. RQTC does nothing, and SQTC only resets the again button
                ' and highlights the first QTC button, with a tooltip asking the operator to press
                ' it after speaking that QTC.
                Case "SSB"
                    Select Case AlleRelCommon.QTCMode
                        Case "RQTC"

                        Case "SQTC"
                            BtnAllAgn.BackColor = SystemColors.Control
                            ToolTip1.SetToolTip(QTCBtn(0), "Press Enter,Space or Tab or Click after you said this QTC message")
                            QTCBtn(0).Focus()
                            QTCBtn(0).BackColor = Color.LightGreen

                    End Select

                Case Else

            End Select

        Catch ex As Exception
            ' Every exception in the handler is passed on with three empty strings.
            SharedCode.HandleError(ex, "", "", "")
        End Try

    End Sub


End Class
End Namespace
