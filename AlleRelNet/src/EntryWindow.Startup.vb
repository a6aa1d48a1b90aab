Namespace AlleRel.Net
Partial Public Class EntryWindow
    Inherits CYRETECBaseForm

#Region "Start: windows and networked computers"

    ''' <summary>
    ''' Windows that the program reopens at start when they were open at the last close (their
    ''' "IsOpen" flag, by type name); the bandmaps go by radio, as "GraphicalBandmap 1" and "2".
    ''' </summary>
    Private Shared ReadOnly ReopenedWindowNames As String() = {"Log", "InfoWindow", "TelnetClient", "SuperCheckPartial", "AvailableMultsAndQs", "NetworkStatus"}

    ''' <summary>
    ''' The windows that belong to the radios, made while the main window loads: the rotor windows
    ''' (one per slot of RotorFormManager, shown when an antenna names its rotor) and the bandmaps
    ''' that were open at the last close.
    ''' </summary>
    Private Sub LoadWindows()
        Try
            ReDim RotorFormInstance(20)
            For i As Integer = 0 To 20
                RotorFormInstance(i) = New RotorForm
            Next
            ' The radios are set up (ports opened, or manual mode) before the bandmaps that show them;
            ' this window's timers poll them.
            Station.leftRadio.RadioTimer = Radio1Timer
            Station.rightRadio.RadioTimer = Radio2Timer
            SetUpRadiosAndBandmaps()
            For radio As Integer = 1 To 2
                If IsWindowOpen("GraphicalBandmap " & radio) Then OpenBandmap(radio)
            Next
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the bandmap of a radio, making it first when there is none.
    ''' </summary>
    Friend Sub OpenBandmap(ByVal radio As Integer)
        Dim map As GraphicalBandmap = If(radio = 1, LeftBandMap, RightBandmap)
        If map Is Nothing OrElse map.IsDisposed Then
            map = New GraphicalBandmap
            map.InitRadio(Station.RadioFor(radio))
            If radio = 1 Then LeftBandMap = map Else RightBandmap = map
        End If
        map.Show()
        map.InitWindow()
    End Sub

    ''' <summary>
    ''' Runs on the first clock tick after the main window is shown: the other windows open at the
    ''' last close open again (Network Status only while networked).
    ''' </summary>
    Private Sub OpenWindows()
        Try
            If IsWindowOpen("Log") Then Log.GetInstance().Show()
            If IsWindowOpen("InfoWindow") Then ShowAWindow(Of InfoWindow)(Nothing, False)
            If IsWindowOpen("TelnetClient") Then ShowAWindow(Of TelnetClient)(Nothing, False)
            If IsWindowOpen("SuperCheckPartial") Then ShowAWindow(Of SuperCheckPartial)(Nothing, False)
            If IsWindowOpen("AvailableMultsAndQs") Then ShowAWindow(Of AvailableMultsAndQs)("1", False)
            If IsMultiUser AndAlso IsWindowOpen("NetworkStatus") Then ShowAWindow(Of NetworkStatus)(Nothing, False)
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Notes which of the reopened windows are open now (hidden ones included, the closing has
    ''' hidden them all), so the next start opens the same ones.
    ''' </summary>
    Private Sub SaveWindowStatesOnClosing()
        Try
            Dim openForms As List(Of Form) = My.Application.OpenForms.Cast(Of Form)().ToList()
            For Each name As String In ReopenedWindowNames
                SaveIsWindowOpen(openForms.Any(Function(f) f.GetType().Name = name), name)
            Next
            For radio As Integer = 1 To 2
                Dim map As GraphicalBandmap = If(radio = 1, LeftBandMap, RightBandmap)
                SaveIsWindowOpen(map IsNot Nothing AndAlso Not map.IsDisposed AndAlso openForms.Contains(map), "GraphicalBandmap " & radio)
            Next
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Networked-computer mode as the settings have it at start ("MultiOp Mode").
    ''' </summary>
    Private Sub SetUpMultiOp()
        Try
            StartStopMultiUserMode()
            mnu_ToolsLogQsAtAllStations.Checked = IsLogQsAtAllStations
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Brings networking in line with IsMultiUser: on, the networked-computer manager is made and
    ''' connects (discovery on UDP, a TCP link to each station); off, it tells the others and closes.
    ''' Called by name from other threads (GenericInvoker), so it stays Public with no arguments.
    ''' </summary>
    Public Sub StartStopMultiUserMode()
        Try
            If IsMultiUser Then
                If MultiOpMgr Is Nothing Then
                    MultiOpMgr = New MultiOpManager
                    MultiOpMgr.Connect()
                End If
            ElseIf MultiOpMgr IsNot Nothing Then
                MultiOpMgr.CloseAll()
                MultiOpMgr = Nothing
            End If
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

#End Region

#Region "Log a contact"

    ''' <summary>
    ''' Logs the contact of this window: time, frequency, mode, radio and contest from the radio,
    ''' the operator, run or S&amp;P, and the serial number reserved for it (the next one when none
    ''' is). Unless forced, a contact that the contest rules reject is not logged and the status bar
    ''' says why. The row goes to the DXLog table (Contact.LogContact: score, transaction log, log
    ''' window), then out to the broadcast port and the networked computers, and the window is
    ''' wiped for the next contact. Qth, when given, is the own location of this contact (rover or
    ''' county line); Validated1stQso marks a further contact of one multi-entry exchange, which
    ''' gets its own Id and timestamp and keeps the first one's serial number unless county line
    ''' mode increments it. A contact not logged sets IsMacroLoggingError, which the log-then-pop
    ''' macros check; PerformClearRxCk clears the digital receive window after logging.
    ''' </summary>
    Private Sub LogContact2(ByVal force As Boolean, ByVal PerformClearRxCk As Boolean, ByVal Qth As String, ByVal Validated1stQso As Boolean)
        Try
            If Not Validated1stQso OrElse Len(ct.CallSign) = 0 Then ct.CallSign = UCase(Trim(CallSign.Text))
            If Len(ct.CallSign) = 0 Then
                IsMacroLoggingError = True
                Exit Sub
            End If

            ct.UpdateContactInfoOn(MyRadio())
            If Len(Qth) > 0 Then ct.RoverLocation = Qth
            ct.Op = CurrentOperator
            ct.IsRunQSO = If(RunBox.Checked, 1S, 0S)
            ct.RadioInterfaced = If(MyRadio().IsNoRadio, 0S, 1S)

            If Validated1stQso Then
                ct.SetIdProperty(Guid.NewGuid())
                If ct.Timestamp <= LastContactLogged(RadioNr).Timestamp Then ct.Timestamp = LastContactLogged(RadioNr).Timestamp.AddSeconds(1)
            End If

            If Validated1stQso AndAlso Not CountyGridLineIncrSerNum Then
                ct.SentNR = LastContactLogged(RadioNr).SentNR
            Else
                If ReservedQSONumber(RadioNr) = 0 Then
                    ' Networked, the counts (with the numbers the other stations reserved) come from them.
                    If Not IsMultiUserAndMultiOpMgr() Then GetQSONrsByBand(False)
                    SetReservedQsoNumber(RadioNr)
                End If
                ct.SentNR = ReservedQSONumber(RadioNr)
            End If

            If Not force Then
                Dim ruleError As String = Station.CurrentContest.QsoErrorString(ct)
                If Len(ruleError) > 0 Then
                    ShowStatus(ct.CallSign & Me("WASNOTLOGGED") & " " & ruleError, True, True, RadioNr, False)
                    IsMacroLoggingError = True
                    Exit Sub
                End If
            End If
            If Len(ct.ErrorCheckData) > 0 Then
                MsgBox("This contact cannot be logged because the " & ct.ErrorCheckData & " field contains an error. ", MsgBoxStyle.Critical, "Contact Data Error")
                IsMacroLoggingError = True
                Exit Sub
            End If

            ' The call's continent, and its zone where none was entered, as the digital logging and
            ' the rescore store them.
            ct.Continent = ct.Country.Continent
            If ct.ZN = 0 Then ct.ZN = ct.ZoneForCurrentContest
            ct.LogContact()

            ct.BroadcastContactIfEnabled()
            If IsMultiUser AndAlso MultiOpMgr IsNot Nothing AndAlso Not CWIFMain.IsShuttingDown AndAlso IsLogQsAtAllStations Then
                MultiOpMgr.SendQSO(ct)
            End If
            PacketManager.StationWorked(ct)
            ' Config > Automatically Spot New S&P QSOs: an S&P contact goes to the cluster.
            If IsSpotAllNonRunQSOsActive AndAlso Not RunBox.Checked AndAlso Not ct.IsDupe Then
                ManualPacketCmds("DX " & Format(ct.Freq, "0.0") & " " & ct.CallSign & " " & ExpandSpotComment(If(SpotComment, ""), ct))
            End If
            Dim loggedCall As String = ct.CallSign
            DeleteCallFromCallstack(loggedCall)

            LastContactLogged(RadioNr).CopyFrom(ct)
            LogRecentContactTime = GMTNow()
            ReservedQSONumber(RadioNr) = 0
            IsExchangeAlreadySent = False
            IsTUAlreadySent = False

            If Not IsNotObject(Score) Then
                ToolStripStatusLabel2.Text = Score.ScoreBreakdown()
                ToolStripStatusLabel3.Text = Score.ScoreString & ""
                ' The new score goes out to the score broadcast port when that is on.
                If N1MMIF.IsBroadcastScoreUDP Then N1MMIF.BroadcastScoreIfEnabled(Score.XMLDescription)
            End If
            If PerformClearRxCk AndAlso IsDigital() Then DigitalLoggerIf.DIO_ClearRX(RadioNr)

            ' The next contact starts empty, with an Id of its own.
            ct.CopyFrom(New Contact)
            mnu_EditWipe_Click(mnu_EditWipe, New EventArgs)
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

#End Region

End Class
End Namespace
