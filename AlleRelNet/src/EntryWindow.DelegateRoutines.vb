' Moves work from background threads (network, serial, WSJT, spot and multi-op traffic) onto the
' entry window's UI thread, and also holds a few menu handlers and status-bar helpers. Most
' "...Invoke" methods first check IsReadyToProcessInvokeCalls. They then hand a delegate either to
' BeginInvoke, which queues it so the caller carries on, or to Invoke, which blocks the caller
' until the work is done. The paired "Do..." or "Raise..." method then runs on the UI thread and
' usually forwards to Station, MultiOpMgr, the radio objects or a helper window. Several of these
' targets check readiness or IsShuttingDown again, because a queued call can run after shutdown
' has begun. Status-bar text flows through ShowInStatusBar into a rolling, timestamped history
' shown as the status strip's tooltip.
Imports System.ComponentModel.Design
Imports System.Data.SQLite
Imports VB = Microsoft.VisualBasic
Imports System.Threading
Imports System.Runtime.CompilerServices
Imports AlleRel.Net
Imports NorveNix
Imports System.Drawing

Namespace AlleRel.Net
Partial Public Class EntryWindow
    Inherits CYRETECBaseForm


#Region " Windows Form Designer supportzz "

#End Region

#Region "Form Level Variables"


#End Region

#Region "ActiveRadio Routines"

    ''' <summary>
    ''' Replays logged contacts from contest number 1 into the entry fields and logs each one. It
    ''' only runs when the current contest is CQWPXSSB and the current instance is not contest 1,
    ''' and it stops after 100 contacts.
    ''' </summary>
    Private Sub TestQSOEntryToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TestQSOEntryToolStripMenuItem.Click

        Dim replayReader As SQLiteDataReader = Nothing
        '-------------------------------------------------------------------------------------------------
        'Speed Test
        '-------------------------------------------------------------------------------------------------
        Dim timer As New Stopwatch
        timer.Start()

        Dim replayedCount As Integer = 0
        If Station.CurrentContest.Name = "CQWPXSSB" Then
            If Station.CurrentContestInstance.ContestNR <> 1 Then

                Try
                    ' Rows are ordered by ts, so contacts are replayed in the order they were
                    ' originally logged.
                    replayReader = DXLogDb.ExecuteQuery("Select Call, Nr from dxlog where contestnr = 1 order by ts")
                    Do While replayReader.Read()
                        ' SendKeys types the call and number into whichever control has focus.
                        ' DoEvents lets the form process those keystrokes before the fields are
                        ' set directly below.
                        SendKeys.Send(CStr(replayReader("Call") & " " & replayReader("Nr")))
                        Application.DoEvents()

                        CallSign.Text = replayReader("Call")
                        RcvNrText.Text = replayReader("Nr")
                        LogContact(False, True)
                        replayedCount = replayedCount + 1
                        ' Exit Sub inside the Try still runs the Finally block. The reader is
                        ' therefore closed after the 100th contact as well as at the end of the
                        ' data.
                        If replayedCount = 100 Then
                            Exit Sub
                        End If

                    Loop
                Finally
                    CloseSQLiteDataReader(replayReader)
                End Try

            End If
        End If

    End Sub

    ''' <summary>
    ''' Copies the CW-window state reported by the udp object into the form's IsCWWindowOpen flag.
    ''' </summary>
    Private Sub udp_IsCWWindowOpen(ByVal aBool As Boolean) Handles udp.IsCWWindowOpen
        IsCWWindowOpen = aBool
    End Sub

    ''' <summary>
    ''' The message box shows the microseconds elapsed since the stopwatch started on the line
    ''' above, so it measures only the measurement call itself and no other work.
    ''' </summary>
    Private Sub TestRuntimeErrorFormToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TestRuntimeErrorFormToolStripMenuItem.Click
        Dim sw As Stopwatch = Stopwatch.StartNew()
        Static j As Integer = 0
        MsgBoxForm(ElapsedMicroSeconds(sw), MsgBoxStyle.OkOnly, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Keeps a timestamped history of status-label messages as the status strip's tooltip. The
    ''' Static StringBuilder keeps its contents between calls. Text equal to OldCWSent is not
    ''' recorded. Nothing is recorded before form load completes.
    ''' </summary>
    Private Sub ToolStripStatusLabel1_TextChanged(sender As Object, e As EventArgs) Handles ToolStripStatusLabel1.TextChanged
        Static sb As System.Text.StringBuilder = New System.Text.StringBuilder
        If IsFormloadComplete Then
            If ToolStripStatusLabel1.Text Is Nothing Then
                Exit Sub
            End If

            If ToolStripStatusLabel1.Text = OldCWSent Then
                Exit Sub
            End If

            ' Empty text, as when the label is cleared, adds no entry but still refreshes the
            ' tooltip. Each entry is "HH:mm:ss text" using GMTNow plus a newline.
            If ToolStripStatusLabel1.Text.Length > 0 Then
                sb.Append(Format(GMTNow(), "HH:mm:ss") + " " + ToolStripStatusLabel1.Text + ControlChars.NewLine)
            End If

            ToolTip1.SetToolTip(StatusStrip1, sb.ToString)

            ' Once the history passes 500 characters it is cut to its last 400. For example, 520
            ' characters become characters 121 to 520, which can begin partway through an entry.
            ' The trim happens after SetToolTip, so the tooltip can briefly hold the longer text.
            If sb.ToString.Length > 500 Then
                Dim s As String = Strings.Right(sb.ToString, 400)
                sb.Clear()
                sb.Append(s)
            End If
        End If


    End Sub

    ''' <summary>
    ''' Looks up the call chosen by CallOrSpotOrLastCall with ShowBuckInternet, then returns focus
    ''' to LastControl so typing continues where it was.
    ''' </summary>
    Private Sub mnu_ViewBuckInternet_Click(sender As Object, e As EventArgs) Handles mnu_ViewBuckInternet.Click
        ShowBuckInternet(CallOrSpotOrLastCall())
        LastControl.focus()
    End Sub

    ''' <summary>
    ''' Before form load completes, a plain critical MsgBox reports the error, because the
    ''' MessageWindow path is only used afterwards. If showing the modal MessageWindow throws, the
    ''' text still reaches the user through a MsgBox.
    ''' </summary>
    Friend Sub ShowErrorMessageWindow(ByVal messageText As String)
        If Not IsFormloadComplete Then
            MsgBox(messageText, MsgBoxStyle.Critical, "An error occurred during startup!")
            Exit Sub
        End If

        Dim aForm As New MessageWindow
        ' The caption asks the user to copy the text and send it to support along with what they
        ' were doing.
        aForm.Text = "A runtime error occurred. Use Copy to Clipboard and paste text in an email to support@logger.example." + ControlChars.NewLine + _
                     "Please include a few words about what you were doing when this error occurred."
        aForm.MessageText = messageText

        Try
            aForm.ShowDialog()
        Catch
            MsgBox(messageText, MsgBoxStyle.Exclamation, "An error occurred.")
        End Try

    End Sub

    ''' <summary>
    ''' Returns the callsign text, dropping its first character when RemoveFirstChar is set (Mid
    ''' from position 2, so "XAB" becomes "AB"). The function has no As clause, so the string comes
    ''' back as Object. RadioFreq is left as passed.
    ''' </summary>
    Private Function GetFreqFromCallsign(ByRef RadioFreq As Double, Optional ByVal RemoveFirstChar As Boolean = False)
        Dim TempString As String = CallSign.Text

        If RemoveFirstChar Then TempString = Mid(TempString, 2)
        Return TempString
    End Function

    Private Sub MeasurePerformance()
    End Sub


#End Region


#Region "Delegate Routines"

    Delegate Sub FocusInvokerDelegate()

    ''' <summary>
    ''' Queues SetFocus with BeginInvoke, so a caller on any thread returns at once instead of
    ''' waiting for the focus change.
    ''' </summary>
    Friend Sub FocusInvoker()
        Dim callback As FocusInvokerDelegate
        If IsReadyToProcessInvokeCalls Then
            callback = New FocusInvokerDelegate(AddressOf SetFocus)
            Me.BeginInvoke(callback)
        End If
    End Sub

    Delegate Sub SpotsRefreshedDelegate()

    ''' <summary>
    ''' Queues Station.RaiseSpotsRefreshed onto the UI thread, so the event's handlers can safely
    ''' touch controls.
    ''' </summary>
    Friend Sub SpotsRefreshedInvoke()

        Dim callback As SpotsRefreshedDelegate

        If IsReadyToProcessInvokeCalls Then
            callback = New SpotsRefreshedDelegate(AddressOf RaiseSpotsRefreshed)
            BeginInvoke(callback)
        End If
    End Sub

    Delegate Sub SkedsRefreshedDelegate()

    ''' <summary>
    ''' Same pattern as the spots refresh, but it ends in Station.RaiseForceSkedsRefresh.
    ''' </summary>
    Friend Sub SkedsRefreshedInvoke()

        Dim callback As SkedsRefreshedDelegate

        If IsReadyToProcessInvokeCalls Then
            callback = New SkedsRefreshedDelegate(AddressOf RaiseSkedsRefreshed)
            BeginInvoke(callback)
        End If
    End Sub

    Private Sub RaiseSkedsRefreshed()
        Station.RaiseForceSkedsRefresh()
    End Sub

    Private Sub RaiseSpotsRefreshed()
        Station.RaiseSpotsRefreshed()
    End Sub

    Delegate Sub KillTheRadio()

    ''' <summary>
    ''' Queues KillTheRadioNr onto the UI thread. Nothing is queued once shutdown has started or
    ''' before the handle exists.
    ''' </summary>
    Friend Sub KillTheRadioInvoke()

        Dim callback As KillTheRadio

        If IsReadyToProcessInvokeCalls Then
            callback = New KillTheRadio(AddressOf KillTheRadioNr)
            BeginInvoke(callback)
        End If
    End Sub

    ''' <summary>
    ''' Kills the radio for this window's RadioNr. In SO2V mode it also kills radio 2, which can be
    ''' the same radio when RadioNr is 2.
    ''' </summary>
    Private Sub KillTheRadioNr()
        Station.RadioFor(RadioNr).KillRadio()
        If IsSO2V Then Station.RadioFor(2).KillRadio()
    End Sub

    Delegate Sub CloseEntryWindow()

    ''' <summary>
    ''' BeginInvoke posts the Close behind any messages already waiting on the UI thread, so those
    ''' are handled before the window closes.
    ''' </summary>
    Friend Sub CLoseEntryWindowInvoke()

        Dim callback As CloseEntryWindow

        If IsReadyToProcessInvokeCalls Then
            callback = New CloseEntryWindow(AddressOf CloseThisWindow)
            BeginInvoke(callback)
        End If
    End Sub

    Private Sub CloseThisWindow()
        Close()
    End Sub

    Delegate Sub ShowStat(ByVal aStr As String, ByVal IsWarning As Boolean, ByVal ShowInUserInfo As Boolean)

    ''' <summary>
    ''' The three values are passed to BeginInvoke in the order of ShowStat's parameters. A mismatch
    ''' between them would only fail at run time, when the delegate is invoked.
    ''' </summary>
    Friend Sub ShowStatusInvoke(ByVal aStr As String, ByVal IsWarning As Boolean, ByVal ShowInUserInfo As Boolean)

        Dim callback As ShowStat

        If IsReadyToProcessInvokeCalls Then
            callback = New ShowStat(AddressOf ShowInStatusBar)
            BeginInvoke(callback, aStr, IsWarning, ShowInUserInfo)
        End If
    End Sub

#End Region

#Region "ShowInStatusBar Delegate"

    Private Delegate Sub ShowInSbar(ByVal astr As String, ByVal IsWarning As Boolean, ByVal ShowInUserText As Boolean)

    ''' <summary>
    ''' The score event can be raised on any thread, so it is routed through
    ''' ContestScoreUpdatedInvoke to do the grid and score work on the UI thread.
    ''' </summary>
    Private Sub stn_ContestScoreUpdated(ByVal sender As Object) Handles stn.ContestScoreUpdated
        ContestScoreUpdatedInvoke()
    End Sub

    Delegate Sub ContestScoreInvoker()
    Friend Sub ContestScoreUpdatedInvoke()
        If IsReadyToProcessInvokeCalls Then
            Dim callback As ContestScoreInvoker
            callback = New ContestScoreInvoker(AddressOf ContestScoreUpdated)
            BeginInvoke(callback)
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the log grid and the dupe grid for the call currently typed. For radio 1 only, it
    ''' rebuilds Score from ScoreRecordset(False); the Using block closes that reader once init has
    ''' read it. Contact counts are then updated with no particular contact passed in.
    ''' </summary>
    Private Sub ContestScoreUpdated()
        stn.RaiseRefreshLogGrid()
        stn.RaiseRefreshDupeGrid(CallSign.Text)
        ' The score shown is read again from the log that the rescore or import changed.
        If RadioNr = 1 Then
            Score = New ScoreClass
            Using sr As SQLiteDataReader = ScoreRecordset(False)
                Score.init(sr)
            End Using
        End If
        Dim noContact As Contact = Nothing
        UpdateContactCounts(noContact)
    End Sub

    ''' <summary>
    ''' When ShowInUserText is set, only UserInfo changes and the status label keeps its old text.
    ''' Otherwise, setting the label's text fires ToolStripStatusLabel1_TextChanged, which adds the
    ''' message to the tooltip history. A non-warning message clears any red dot left by an earlier
    ''' warning.
    ''' </summary>
    Friend Sub ShowInStatusBar(ByVal astr As String, ByVal IsWarning As Boolean, ByVal ShowInUserText As Boolean)
        If IsShuttingDown Then Exit Sub
        If ShowInUserText Then
            UserInfo.Text = astr
            Exit Sub
        End If
        ToolStripStatusLabel1.Text = astr
        If IsWarning Then
            ToolStripStatusLabel1.Image = My.Resources.reddot2
            ToolStripStatusLabel1.ImageTransparentColor = Color.White
        Else
            ToolStripStatusLabel1.Image = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Indexed property: ToolTipText(someControl) reads or replaces that control's tooltip in
    ''' ToolTip1.
    ''' </summary>
    Public Property ToolTipText(ByVal c As Control) As String
        Get
            Return ToolTip1.GetToolTip(c)
        End Get
        Set(ByVal Value As String)
            ToolTip1.SetToolTip(c, Value)
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Invoke and BeginInvoke throw InvalidOperationException on a control whose handle has not
    ''' been created yet, and no new UI work should start once shutdown begins. This property covers
    ''' both cases. It cannot stop a call that is already queued, which is why several targets check
    ''' it again.
    ''' </summary>
    Friend ReadOnly Property IsReadyToProcessInvokeCalls As Boolean
        Get
            Return (Not IsShuttingDown AndAlso Me.IsHandleCreated)

        End Get
    End Property

    Friend Property IsExchangeAlreadySent As Boolean
        Get
            Return _IsExchangeAlreadySent
        End Get
        Set(value As Boolean)
            _IsExchangeAlreadySent = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike most of the methods here, this one blocks a background caller with Invoke until stn
    ''' has processed the data. On the UI thread it calls the target directly.
    ''' </summary>
    Friend Sub DataArrivalProcessingInvoke(ByVal stn As MultiStation, ByVal dataType As String, ByVal dataStr As String)
        Dim callback As DataArrival

        If IsReadyToProcessInvokeCalls Then
            If Me.InvokeRequired Then
                callback = New DataArrival(AddressOf DoDataArrivalProcessing)
                Invoke(callback, stn, dataType, dataStr)
            Else
                DoDataArrivalProcessing(stn, dataType, dataStr)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Data is only handled in multi-user mode. A NullReferenceException is swallowed without a
    ''' report, while any other exception goes to HandleError.
    ''' </summary>
    Private Sub DoDataArrivalProcessing(ByVal stn As MultiStation, ByVal dataType As String, ByVal dataStr As String)
        If IsReadyToProcessInvokeCalls Then
            If IsMultiUser Then
                Try
                    stn.DataArrivalProcessing(dataType, dataStr)
                Catch ex As NullReferenceException

                Catch ex As Exception
                    HandleError(ex, "", "", "")
                End Try

            End If
        End If
    End Sub

    ''' <summary>
    ''' BeginInvoke boxes the arguments into an object array. Anything DoSetFrequency writes to its
    ''' ByRef parameters therefore never reaches the caller's variables.
    ''' </summary>
    Friend Sub SetFrequencyInvoke(ByVal AFreq As Double,
                                  ByVal radionr As Integer,
                                  Optional ByRef MakeActive As Boolean = True,
                                  Optional ByRef IsLeaveSplit As Boolean = False,
                                  Optional ByRef SwitchVFOB4SettingFreq As Boolean = False,
                                  Optional ByRef RemoveIcomCmds As Boolean = True,
                                  Optional ByVal UseFocusInvoker As Boolean = True)

        Dim callback As SetFreq

        If IsReadyToProcessInvokeCalls Then
            callback = New SetFreq(AddressOf DoSetFrequency)
            Me.BeginInvoke(callback, AFreq, radionr, MakeActive, IsLeaveSplit, SwitchVFOB4SettingFreq, RemoveIcomCmds, UseFocusInvoker)
        End If
    End Sub

    ''' <summary>
    ''' As with SetFrequencyInvoke, the ByRef aStr is copied into BeginInvoke's argument array, so
    ''' any change made by DoRadioCommand is not seen by the caller.
    ''' </summary>
    Friend Sub RadiocommandInvoke(ByRef aStr As String)
        Dim callback As RadioCommand

        If IsReadyToProcessInvokeCalls Then
            callback = New RadioCommand(AddressOf DoRadioCommand)
            BeginInvoke(callback, aStr)
        End If
    End Sub

    ''' <summary>
    ''' Commands containing "KEYMAP " in any letter case go to ProcessAsKeymap. Every other command
    ''' goes to ExecuteRemoteCommand with the Tags of send buttons 0 through 11 and this window's
    ''' RadioNr. A Nothing command throws at ToUpper, and HandleError then reports it with the radio
    ''' number.
    ''' </summary>
    Friend Sub DoRadioCommand(ByRef aStr As String)

        If IsReadyToProcessInvokeCalls Then
            Try
                If aStr.ToUpper.Contains("KEYMAP ") Then
                    ProcessAsKeymap(aStr)
                    Exit Sub
                End If

                ExecuteRemoteCommand(aStr,
                    SendBtn(0).Tag,
                    SendBtn(1).Tag,
                    SendBtn(2).Tag,
                    SendBtn(3).Tag,
                    SendBtn(4).Tag,
                    SendBtn(5).Tag,
                    SendBtn(6).Tag,
                    SendBtn(7).Tag,
                    SendBtn(8).Tag,
                    SendBtn(9).Tag,
                    SendBtn(10).Tag,
                    SendBtn(11).Tag,
                    RadioNr)

            Catch ex As Exception
                HandleError(ex, "", "radionr = " & RadioNr & " RadioCommand = " & aStr, "")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Strips the first seven characters, the length of "KEYMAP ", so "KEYMAP abc" stores "abc";
    ''' this assumes the keyword begins the string. The text is stored as the entry named "External"
    ''' in KeyMaps. Because the list holds arrays, setting s(1) updates the existing entry in place;
    ''' otherwise a new pair is added. RemapKeyCode then runs with key -1 and no modifier keys.
    ''' </summary>
    Private Sub ProcessAsKeymap(astr As String)

        Try
            Dim aData As String
            Dim s As String()

            ' The lock serializes this edit of KeyMaps and the remap with any other code that
            ' locks ProcessKeyMapLock.
            SyncLock ProcessKeyMapLock
                aData = astr.Substring(7)
                Dim itemFound As Boolean = False

                Dim ss As String() = {"", ""}
                ss(0) = "External"
                ss(1) = aData
                For Each s In KeyMaps
                    If s(0) = ss(0) Then
                        s(1) = aData
                        itemFound = True
                        Exit For
                    End If
                Next

                If Not itemFound Then
                    KeyMaps.Add(ss)
                End If

                Dim oldKey As Short = -1
                Dim IsCtrl As Boolean = False
                Dim IsAlt As Boolean = False
                Dim IsShift As Boolean = False
                RemapKeyCode(oldKey, IsCtrl, IsAlt, IsShift, False)
            End SyncLock

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    ''' <summary>
    ''' Only radionr 1 or 2 does anything. When MakeActive is set, focus and the radios are swapped
    ''' first unless the other radio is currently transmitting. For example, with radionr=2, focus
    ''' on radio 1 and nothing being sent, it runs SwapFocus(True, 1), SwapRadios and then
    ''' rightRadio.SetFrequency.
    ''' </summary>
    Private Sub DoSetFrequency(ByVal AFreq As Double,
                               ByVal radionr As Integer,
                               ByRef MakeActive As Boolean,
                               ByRef IsLeaveSplit As Boolean,
                               ByRef SwitchVFOB4SettingFreq As Boolean,
                               ByRef RemoveIcomCmds As Boolean,
                               ByVal UseFocusInvoker As Boolean)

        If IsReadyToProcessInvokeCalls Then
            Try
                If radionr = 1 Then
                    If Station.FocusRadio().RadioNr <> 1 Then
                        If IsSending AndAlso Station.ActiveRadio.RadioNr = 2 Then
                            ' Do nothing
                        Else
                            If MakeActive Then
                                SwapFocus(True, 2)
                                Station.SwapRadios()
                            End If
                        End If
                    End If

                    Station.leftRadio.SetFrequency(AFreq, MakeActive, IsLeaveSplit, SwitchVFOB4SettingFreq, RemoveIcomCmds)

                    ' After tuning radio 1 the main entry window takes focus back. For radio 2 the
                    ' SO2R window does so, but only if it exists.
                    MainEntryWindow.GrabFocus(UseFocusInvoker)

                    Exit Sub
                End If

                If radionr = 2 Then
                    If Station.FocusRadio().RadioNr <> 2 Then
                        If IsSending AndAlso Station.ActiveRadio.RadioNr = 1 Then
                            ' Do nothing
                        Else
                            If MakeActive Then
                                SwapFocus(True, 1)
                                Station.SwapRadios()
                            End If
                        End If
                    End If

                    Station.rightRadio.SetFrequency(AFreq, MakeActive, IsLeaveSplit, SwitchVFOB4SettingFreq, RemoveIcomCmds)
                    If SO2RWindow IsNot Nothing Then
                        SO2RWindow.GrabFocus(UseFocusInvoker)
                    End If

                    Exit Sub
                End If
            Catch ex As Exception
                HandleError(ex, "", "radionr = " & radionr & " AFreq = " & AFreq, "")

            End Try
        End If

    End Sub

    Friend Sub SetModeInvoke(ByVal aMode As String)
        Dim callback As SetMode

        If IsReadyToProcessInvokeCalls Then
            callback = New SetMode(AddressOf DoSetMode)
            BeginInvoke(callback, aMode)
        End If
    End Sub

    ''' <summary>
    ''' Unlike the other targets, it does not check readiness again. It applies the mode to whatever
    ''' radio MyRadio returns when it runs.
    ''' </summary>
    Private Sub DoSetMode(ByVal aMode As String)

        Dim r As RadioInterface = MyRadio()
        r.SetMode(aMode, False, True)

    End Sub

    Friend Sub StringsubstitutionsInvoke(ByVal astring As String)
        Dim callback As StringSubstitute

        ' When the window is not ready, the substitution is skipped without any notice to the
        ' caller.
        If IsReadyToProcessInvokeCalls Then
            callback = New StringSubstitute(AddressOf DoStringSubstitutions)
            ' don't do a begin invoke here. There must be only one entry into the what goes into the 
            ' rig variable for SendCW command
            Me.Invoke(callback, astring)
        End If
    End Sub

    Friend Sub OnCommInvoker()
        Dim callback As Ocomm

        If IsReadyToProcessInvokeCalls Then
            ' MyRadio is evaluated on the calling thread when the delegate is built. OnComm then
            ' runs synchronously on the UI thread for that radio.
            callback = New Ocomm(AddressOf MyRadio.OnComm)
            Me.Invoke(callback)
        End If
    End Sub

    Private Sub DoStringSubstitutions(ByVal aString As String)
        StringSubstitutions(aString)
    End Sub

    Friend Sub NIMBAppendTextInvoke(ByVal aString As String, ByVal aColor As Color, ByVal Clear As Boolean)

        If IsReadyToProcessInvokeCalls Then
            ' This runs on the NIMB thread
            If Me.InvokeRequired Then
                Dim callback As NIMBAppendText = New NIMBAppendText(AddressOf NIMBDisplay)
                Invoke(callback, aString, aColor, Clear)
            Else
                NIMBDisplay(aString, aColor, Clear)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Checks readiness again and returns quietly if aNIMB is missing. It sets the Information
    ''' icon, appends the text (clearing first when Clear is set) and brings the window to the
    ''' front.
    ''' </summary>
    Private Sub NIMBDisplay(ByVal aString As String, ByVal aColor As Color, ByVal Clear As Boolean)

        If IsReadyToProcessInvokeCalls Then
            If aNIMB Is Nothing Then Return
            Try
                aNIMB.NIMBIconType = NIMBIcon.Information
                aNIMB.AppendText(aString, aColor, Clear)
                aNIMB.BringToFront()
            Catch ex As NullReferenceException

            Catch ex As Exception
                HandleError(ex, "", "", "")
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Runs on the caller's thread without marshalling. The first call hands aStr to
    ''' DataArrivalQueing, and each later call passes an empty string until it returns 0. For
    ''' example, returns of 2, 1 and 0 mean three calls, with only the first carrying data.
    ''' </summary>
    Friend Sub DoDataArrival(ByVal stn As MultiStation, ByVal aStr As String)
        If IsReadyToProcessInvokeCalls Then
            If IsMultiUser Then
                Try
                    Dim ret As Integer
                    Dim s As String = aStr
                    Do
                        ret = stn.DataArrivalQueing(s)
                        s = ""
                    Loop Until ret = 0
                Catch ex As NullReferenceException
                    'This may occur when shut down is requested
                Catch ex As Exception
                    HandleError(ex, "", "", "")
                End Try

            End If
        End If

    End Sub

    ''' <summary>
    ''' Queues the shared AlleRelCommon.MultiLogInvoked with the function name and text onto this
    ''' window's UI thread.
    ''' </summary>
    Friend Sub DoMultiLogInvoke(ByVal aFunc As String, ByVal aStr As String)
        Dim callback As MultiLogDelegate

        If IsReadyToProcessInvokeCalls Then
            callback = New MultiLogDelegate(AddressOf AlleRelCommon.MultiLogInvoked)
            Me.BeginInvoke(callback, aFunc, aStr)
        End If
    End Sub

    ''' <summary>
    ''' Queues Station.RaiseMessageArrived with the text and colour, so message handlers run on the
    ''' UI thread.
    ''' </summary>
    Friend Sub RaiseMessageArrivedInvoke(ByVal aStr As String, ByVal aColor As System.Drawing.Color)

        Dim callback As MessageArrived

        If IsReadyToProcessInvokeCalls Then
            callback = New MessageArrived(AddressOf RaiseMessageArr)
            Me.BeginInvoke(callback, aStr, aColor)
        End If
    End Sub

    Private Sub RaiseMessageArr(ByVal aStr As String, ByVal aColor As System.Drawing.Color)
        Station.RaiseMessageArrived(aStr, aColor)
    End Sub


#Region "RaiseStationSpotted Methods"

    ''' <summary>
    ''' Queues RaiseStationSpotted for the whole batch of spots as one call.
    ''' </summary>
    Friend Sub RaiseStationSpottedInvoke(ByVal spots As IEnumerable(Of PacketSpot))

        Dim callback As StationSpottedArrived

        If IsReadyToProcessInvokeCalls Then
            callback = New StationSpottedArrived(AddressOf RaiseStationSpotted)
            Me.BeginInvoke(callback, spots)
        End If
    End Sub

    ''' <summary>
    ''' Runs on the worker thread, so the sleeps do not block the UI. With a positive delay, each
    ''' spot is queued alone in a one-element array after sleeping; for example, five spots at 200
    ''' ms take about a second. A zero or negative delay queues all spots at once.
    ''' </summary>
    Friend Sub RaiseStationSpottedFromWorkerThread(ByVal spots As IEnumerable(Of PacketSpot),
                                                   ByVal singleItemSleepInMs As Integer)

        Try
            If (singleItemSleepInMs > 0) Then
                For Each itm In Spots
                    sSleep(singleItemSleepInMs)
                    RaiseStationSpottedInvoke({itm})
                Next
            Else
                RaiseStationSpottedInvoke(Spots)
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' A Nothing or empty batch raises a plain spots refresh instead of a spotted event. Count
    ''' enumerates the sequence here.
    ''' </summary>
    Private Sub RaiseStationSpotted(ByVal spots As IEnumerable(Of PacketSpot))
        If (spots Is Nothing) OrElse (spots.Count = 0) Then
            Station.RaiseSpotsRefreshed()
        Else
            Station.RaiseStationSpotted(spots)
        End If
    End Sub

    ''' <summary>
    ''' Paces spot removals the same way RaiseStationSpottedFromWorkerThread paces arrivals. tmpItm
    ''' is declared inside the loop, so each lambda removes its own iteration's spot. With no delay,
    ''' the whole batch goes to RemoveSpots in one call.
    ''' </summary>
    Friend Sub RaiseStationsDeletedWithSleep(ByVal spots As IEnumerable(Of PacketSpot),
                                             ByVal singleItemSleepInMs As Integer)
        Try
            If (singleItemSleepInMs > 0) Then
                For Each itm In spots
                    sSleep(singleItemSleepInMs)
                    Dim tmpItm As PacketSpot = itm
                    InvokeIfRequired(Me, Sub()
                                             Station.RemoveSpot(tmpItm)
                                         End Sub)
                Next
            Else
                InvokeIfRequired(Me, Sub()
                                         Station.RemoveSpots(spots)
                                     End Sub)
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

#End Region

#Region "SpotStation Delegate"

    Delegate Sub SpotStation(ByRef ps As PacketSpot)

    ''' <summary>
    ''' ps is boxed into BeginInvoke's argument array, so the ByRef has no effect back at the
    ''' caller.
    ''' </summary>
    Friend Sub SpotStationInvoke(ByRef ps As PacketSpot)
        Dim callback As SpotStation

        If IsReadyToProcessInvokeCalls Then
            callback = New SpotStation(AddressOf DoSpotStation)
            Me.BeginInvoke(callback, ps)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Adds the spot from its spotter, frequency, call and comment, with 0 as the last AddSpot
    ''' argument.
    ''' </summary>
    Private Sub DoSpotStation(ByRef ps As PacketSpot)
        AddSpot(ps.Spotter, ps.Freq, ps.CallSign, ps.Comment, 0)
    End Sub

#Region "Raise WWV Delegate"

    Delegate Sub WWVArrived(ByVal aStr As String)

    ''' <summary>
    ''' Queues Station.RaiseWWVArrived with the received text onto the UI thread.
    ''' </summary>
    Friend Sub RaiseWWVArrivedInvoke(ByVal aStr As String)
        Dim callback As WWVArrived

        If IsReadyToProcessInvokeCalls Then
            callback = New WWVArrived(AddressOf RaiseWWVArr)
            Me.BeginInvoke(callback, aStr)
        End If
    End Sub

    Private Sub RaiseWWVArr(ByVal aStr As String)
        Station.RaiseWWVArrived(aStr)
    End Sub
#End Region

#Region "Serial Interface Delegates"

    Delegate Sub HandleSerial(ByVal arr() As Byte)

    ''' <summary>
    ''' Messages are queued only when RadioNr is 1 or less; otherwise they are dropped.
    ''' HandleSerialMessage then checks for shutdown again before passing the bytes to CW.CWPort.
    ''' </summary>
    Friend Sub HandleMessage(ByVal arr() As Byte)
        Dim callback As HandleSerial

        If IsReadyToProcessInvokeCalls Then
            callback = New HandleSerial(AddressOf HandleSerialMessage)
            If RadioNr <= 1 Then
                Me.BeginInvoke(callback, arr)
            End If

        End If
    End Sub

    Private Sub HandleSerialMessage(ByVal arr() As Byte)
        If IsShuttingDown Then Exit Sub
        CW.CWPort.HandleMessage(arr)
    End Sub

#End Region

    Delegate Sub WSJTData(ByVal arr() As Byte)

    Friend Sub WSJTHandleData(ByVal arr() As Byte)
        Dim callback As WSJTData

        If IsReadyToProcessInvokeCalls Then
            callback = New WSJTData(AddressOf WSJTHandleDataMessage)
            Me.BeginInvoke(callback, arr)
        End If
    End Sub

    ''' <summary>
    ''' In SO2R mode, RadioNr 1 feeds WSJTCode1 and RadioNr 2 feeds WSJTCode2, and other values drop
    ''' the data. Outside SO2R, everything goes to WSJTCode1. A decoder that has not been created is
    ''' skipped.
    ''' </summary>
    Private Sub WSJTHandleDataMessage(ByVal arr() As Byte)
        If IsShuttingDown Then Exit Sub
        If IsSO2R Then
            If RadioNr = 1 Then
                If DigitalMMTYIo.WSJTCode1 IsNot Nothing Then
                    DigitalMMTYIo.WSJTCode1.processMsg(arr)
                End If
            ElseIf RadioNr = 2 Then
                If DigitalMMTYIo.WSJTCode2 IsNot Nothing Then
                    DigitalMMTYIo.WSJTCode2.processMsg(arr)
                End If
            End If
        Else
            If DigitalMMTYIo.WSJTCode1 IsNot Nothing Then
                DigitalMMTYIo.WSJTCode1.processMsg(arr)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only the radio 1 window adds packet spots, so a spot is not added once for each window. It
    ''' hands them to PacketManager through InvokeIfRequired.
    ''' </summary>
    Private Sub stn_AddPacketSpot(ByVal spots As IEnumerable(Of PacketSpot)) Handles stn.AddPacketSpot
        If RadioNr = 1 AndAlso IsReadyToProcessInvokeCalls Then
            InvokeIfRequired(Me, Sub() AddPS(spots))
        End If
    End Sub

    Private Sub AddPS(ByVal spots As IEnumerable(Of PacketSpot))
        PacketManager.Add(spots)
    End Sub

#Region "Create Station Delegate"

    Delegate Sub CreateStationSub(ByVal anIPAddress As String, ByVal aNetBiosName As String)

    ''' <summary>
    ''' Also requires form load to be complete. From a background thread it blocks with Invoke until
    ''' the station has been created and registered.
    ''' </summary>
    Friend Sub CreateStationInvoke(ByVal anIPAddress As String, ByVal aNetBiosName As String)
        Dim callback As CreateStationSub

        If IsReadyToProcessInvokeCalls AndAlso IsFormloadComplete Then
            If Me.InvokeRequired Then
                callback = New CreateStationSub(AddressOf CreateStation)
                Invoke(callback, anIPAddress, aNetBiosName)
            Else
                CreateStation(anIPAddress, aNetBiosName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' MultiOpMgr.CreateStation can return Nothing, in which case nothing is added to the manager.
    ''' </summary>
    Private Sub CreateStation(ByVal anIPAddress As String, ByVal aNetBiosName As String)
        Dim aStation As MultiStation = MultiOpMgr.CreateStation(anIPAddress, aNetBiosName, False)
        If aStation IsNot Nothing Then
            MultiOpMgr.Add(aStation)
        End If
    End Sub
#End Region
End Class


End Namespace
