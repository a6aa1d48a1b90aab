Namespace AlleRel.Net
''' <summary>
''' The QTC window's start (its ten QTC rows: time, call and number boxes with a send and a
''' confirm button), its setup tab (CW strings, voice files, RTTY strings, kept as settings) and
''' the members the entry and digital windows call: the host window, received text from the
''' digital window and the send mode.
''' </summary>
Partial Public Class QTCWindow

    ''' <summary>The setup fields kept as settings, by setting name.</summary>
    Private Function SetupFields() As Dictionary(Of String, Control)
        Return New Dictionary(Of String, Control) From {
            {"QTC CW1Msg", CW1Msg}, {"QTC CW2Msg", CW2Msg}, {"QTC CW3Msg", CW3Msg}, {"QTC CWTuMsg", CWTuMsg},
            {"QTC CW Field Spacing", CWqtcFieldSpacing}, {"WAE QRV Path", WAEQRVPath}, {"WAE Confirm Path", WAEConfirmPath},
            {"WAE Again Path", WAEAgainPath}, {"WAE TU Path", WAETuPath}, {"QTC RQTCtxt0", RQTCtxt0}, {"QTC RQTCtxt1", RQTCtxt1},
            {"QTC RQTCtxt2", RQTCtxt2}, {"QTC RQTCtxt3", RQTCtxt3}, {"QTC SQTCtxt0", SQTCtxt0}, {"QTC SQTCtxt1", SQTCtxt1},
            {"QTC SQTCtxt2", SQTCtxt2}, {"QTC SQTCtxt3", SQTCtxt3}, {"QTC SQTCtxt4", SQTCtxt4}, {"QTC Default Send Count", Combo5}}
    End Function

#Region "Members other windows call"

    ''' <summary>The entry window the QTCs belong to (radio 1 or 2).</summary>
    Friend Sub InitializeHostform(ByVal host As Form, ByVal radioNr As Integer)
        HostForm = host
        MyInterfacenr = CShort(radioNr)
        If Station IsNot Nothing Then ct = Station.CurrentContact(radioNr)
    End Sub

    ''' <summary>
    ''' A line received in the digital window ("time call number") goes into the first QTC row
    ''' that is still empty; a header ("nr/count") into the header box when it is empty.
    ''' </summary>
    Friend Sub AddRXQTC(ByVal aText As String)
        Dim parts As String() = Trim(Replace(Replace(aText, vbCr, " "), vbLf, " ")).Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
        If parts.Length = 0 Then Exit Sub
        If QTCHeader.Text = "" AndAlso parts(0).Contains("/") Then
            QTCHeader.Text = parts(0)
            Exit Sub
        End If
        For i As Integer = 0 To 9
            If QTCLinesA(i).Text = "" AndAlso QTCLinesB(i).Text = "" Then
                QTCLinesA(i).Text = parts(0)
                If parts.Length > 1 Then QTCLinesB(i).Text = parts(1)
                If parts.Length > 2 Then QTCLinesC(i).Text = parts(2)
                CurrentRXQTCLine = CShort(i)
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>Puts the caret in the first empty box: the header, then the rows.</summary>
    Friend Sub FindEmptyTextField()
        If QTCHeader.Text = "" Then
            QTCHeader.Focus()
            Exit Sub
        End If
        For i As Integer = 0 To 9
            For Each box As TextBox In {QTCLinesA(i), QTCLinesB(i), QTCLinesC(i)}
                If box.Text = "" AndAlso Not box.ReadOnly Then
                    CurrentRXQTCLine = CShort(i)
                    box.Focus()
                    Exit Sub
                End If
            Next
        Next
        BtnSaveQTC.Focus()
    End Sub

    ''' <summary>Turns the window to sending QTCs.</summary>
    Friend Sub SetWAEQTCMode()
        QTCMode = "SQTC"
    End Sub

    ''' <summary>Lays the window out for the mode it is in: sending (SQTC) or receiving (RQTC).</summary>
    Friend Sub SetupwindowSQTC()
        Dim sending As Boolean = (QTCMode = "SQTC")
        FraQTC.Text = If(sending, "Send QTC", "Receive QTC")
        BtnRXReady.Text = If(sending, "QRV?", "RX Ready")
        BtnAllAgn.Text = If(sending, " Send All", " Hdr Agn")
        HdrCfm.Visible = Not sending
        For i As Integer = 0 To 9
            CfmBtn(i).Visible = Not sending
            QTCBtn(i).Text = If(sending, "Send", "Agn")
            For Each box As TextBox In {QTCLinesA(i), QTCLinesB(i), QTCLinesC(i)}
                box.ReadOnly = sending
            Next
        Next
        If sending AndAlso Combo5.Text <> "" AndAlso Combo5.Text <> "Ask" Then QTCCount = CShort(Val(Combo5.Text))
        If sending Then FillSQTCLines()
        SetMeWidthHeight()
        FindEmptyTextField()
    End Sub

    ''' <summary>
    ''' Sending: the rows take the QSOs of the log still to be sent to the station (time HHMM, call,
    ''' number received), the header the next series and its count ("series/count").
    ''' </summary>
    Private Sub FillSQTCLines()
        Dim qsos As List(Of Contact) = QTCsToSend(ct, If(QTCCount > 0, QTCCount, 10))
        For i As Integer = 0 To 9
            Dim q As Contact = If(i < qsos.Count, qsos(i), Nothing)
            QTCLinesA(i).Text = If(q Is Nothing, "", Format(q.Timestamp, "HHmm"))
            QTCLinesB(i).Text = If(q Is Nothing, "", q.CallSign)
            QTCLinesC(i).Text = If(q Is Nothing, "", CStr(q.NR))
        Next
        DigitalMMTYIo.QTCSendCount = CShort(qsos.Count)
        DigitalMMTYIo.Sendingamt = qsos.Count
        QTCHeader.Text = If(qsos.Count = 0, "", (LastSQTCSent(ct) + 1) & "/" & qsos.Count)
        DigitalMMTYIo.QTCNum = QTCHeader.Text
    End Sub

    ''' <summary>The entry window leaves or enters QTC traffic with this window.</summary>
    Private Sub ToggleQTCMode()
        If TypeOf HostForm Is EntryWindow Then CType(HostForm, EntryWindow).ToggleQTCMode()
    End Sub

    ''' <summary>
    ''' Checks the first n received rows: time four digits (HHMM up to 2359), a call of at least
    ''' three characters and a number. Faulty rows turn red. True when any row is faulty.
    ''' </summary>
    Friend Function RQTCErrorCheck(ByVal n As Integer) As Boolean
        Dim anyError As Boolean = False
        For i As Integer = 0 To Math.Min(n, 10) - 1
            If QTCLinesA(i).Text = "" AndAlso QTCLinesB(i).Text = "" AndAlso QTCLinesC(i).Text = "" Then Continue For
            Dim t As String = Trim(QTCLinesA(i).Text)
            Dim timeOk As Boolean = t.Length = 4 AndAlso IsNumeric(t) AndAlso CInt(t) \ 100 < 24 AndAlso CInt(t) Mod 100 < 60
            Dim callOk As Boolean = Len(Trim(QTCLinesB(i).Text)) >= 3
            Dim nrOk As Boolean = Len(Trim(QTCLinesC(i).Text)) > 0 AndAlso IsNumeric(Trim(QTCLinesC(i).Text))
            QTCLinesA(i).BackColor = If(timeOk, Color.White, Color.Red)
            QTCLinesB(i).BackColor = If(callOk, Color.White, Color.Red)
            QTCLinesC(i).BackColor = If(nrOk, Color.White, Color.Red)
            If Not (timeOk AndAlso callOk AndAlso nrOk) Then anyError = True
        Next
        QTCError = anyError
        Return anyError
    End Function

    ''' <summary>The header reads "group/count"; these step the count of the group down or up.</summary>
    Private Sub MinusfromHeaderchange()
        ChangeHeaderCount(-1)
    End Sub

    Private Sub AddfromHeaderchange()
        ChangeHeaderCount(1)
    End Sub

    Private Sub ChangeHeaderCount(ByVal delta As Integer)
        Dim parts As String() = QTCHeader.Text.Split("/"c)
        If parts.Length <> 2 OrElse Not IsNumeric(parts(1)) Then Exit Sub
        Dim count As Integer = Math.Max(1, Math.Min(10, CInt(parts(1)) + delta))
        QTCHeader.Text = parts(0) & "/" & count
        QTCCount = CShort(count)
        EditedQTCHeader = True
    End Sub

    ''' <summary>
    ''' After the header was edited the rows from this one on are opened again, so they are saved
    ''' under the corrected header.
    ''' </summary>
    Private Sub ReeditQtcGroup(ByVal fromRow As Integer)
        For i As Integer = Math.Max(0, fromRow - 1) To 9
            QTCSaved(i) = False
            EditingQTC(i) = True
            For Each box As TextBox In {QTCLinesA(i), QTCLinesB(i), QTCLinesC(i)}
                box.ReadOnly = False
                box.BackColor = Color.White
            Next
            QTCBtn(i).Enabled = True
            CfmBtn(i).Enabled = True
        Next
    End Sub

    ''' <summary>Sizes the window to its rows (or to the setup tab when that shows).</summary>
    Private Sub SetMeWidthHeight()
        If QTCLinesA(9) Is Nothing Then Exit Sub
        Dim right As Integer = Math.Max(FraQTC.Right, If(SetupControl.Visible, SetupControl.Right, 0))
        Dim bottom As Integer = If(SetupControl.Visible, SetupControl.Bottom, FooterPanel.Bottom)
        ClientSize = New Size(right + 8, bottom + 8)
    End Sub

#End Region

#Region "Load and close"

    Private Sub QTCWindow_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            Loading = True
            stn = Station
            AppStyler = AppStyles
            If ct Is Nothing Then ct = Station.CurrentContact(Math.Max(1, CInt(MyInterfacenr)))
            For i As Integer = 0 To 9
                QTCLinesA(i) = NewQTCBox("QTCTime" & i)
                QTCLinesB(i) = NewQTCBox("QTCCall" & i)
                QTCLinesC(i) = NewQTCBox("QTCNr" & i)
                QTCBtn(i) = New Button With {.Name = "QTCBtn" & i, .Text = "Agn", .Tag = i}
                CfmBtn(i) = New Button With {.Name = "CfmBtn" & i, .Text = "Cfm", .Tag = i}
                AddHandler QTCBtn(i).Click, AddressOf QTCBtn_Click
                AddHandler CfmBtn(i).Click, AddressOf CfmBtn_Click
                QTCPanel.Controls.AddRange({QTCLinesA(i), QTCLinesB(i), QTCLinesC(i), QTCBtn(i), CfmBtn(i)})
            Next
            For Each pair In SetupFields()
                Dim value As String = GetPrivateSetting(Name, pair.Key, pair.Value.Text)
                pair.Value.Text = value
            Next
            BypassQRV = UCase(GetPrivateSetting(Name, "QTC Bypass QRV", "False")) = "TRUE"
            BypassCFM = UCase(GetPrivateSetting(Name, "QTC Bypass Cfm", "False")) = "TRUE"
            AgnClears = UCase(GetPrivateSetting(Name, "QTC Agn Clears", "False")) = "TRUE"
            HdrAgnClears = UCase(GetPrivateSetting(Name, "QTC Hdr Agn Clears", "False")) = "TRUE"
            chkByPassQRV.Checked = BypassQRV
            chkBypassCfm.Checked = BypassCFM
            chkClearafterAgn.Checked = AgnClears
            chkClrHeader.Checked = HdrAgnClears
            chkUseVoiceMsgs.Checked = UCase(GetPrivateSetting(Name, "QTC Use Voice Messages", "False")) = "TRUE"
            QTCSpacing = CWqtcFieldSpacing.Text
            ContestMode = Station.CurrentContest.Mode
            RestoreFormPosition(Me)
            AdjustFontSizes()
            SetupControl.Visible = OpenQTCSetupWindow
            If OpenQTCSetupWindow Then OpenSetup_Click(OpenSetup, EventArgs.Empty)
            QTCLineNum = -1
            SetupwindowSQTC()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        Finally
            Loading = False
        End Try
    End Sub

    Private Function NewQTCBox(ByVal boxName As String) As TextBox
        Dim box As New TextBox With {.Name = boxName, .CharacterCasing = CharacterCasing.Upper}
        AddHandler box.GotFocus, AddressOf QTCBox_GotFocus
        Return box
    End Function

    Private Sub QTCBox_GotFocus(sender As Object, e As EventArgs)
        CurrentControl = CType(sender, Control)
        For i As Integer = 0 To 9
            If sender Is QTCLinesA(i) OrElse sender Is QTCLinesB(i) OrElse sender Is QTCLinesC(i) Then CurrentRXQTCLine = CShort(i)
        Next
    End Sub

    ''' <summary>A row's Agn button asks for (or, sending, sends) that QTC again.</summary>
    Private Sub QTCBtn_Click(sender As Object, e As EventArgs)
        Dim i As Integer = CInt(CType(sender, Button).Tag)
        CurrentRXQTCLine = CShort(i)
        If HostForm Is Nothing Then Exit Sub
        If QTCMode = "SQTC" Then
            LastQTCGroupSent = CShort(i)
            LastWAEString = QTCLinesA(i).Text & QTCSpacing & QTCLinesB(i).Text & QTCSpacing & QTCLinesC(i).Text
            ' The row goes into the log as a SQTC contact of the station as it is sent.
            If Not QTCSaved(i) AndAlso QTCLinesB(i).Text <> "" AndAlso SaveQTC(ct, DigitalMMTYIo.SQTCCall, Me, i) Then
                QTCSaved(i) = True
                For Each box As TextBox In {QTCLinesA(i), QTCLinesB(i), QTCLinesC(i)}
                    box.BackColor = Color.LightGreen
                Next
            End If
            HostForm.SendInfo(AgainButton, LastWAEString)
            QTCMsgSent(i) = True
        Else
            HostForm.SendInfo(AgainButton, CW1Msg.Text)
            If AgnClears Then
                For Each box As TextBox In {QTCLinesA(i), QTCLinesB(i), QTCLinesC(i)}
                    box.Text = ""
                Next
            End If
            QTCLinesA(i).Focus()
        End If
    End Sub

    ''' <summary>A row's Cfm button confirms the received QTC, saves it to the log and moves to the next row.</summary>
    Private Sub CfmBtn_Click(sender As Object, e As EventArgs)
        Dim i As Integer = CInt(CType(sender, Button).Tag)
        If RQTCErrorCheck(i + 1) AndAlso {QTCLinesA(i), QTCLinesB(i), QTCLinesC(i)}.Any(Function(b) b.BackColor = Color.Red) Then Exit Sub
        If Not QTCSaved(i) AndAlso QTCHeader.Text <> "" AndAlso SaveQTC(ct, DigitalMMTYIo.SQTCCall, Me, i) Then
            QTCSaved(i) = True
            For Each box As TextBox In {QTCLinesA(i), QTCLinesB(i), QTCLinesC(i)}
                box.BackColor = Color.LightGreen
                box.ReadOnly = True
            Next
            CfmBtn(i).Enabled = False
            QTCBtn(i).Enabled = False
        End If
        CfmBtn(i).BackColor = Color.LightGreen
        If HostForm IsNot Nothing AndAlso Not chkUseVoiceMsgs.Checked Then HostForm.SendInfo(TUButton, CWTuMsg.Text)
        If i < 9 Then QTCLinesA(i + 1).Focus() Else BtnSaveQTC.Focus()
    End Sub

    Private Sub QTCWindow_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Exiting = True
        SaveSetup()
        SaveFormPosition(Me)
    End Sub

    ''' <summary>Closing the window by hand ends QTC traffic in the entry window too.</summary>
    Private Sub QTCWindow_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If QTCMode <> "QSO" AndAlso Not OpenQTCSetupWindow Then ToggleQTCMode()
        OpenQTCSetupWindow = False
        If DigitalMMTYIo.QTCWindow1 Is Me Then DigitalMMTYIo.QTCWindow1 = Nothing
    End Sub

    ''' <summary>
    ''' The window's settings are kept in its own section of the INI file (the program's settings
    ''' table has no defaults for them).
    ''' </summary>
    Private Sub SaveQTCSetting(ByVal key As String, ByVal value As Object)
        WritePrivateProfileString(Name, key, CStr(value), CommonWithPost.INIFileName)
    End Sub

    Private Sub SaveSetup()
        For Each pair In SetupFields()
            SaveQTCSetting(pair.Key, pair.Value.Text)
        Next
        SaveQTCSetting("QTC Use Voice Messages", chkUseVoiceMsgs.Checked)
    End Sub

    Private Sub QTCWindow_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        If WindowState = FormWindowState.Minimized OrElse FooterPanel Is Nothing Then Exit Sub
        FooterPanel.Width = ClientSize.Width - FooterPanel.Left * 2
    End Sub

    Private Sub QTCWindow_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        e.KeyChar = Char.ToUpperInvariant(e.KeyChar)
    End Sub

    Private Sub QTCWindow_LostFocus(sender As Object, e As EventArgs) Handles Me.LostFocus
        TopMost = False
    End Sub

#End Region

#Region "Header"

    Private Sub QTCHeader_GotFocus(sender As Object, e As EventArgs) Handles QTCHeader.GotFocus
        CurrentControl = QTCHeader
        HoldQTCHeader = QTCHeader.Text
        QTCHeader.SelectAll()
    End Sub

    ''' <summary>Enter takes the header ("group/count") and confirms it.</summary>
    Private Sub QTCHeader_KeyDown(sender As Object, e As KeyEventArgs) Handles QTCHeader.KeyDown
        If e.KeyCode <> Keys.Return Then Exit Sub
        e.SuppressKeyPress = True
        HdrCfm_Click(HdrCfm, EventArgs.Empty)
    End Sub

    Private Sub QTCHeader_LostFocus(sender As Object, e As EventArgs) Handles QTCHeader.LostFocus
        Dim parts As String() = QTCHeader.Text.Split("/"c)
        If parts.Length = 2 AndAlso IsNumeric(parts(1)) Then QTCCount = CShort(Math.Min(10, Val(parts(1))))
        If QTCHeader.Text <> HoldQTCHeader AndAlso HoldQTCHeader <> "" Then EditedQTCHeader = True
    End Sub

    ''' <summary>Tab and Enter reach KeyDown instead of moving the focus away.</summary>
    Private Sub QTCHeader_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles QTCHeader.PreviewKeyDown
        If e.KeyCode = Keys.Tab OrElse e.KeyCode = Keys.Return Then e.IsInputKey = True
    End Sub

    ''' <summary>Confirms the header: QRV is sent (unless bypassed) and the first row takes the caret.</summary>
    Private Sub HdrCfm_Click(sender As Object, e As EventArgs) Handles HdrCfm.Click
        Dim parts As String() = QTCHeader.Text.Split("/"c)
        If parts.Length <> 2 OrElse Not IsNumeric(parts(1)) Then
            QTCHeader.BackColor = Color.Red
            QTCHeader.Focus()
            Exit Sub
        End If
        QTCHeader.BackColor = Color.LightGreen
        QTCCount = CShort(Math.Min(10, Val(parts(1))))
        HdrCfm.BackColor = Color.LightGreen
        If HostForm IsNot Nothing AndAlso Not BypassQRV AndAlso Not chkUseVoiceMsgs.Checked AndAlso Len(CWTuMsg.Text) > 0 Then
            HostForm.SendInfo(TUButton, "QRV")
        End If
        QTCLinesA(0).Focus()
    End Sub

    Private Sub HdrCfm_GotFocus(sender As Object, e As EventArgs) Handles HdrCfm.GotFocus
        CurrentControl = HdrCfm
    End Sub

    Private Sub BtnAllAgn_GotFocus(sender As Object, e As EventArgs) Handles BtnAllAgn.GotFocus
        CurrentControl = BtnAllAgn
    End Sub

    Private Sub BtnRXReady_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles BtnRXReady.PreviewKeyDown
        If e.KeyCode = Keys.Tab OrElse e.KeyCode = Keys.Return Then e.IsInputKey = True
    End Sub

#End Region

#Region "Setup tab"

    Private Sub OpenSetup_Click(sender As Object, e As EventArgs) Handles OpenSetup.Click
        SetupControl.Visible = True
        SetupControl.BringToFront()
        Select Case Station.CurrentContest.Mode
            Case "CW" : SetupControl.SelectedTab = CWSetup
            Case "RTTY" : SetupControl.SelectedTab = RTTYSetup
            Case Else : SetupControl.SelectedTab = SSBSetup
        End Select
        SetMeWidthHeight()
    End Sub

    Private Sub CloseSetup_Click(sender As Object, e As EventArgs) Handles CloseSetup.Click, CloseSetup1.Click
        SaveSetup()
        QTCSpacing = CWqtcFieldSpacing.Text
        SetupControl.Visible = False
        SetMeWidthHeight()
        If OpenQTCSetupWindow Then Close()
    End Sub

    Private Sub Combo5_TextChanged(sender As Object, e As EventArgs) Handles Combo5.TextChanged
        If Loading Then Exit Sub
        SaveQTCSetting("QTC Default Send Count", Combo5.Text)
    End Sub

    Private Sub SSBSetup_GotFocus(sender As Object, e As EventArgs) Handles SSBSetup.GotFocus
        chkUseVoiceMsgs.Focus()
    End Sub

    Private Sub chkByPassQRV_Click(sender As Object, e As EventArgs) Handles chkByPassQRV.Click
        BypassQRV = chkByPassQRV.Checked
        SaveQTCSetting("QTC Bypass QRV", BypassQRV)
    End Sub

    Private Sub chkBypassCfm_Click(sender As Object, e As EventArgs) Handles chkBypassCfm.Click
        BypassCFM = chkBypassCfm.Checked
        SaveQTCSetting("QTC Bypass Cfm", BypassCFM)
    End Sub

    Private Sub chkClearafterAgn_Click(sender As Object, e As EventArgs) Handles chkClearafterAgn.Click
        AgnClears = chkClearafterAgn.Checked
        SaveQTCSetting("QTC Agn Clears", AgnClears)
    End Sub

    Private Sub chkClrHeader_Click(sender As Object, e As EventArgs) Handles chkClrHeader.Click
        HdrAgnClears = chkClrHeader.Checked
        SaveQTCSetting("QTC Hdr Agn Clears", HdrAgnClears)
    End Sub

    Private Sub chkUseVoiceMsgs_Click(sender As Object, e As EventArgs) Handles chkUseVoiceMsgs.Click
        SaveQTCSetting("QTC Use Voice Messages", chkUseVoiceMsgs.Checked)
    End Sub

    ''' <summary>
    ''' A voice message is recorded into its file while the left button is held down on its
    ''' Record button (QRV for Record0, TU for Record3); releasing stops it.
    ''' </summary>
    Private Sub Record_MouseDown(sender As Object, e As MouseEventArgs) Handles Record0.MouseDown, Record3.MouseDown
        If e.Button <> MouseButtons.Left Then Exit Sub
        Dim box As TextBox = If(sender Is Record0, WAEQRVPath, WAETuPath)
        If Len(Trim(box.Text)) = 0 Then
            ShowStatus("Enter the file name of the message first.", True, False, 1, False)
            Exit Sub
        End If
        Dim file As String = If(IO.Path.IsPathRooted(box.Text), box.Text, IO.Path.Combine(FilePathMgr.FolderPathUserWav, box.Text))
        NAudioPlayer.RecordWaveMessage(file)
        AddHandler CType(sender, Control).MouseUp, AddressOf Record_MouseUp
    End Sub

    Private Sub Record_MouseUp(sender As Object, e As MouseEventArgs)
        RemoveHandler CType(sender, Control).MouseUp, AddressOf Record_MouseUp
        NAudioPlayer.Stop_RecordingWaveMessage()
    End Sub

#End Region

End Class
End Namespace
