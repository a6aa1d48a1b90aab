' Handles the periodic score upload and a range of menu, focus and tool actions for one radio's
' entry window. On each ScoreReportingTimer tick, the code checks several gates, builds a
' WebClient with optional Basic authorization, URL-encodes the score XML and posts it without
' waiting. SendUpload_completed then reads the server reply and clears the score's QSO data once
' the reply is accepted. ValidateServerCertificate is installed process-wide, so HTTPS uploads
' accept only certificates without policy errors. The other handlers mostly react to clicks and
' focus changes, reading shared state such as RadioNr, Two_Keyboards and the SO2R timings, and
' saving settings through CommonWithPost.SaveCYRETECSetting.
Imports System.Data.SQLite
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Threading
Imports AlleRel.DVK.DVK
Imports AlleRel2.DVK
Imports System.Net


Namespace AlleRel.Net
Partial Public Class EntryWindow

    Inherits CYRETECBaseForm

    ''' <summary>
    ''' Held as Object, so the Initialize call in LoadCallStack is late-bound. It stays Nothing
    ''' until LoadCallStack first runs.
    ''' </summary>
    Private Callstack As Object

    '##################################################################
    Private Sub ScoreReportingTimer_Tick(sender As Object, e As EventArgs) Handles ScoreReportingTimer.Tick

        ' Each guard exits quietly. A tick does nothing unless broadcast scoring is on, reporting
        ' is allowed, the program is not shutting down and a target URL is set. A skipped tick is
        ' not queued or retried.
        If Not AlleRelCommon.N1MMIF.IsBroadcastScore Then
            Exit Sub
        End If

        If Not IsScoreReportingAllowed() Then Exit Sub

        If IsShuttingDown Then
            Exit Sub
        End If

        If Len(RunningScoreLocation) = 0 Then
            Exit Sub
        End If
        ' Any exception while building or starting the request goes to HandleError. For example, a
        ' malformed RunningScoreLocation makes UriBuilder throw, and the error is reported instead
        ' of escaping the timer.
        Try
            ' A new WebClient is created on every tick, so the headers added below apply to this
            ' upload only.
            Dim CurlClass As New WebClient
            If ScoreReportUserName = "CYRETEC" And ScoreReportPassword Is Nothing Then
                ScoreReportPassword = "<score-report-password>"
            End If
            ' In real-time scoring mode the user is asked once for a password when a user name
            ' exists but no password is stored. The answer is kept in ScoreReportPassword, and a
            ' cancelled InputBox returns an empty string rather than Nothing, so later ticks do
            ' not ask again.
            If AlleRelCommon.N1MMIF.IsRealTimeScoring Then
                If ScoreReportUserName.Length > 0 Then
                    If ScoreReportPassword Is Nothing Then
                        ScoreReportPassword = InputBox("Enter Score Reporting Password", "Password Required")
                    End If
                End If
            End If

            ' The credential is user:password, both trimmed, turned into bytes with the system
            ' default code page and then Base64-encoded. Example: user AB and password xy give the
            ' header value Basic QUI6eHk=.
            If Len(Trim(ScoreReportUserName)) > 0 Then
                CurlClass.Headers.Add("Authorization", "Basic " + Convert.ToBase64String(System.Text.Encoding.Default.GetBytes(Trim(ScoreReportUserName) + ":" + Trim(ScoreReportPassword))))
            End If

            ' The score XML is URL-encoded before posting. The real-time message reports the
            ' length of the encoded string, counted in characters.
            Dim MyScore As String = URLEncode(Score.XMLDescription)
            ' ServicePointManager holds this callback for the whole process, so it governs
            ' certificate checks for every connection made through it, not just this upload.
            ServicePointManager.ServerCertificateValidationCallback = New System.Net.Security.RemoteCertificateValidationCallback(AddressOf ValidateServerCertificate)
            If AlleRelCommon.N1MMIF.IsRealTimeScoring Then
                ShowMessage(TimeGetTime() & " Sending started - " & MyScore.Length & " bytes")
            End If
            Dim BuildURI As New UriBuilder(RunningScoreLocation)

            ' The handler is attached before the upload starts, so the completion event cannot
            ' fire before the handler is in place.
            AddHandler CurlClass.UploadStringCompleted, AddressOf SendUpload_completed
            AlleRelCommon.N1MMIF.QSOUploadInProgress = True
            ' UploadStringAsync returns at once. The reply is handled later in
            ' SendUpload_completed.
            CurlClass.UploadStringAsync(BuildURI.Uri, MyScore)
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reports the outcome on the info status line. A transport or HTTP error exits early, which
    ''' skips the real-time completion message at the end.
    ''' </summary>
    Private Sub SendUpload_completed(sender As Object, e As UploadStringCompletedEventArgs)

        If e.Error IsNot Nothing Then
            ShowInfoStatus("Score Reporting Failed, Result = " & e.Error.Message)
            Exit Sub
        Else

            ' A cancelled upload is reported as failed, with the result text if there is one.
            If e.Cancelled Then

                If e.Result IsNot Nothing Then
                    ShowInfoStatus("Score Reporting Failed, Result = " & e.Result)
                Else
                    ShowInfoStatus("Score Reporting Failed, Result = Cancelled")
                End If

            Else

                ' ResponseGood is True, so the test below reduces to whether the reply contains
                ' CFM or OK, matched case-sensitively. Example: a reply of "OK 12" clears the QSO
                ' data, while "ERR" or "ok" is reported as failed.
                Dim ResponseGood As Boolean = True

                If ResponseGood = e.Result.Contains("CFM") OrElse ResponseGood = e.Result.Contains("OK") Then
                    ' QSO data is cleared only after the server confirms the report.
                    Score.ClearQSOData()
                    ' Only the first 200 characters of the reply are shown. Strings.Left returns
                    ' the whole string when it is shorter.
                    ShowInfoStatus("Score Report Succeeded, Result = " & Strings.Left(e.Result, 200))
                Else
                    ShowInfoStatus("Score Report Failed. Result = " & Strings.Left(e.Result, 200))
                End If

            End If
        End If

        If AlleRelCommon.N1MMIF.IsRealTimeScoring Then ShowMessage(TimeGetTime() & " - Sending complete")

    End Sub

    ''' <summary>
    ''' Accepts a server certificate only when the platform's checks raised no SslPolicyErrors. A
    ''' name mismatch, an unavailable certificate or a chain error rejects the connection.
    ''' </summary>
    Private Function ValidateServerCertificate(sender As Object, certification As System.Security.Cryptography.X509Certificates.X509Certificate, chain As System.Security.Cryptography.X509Certificates.X509Chain, sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean

        Return sslPolicyErrors = System.Net.Security.SslPolicyErrors.None

    End Function

#Region "Score Sending"

    ''' <summary>
    ''' A right-click on this menu item brings up the Grayline window, moves it to the top-left
    ''' corner of the screen and then calls SetFocusMain.
    ''' </summary>
    Private Sub mnu_WindowGrayLine_MouseUp(sender As Object, e As MouseEventArgs) Handles mnu_WindowGrayLine.MouseUp

        If e.Button = MouseButtons.Right Then
            ShowAWindow(Of Grayline)().Left = 0
            ShowAWindow(Of Grayline)().Top = 0
            SetFocusMain()
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Applies only to SO2V radios in CQ-repeat mode with the dual-RX setting on. It stops the
    ''' repeat in the other entry window, and skips the call when the station or that window is
    ''' missing.
    ''' </summary>
    Private Sub So2VStopRepeat()
        If RadioCodes.IsSo2VRadio AndAlso IsCQRepeat AndAlso AlleRelCommon.IsSo2vDualRxRepeatingCqEndsWithEwText Then
            If AlleRelCommon.Station IsNot Nothing AndAlso AlleRelCommon.Station.OtherEntryWindow(RadioNr) IsNot Nothing Then
                AlleRelCommon.Station.OtherEntryWindow(RadioNr).StopRepeat()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reloads the buttons whenever the station instance changes.
    ''' </summary>
    Private Sub stn_StationInstanceChanged() Handles stn.StationInstanceChanged
        LoadButtons(False, True, False)
    End Sub

    Private Sub TestForAsyncTCPClientToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TestForAsyncTCPClientToolStripMenuItem.Click
        Dim tcpForm As New TcpClientTestForm
        tcpForm.Show()
    End Sub


    ''' <summary>
    ''' With one keyboard the colour is reset on every focus loss. With two keyboards only the
    ''' window that holds the station focus resets it, so the other radio's window does not repaint
    ''' its field. OKCall copies the call box colour.
    ''' </summary>
    Private Sub CallSign_LostFocus(sender As Object, e As EventArgs) Handles CallSign.LostFocus
        If (Not Two_Keyboards) Then
            SetTextBoxBackColor(Me, CallSign)
            OKCall.BackColor = CallSign.BackColor
        Else
            If Station.FocusWindowNr = RadioNr Then
                SetTextBoxBackColor(Me, CallSign)
                OKCall.BackColor = CallSign.BackColor
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses the same two-keyboard rule as CallSign_LostFocus.
    ''' </summary>
    Private Sub CommentText_LostFocus(sender As Object, e As EventArgs) Handles CommentText.LostFocus
        If (Not Two_Keyboards) Then
            SetTextBoxBackColor(Me, CommentText)
        Else
            If Station.FocusWindowNr = RadioNr Then SetTextBoxBackColor(Me, CommentText)
        End If
    End Sub

    ''' <summary>
    ''' Uses the same two-keyboard rule as CallSign_LostFocus.
    ''' </summary>
    Private Sub NameText_LostFocus(sender As Object, e As EventArgs) Handles NameText.LostFocus
        If (Not Two_Keyboards) Then
            SetTextBoxBackColor(Me, NameText)
        Else
            If Station.FocusWindowNr = RadioNr Then SetTextBoxBackColor(Me, NameText)
        End If
    End Sub

    ''' <summary>
    ''' Uses the same two-keyboard rule as CallSign_LostFocus.
    ''' </summary>
    Private Sub SSExchange_LostFocus(sender As Object, e As EventArgs) Handles SSExchange.LostFocus
        If (Not Two_Keyboards) Then
            SetTextBoxBackColor(Me, SSExchange)
        Else


            If Station.FocusWindowNr = RadioNr Then SetTextBoxBackColor(Me, SSExchange)
        End If
    End Sub

    ''' <summary>
    ''' OpenQTCSetupWindow is set before the window is initialized. The dialog is modal, and the
    ''' reference is dropped after it closes, so the next click creates a fresh QTCWindow.
    ''' </summary>
    Public Sub mnuOpenQTCWindowSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpenQTCWindowSetup.Click
        OpenQTCSetupWindow = True
        If QTCWindow1 Is Nothing Then
            QTCWindow1 = New QTCWindow
        End If
        QTCWindow1.InitializeHostform(Me, Me.RadioNr)
        QTCWindow1.ShowDialog()
        QTCWindow1 = Nothing
    End Sub

    ''' <summary>
    ''' Maps the call in the CallSign box to a country prefix. It checks that the prefix exists in
    ''' ctydat, deletes any old prefixes row for the call, then inserts a row that copies IsStarred
    ''' and both zones from the country row and sets IsCall to 1.
    ''' </summary>
    Private Sub mnu_ToolsAddCallToCountry_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_ToolsAddCallToCountry.Click
        Dim NewCQMaster As String, Query As String = "", NewQuery As String = ""
        Try
            IsResetRadios = True
            ' Calls shorter than three characters are rejected before any database work.
            If Len(CallSign.Text) < 3 Then
                MsgBox(Me("INVALIDCALLSIGN"))
                Exit Sub
            End If
            NewCQMaster = InputBoxW(Me("ENTERCTYPREFIX") & CallSign.Text, "Add call to callsign list").Trim
            NewCQMaster = UCase(NewCQMaster)
            If Len(NewCQMaster) = 0 Then Exit Sub
            ' Single quotes are doubled so the text can sit inside an SQL string literal.
            Using DR As SQLiteDataReader = AdminDb.ExecuteQuery("Select * from ctydat where MasterPrefix = '" & NewCQMaster.Replace("'", "''") & "'")

                If Not DR.HasRows Then
                    MsgBox(Me("COUNTRYPREFIX") & NewCQMaster & Me("CTYPREFIXP2"))
                    Exit Sub
                End If
                DR.Read()
                ' This reader only runs the delete, and Using closes it at once.
                Using DelDR As SQLiteDataReader = AdminDb.ExecuteQuery("Delete from prefixes where prefix = '" & CallSign.Text.Replace("'", "''") & "'")
                End Using
                Query = "Replace into prefixes (MasterPrefix, IsStarred, IARUZone, CQZone, Prefix, IsCall) values ("
                Query = Query & "'" & NewCQMaster.Replace("'", "''") & "',"
                ' These three values are appended without quotes, as numeric literals. They are
                ' read inside the Using block because DR must still be open.
                Query &= DR.Item("IsStarred") & ","
                Query &= DR.Item("IARUZone") & ","
                Query &= DR.Item("CQZone") & ","
            End Using
            ' Example: prefix K and call W1AW, with IsStarred 0, IARU zone 8 and CQ zone 5,
            ' produce values ('K',0,8,5,'W1AW',1).
            Query = Query & "'" & CallSign.Text.Replace("'", "''") & "',"
            Query = Query & 1
            Query = Query & ")"
            Using RepDR As SQLiteDataReader = AdminDb.ExecuteQuery(Query)
            End Using
            ' Reloads the cached lookup data so the new mapping is used from now on.
            AdminDb.InitializeCachedData()

            ' Clearing and then restoring the text changes it twice, so text-change handlers run
            ' again for the same call.
            Dim Tmp As String = CallSign.Text
            CallSign.Text = ""
            CallSign.Text = Tmp
            aNIMB.AppendText("Run rescore to change all contacts with this callsign", Me.ForeColor, True)
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Sub EntryWindow_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus

        ' In RTTY, when QTC mode is RQTC, focus is passed on to the QTC window.
        If Station.CurrentContest.Mode = "RTTY" And QTCMode = "RQTC" Then QTCWindow1.Focus()
    End Sub

    ''' <summary>
    ''' Opens a mail popup with the error log and the settings file attached. A return value above 1
    ''' is saved as MAPI not working; any other value is saved as working.
    ''' </summary>
    Private Sub TestForMAPIClientToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TestForMAPIClientToolStripMenuItem.Click
        Dim EWMailer As New NorveNix.Mapi(FilePathMgr.LogErrorTxt.FilePath)
        EWMailer.AddAttachment(FilePathMgr.Logger_Ini.FilePath)
        If Configurer.GetEmailCabrilloToSuperCheckPartialSetting() Then
            EWMailer.AddRecipientCC("support@mail.example (THIS IS NOT THE CONTEST SPONSOR!!!!!)")
        End If
        Select Case EWMailer.SendMailPopup(Station.MyCallAsFileName)
            Case Is > 1
                Configurer.SaveEmailViaMapiWorkedSetting(False)
            Case Else
                Configurer.SaveEmailViaMapiWorkedSetting(True)
        End Select
        EWMailer = Nothing
    End Sub

    ''' <summary>
    ''' Flips the menu check by hand. The configured choice and the active mode are kept apart:
    ''' Two_Keyboards turns on only if two keyboards were detected, but turns off whenever the item
    ''' is unchecked. The configured value is saved in both cases.
    ''' </summary>
    Private Sub TwoKeyboards_Toggle_Click(sender As Object, e As EventArgs) Handles TwoKeyboards_Toggle.Click
        TwoKeyboards_Toggle.Checked = Not TwoKeyboards_Toggle.Checked
        IsTwoKeyboardsConfiged = TwoKeyboards_Toggle.Checked
        If TwoKeyboards_Toggle.Checked Then
            If Two_Keyboards_Detected Then
                Two_Keyboards = True
            End If
        Else
            Two_Keyboards = False

        End If
        CommonWithPost.SaveCYRETECSetting("Two Keyboards", IsTwoKeyboardsConfiged)
    End Sub

    ''' <summary>
    ''' Tuning is passed to this window's radio.
    ''' </summary>
    Public Sub TuneUp()
        MyRadio().TuneUp()
    End Sub

    Public Sub TuneDown()
        MyRadio().TuneDown()
    End Sub

    ''' <summary>
    ''' Steps the other entry window's band button in the given direction, then refreshes its band
    ''' labels if that label panel exists.
    ''' </summary>
    Public Sub SetOtherRadioBandButton(ByVal Direction As Boolean)
        Station.OtherEntryWindow(RadioNr).SetButtonFreq(Direction)
        If Not Station.OtherEntryWindow(RadioNr).TlpBandLabels Is Nothing Then
            Station.OtherEntryWindow(RadioNr).CurrentBandModeLabelVar = Station.OtherEntryWindow(RadioNr).CurrentBandModeLabel
            Station.OtherEntryWindow(RadioNr).TlpBandLabels.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Starts the test spot generator only when a TelnetClient form is already open, and feeds the
    ''' generated packets into that form's receive queue. Otherwise the click does nothing.
    ''' </summary>
    Private Sub EnableMyCQSpotGeneratorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EnableCQMySpotGeneratorToolStripMenuItem.Click
        Dim tc As TelnetClient = Nothing
        If NorveNix.SharedLib.TryGetFormIfOpen(Of TelnetClient)(tc) Then
            MyCQSpotsTestGenerator.Start(AlleRelCommon.Station.MyCall, MasterDtaCallsArray.GetInstance.Array, AddressOf tc.EnqueueReceivedPacketMessage)
        End If
    End Sub

    Private Sub StopMyCQSpotGeneratorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles StopMyCQSpotGeneratorToolStripMenuItem.Click
        MyCQSpotsTestGenerator.Stop()
    End Sub

    Private Sub mnu_Rotors_Click(sender As Object, e As EventArgs) Handles mnu_Rotors.Click
        ' The flag is cleared on radio 1 and radio 2 alike.
        Station.RadioFor(1).OldDisplayMyRotors = False
        Station.RadioFor(2).OldDisplayMyRotors = False
    End Sub


    Private Sub mnu_RebroadcastContestQsos_Click(sender As Object, e As EventArgs) Handles mnu_RebroadcastContestQsos.Click
        RebroadcastContest()
    End Sub

    Private Sub mnu_Tools_DropDownOpening(sender As Object, e As EventArgs) Handles mnu_Tools.DropDownOpening
        ' Rebroadcast is enabled only while contact broadcasting is on. This is checked again each
        ' time the Tools menu opens.
        mnu_RebroadcastContestQsos.Enabled = AlleRelCommon.N1MMIF.IsBroadcastContact()
    End Sub

    Private Sub mnuShowUserDir_Click(sender As Object, e As EventArgs) Handles mnuShowUserDir.Click
        Dim p As New ProcessStartInfo
        Try
            p.WorkingDirectory = "\"
            p.FileName = "Explorer.exe"
            ' The folder path is wrapped in quotes so that paths with spaces reach Explorer as one
            ' argument.
            p.Arguments = Chr(34) & FilePathMgr.FolderPathUser & Chr(34)
            Process.Start(p)
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub
    Private Sub SpectrumWindowDisplayToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SpectrumWindowDisplayToolStripMenuItem.Click
        Dim ds As SpectrumWindow = ShowAWindow(Of SpectrumWindow)()
    End Sub

    Private Sub mnu_Window_Click(sender As Object, e As EventArgs) Handles mnu_Window.Click
        SpectrumWindowDisplayToolStripMenuItem.Visible = True
        If Station.leftRadio IsNot Nothing Then
            If RadioCodes.IsIcomSpectrumScopeRadio(1) Then
                SpectrumWindowDisplayToolStripMenuItem.Visible = True
            End If
        End If
        If Station.rightRadio IsNot Nothing Then
            If RadioCodes.IsIcomSpectrumScopeRadio(2) Then
                SpectrumWindowDisplayToolStripMenuItem.Visible = True
            End If
        End If
        If CYRETECDeveloper Or Station.MyCall = "CYRETEC" Then
            SpectrumWindowDisplayToolStripMenuItem.Visible = True
        End If
    End Sub

    '###############################
    'mapping through the system to a helper so that the entire field can be imported within gui thread
    Delegate Sub ImportExternalADIFStringDelegate(ByVal aStr As String)

    ''' <summary>
    ''' Can be called from any thread. BeginInvoke queues the import on the form's UI thread and
    ''' returns without waiting, so errors surface through HandleError on that thread, not to the
    ''' caller.
    ''' </summary>
    Friend Sub ImportExternalADIFStringInvoke(ByVal aStr As String)
        Dim d As ImportExternalADIFStringDelegate
        d = New ImportExternalADIFStringDelegate(AddressOf ImportExternalADIFString)
        BeginInvoke(d, aStr)
    End Sub

    Private Sub ImportExternalADIFString(ByVal aStr As String)
        Try
            ImportADIFString(aStr)
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub
    '################################################




    Private Sub stn_GMTTimer() Handles stn.GMTTimer
        ' Only radio 1's window shows UTC time, formatted like 14:05:09Z. The antenna box is
        ' updated in every window on each tick.
        If RadioNr = 1 Then
            If ShowGMTTime.Checked Then
                Me.TimeBox.Text = Format(GMTNow, "HH:mm:ss") & "Z"
            End If
        End If
        SetAntBox()
    End Sub

#Region "Call Stack"
    ''' <summary>
    ''' Creates the call stack once, tied to this window's radio. Later calls keep the existing one.
    ''' </summary>
    Private Sub LoadCallStack()
        If Me.Callstack Is Nothing Then
            Me.Callstack = New CallStack
            Callstack.Initialize(MyRadio.RadioNr)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Keeps CallSelStart in step with the arrow keys, clamped between 0 and the text length.
    ''' </summary>
    Private Sub CallSign_KeyDown(sender As Object, e As KeyEventArgs) Handles CallSign.KeyDown


        Select Case e.KeyCode
            Case Keys.Left And Not e.Control And Not e.Alt And Not e.Shift
                If CallSelStart >= 1 Then
                    CallSelStart -= 1
                End If
            Case Keys.Right And Not e.Control And Not e.Alt And Not e.Shift
                If CallSelStart < CallSign.TextLength Then
                    CallSelStart += 1
                End If
        End Select
    End Sub

    Private Sub EntryWindow_InputLanguageChanging(sender As Object, e As InputLanguageChangingEventArgs) Handles Me.InputLanguageChanging
    End Sub


    ''' <summary>
    ''' Empty input or cancel leaves the setting unchanged. Val reads leading digits, so "250ms"
    ''' becomes 250 and "abc" becomes 0.
    ''' </summary>
    Private Sub mnu_ConfigSO2RSwitchover_Click(sender As Object, e As EventArgs) Handles mnu_ConfigSO2RSwitchover.Click
        Dim TailTime As String
        IsResetRadios = True
        TailTime = InputBoxW(Me("MINSO2RSWPTAILTIME"), "Radio Swap Transmit Tail Time", SO2RMinimumSwitchTime)
        If TailTime = "" Then Exit Sub
        SO2RMinimumSwitchTime = Val(TailTime)
        CommonWithPost.SaveCYRETECSetting("SO2RMinSwitchTime", SO2RMinimumSwitchTime)

        'Dueling CQ Time must be at least as large as the value specified here
        DuelingCQTime = Max(DuelingCQTime, SO2RMinimumSwitchTime)
        ' Example: a tail time of 300 with a dueling time of 200 raises the dueling time to 300.
        ' Both values are saved before the menu captions are refreshed.
        CommonWithPost.SaveCYRETECSetting("Dueling CQ Time", DuelingCQTime)

        RefreshDynamicMenuLabels()
    End Sub

    ''' <summary>
    ''' Follows the same input rules as the tail time, but no other setting is adjusted to match the
    ''' lead time.
    ''' </summary>
    Private Sub mnu_ConfigSO2RSwitchoverLeadTime_Click(sender As Object, e As EventArgs) Handles mnu_ConfigSO2RSwitchoverLeadTime.Click
        Dim LeadTime As String
        IsResetRadios = True
        LeadTime = InputBoxW(Me("MINSO2RSWPLEADTIME"), "Radio Swap Transmit Lead Time", SO2RMinimumRadioSwapTransmitLeadTime)
        If LeadTime = "" Then Exit Sub
        SO2RMinimumRadioSwapTransmitLeadTime = Val(LeadTime)
        CommonWithPost.SaveCYRETECSetting("SO2RMinimumRadioSwapTransmitLeadTime", SO2RMinimumRadioSwapTransmitLeadTime)
        RefreshDynamicMenuLabels()
    End Sub


    ''' <summary>
    ''' The message explains that the contest cannot change while a contact is still open.
    ''' </summary>
    Private Sub DisplayContestChangeNIMB()
        aNIMB.Title.Text = "Contact Started, Not Logged"
        NIMBAppendTextInvoke("Unable to change contest log because this contact belongs to the current contest." & vbCr &
            "Log contact or Wipe before changing contests.", ForeColorFor(AppStyles.GridAlternateColor), True)
    End Sub

    ''' <summary>
    ''' Finds the first spectrum window tied to this radio and its current band, moves to the next
    ''' signal below or above, then stops.
    ''' </summary>
    Private Sub SpectrumWindowJumpToNextSpot(ByVal whatRadio As RadioInterface, ByVal below As Boolean, ByVal makeActive As Boolean, ByVal nextMult As Boolean)
        For Each form In AlleRelCommon.SpectrumWindowDictionary.Values
            If form.SpectrumData.AssociatedRadioNr = whatRadio.RadioNr AndAlso form.SpectrumData.Band = whatRadio.Band Then
                If below Then
                    form.SignalBelow(makeActive)
                Else
                    form.SignalAbove(makeActive)
                End If

                Return
            End If
        Next
    End Sub

    Private Sub ShowWSJTJTDXUDPMMessages_Click(sender As Object, e As EventArgs) Handles ShowWSJTJTDXUDPMMessages.Click
        ' Only one message window is allowed; a second click shows an error instead of opening
        ' another.
        If WSJTwin Is Nothing Then
            WSJTwin = ShowAWindow(Of WSJTTest)()
        Else
            MsgBox(Me("WSJTONLY1"), vbCritical, "WSJT-X Message List load error")
        End If
    End Sub


    ''' <summary>
    ''' Enabling attaches message listeners to the call, received number and name boxes. Disabling
    ''' disposes each existing listener and clears its field.
    ''' </summary>
    Private Sub TogglePaintFakeCaretFunctionality(ByVal enable As Boolean)
        If enable Then
            Me.callSignTextBoxListener = New TextBoxMessageListener(Me.CallSign)
            Me.rcvNrTextTextBoxListener = New TextBoxMessageListener(Me.RcvNrText)
            Me.nameTextTextBoxListener = New TextBoxMessageListener(Me.NameText)
        Else
            If Me.callSignTextBoxListener IsNot Nothing Then
                Me.callSignTextBoxListener.Dispose()
                Me.callSignTextBoxListener = Nothing
            End If

            If Me.rcvNrTextTextBoxListener IsNot Nothing Then
                Me.rcvNrTextTextBoxListener.Dispose()
                Me.rcvNrTextTextBoxListener = Nothing
            End If

            If Me.nameTextTextBoxListener IsNot Nothing Then
                Me.nameTextTextBoxListener.Dispose()
                Me.nameTextTextBoxListener = Nothing
            End If
        End If

    End Sub

    Private Sub stn_ContestStartChange() Handles stn.ContestStartChange
        ' When a contest starts that is not in an assisted category, broadcast callsign lookup is
        ' turned off, saved as False, and the user is told.
        If AlleRelCommon.N1MMIF.IsBroadcastExternalLookup AndAlso Not stn.CurrentContestInstance.IsAssistedContestCategory Then
            AlleRelCommon.N1MMIF.IsBroadcastExternalLookup = False
            CommonWithPost.SaveCYRETECSetting("IsBroadcastExternalLookup", "False")
            MsgBox(Me("DISABLEAUTOCALLSIGNLOOKUP"), MsgBoxStyle.Information, "Disabling Broadcast Callsign Lookup")
        End If
    End Sub

    Public Sub mnu_OpenWSJTBandList_Click(sender As Object, e As EventArgs) Handles mnu_OpenWSJTBandList.Click

        ' Both settings are read fresh from storage on every click.
        EnableWSJTJTDXUDPReader1 = CommonWithPost.GetCYRETECSetting("EnableWSJTJTDXUDPReader", "False") 'a copy
        EnableExternaLogginglTCP1 = CommonWithPost.GetCYRETECSetting("EnableExternalLoggingTCP", "False") 'a copy

        ' In SO2R each radio gets its own spot list and hidden WSJTCode instance; in single-radio
        ' mode slot 1 is used. A window is created only when its slot is empty, so repeated clicks
        ' do not duplicate it.
        If IsSO2R Then '    *** SO2R ***
            Select Case RadioNr
                Case 1
                    If WSJTBandDetails1 Is Nothing Then
                        WSJTBandDetails1 = New WSJTSpotsList
                        WSJTBandDetails1.Initialize(RadioNr)
                        WSJTBandDetails1.Show()

                        If WSJTCode1 Is Nothing Then
                            WSJTCode1 = New WSJTCode
                            WSJTCode1.Initialize(1)
                            WSJTCode1.Show()
                            ' Shown and then hidden, so the form is created and loaded but stays
                            ' out of sight.
                            WSJTCode1.Visible = False
                        End If
                    End If
                Case 2
                    If WSJTBandDetails2 Is Nothing Then
                        WSJTBandDetails2 = New WSJTSpotsList
                        WSJTBandDetails2.Initialize(RadioNr)
                        WSJTBandDetails2.Show()
                        If WSJTCode2 Is Nothing Then
                            WSJTCode2 = New WSJTCode
                            WSJTCode2.Initialize(2)
                            WSJTCode2.Show()
                            WSJTCode2.Visible = False
                        End If
                    End If
            End Select
        Else '    *** Single Radio ***
            If WSJTBandDetails1 Is Nothing Then
                WSJTBandDetails1 = New WSJTSpotsList
                WSJTBandDetails1.Initialize(RadioNr)
                WSJTBandDetails1.Show()
                If WSJTCode1 Is Nothing Then
                    WSJTCode1 = New WSJTCode
                    WSJTCode1.Initialize(1)
                    WSJTCode1.Show()
                    WSJTCode1.Visible = False
                End If
            End If
        End If
    End Sub

    Private Sub TestADIF_Click(sender As Object, e As EventArgs) Handles TestADIF.Click
        Dim ADIFStr = InputBoxW(Me("ADIFSTRING"), "Trys to log ADIF String to database")
        ' Empty input does nothing. Otherwise LoggedviaWSJTJTDX is set before the typed ADIF is
        ' imported directly on this thread.
        If ADIFStr <> "" Then
            LoggedviaWSJTJTDX = True
            ImportExternalADIFString(ADIFStr)
        End If
    End Sub

    Private Sub RefreshDynamicMenuLabels()
        'menu items that change it's caption based on current value. 

        'tool
        _mnu_DuelingCQs_1.Text = String.Format("Set Dueling CQ Repeat Time (ms) ({0})", DuelingCQTime)
        ' Captions carry the current value, for example "Set Radio Swap Transmit Tail Time (ms)
        ' (300)".
        mnu_ConfigSO2RSwitchover.Text = String.Format("Set Radio Swap Transmit Tail Time (ms) ({0})", SO2RMinimumSwitchTime)
        mnu_ConfigSO2RSwitchoverLeadTime.Text = String.Format("Set Radio Swap Transmit Lead Time (ms) ({0})", SO2RMinimumRadioSwapTransmitLeadTime)

        'config
        SetRepeatTime()
        ' SetRepeatTime runs first so this caption shows the recomputed RepeatTime.
        mnu_ConfigRepeatTime.Text = String.Format("Set CQ Repeat Time (ms) ({0})", RepeatTime)
    End Sub

    Private Sub ResetDigital()
        ' Digital windows are reset when either interface exists. Or evaluates both tests.
        If DigitalInterface1 IsNot Nothing Or DigitalInterface2 IsNot Nothing Then ResetDigitalWindows()
    End Sub

End Class

End Namespace
