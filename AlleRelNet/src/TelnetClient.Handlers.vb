Imports System.Collections.Concurrent
Imports System.Threading

Namespace AlleRel.Net
''' <summary>
''' The telnet window's controls: the cluster lists (favourites in the NODE lookup list, the live
''' list read from the "Cluster Live List URL" setting), logon and keep-alive, the command line and
''' buttons (PACKET lookup list), and the spotting filter's bands, modes and filters, each saved as
''' the setting the rest of the program reads.
''' </summary>
Partial Class TelnetClient

    ''' <summary>The band (as BandFor names it) of each mnu_BandN check box, N = 1 to 28.</summary>
    Private Shared ReadOnly TelnetBands As Single() = {0, 1.8!, 3.5!, 5, 7, 10, 14, 18, 21, 24, 28, 50, 70, 144, 222, 420, 902, 1240, 2300,
        3300, 5650, 10000, 24000, 47000, 76000, 122250, 134000, 241000, 400000000}

    Private CommandHistory As New List(Of String)
    Private CommandHistoryIndex As Integer

    Public Sub New()
        receivedMessageQueue = New ConcurrentQueue(Of String)
        lazyDataProcessingThread = New Lazy(Of Thread)(AddressOf CreateDataProcessingThread)
        syncLockObjectAppendText = New Object
        MessagesToDisplay = New System.Text.StringBuilder
        dict = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        reconnectTimerIntervalWhenSuccessInMs = 540000
        reconnectTimerIntervalWhenRetryingInMs = 60000
        autoLoginTimerIntervalInMs = 1000
        InitializeComponent()
    End Sub

#Region "Load and close"

    Private Sub TelnetClient_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            CachedHandle = Handle
            AppStyler = AppStyles
            RestoreFormPosition(Me)
            RestoreFormSize(Me)
            If SpottingFilter Is Nothing Then
                SpottingFilter = New SpotFilter
                SpottingFilter.init()
            End If
            BtnCollection = New CommandButtonCollection(Me)
            KeepScrollingTimer = New System.Windows.Forms.Timer With {.Interval = 15000}
            ' The label shows only while the mouse pauses the scrolling.
            ScrollingStatus.Visible = False
            AutoLogonTimer.Interval = autoLoginTimerIntervalInMs
            TelnetTabs.DrawMode = TabDrawMode.OwnerDrawFixed
            LoadSettingsIntoControls()
            LoadStoredClusterSelection()
            RefreshButtons()
            If AppStyles IsNot Nothing Then
                FontSizer.Value = Math.Max(FontSizer.Minimum, Math.Min(FontSizer.Maximum, AppStyles.GetFontSizeAdjustment(Name)))
                AppStyler_ColorsChanged()
            End If
            IsFormLoaded = True
            IsLoaded = True
            If Len(TelnetHostSelection) > 0 Then ConnectTelnet()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub TelnetClient_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            IsClosing = True
            SaveFormPosition(Me)
            SaveFormSize(Me)
            StopTelnet()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>Shows the controls as the saved settings and the spotting filter have them.</summary>
    Private Sub LoadSettingsIntoControls()
        IsLoaded = False
        DoNotSaveBandUpdates = True
        With SpottingFilter
            ShowCW.Checked = .IsCWMode
            ShowPhone.Checked = .IsPhoneMode
            ShowRTTY.Checked = .IsRTTYMode
            ShowDigi.Checked = .IsDigiMode
            ShowContestMode.Checked = .IsContestModesOnly
            MyContinentOnlyCheckBox.Checked = .IsMyContinentOnly
            MyCountryOnlyCheckBox.Checked = .IsMyCountryOnly
            CallAreaListOnlyCheckBox.Checked = .IsCallAreaListOnly
            ListOfCalls.Text = .CallAreaList
            KillBadSpotsCheckBox.Checked = .IsBlacklistSpots
            KillBadSpottersCheckBox.Checked = .IsBlacklistSpotters
            ShowBCNSpots.Checked = .ShowBeaconSpots
            .ShowOnlyCHSpots = UCase(GetCYRETECSetting("ShowOnlyCHSpots", "False")) = "TRUE"
            ShowOnlyCHSpots.Checked = .ShowOnlyCHSpots
            For i As Integer = 1 To 28
                BandCheckBox(i).Checked = .AllowedBands.Contains(TelnetBands(i))
            Next
        End With
        If Station IsNot Nothing AndAlso Station.MyCountry IsNot Nothing Then
            MyContinentOnlyCheckBox.Text = Station.MyCountry.Continent & " only"
            MyCountryOnlyCheckBox.Text = Station.MyCountry.CountryPrefix & " only"
            ClusterLiveContinentFilterCheckBox.Text = Station.MyCountry.Continent & " Only"
        End If
        RandomizeCheckBox.Checked = IsRandomizeSpots
        BustedSpotsCheckbox.Checked = IsRemoveBustedSpots
        StringDistanceTwoCheckbox.Checked = IsStringDistanceTwo
        SaveSpotsToDatabase.Checked = IsSaveSpotsToDatabase
        SpotCallsLocallyCheckBox.Checked = IsSpotAllCallsLocally
        ShowNowWorkableSpotsCheckBox.Checked = IsShowNonWorkableSpots
        QsoPartySpecialCalls.Checked = IsQsoPartySpecialCalls
        AutoLogonCheckBox.Checked = IsTelnetAutoLogon
        DXSpider.Checked = IsDXSpider
        PacketTimeoutTextbox.Text = CStr(MaxSpotAge)
        chkPreferredSpotters.Checked = UCase(GetCYRETECSetting(PreferredSpottersEnabledKeyName, "False")) = "TRUE"
        txtPreferredSpotters.Text = Replace(GetCYRETECSetting(PreferredSpottersCommaSeparatedListKeyName, ""), ",", " ")
        LogonCallsign = GetCYRETECSetting("Telnet Logon Call", If(Station IsNot Nothing, Station.MyCall, ""))
        LogonCall.Text = LogonCallsign
        IsShowTelnetButtons = UCase(GetCYRETECSetting("Show Telnet Buttons", "True")) = "TRUE"
        ShowTelnetButtonsCheckBox.Checked = IsShowTelnetButtons
        TelnetButtonsTLP.Visible = IsShowTelnetButtons
        ClusterKeepAlive.Value = Math.Max(ClusterKeepAlive.Minimum, Math.Min(ClusterKeepAlive.Maximum, CDec(Val(GetCYRETECSetting("Cluster Keep Alive", "9")))))
        StayAliveTimer.Interval = CInt(Math.Max(1, ClusterKeepAlive.Value) * 60000)
        SpotComment = GetCYRETECSetting("Spot Comment", "")
        SelfSpotComment = GetCYRETECSetting("Self Spot Comment", "")
        Text1.Text = SpotComment
        SelfComment.Text = SelfSpotComment
        Check1.Checked = InStr(SpotComment, "{EXCH}") > 0
        Check2.Checked = InStr(SpotComment, "{GRID}") > 0
        Check3.Checked = InStr(SpotComment, "{MISC}") > 0
        Check4.Checked = InStr(SpotComment, "{MODE}") > 0
        Check5.Checked = InStr(SpotComment, "{SECT}") > 0
        Check6.Checked = InStr(SpotComment, "{ZONE}") > 0
        ClusterLiveEnableCheckBox.Checked = IsAllowUserDataCollection
        IsClusterLiveContinentFilter = UCase(GetCYRETECSetting("Cluster Live Continent Filter", "False")) = "TRUE"
        ClusterLiveContinentFilterCheckBox.Checked = IsClusterLiveContinentFilter
        ClusterLiveComboBox.Enabled = ClusterLiveEnableCheckBox.Checked
        CountBlacklists()
        DoNotSaveBandUpdates = False
        IsLoaded = True
    End Sub

    ''' <summary>
    ''' Saves a setting of this window that has no default in the settings table (so
    ''' SaveCYRETECSetting refuses it) where GetCYRETECSetting reads such keys.
    ''' </summary>
    Private Shared Sub SaveTelnetSetting(ByVal item As String, ByVal value As Object)
        SharedCode.WritePrivateProfileString("Configurer", item, CStr(value), INIFileName)
    End Sub

    Private Function BandCheckBox(ByVal index As Integer) As CheckBox
        Return CType(Controls.Find("mnu_Band" & index, True).FirstOrDefault, CheckBox)
    End Function

    Private Sub CountBlacklists()
        KillBadSpotsCheckBox.Text = "Filter (" & LookupCount("BADSPOTS") & ")"
        KillBadSpottersCheckBox.Text = "Filter (" & LookupCount("BADSPOTTR") & ")"
    End Sub

    Private Shared Function LookupCount(ByVal aType As String) As Integer
        Dim n As Integer = 0
        Try
            Using r = AdminDb.LookupTable.SelectByType(aType, "", "")
                While r.Read
                    n += 1
                End While
            End Using
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
        Return n
    End Function

#End Region

#Region "Members other windows call"

    Friend Sub ShowTelnetFiltersTab()
        WindowState = FormWindowState.Normal
        TelnetTabs.SelectedTab = FiltersTab
        Activate()
    End Sub

    Friend Sub ShowTelnetBandsModesTab()
        WindowState = FormWindowState.Normal
        TelnetTabs.SelectedTab = BandsModes
        Activate()
    End Sub

    Friend Sub FocusPacketEntry()
        Activate()
        PacketEntry.Focus()
    End Sub

    Friend Sub SetPacketTimeout()
        PacketTimeoutTextbox.Text = CStr(MaxSpotAge)
    End Sub

    ''' <summary>
    ''' Rebuilds the command buttons from the PACKET lookup list (abbreviation = caption, key =
    ''' the command sent).
    ''' </summary>
    Friend Sub RefreshButtons()
        Try
            TelnetButtonsTLP.SuspendLayout()
            For Each b As Control In TelnetButtonsTLP.Controls.Cast(Of Control).ToList
                TelnetButtonsTLP.Controls.Remove(b)
                b.Dispose()
            Next
            BtnCollection = New CommandButtonCollection(Me)
            Using r = AdminDb.LookupTable.SelectByType("PACKET", "AutoNR", "")
                While r.Read AndAlso TelnetButtonsTLP.Controls.Count < TelnetButtonsTLP.ColumnCount * TelnetButtonsTLP.RowCount
                    Dim b As New Button
                    b.Text = CStr(NullsOk(r("abbreviation")))
                    b.Tag = CStr(NullsOk(r("key")))
                    b.Dock = DockStyle.Fill
                    ' Under Mono the whole cell: Mono draws no text on a button lower than its font's
                    ' line and border need (Windows clips the text), and a two-row cell is just enough.
                    b.Margin = New Padding(If(Type.GetType("Mono.Runtime") Is Nothing, 1, 0))
                    ToolTip1.SetToolTip(b, CStr(b.Tag))
                    AddHandler b.Click, AddressOf TelnetButton_Click
                    BtnCollection.AddExistingBox(b)
                    TelnetButtonsTLP.Controls.Add(b)
                End While
            End Using
        Catch ex As Exception
            HandleError(ex, "", "", "")
        Finally
            TelnetButtonsTLP.ResumeLayout()
        End Try
    End Sub

    Private Sub TelnetButton_Click(sender As Object, e As EventArgs)
        Output(CStr(CType(sender, Button).Tag), True)
        SetFocusMain(True)
    End Sub

    ''' <summary>
    ''' Fills the favourites list from the NODE lookup list (abbreviation = name, key = host:port)
    ''' and selects the cluster last used.
    ''' </summary>
    Friend Sub LoadStoredClusterSelection()
        Try
            Dim nodes As New List(Of KeyValuePair(Of String, String))
            Using r = AdminDb.LookupTable.SelectByType("NODE", "AutoNR", "")
                While r.Read
                    nodes.Add(New KeyValuePair(Of String, String)(CStr(NullsOk(r("abbreviation"))), CStr(NullsOk(r("key")))))
                End While
            End Using
            Dim wasLoaded As Boolean = IsLoaded
            IsLoaded = False
            SelectedCluster.DataSource = nodes
            LastNodeName = GetCYRETECSetting("Telnet Cluster", "")
            Dim found As Integer = nodes.FindIndex(Function(n) n.Key = LastNodeName)
            SelectedCluster.SelectedIndex = If(found >= 0, found, If(nodes.Count > 0, 0, -1))
            IsLoaded = wasLoaded
            If SelectedCluster.SelectedIndex >= 0 AndAlso UCase(GetCYRETECSetting("Telnet Cluster Source", "Local")) <> "WEB" Then
                SelectLocalCluster()
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub SelectLocalCluster()
        If SelectedCluster.SelectedIndex < 0 Then Exit Sub
        Dim node = CType(SelectedCluster.SelectedItem, KeyValuePair(Of String, String))
        _clustername = node.Key
        _clusterurl = node.Value
        TelnetHostSelection = node.Value
        OKLabelLocal.Visible = True
        OKLabelWeb.Visible = False
        ThisCluster = ClusterTypeFor(node.Key & " " & node.Value)
        SaveTelnetSetting("Telnet Cluster", node.Key)
        SaveTelnetSetting("Telnet Cluster Source", "Local")
    End Sub

    Private Shared Function ClusterTypeFor(ByVal description As String) As ClusterType
        Dim d As String = UCase(description)
        If d.Contains("SPIDER") Then Return ClusterType.DXSpider
        If d.Contains("ARC") Then Return ClusterType.ARCluster
        If d.Contains("CC") Then Return ClusterType.CCCluster
        Return ClusterType.Unknown
    End Function

#End Region

#Region "Clusters tab"

    Private Sub SelectedCluster_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SelectedCluster.SelectedIndexChanged
        If Not IsLoaded Then Exit Sub
        SelectLocalCluster()
    End Sub

    Private Sub ConnectButton_Click(sender As Object, e As EventArgs) Handles ConnectButton.Click
        ConnectTelnet()
        TelnetTabs.SelectedTab = Cluster1
    End Sub

    Private Sub btnReconnect_Click(sender As Object, e As EventArgs) Handles btnReconnect.Click
        ConnectTelnet()
    End Sub

    Private Sub EditTelnetListButton_Click(sender As Object, e As EventArgs) Handles EditTelnetListButton.Click
        If EditALookUpTable("Favorite Telnet Clusters", "NODE", "Name", "Address (host:port)", "", True) Then
            LoadStoredClusterSelection()
        End If
    End Sub

    ''' <summary>Adds the cluster chosen from the live list to the favourites.</summary>
    Private Sub StoreButton_Click(sender As Object, e As EventArgs) Handles StoreButton.Click
        Try
            If Len(ClusterLiveSelectedName) = 0 OrElse Len(ClusterLiveSelectedURL) = 0 Then
                MsgBox("Choose a cluster from the live list first.", MsgBoxStyle.Information, "Add to Favorites")
                Exit Sub
            End If
            AdminDb.LookupTable.DeleteByTypeAndAbbreviation("NODE", ClusterLiveSelectedName)
            AdminDb.LookupTable.InsertInto("NODE", ClusterLiveSelectedName, ClusterLiveSelectedURL)
            SaveTelnetSetting("Telnet Cluster", ClusterLiveSelectedName)
            LoadStoredClusterSelection()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub ClusterLiveEnableCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles ClusterLiveEnableCheckBox.CheckedChanged
        ClusterLiveComboBox.Enabled = ClusterLiveEnableCheckBox.Checked
        ClusterLiveContinentFilterCheckBox.Enabled = ClusterLiveEnableCheckBox.Checked
        If Not IsLoaded Then Exit Sub
        IsAllowUserDataCollection = ClusterLiveEnableCheckBox.Checked
        SaveCYRETECSetting("AllowUserDataCollection", IsAllowUserDataCollection)
    End Sub

    Private Sub ClusterLiveContinentFilterCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles ClusterLiveContinentFilterCheckBox.CheckedChanged
        If Not IsLoaded Then Exit Sub
        IsClusterLiveContinentFilter = ClusterLiveContinentFilterCheckBox.Checked
        SaveTelnetSetting("Cluster Live Continent Filter", IsClusterLiveContinentFilter)
        FillClusterLiveList()
    End Sub

    ''' <summary>
    ''' Reads the live cluster list when the list is opened. The list (address in the "Cluster Live
    ''' List URL" setting) has a line per cluster: name, host:port and continent, comma-separated.
    ''' </summary>
    Private Sub ClusterLiveComboBox_DropDown(sender As Object, e As EventArgs) Handles ClusterLiveComboBox.DropDown
        Try
            If Len(ClusterHtmlString) = 0 Then
                Dim url As String = GetCYRETECSetting("Cluster Live List URL", "")
                If Len(url) = 0 Then
                    TheNewMessage(0, "No live cluster list address is set (setting ""Cluster Live List URL"")." & vbCrLf, PacketMessageExtraInfo.LocalTraceMessage)
                    Exit Sub
                End If
                Using wc As New System.Net.WebClient
                    ClusterHtmlString = wc.DownloadString(url)
                End Using
            End If
            FillClusterLiveList()
        Catch ex As Exception
            TheNewMessage(0, "The live cluster list could not be read: " & ex.Message & vbCrLf, PacketMessageExtraInfo.LocalTraceMessage)
        End Try
    End Sub

    Private Sub FillClusterLiveList()
        Dim entries As New List(Of KeyValuePair(Of String, String))
        Dim myContinent As String = If(Station IsNot Nothing AndAlso Station.MyCountry IsNot Nothing, Station.MyCountry.Continent, "")
        For Each line As String In If(ClusterHtmlString, "").Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Dim parts As String() = line.Split(","c)
            If parts.Length < 2 OrElse Len(Trim(parts(0))) = 0 OrElse Len(Trim(parts(1))) = 0 Then Continue For
            If IsClusterLiveContinentFilter AndAlso parts.Length > 2 AndAlso Len(myContinent) > 0 AndAlso UCase(Trim(parts(2))) <> UCase(myContinent) Then Continue For
            entries.Add(New KeyValuePair(Of String, String)(Trim(parts(0)), Trim(parts(1))))
        Next
        Dim wasLoaded As Boolean = IsLoaded
        IsLoaded = False
        ClusterLiveComboBox.DataSource = entries
        ClusterLiveComboBox.SelectedIndex = -1
        IsLoaded = wasLoaded
    End Sub

    Private Sub ClusterLiveComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ClusterLiveComboBox.SelectedIndexChanged
        If Not IsLoaded OrElse ClusterLiveComboBox.SelectedIndex < 0 Then Exit Sub
        Dim node = CType(ClusterLiveComboBox.SelectedItem, KeyValuePair(Of String, String))
        ClusterLiveSelectedName = node.Key
        ClusterLiveSelectedURL = node.Value
        TelnetHostSelection = node.Value
        ThisCluster = ClusterTypeFor(node.Key & " " & node.Value)
        OKLabelWeb.Visible = True
        OKLabelLocal.Visible = False
        SaveTelnetSetting("Telnet Cluster Source", "Web")
    End Sub

    Private Sub AutoLogonCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles AutoLogonCheckBox.CheckedChanged
        If Not IsLoaded Then Exit Sub
        IsTelnetAutoLogon = AutoLogonCheckBox.Checked
        SaveCYRETECSetting("Packet Telnet Auto Logon", IsTelnetAutoLogon)
    End Sub

    Private Sub DXSpider_CheckedChanged(sender As Object, e As EventArgs) Handles DXSpider.CheckedChanged
        If Not IsLoaded Then Exit Sub
        IsDXSpider = DXSpider.Checked
        SaveCYRETECSetting("DXSpider", IsDXSpider)
    End Sub

    Private Sub LogonCall_TextChanged(sender As Object, e As EventArgs) Handles LogonCall.TextChanged
        If Not IsLoaded Then Exit Sub
        LogonCallsign = UCase(Trim(LogonCall.Text))
        SaveTelnetSetting("Telnet Logon Call", LogonCallsign)
    End Sub

    Private Sub LogonCall_KeyPress(sender As Object, e As KeyPressEventArgs) Handles LogonCall.KeyPress
        e.KeyChar = Char.ToUpperInvariant(e.KeyChar)
        If e.KeyChar = ChrW(Keys.Return) Then
            e.Handled = True
            TelnetTabs.SelectedTab = Cluster1
        End If
    End Sub

    Private Sub ShowTelnetButtonsCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles ShowTelnetButtonsCheckBox.CheckedChanged
        IsShowTelnetButtons = ShowTelnetButtonsCheckBox.Checked
        TelnetButtonsTLP.Visible = IsShowTelnetButtons
        If IsLoaded Then SaveTelnetSetting("Show Telnet Buttons", IsShowTelnetButtons)
    End Sub

    Private Sub ClusterKeepAlive_ValueChanged(sender As Object, e As EventArgs) Handles ClusterKeepAlive.ValueChanged
        StayAliveTimer.Interval = CInt(Math.Max(1, ClusterKeepAlive.Value) * 60000)
        If IsLoaded Then SaveTelnetSetting("Cluster Keep Alive", ClusterKeepAlive.Value)
    End Sub

#End Region

#Region "Timers"

    ''' <summary>Sends the logon call once after the cluster asked for it.</summary>
    Private Sub AutoLogonTimer_Tick(sender As Object, e As EventArgs) Handles AutoLogonTimer.Tick
        AutoLogonTimer.Enabled = False
        If IsAlreadySent OrElse Len(LogonCallsign) = 0 OrElse Not IsTelnetConnected() Then Exit Sub
        IsAlreadySent = True
        Output(LogonCallsign, False)
    End Sub

    ''' <summary>Keeps an idle connection open by sending an empty line.</summary>
    Private Sub StayAliveTimer_Tick(sender As Object, e As EventArgs) Handles StayAliveTimer.Tick
        If IsTelnetConnected() Then AsyncTelnetClient.Senddata(vbCrLf)
    End Sub

    ''' <summary>Connects again when the connection was lost (not when it was closed here).</summary>
    Private Sub ReConnectTimer_Tick(sender As Object, e As EventArgs) Handles ReConnectTimer.Tick
        If IsTelnetConnected() Then
            ReConnectTimer.Interval = reconnectTimerIntervalWhenSuccessInMs
            Exit Sub
        End If
        If SaidBye OrElse Len(TelnetHostSelection) = 0 OrElse (connectThread IsNot Nothing AndAlso connectThread.IsAlive) Then Exit Sub
        TheNewMessage(0, "Connection lost, reconnecting." & vbCrLf, PacketMessageExtraInfo.LocalTraceMessage)
        ConnectTelnet()
    End Sub

    Private Sub FlushTelnetMessagesTimer_Tick(sender As Object, e As EventArgs) Handles FlushTelnetMessagesTimer.Tick
        FlushMessages()
        If MessagesToDisplay.Length = 0 Then FlushTelnetMessagesTimer.Enabled = False
    End Sub

    ''' <summary>Scrolling paused by the mouse resumes after a while even if the mouse stays.</summary>
    Private Sub KeepScrollingTimer_Tick(sender As Object, e As EventArgs) Handles KeepScrollingTimer.Tick
        KeepScrollingTimer.Enabled = False
        ScrollingStatus.Visible = False
        FlushMessages()
    End Sub

#End Region

#Region "Telnet text and command line"

    Private Sub TelnetText_MouseEnter(sender As Object, e As EventArgs) Handles TelnetText.MouseEnter
        ScrollingStatus.Visible = True
        KeepScrollingTimer.Enabled = False
        KeepScrollingTimer.Enabled = True
    End Sub

    Private Sub TelnetText_MouseLeave(sender As Object, e As EventArgs) Handles TelnetText.MouseLeave
        KeepScrollingTimer.Enabled = False
        ScrollingStatus.Visible = False
        FlushMessages()
    End Sub

    Private Sub TelnetText_MouseDown(sender As Object, e As MouseEventArgs) Handles TelnetText.MouseDown
        TelnetTextMouseDownEventArgs = e
    End Sub

    Private Sub TelnetText_DoubleClick(sender As Object, e As EventArgs) Handles TelnetText.DoubleClick
        JumpToSpotAt(TelnetText.SelectionStart)
    End Sub

    Private Sub JumpToThisSpotToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles JumpToThisSpotToolStripMenuItem.Click
        Dim pos As Integer = TelnetText.SelectionStart
        If TelnetTextMouseDownEventArgs IsNot Nothing Then pos = TelnetText.GetCharIndexFromPosition(TelnetTextMouseDownEventArgs.Location)
        JumpToSpotAt(pos)
    End Sub

    ''' <summary>
    ''' Selects the spot on the line at a character position, so the active radio goes to it.
    ''' </summary>
    Private Sub JumpToSpotAt(ByVal charIndex As Integer)
        Try
            Dim lineNr As Integer = TelnetText.GetLineFromCharIndex(charIndex)
            If lineNr < 0 OrElse lineNr >= TelnetText.Lines.Length Then Exit Sub
            Dim ps As PacketSpot = SpotForLine(TelnetText.Lines(lineNr))
            If ps Is Nothing OrElse Station Is Nothing Then Exit Sub
            Station.SelectedSpot = ps
            Station.RaiseSelectSpot(Station.ActiveRadio.RadioNr, True)
            SetFocusMain(True)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>The spot a telnet line shows (a "DX de" line or a SH/DX answer), or Nothing.</summary>
    Friend Shared Function SpotForLine(ByVal line As String) As PacketSpot
        Dim ps As PacketSpot = Packet.ParseSpotLine(line, SharedCode.GMTNow())
        If ps Is Nothing Then ps = Packet.ParseOldSpotLine(line)
        Return ps
    End Function

    Private Sub CopyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyToolStripMenuItem.Click
        If TelnetText.SelectionLength > 0 Then TelnetText.Copy()
    End Sub

    ''' <summary>The text window's menu: the telnet window's page of the manual.</summary>
    Private Sub HelpToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HelpToolStripMenuItem.Click
        ShowHelp(3)
    End Sub

    ''' <summary>"Help - Why don't I See Spots?": what the spot filters let through now.</summary>
    Private Sub Help_Click(sender As Object, e As EventArgs) Handles Help.Click
        ShowSpottingFilterDescription()
    End Sub

    ''' <summary>Enter sends the typed command; earlier commands come back with Up and Down.</summary>
    Private Sub PacketEntry_KeyPress(sender As Object, e As KeyPressEventArgs) Handles PacketEntry.KeyPress
        If e.KeyChar <> ChrW(Keys.Return) Then Exit Sub
        e.Handled = True
        Dim cmd As String = PacketEntry.Text
        If Len(Trim(cmd)) > 0 Then
            CommandHistory.Remove(cmd)
            CommandHistory.Add(cmd)
        End If
        CommandHistoryIndex = CommandHistory.Count
        Output(cmd, True)
        PacketEntry.Clear()
    End Sub

    Private Sub PacketEntry_KeyDown(sender As Object, e As KeyEventArgs) Handles PacketEntry.KeyDown
        Select Case e.KeyCode
            Case Keys.Up, Keys.Down
                If CommandHistory.Count = 0 Then Exit Sub
                CommandHistoryIndex += If(e.KeyCode = Keys.Up, -1, 1)
                CommandHistoryIndex = Math.Max(0, Math.Min(CommandHistory.Count, CommandHistoryIndex))
                PacketEntry.Text = If(CommandHistoryIndex < CommandHistory.Count, CommandHistory(CommandHistoryIndex), "")
                PacketEntry.SelectionStart = PacketEntry.TextLength
                e.Handled = True
            Case Keys.Escape
                e.Handled = True
                SetFocusMain(True)
        End Select
    End Sub

    Private Sub CutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CutToolStripMenuItem.Click
        PacketEntry.Cut()
    End Sub

    Private Sub CopyToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles CopyToolStripMenuItem1.Click
        PacketEntry.Copy()
    End Sub

    Private Sub PasteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PasteToolStripMenuItem.Click
        PacketEntry.Paste()
    End Sub

    Private Sub SelectAllToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SelectAllToolStripMenuItem.Click
        PacketEntry.SelectAll()
    End Sub

    Private Sub ClearToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ClearToolStripMenuItem.Click
        PacketEntry.Clear()
    End Sub

    Private Sub FontSizer_ValueChanged(sender As Object, e As EventArgs) Handles FontSizer.ValueChanged
        If Not IsFormLoaded OrElse AppStyles Is Nothing Then Exit Sub
        AppStyles.SetAdjustedFont(Name, CInt(FontSizer.Value))
        TelnetText.Font = AppStyles.AdjustedFont(Name, New Font("Consolas", 9.75!))
        SetFocusMain(True)
    End Sub

#End Region

#Region "Tabs"

    Private Sub TelnetTabs_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TelnetTabs.SelectedIndexChanged
        If TelnetTabs.SelectedTab Is Cluster1 Then
            PacketEntry.Focus()
        ElseIf TelnetTabs.SelectedTab Is FiltersTab Then
            CountBlacklists()
        End If
    End Sub

    Private Sub TelnetTabs_Click(sender As Object, e As EventArgs) Handles TelnetTabs.Click
        If TelnetTabs.SelectedTab Is Cluster1 Then PacketEntry.Focus()
    End Sub

    Private Sub TelnetTabs_GotFocus(sender As Object, e As EventArgs) Handles TelnetTabs.GotFocus
        If TelnetTabs.SelectedTab Is Cluster1 Then PacketEntry.Focus()
    End Sub

    Private Sub TelnetTabs_MouseMove(sender As Object, e As MouseEventArgs) Handles TelnetTabs.MouseMove
        For i As Integer = 0 To TelnetTabs.TabCount - 1
            If TelnetTabs.GetTabRect(i).Contains(e.Location) Then
                Dim tip As String = If(i = 0, TelnetHostSelection & If(IsTelnetConnected(), " (connected)", " (not connected)"), TelnetTabs.TabPages(i).Text)
                If ToolTip1.GetToolTip(TelnetTabs) <> tip Then ToolTip1.SetToolTip(TelnetTabs, tip)
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>Draws the tab captions in the window's colours, the selected one bold.</summary>
    Private Sub TelnetTabs_DrawItem(sender As Object, e As DrawItemEventArgs) Handles TelnetTabs.DrawItem
        Dim page As TabPage = TelnetTabs.TabPages(e.Index)
        Dim selected As Boolean = (e.Index = TelnetTabs.SelectedIndex)
        Using back As New SolidBrush(If(selected, BackColor, ControlPaint.Dark(BackColor, 0.05!)))
            e.Graphics.FillRectangle(back, e.Bounds)
        End Using
        Dim f As Font = If(selected, New Font(TelnetTabs.Font, FontStyle.Bold), TelnetTabs.Font)
        TextRenderer.DrawText(e.Graphics, page.Text, f, e.Bounds, ForeColor, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
        If selected Then f.Dispose()
    End Sub

#End Region

#Region "Bands and modes"

    ''' <summary>Gives the spotting filter the bands checked, and saves them.</summary>
    Private Sub mnu_Band_CheckedChanged(sender As Object, e As EventArgs) Handles mnu_Band1.CheckedChanged, mnu_Band2.CheckedChanged,
            mnu_Band3.CheckedChanged, mnu_Band4.CheckedChanged, mnu_Band5.CheckedChanged, mnu_Band6.CheckedChanged, mnu_Band7.CheckedChanged,
            mnu_Band8.CheckedChanged, mnu_Band9.CheckedChanged, mnu_Band10.CheckedChanged, mnu_Band11.CheckedChanged, mnu_Band12.CheckedChanged,
            mnu_Band13.CheckedChanged, mnu_Band14.CheckedChanged, mnu_Band15.CheckedChanged, mnu_Band16.CheckedChanged, mnu_Band17.CheckedChanged,
            mnu_Band18.CheckedChanged, mnu_Band19.CheckedChanged, mnu_Band20.CheckedChanged, mnu_Band21.CheckedChanged, mnu_Band22.CheckedChanged,
            mnu_Band23.CheckedChanged, mnu_Band24.CheckedChanged, mnu_Band25.CheckedChanged, mnu_Band26.CheckedChanged, mnu_Band27.CheckedChanged
        If DoNotSaveBandUpdates OrElse Not IsLoaded Then Exit Sub
        SaveAllowedBands()
    End Sub

    Private Sub SaveAllowedBands()
        SpottingFilter.ClearBands()
        For i As Integer = 1 To 28
            If BandCheckBox(i).Checked Then SpottingFilter.AddBand(TelnetBands(i))
        Next
        SpottingFilter.SaveSettings()
    End Sub

    ''' <summary>Checks the bands of a group, or clears them when all are checked already.</summary>
    Private Sub ToggleBandGroup(ByVal first As Integer, ByVal last As Integer)
        Dim allChecked As Boolean = True
        For i As Integer = first To last
            If Not BandCheckBox(i).Checked Then allChecked = False
        Next
        DoNotSaveBandUpdates = True
        For i As Integer = first To last
            BandCheckBox(i).Checked = Not allChecked
        Next
        DoNotSaveBandUpdates = False
        SaveAllowedBands()
    End Sub

    Private Sub mnu_HfBands_Click(sender As Object, e As EventArgs) Handles mnu_HfBands.Click
        ToggleBandGroup(1, 10)
    End Sub

    Private Sub mnu_VhfBands_Click(sender As Object, e As EventArgs) Handles mnu_VhfBands.Click
        ToggleBandGroup(11, 14)
    End Sub

    Private Sub mnu_UhfBands_Click(sender As Object, e As EventArgs) Handles mnu_UhfBands.Click
        ToggleBandGroup(15, 16)
    End Sub

    Private Sub mnu_MwBands_Click(sender As Object, e As EventArgs) Handles mnu_MwBands.Click
        ToggleBandGroup(17, 28)
    End Sub

    Private Sub ModeCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles ShowCW.CheckedChanged, ShowPhone.CheckedChanged,
            ShowRTTY.CheckedChanged, ShowDigi.CheckedChanged, ShowContestMode.CheckedChanged
        If Not IsLoaded Then Exit Sub
        With SpottingFilter
            .IsCWMode = ShowCW.Checked
            .IsPhoneMode = ShowPhone.Checked
            .IsRTTYMode = ShowRTTY.Checked
            .IsDigiMode = ShowDigi.Checked
            .IsContestModesOnly = ShowContestMode.Checked
            .SaveSettings()
        End With
    End Sub

    Private Sub ShowAllModes_Click(sender As Object, e As EventArgs) Handles ShowAllModes.Click
        IsLoaded = False
        ShowCW.Checked = True
        ShowPhone.Checked = True
        ShowRTTY.Checked = True
        ShowDigi.Checked = True
        ShowContestMode.Checked = False
        IsLoaded = True
        ModeCheckBox_CheckedChanged(sender, e)
    End Sub

    ''' <summary>All bands and all modes, as the filter has them by default.</summary>
    Private Sub FormResetDefaults_Click(sender As Object, e As EventArgs) Handles FormResetDefaults.Click
        SpottingFilter.ResetDefaults()
        DoNotSaveBandUpdates = True
        For i As Integer = 1 To 28
            BandCheckBox(i).Checked = SpottingFilter.AllowedBands.Contains(TelnetBands(i))
        Next
        DoNotSaveBandUpdates = False
        ShowAllModes_Click(sender, e)
    End Sub

#End Region

#Region "Filters"

    Private Sub MyContinentOnlyCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles MyContinentOnlyCheckBox.CheckedChanged
        If Not IsLoaded Then Exit Sub
        SpottingFilter.IsMyContinentOnly = MyContinentOnlyCheckBox.Checked
        SpottingFilter.SaveSettings()
    End Sub

    Private Sub MyCountryOnlyCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles MyCountryOnlyCheckBox.CheckedChanged
        If Not IsLoaded Then Exit Sub
        SpottingFilter.IsMyCountryOnly = MyCountryOnlyCheckBox.Checked
        SpottingFilter.SaveSettings()
    End Sub

    Private Sub CallAreaListOnlyCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles CallAreaListOnlyCheckBox.CheckedChanged
        If Not IsLoaded Then Exit Sub
        SpottingFilter.IsCallAreaListOnly = CallAreaListOnlyCheckBox.Checked
        SpottingFilter.SaveSettings()
    End Sub

    Private Sub ListOfCalls_TextChanged(sender As Object, e As EventArgs) Handles ListOfCalls.TextChanged
        If Not IsLoaded Then Exit Sub
        SpottingFilter.CallAreaList = UCase(Trim(ListOfCalls.Text))
        SpottingFilter.SaveSettings()
    End Sub

    Private Sub ListOfCalls_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ListOfCalls.KeyPress
        e.KeyChar = Char.ToUpperInvariant(e.KeyChar)
        If e.KeyChar = ChrW(Keys.Return) Then
            e.Handled = True
            CallAreaListOnlyCheckBox.Focus()
        End If
    End Sub

    Private Sub KillBadSpotsCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles KillBadSpotsCheckBox.CheckedChanged
        If Not IsLoaded Then Exit Sub
        SpottingFilter.IsBlacklistSpots = KillBadSpotsCheckBox.Checked
        SpottingFilter.SaveSettings()
    End Sub

    Private Sub KillBadSpottersCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles KillBadSpottersCheckBox.CheckedChanged
        If Not IsLoaded Then Exit Sub
        SpottingFilter.IsBlacklistSpotters = KillBadSpottersCheckBox.Checked
        SpottingFilter.SaveSettings()
    End Sub

    Private Sub EditBadSpotFilter_Click(sender As Object, e As EventArgs) Handles EditBadSpotFilter.Click
        EditALookUpTable("Blacklisted Spots", "BADSPOTS", "Call", "Note", "", True)
        CountBlacklists()
    End Sub

    Private Sub EditBadSpotterFilter_Click(sender As Object, e As EventArgs) Handles EditBadSpotterFilter.Click
        EditALookUpTable("Blacklisted Spotters", "BADSPOTTR", "Spotter", "Note", "", True)
        CountBlacklists()
    End Sub

    Private Sub ClearBadSpotFilter_Click(sender As Object, e As EventArgs) Handles ClearBadSpotFilter.Click
        If MsgBox("Remove every blacklisted spot?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "Blacklisted Spots") <> MsgBoxResult.Yes Then Exit Sub
        AdminDb.LookupTable.DeleteByType("BADSPOTS")
        CountBlacklists()
    End Sub

    Private Sub ClearBadSpotterFilter_Click(sender As Object, e As EventArgs) Handles ClearBadSpotterFilter.Click
        If MsgBox("Remove every blacklisted spotter?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "Blacklisted Spotters") <> MsgBoxResult.Yes Then Exit Sub
        AdminDb.LookupTable.DeleteByType("BADSPOTTR")
        CountBlacklists()
    End Sub

    Private Sub ShowBCNSpots_CheckedChanged(sender As Object, e As EventArgs) Handles ShowBCNSpots.CheckedChanged
        If Not IsLoaded Then Exit Sub
        SpottingFilter.ShowBeaconSpots = ShowBCNSpots.Checked
        SpottingFilter.SaveSettings()
    End Sub

    Private Sub ShowOnlyCHSpots_CheckedChanged(sender As Object, e As EventArgs) Handles ShowOnlyCHSpots.CheckedChanged
        If Not IsLoaded Then Exit Sub
        SpottingFilter.ShowOnlyCHSpots = ShowOnlyCHSpots.Checked
        SaveTelnetSetting("ShowOnlyCHSpots", ShowOnlyCHSpots.Checked)
    End Sub

    Private Sub BustedSpotsCheckbox_CheckedChanged(sender As Object, e As EventArgs) Handles BustedSpotsCheckbox.CheckedChanged
        StringDistanceTwoCheckbox.Enabled = BustedSpotsCheckbox.Checked
        If Not IsLoaded Then Exit Sub
        IsRemoveBustedSpots = BustedSpotsCheckbox.Checked
        SaveCYRETECSetting("IsRemoveBustedSpots", IsRemoveBustedSpots)
    End Sub

    Private Sub StringDistanceTwoCheckbox_CheckedChanged(sender As Object, e As EventArgs) Handles StringDistanceTwoCheckbox.CheckedChanged
        If Not IsLoaded Then Exit Sub
        IsStringDistanceTwo = StringDistanceTwoCheckbox.Checked
        SaveCYRETECSetting("IsStringDistanceTwo", IsStringDistanceTwo)
    End Sub

    Private Sub RandomizeCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles RandomizeCheckBox.CheckedChanged
        If Not IsLoaded Then Exit Sub
        IsRandomizeSpots = RandomizeCheckBox.Checked
        SaveCYRETECSetting("IsRandomizeSpots", IsRandomizeSpots)
    End Sub

    Private Sub SaveSpotsToDatabase_CheckedChanged(sender As Object, e As EventArgs) Handles SaveSpotsToDatabase.CheckedChanged
        If Not IsLoaded Then Exit Sub
        IsSaveSpotsToDatabase = SaveSpotsToDatabase.Checked
        SaveCYRETECSetting("IsSaveSpotsToDatabase", IsSaveSpotsToDatabase)
    End Sub

    Private Sub SpotCallsLocallyCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles SpotCallsLocallyCheckBox.CheckedChanged
        If Not IsLoaded Then Exit Sub
        IsSpotAllCallsLocally = SpotCallsLocallyCheckBox.Checked
        SaveCYRETECSetting("Spot all calls locally", IsSpotAllCallsLocally)
    End Sub

    Private Sub ShowNowWorkableSpotsCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles ShowNowWorkableSpotsCheckBox.CheckedChanged
        If Not IsLoaded Then Exit Sub
        IsShowNonWorkableSpots = ShowNowWorkableSpotsCheckBox.Checked
        SaveCYRETECSetting("Show NonWorkable Spots", IsShowNonWorkableSpots)
        Station.RaiseSpotsRefreshed()
    End Sub

    Private Sub chkPreferredSpotters_CheckedChanged(sender As Object, e As EventArgs) Handles chkPreferredSpotters.CheckedChanged
        txtPreferredSpotters.Enabled = chkPreferredSpotters.Checked
        If IsLoaded Then SavePreferredSpotters()
    End Sub

    Private Sub chkPreferredSpotters_LostFocus(sender As Object, e As EventArgs) Handles chkPreferredSpotters.LostFocus
        If IsLoaded Then SavePreferredSpotters()
    End Sub

    Private Sub txtPreferredSpotters_LostFocus(sender As Object, e As EventArgs) Handles txtPreferredSpotters.LostFocus
        If IsLoaded Then SavePreferredSpotters()
    End Sub

    ''' <summary>At most six spotters, kept comma-separated as Packet reads them.</summary>
    Private Sub SavePreferredSpotters()
        Dim calls As String() = UCase(txtPreferredSpotters.Text).Split({" "c, ","c}, StringSplitOptions.RemoveEmptyEntries)
        If calls.Length > 6 Then calls = calls.Take(6).ToArray
        txtPreferredSpotters.Text = String.Join(" ", calls)
        SaveCYRETECSetting(PreferredSpottersEnabledKeyName, chkPreferredSpotters.Checked)
        SaveCYRETECSetting(PreferredSpottersCommaSeparatedListKeyName, String.Join(",", calls))
    End Sub

    Private Sub PacketTimeoutTextbox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles PacketTimeoutTextbox.KeyPress
        If e.KeyChar = ChrW(Keys.Return) Then
            e.Handled = True
            ApplyPacketTimeout()
        ElseIf Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub PacketTimeoutTextbox_LostFocus(sender As Object, e As EventArgs) Handles PacketTimeoutTextbox.LostFocus
        ApplyPacketTimeout()
    End Sub

    ''' <summary>As the bandmap's timeout entry: 1 to 14400000 minutes; older spots go.</summary>
    Private Sub ApplyPacketTimeout()
        If Not IsLoaded OrElse Val(PacketTimeoutTextbox.Text) = 0 Then Exit Sub
        Dim minutes As Long = CLng(Math.Max(Math.Min(Val(PacketTimeoutTextbox.Text), 14400000.0), 1))
        If minutes = MaxSpotAge Then Exit Sub
        MaxSpotAge = minutes
        SaveCYRETECSetting("Packet Timeout", MaxSpotAge)
        If PacketManager IsNot Nothing Then PacketManager.DeleteOldSpots(CInt(MaxSpotAge), False)
    End Sub

    Private Sub QsoPartySpecialCalls_CheckedChanged(sender As Object, e As EventArgs) Handles QsoPartySpecialCalls.CheckedChanged
        If Not IsLoaded Then Exit Sub
        IsQsoPartySpecialCalls = QsoPartySpecialCalls.Checked
        SaveCYRETECSetting("IsQsoPartySpecialCalls", IsQsoPartySpecialCalls)
    End Sub

    Private Sub SpecialCallsImport_Click(sender As Object, e As EventArgs) Handles SpecialCallsImport.Click
        If EditALookUpTable("Special Callsigns", "FAVORITES", "Call", "Note", "", True) Then
            DBSupport.ReadSpecialCalls()
        End If
    End Sub

#End Region

#Region "Band plans"

    Private Sub CWEditBandPlan_Click(sender As Object, e As EventArgs) Handles CWEditBandPlan.Click
        EditBandsCW()
        PacketManager.ClearCachedMode()
    End Sub

    Private Sub SSBEditBandPlan_Click(sender As Object, e As EventArgs) Handles SSBEditBandPlan.Click
        EditBandsSSB()
        PacketManager.ClearCachedMode()
    End Sub

    Private Sub DigitalEditBandPlan_Click(sender As Object, e As EventArgs) Handles DigitalEditBandPlan.Click
        EditBandsDigi()
        PacketManager.ClearCachedMode()
    End Sub

    Private Sub ResetBandPlanDefaults_Click(sender As Object, e As EventArgs) Handles ResetBandPlanDefaults.Click
        If MsgBox("Reset the CW, SSB and digital sub-bands to their defaults?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "Band Plans") <> MsgBoxResult.Yes Then Exit Sub
        DBSupport.ReInitializeBandPlanTable(True)
        PacketManager.ClearCachedMode()
    End Sub

#End Region

#Region "Spot comment"

    ''' <summary>
    ''' The comment added to spots sent from here: the text typed plus the log fields checked, as
    ''' the macros the entry window expands ({EXCH}, {GRID}, {MISC}, {MODE}, {SECT}, {ZONE}).
    ''' </summary>
    Private Sub SpotCommentCheck_CheckStateChanged(sender As Object, e As EventArgs) Handles Check1.CheckStateChanged, Check2.CheckStateChanged,
            Check3.CheckStateChanged, Check4.CheckStateChanged, Check5.CheckStateChanged, Check6.CheckStateChanged, Check3.CheckedChanged
        If Not IsLoaded Then Exit Sub
        ExchChecked = Check1.Checked
        GridChecked = Check2.Checked
        MiscChecked = Check3.Checked
        ModeChecked = Check4.Checked
        SectChecked = Check5.Checked
        ZoneChecked = Check6.Checked
        Dim s As String = Text1.Text
        For Each m As String In {"{EXCH}", "{GRID}", "{MISC}", "{MODE}", "{SECT}", "{ZONE}"}
            s = Replace(s, m, "")
        Next
        s = Trim(s)
        If ExchChecked Then s &= " {EXCH}"
        If GridChecked Then s &= " {GRID}"
        If MiscChecked Then s &= " {MISC}"
        If ModeChecked Then s &= " {MODE}"
        If SectChecked Then s &= " {SECT}"
        If ZoneChecked Then s &= " {ZONE}"
        Text1.Text = Trim(s)
    End Sub

    Private Sub Text1_TextChanged(sender As Object, e As EventArgs) Handles Text1.TextChanged
        If Not IsLoaded Then Exit Sub
        SpotComment = Text1.Text
        SaveTelnetSetting("Spot Comment", SpotComment)
    End Sub

    Private Sub SelfComment_TextChanged(sender As Object, e As EventArgs) Handles SelfComment.TextChanged
        If Not IsLoaded Then Exit Sub
        SelfSpotComment = SelfComment.Text
        SaveTelnetSetting("Self Spot Comment", SelfSpotComment)
    End Sub

    Private Sub ClearButton_Click(sender As Object, e As EventArgs) Handles ClearButton.Click
        IsLoaded = False
        For Each c As CheckBox In {Check1, Check2, Check3, Check4, Check5, Check6}
            c.Checked = False
        Next
        IsLoaded = True
        Text1.Text = ""
    End Sub

#End Region

    Private Sub AppStyler_ColorsChanged() Handles AppStyler.ColorsChanged
        If AppStyles Is Nothing Then Exit Sub
        BackColor = AppStyles.FormBackColor
        ForeColor = AppStyles.FormForeColor
        TelnetText.BackColor = AppStyles.GridMainColor
        TelnetText.ForeColor = AppStyles.GridForeColor
        FontSizer.Visible = IsShowFontSizers
        TelnetTabs.Invalidate()
    End Sub

    Private Sub AppStyler_FontsChanged() Handles AppStyler.FontsChanged
        If AppStyles Is Nothing Then Exit Sub
        TelnetText.Font = AppStyles.AdjustedFont(Name, New Font("Consolas", 9.75!))
    End Sub

End Class
End Namespace
