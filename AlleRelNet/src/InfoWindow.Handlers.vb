Namespace AlleRel.Net
''' <summary>
''' The Info window's start (the station's events, the view options saved last time, the lines
''' for bearing, sunrise, WWV and spot text), its layout and the timers and controls that refresh
''' the rates and band changes.
''' </summary>
Partial Friend Class InfoWindow

    Private WithEvents stn As StationClass

    ''' <summary>The skin's colours the window's pieces use by their short names.</summary>
    Private ReadOnly Property FormBackColor As Color
        Get
            Return AppStyles.FormBackColor
        End Get
    End Property

    Private ReadOnly Property MultBackColor As Color
        Get
            Return AppStyles.MultBackColor
        End Get
    End Property

    Private ReadOnly Property MultiMultBackColor As Color
        Get
            Return AppStyles.MultiMultBackColor
        End Get
    End Property

    Private ReadOnly Property InfoColor As Color
        Get
            Return AppStyles.InfoColor
        End Get
    End Property

    Private ReadOnly Property MultColor As Color
        Get
            Return AppStyles.MultColor
        End Get
    End Property

    Public Sub New()
        dict = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        InitializeComponent()
    End Sub

#Region "Load and layout"

    Private Sub InfoWindow_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            AppStyler = AppStyles
            stn = Station
            AddHandler stn.ContactDeleted, AddressOf stn_ContactDeleted
            AddHandler stn.ContactLogged, AddressOf stn_ContactLogged
            AddHandler stn.ContestStartChange, AddressOf stn_ContestStartChange
            AddHandler stn.ContestChanged, AddressOf stn_ContestChanged
            AddHandler stn.GMTTimer, AddressOf stn_GMTTimer
            AddHandler stn.InfoWindowStatusText, AddressOf stn_InfoWindowStatusText
            AddHandler stn.MessageArrived, AddressOf stn_MessageArrived
            AddHandler stn.NetworkStatus, AddressOf stn_NetworkStatus
            AddHandler stn.Run1Run2Changed, AddressOf stn_Run1Run2Changed
            AddHandler stn.SelectedContestNr, AddressOf stn_SelectedContestNR
            AddHandler stn.ShowRatesFromLog, AddressOf stn_ShowRatesFromLog
            AddHandler stn.ForceInfoWinUpdate, AddressOf stn_ForceInfoWinUpdate
            AddHandler stn.SpotAtFrequency, AddressOf stn_SpotAtFrequency
            AddHandler stn.SpotSelected, AddressOf stn_SpotSelected
            AddHandler stn.WindowFocusSwapped, AddressOf stn_WindowFocusSwapped
            AddHandler stn.WWVArrived, AddressOf stn_WWVArrived
            BearingCtl = NewInfoLine("BearingInfo")
            SunriseCtl = NewInfoLine("SunriseInfo")
            WWVCtl = NewInfoLine("WWVInfo")
            MinutesOnBandCtl = NewInfoLine("MinutesOnBand")
            PacketMessageCtl = NewInfoLine("CallframeSpot")
            RestoreFormPosition(Me)
            RestoreFormSize(Me)
            mnu_ViewCallframeSpot.Checked = ReadOption("CallframeSpotVisible", True)
            mnu_ViewCountryInfo.Checked = ReadOption("CountryInfoVisible", True)
            mnu_ViewMessages.Checked = ReadOption("MessagesVisible", True)
            mnu_ViewWWVMessages.Checked = ReadOption("WWVMessagesVisible", True)
            mnu_ViewSunriseSunset.Checked = ReadOption("SunriseSunsetVisible", True)
            mnu_ViewGoals.Checked = ReadOption("GoalsVisible", True)
            mnu_ViewQSOTimers.Checked = ReadOption("QSOTimersVisible", True)
            mnu_ViewNetworkedRate.Checked = ReadOption("ViewNetworkedRate", False)
            mnu_ViewBandRate.Checked = ReadOption("ViewBandRate", False)
            mnu_contacts.Checked = ReadOption("ShowQSOPoints", True)
            mnu_points.Checked = Not mnu_contacts.Checked
            SetRateChartToolTip()
            SetTimerCheckMark(CShort(Val(GetCYRETECSetting("QsoTimerOption", "3"))))
            SetCheckMark(CShort(Val(GetCYRETECSetting("GraphAverage", "60"))))
            FontSizer.Value = Math.Max(FontSizer.Minimum, Math.Min(FontSizer.Maximum, AppStyles.GetFontSizeAdjustment(Name)))
            FontSizer2.Value = Math.Max(FontSizer2.Minimum, Math.Min(FontSizer2.Maximum, AppStyles.GetFontSizeAdjustment(Name & "2")))
            FontSizer.Visible = IsShowFontSizers
            FontSizer2.Visible = IsShowFontSizers
            BackColor = AppStyles.FormBackColor
            ForeColor = AppStyles.FormForeColor
            IsFormLoaded = True
            stn_ContestChanged(Station.CurrentContest, False)
            HideShowControls()
            Timer1.Start()
            Timer2.Enabled = True
        Catch ex As Exception
            HandleError(ex, "")
        End Try
    End Sub

    Private Shared Function ReadOption(ByVal key As String, ByVal defaultValue As Boolean) As Boolean
        Return UCase(GetCYRETECSetting(key, CStr(defaultValue))) = "TRUE"
    End Function

    Private Function NewInfoLine(ByVal lineName As String) As Label
        Dim l As New Label With {.Name = lineName, .AutoSize = False, .Height = 16, .Left = WindowWidthBufferVal,
                                 .Width = Math.Max(100, ClientSize.Width - 2 * WindowWidthBufferVal), .ContextMenuStrip = ViewMenuStrip,
                                 .Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right}
        Controls.Add(l)
        Return l
    End Function

    Private Sub InfoWindow_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            Timer1.Stop()
            Timer2.Enabled = False
            SaveFormPosition(Me)
            SaveFormSize(Me)
            If stn IsNot Nothing Then
                RemoveHandler stn.ContactDeleted, AddressOf stn_ContactDeleted
                RemoveHandler stn.ContactLogged, AddressOf stn_ContactLogged
                RemoveHandler stn.ContestStartChange, AddressOf stn_ContestStartChange
                RemoveHandler stn.ContestChanged, AddressOf stn_ContestChanged
                RemoveHandler stn.GMTTimer, AddressOf stn_GMTTimer
                RemoveHandler stn.InfoWindowStatusText, AddressOf stn_InfoWindowStatusText
                RemoveHandler stn.MessageArrived, AddressOf stn_MessageArrived
                RemoveHandler stn.NetworkStatus, AddressOf stn_NetworkStatus
                RemoveHandler stn.Run1Run2Changed, AddressOf stn_Run1Run2Changed
                RemoveHandler stn.SelectedContestNr, AddressOf stn_SelectedContestNR
                RemoveHandler stn.ShowRatesFromLog, AddressOf stn_ShowRatesFromLog
                RemoveHandler stn.ForceInfoWinUpdate, AddressOf stn_ForceInfoWinUpdate
                RemoveHandler stn.SpotAtFrequency, AddressOf stn_SpotAtFrequency
                RemoveHandler stn.SpotSelected, AddressOf stn_SpotSelected
                RemoveHandler stn.WindowFocusSwapped, AddressOf stn_WindowFocusSwapped
                RemoveHandler stn.WWVArrived, AddressOf stn_WWVArrived
            End If
        Catch ex As Exception
            HandleError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Shows the parts the View menu has on and stacks the text lines below the status line;
    ''' NextTop is where the window's contents end.
    ''' </summary>
    Private Sub HideShowControls()
        If Not IsFormLoaded Then Exit Sub
        SaveCYRETECSetting("SunriseSunsetVisible", mnu_ViewSunriseSunset.Checked)
        SaveCYRETECSetting("GoalsVisible", mnu_ViewGoals.Checked)
        SaveCYRETECSetting("QSOTimersVisible", mnu_ViewQSOTimers.Checked)
        GoalChart.Visible = mnu_ViewGoals.Checked
        GoalLabel.Visible = mnu_ViewGoals.Checked
        RateGoalLabel.Visible = mnu_ViewGoals.Checked
        RateGoalValue.Visible = mnu_ViewGoals.Checked
        NextIntervalGoal.Visible = mnu_ViewGoals.Checked
        LastQSOTimeFrame.Visible = mnu_ViewQSOTimers.Checked
        NextTop = CShort(Status.Bottom + 2)
        Dim lines As Control() = {PacketMessageCtl, BearingCtl, SunriseCtl, WWVCtl, MinutesOnBandCtl}
        Dim shown As Boolean() = {mnu_ViewCallframeSpot.Checked, mnu_ViewCountryInfo.Checked, mnu_ViewSunriseSunset.Checked,
                                  mnu_ViewWWVMessages.Checked, Len(MinutesOnBandCtl.Text) > 0}
        For i As Integer = 0 To lines.Length - 1
            lines(i).Visible = shown(i)
            If shown(i) Then
                lines(i).Top = NextTop
                NextTop = CShort(lines(i).Bottom + 1)
            End If
        Next
        MsgTextBox.Visible = mnu_ViewMessages.Checked
        If MsgTextBox.Visible Then
            MsgTextBox.Top = NextTop
            NextTop = CShort(MsgTextBox.Bottom + 2)
        End If
    End Sub

    ''' <summary>
    ''' Which QSO timer the timer box shows: 0-2 off-time count down, up, cumulative; 3 all radios
    ''' of all stations; 4 this station; 5 the left radio; 6 the right one.
    ''' </summary>
    Private Sub SetTimerCheckMark(ByVal OptionVal As Short)
        If OptionVal < 0 OrElse OptionVal > 6 Then OptionVal = 3
        QsoTimerOption = OptionVal
        Dim items As ToolStripMenuItem() = {OffTimeCountDown, OffTimeCountUp, OffTimeCumulative, QsoTimerAllRadioAllStation,
                                            QsoTimerThisStation, QsoTimerLeftRadio, QsoTimerRightRadio}
        For i As Integer = 0 To items.Length - 1
            items(i).Checked = (i = OptionVal)
        Next
        LastQSOTimeFrame.Text = items(OptionVal).Text
        SaveCYRETECSetting("QsoTimerOption", OptionVal)
        IsUpdateNextSecond = True
    End Sub

    Private Sub SetRateChartToolTip()
        ToolTip1.SetToolTip(RateChart, If(mnu_points.Checked, "Points", "QSOs") & " in the last 10 and 100 QSOs, the last 60 minutes and this clock hour")
    End Sub

    Private Sub UpdateCaption()
        Dim caption As String = "Info - " & Station.CurrentContest.DisplayName
        If Text <> caption Then Text = caption
    End Sub

    ''' <summary>Shows the beam heading and sunrise/sunset of the spot or call in the entry window.</summary>
    Private Sub SetBeverageDirection(ByVal RadioNr As Integer, ByVal ps As PacketSpot)
        If ps Is Nothing OrElse BearingCtl Is Nothing OrElse Len(ps.CallSign) = 0 Then Exit Sub
        BearingCtl.Text = "Radio " & RadioNr & ": " & ps.CallSign & "  " & If(ps.Country Is Nothing, "", ps.Country.BearingDescription(ps.CallSign, False)) &
                          "  Beam " & ps.Beam & Chr(176)
        SunriseCtl.Text = ps.Sun
        If Len(ps.Comment) > 0 Then PacketMessageCtl.Text = ps.CallSign & " " & Format(ps.Freq, "0.0") & " " & ps.Comment
    End Sub

#End Region

#Region "Timer, control and menu events"

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Try
            UpdateRates(False)
            UpdateGoalGraph(GMTNow(), IsUpdateNextSecond)
            IsUpdateNextSecond = False
        Catch ex As Exception
            HandleError(ex, "")
        End Try
    End Sub

    ''' <summary>One refresh shortly after a contact is logged.</summary>
    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer2.Tick
        Timer2.Enabled = False
        Try
            UpdateRates(True)
            IsUpdate2NextSecond = False
        Catch ex As Exception
            HandleError(ex, "")
        End Try
    End Sub

    Private Sub BandChanges_TextChanged(sender As Object, e As EventArgs) Handles BandChanges.TextChanged
        SetBandChangesColor(CShort(Val(BandChanges.Text)))
    End Sub

    Private Sub FontSizer_ValueChanged(sender As Object, e As EventArgs) Handles FontSizer.ValueChanged
        If Not IsFormLoaded Then Exit Sub
        AppStyles.SetAdjustedFont(Name, CInt(FontSizer.Value))
        Dim f As Font = AppStyles.AdjustedFont(Name, AppStyles.SmallFont)
        For Each c As Control In {BearingCtl, SunriseCtl, WWVCtl, MinutesOnBandCtl, PacketMessageCtl, Status}
            c.Font = f
            c.Height = f.Height + 2
        Next
        HideShowControls()
        SetFocusMain()
    End Sub

    Private Sub FontSizer2_ValueChanged(sender As Object, e As EventArgs) Handles FontSizer2.ValueChanged
        If Not IsFormLoaded Then Exit Sub
        AppStyles.SetAdjustedFont(Name & "2", CInt(FontSizer2.Value))
        MsgTextBox.Font = AppStyles.AdjustedFont(Name & "2", AppStyles.SmallFont2)
        SetFocusMain()
    End Sub

    Private Sub ViewMenuStrip_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ViewMenuStrip.Opening
        mnu_ViewNetworkedRate.Enabled = IsMultiUser
        mnu_ViewGoals.Enabled = True
        GoalsChart20Min.Enabled = mnu_ViewGoals.Checked
        GoalsChart30Min.Enabled = mnu_ViewGoals.Checked
        GoalsChart60min.Enabled = mnu_ViewGoals.Checked
        mnu_ClearMessage.Enabled = MsgTextBox.TextLength > 0
    End Sub

#End Region

End Class
End Namespace
