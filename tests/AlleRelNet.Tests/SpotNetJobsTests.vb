Imports System.Data.SQLite
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Text
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports BrightIdeasSoftware

''' <summary>
''' The jobs around spots and other programs: the DX cluster connection, the bandmap, spotting,
''' the outgoing broadcasts and the score reports, each against a listener of the test's own on
''' the loopback address.
''' </summary>
<Collection("Logger")>
Public Class SpotNetJobsTests
    Private ReadOnly logger As StartedLogger
    Private ReadOnly w As EntryWindow

    Public Sub New(logger As StartedLogger)
        Me.logger = logger
        w = logger.Window
    End Sub

    Private Sub EnterCall(ByVal aCall As String)
        logger.OnUi(Sub()
                        w.CallSign.Text = aCall
                        w.EntryWindow_KeyDown(w, New KeyEventArgs(Keys.Return))
                    End Sub)
    End Sub

    ''' <summary>
    ''' A cluster on a port of its own: it greets with a banner and the login prompt in one
    ''' packet, as clusters do, and hands the lines the logger sends to the test.
    ''' </summary>
    Private Sub WithCluster(ByVal action As Action(Of TelnetClient, StreamReader))
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim before As String = TelnetHostSelection
        logger.OnUi(Sub() w.mnu_WindowTelnet.PerformClick())
        Dim telnet As TelnetClient = logger.OnUi(Function() Application.OpenForms.OfType(Of TelnetClient).Single)
        Try
            TelnetHostSelection = "127.0.0.1:" & CType(listener.LocalEndpoint, IPEndPoint).Port
            logger.OnUi(Sub() telnet.btnReconnect.PerformClick())
            Dim accept = listener.AcceptTcpClientAsync()
            Assert.True(accept.Wait(10000), "the telnet window did not connect")
            Using client As TcpClient = accept.Result, s As NetworkStream = client.GetStream, reader As New StreamReader(s, Encoding.ASCII)
                s.ReadTimeout = 10000
                Dim greeting As Byte() = Encoding.ASCII.GetBytes("Welcome to the test node" & vbCrLf & "login: ")
                s.Write(greeting, 0, greeting.Length)
                ' The logon call goes out once the prompt is seen.
                Assert.Equal("N1TST", reader.ReadLine())
                action(telnet, reader)
            End Using
        Finally
            logger.OnUi(Sub() telnet.Close())
            TelnetHostSelection = before
            listener.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub TheTelnetWindowLogsOnToTheClusterAndSendsItsButtonsCommands()
        WithCluster(Sub(telnet, reader)
                        logger.OnUi(Sub() telnet.TelnetButtonsTLP.Controls.OfType(Of Button).First(Function(b) b.Text = "Spots").PerformClick())
                        Assert.Equal("SH/DX", reader.ReadLine())
                    End Sub)
    End Sub

    <Fact>
    Public Sub AnSandPContactGoesToTheClusterWhenAllSandPContactsAreSpotted()
        WithCluster(Sub(telnet, reader)
                        IsSpotAllNonRunQSOs = True
                        Try
                            logger.OnUi(Sub() w.RunBox.Checked = False)
                            Dim freq As Double = logger.OnUi(Function() Station.ActiveRadio.Frequency)
                            EnterCall("ZD8SPT")
                            Assert.Equal("DX " & freq.ToString("0.0", Globalization.CultureInfo.InvariantCulture) & " ZD8SPT", reader.ReadLine().TrimEnd())
                        Finally
                            IsSpotAllNonRunQSOs = False
                        End Try
                    End Sub)
    End Sub

    <Fact>
    Public Sub ABandmapSpotClickedTunesTheRadioAndRemoveTakesItOff()
        logger.OnUi(Sub() w.mnu_WindowBandmap.PerformClick())
        Dim bandmap As GraphicalBandmap = logger.OnUi(Function() Application.OpenForms.OfType(Of GraphicalBandmap).First)
        Dim radio As RadioInterface = logger.OnUi(Function() Station.ActiveRadio)
        Dim before As Double = logger.OnUi(Function() radio.Frequency)
        Dim mode As String = logger.OnUi(Function() radio.Mode)
        Dim spotFreq As Double = Math.Round(before) + 2
        Try
            logger.OnUi(Sub() Packet.AddRowForImmediateProcessing("ZD6SPT", SharedCode.GMTNow(), spotFreq, "CQ", 0, "K9TST"))
            Dim label = Function() bandmap.Controls.OfType(Of Label).FirstOrDefault(Function(l) l.Visible AndAlso l.Text.StartsWith("ZD6SPT"))
            Assert.True(logger.WaitFor(Function() label() IsNot Nothing), "the spot is not on the bandmap")
            ' A left click on the call, as the mouse gives it.
            logger.OnUi(Sub() GetType(Control).GetMethod("OnMouseDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(label(), {New MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0)}))
            Assert.Equal(spotFreq, logger.OnUi(Function() radio.Frequency))
            logger.OnUi(Sub() bandmap.mnu_ViewRemove.PerformClick())
            Assert.Null(PacketManager.FindExactSpot("ZD6SPT", spotFreq))
        Finally
            logger.OnUi(Sub()
                            radio.SetFrequency(before)
                            ' The click may change the mode too; the later tests log in the one before.
                            radio.SetMode(mode)
                            w.CallSign.Text = ""
                            bandmap.Close()
                        End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub ASpotThatArrivesWhileTheBandmapIsShownIsDrawnAndItsRightClickMenuRemovesIt()
        logger.OnUi(Sub() w.mnu_WindowBandmap.PerformClick())
        Dim bandmap As GraphicalBandmap = logger.OnUi(Function() Application.OpenForms.OfType(Of GraphicalBandmap).First)
        Dim spotFreq As Double = Math.Round(logger.OnUi(Function() Station.ActiveRadio.Frequency)) + 2
        Try
            ' The paint the opening scheduled (100 ms) is over before the spot comes.
            Assert.True(logger.WaitFor(Function() Not bandmap.PaintBandMapTimer.Enabled), "the opening's paint is still due")
            logger.OnUi(Sub() Packet.AddRowForImmediateProcessing("ZD6MNU", SharedCode.GMTNow(), spotFreq, "CQ", 0, "K9TST"))
            Dim label = Function() bandmap.Controls.OfType(Of Label).FirstOrDefault(Function(l) l.Visible AndAlso l.Text.StartsWith("ZD6MNU"))
            Assert.True(logger.WaitFor(Function() label() IsNot Nothing), "the spot is not on the bandmap")
            ' A right click on the call, then the window's menu at the pointer.
            logger.OnUi(Sub()
                            GetType(Control).GetMethod("OnMouseDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(label(), {New MouseEventArgs(MouseButtons.Right, 1, 2, 2, 0)})
                            bandmap.ContextMenuStrip.Show(label(), New Drawing.Point(2, 2))
                        End Sub)
            Assert.True(logger.WaitFor(Function() bandmap.mnu_ViewRemove.Visible AndAlso bandmap.mnu_BlacklistSpot.Visible AndAlso bandmap.mnu_Zoomin.Visible), "the menu shows no spot items")
            Assert.Equal("Blacklist callsign ZD6MNU", logger.OnUi(Function() bandmap.mnu_BlacklistSpot.Text))
            logger.OnUi(Sub() bandmap.mnu_ViewRemove.PerformClick())
            Assert.Null(PacketManager.FindExactSpot("ZD6MNU", spotFreq))
        Finally
            logger.OnUi(Sub()
                            bandmap.ContextMenuStrip.Close()
                            PacketManager.DeleteExactSpot("ZD6MNU", spotFreq)
                            bandmap.Close()
                        End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub TheAvailableWindowSortsItsSpotsBySignalToNoiseFromTheSNHeader()
        logger.OnUi(Sub() w.mnu_WindowAvailableMultsAndQs.PerformClick())
        Dim amq As AvailableMultsAndQs = logger.OnUi(Function() Application.OpenForms.OfType(Of AvailableMultsAndQs).Single)
        Dim sn As OLVColumn = logger.OnUi(Function() amq.MultList.AllColumns.First(Function(c) c.AspectName = "SNR"))
        Dim shown As Boolean = logger.OnUi(Function() sn.IsVisible)
        Dim mine As String() = {"ZD1SPT", "ZD2SPT", "ZD3SPT", "ZD4SPT"}
        Try
            ' Skimmer spots give a signal-to-noise figure, a spot from a person gives none.
            logger.OnUi(Sub()
                            For i As Integer = 0 To 3
                                Packet.AddRowForImmediateProcessing(mine(i), SharedCode.GMTNow(), 14021 + i, {"CW 12 dB", "CW -5 dB", "CW 9 dB", "CQ"}(i), 0, "K9TST")
                            Next
                        End Sub)
            Dim listed = Function() amq.MultList.Objects.Cast(Of PacketSpot).Select(Function(p) p.CallSign).Where(Function(c) mine.Contains(c)).ToArray
            Assert.True(logger.WaitFor(Function() listed().Length = 4), "the window lists " & String.Join(" ", logger.OnUi(listed)))
            If Not shown Then logger.OnUi(Sub() amq.mnu_SN.PerformClick())
            logger.OnUi(Sub() GetType(ListView).GetMethod("OnColumnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(amq.MultList, {New ColumnClickEventArgs(sn.Index)}))
            ' Lowest first, as numbers; the spot without a figure counts as 0.
            Dim expected As String() = {"ZD2SPT", "ZD4SPT", "ZD3SPT", "ZD1SPT"}
            Assert.True(logger.WaitFor(Function() listed().SequenceEqual(expected)), "the window lists " & String.Join(" ", logger.OnUi(listed)))
        Finally
            logger.OnUi(Sub()
                            If sn.IsVisible <> shown Then amq.mnu_SN.PerformClick()
                            For i As Integer = 0 To 3
                                PacketManager.DeleteExactSpot(mine(i), 14021 + i)
                            Next
                            amq.Close()
                        End Sub)
        End Try
    End Sub

    ''' <summary>The rows of the call in the current contest.</summary>
    Private Shared Function RowsOf(ByVal aCall As String) As Integer
        Dim p As New List(Of SQLiteParameter) From {New SQLiteParameter("@Call", aCall), New SQLiteParameter("@NR", Station.CurrentContestInstance.ContestNR)}
        Return CInt(DXLogDb.ExecuteScalar("Select count(*) from DXLOG where Call = @Call and ContestNr = @NR", p))
    End Function

    <Fact>
    Public Sub AContactANetworkedStationLogsIsLoggedHereAndGoesWhenThatStationDeletesIt()
        Dim manager As MultiOpManager = MultiOpMgr
        Try
            ' A station of the network, its messages handed over as its connection does.
            Dim peer As MultiStation = logger.OnUi(Function()
                                                       MultiOpMgr = New MultiOpManager
                                                       MultiOpMgr.Add(MultiOpMgr.CreateStation(Utility.LocalIP, Utility.LocalHostName, True))
                                                       Return MultiOpMgr.CreateStation("127.0.0.1", "PEERSPT")
                                                   End Function)
            Dim c As Contact = logger.OnUi(Function()
                                               Dim ct As New Contact With {.CallSign = "ZD5SPT"}
                                               ct.NetBiosName = "PEERSPT"
                                               ct.UpdateContactInfoOn(Station.ActiveRadio)
                                               ct.Timestamp = ct.Timestamp.AddTicks(-(ct.Timestamp.Ticks Mod TimeSpan.TicksPerSecond))
                                               Return ct
                                           End Function)
            logger.OnUi(Sub() peer.DataArrivalProcessing("QSO", PctAppend(uTS(#1/1/1900#)) & c.QSOString))
            Assert.Equal(1, RowsOf("ZD5SPT"))
            logger.OnUi(Sub() peer.DataArrivalProcessing("QSODELETE", PctAppend(c.CallSign) & PctAppend(uTS(c.Timestamp))))
            Assert.Equal(0, RowsOf("ZD5SPT"))
        Finally
            MultiOpMgr = manager
        End Try
    End Sub

    <Fact>
    Public Sub ASpotFromAStationWithoutAClusterGoesToTheNetworkMaster()
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        Dim manager As MultiOpManager = MultiOpMgr
        Dim networked As Boolean = IsMultiUser
        Dim master As MultiStation = Nothing
        Try
            ' The master of the network has the cluster; this station has none open.
            master = logger.OnUi(Function()
                                     MultiOpMgr = New MultiOpManager
                                     Dim m As MultiStation = MultiOpMgr.CreateStation("127.0.0.1", "MASTERSPT")
                                     m.Port = CUInt(port)
                                     m.IsMaster = True
                                     MultiOpMgr.Add(m)
                                     m.OpenWriterConnection()
                                     Return m
                                 End Function)
            Dim accept = listener.AcceptTcpClientAsync()
            Assert.True(accept.Wait(10000) AndAlso logger.WaitFor(Function() master.IsWriterConnected()), "no connection to the master")
            IsMultiUser = True
            Dim freq As Double = logger.OnUi(Function() Station.ActiveRadio.Frequency)
            logger.OnUi(Sub()
                            w.CallSign.Text = "ZD4NET"
                            w.EntryWindow_KeyDown(w, New KeyEventArgs(Keys.Alt Or Keys.P))
                        End Sub)
            Using client As TcpClient = accept.Result, s As NetworkStream = client.GetStream
                s.ReadTimeout = 10000
                Dim text As New StringBuilder
                Do Until text.ToString.Contains("~")
                    text.Append(ChrW(s.ReadByte()))
                Loop
                Assert.EndsWith("%PACKETSTRING%DX " & freq.ToString("0.0", Globalization.CultureInfo.InvariantCulture) & " ZD4NET%~", text.ToString)
            End Using
        Finally
            IsMultiUser = networked
            logger.OnUi(Sub()
                            master?.CloseWriter()
                            MultiOpMgr = manager
                            w.CallSign.Text = ""
                        End Sub)
            listener.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub AStationsChecksumOfALogWhoseCrcIsAtOrAbove2To31IsConfirmed()
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim manager As MultiOpManager = MultiOpMgr
        Dim atAll As Boolean = IsLogQsAtAllStations
        Dim peer As MultiStation = Nothing
        Try
            ' A station of the network, its messages handed over as its connection does; this
            ' station answers it on its own connection to that station.
            peer = logger.OnUi(Function()
                                   MultiOpMgr = New MultiOpManager
                                   MultiOpMgr.Add(MultiOpMgr.CreateStation(Utility.LocalIP, Utility.LocalHostName, True))
                                   Dim p As MultiStation = MultiOpMgr.CreateStation("127.0.0.1", "PEERCRC")
                                   p.Port = CUInt(CType(listener.LocalEndpoint, IPEndPoint).Port)
                                   MultiOpMgr.Add(p)
                                   p.OpenWriterConnection()
                                   Return p
                               End Function)
            Dim accept = listener.AcceptTcpClientAsync()
            Assert.True(accept.Wait(10000) AndAlso logger.WaitFor(Function() peer.IsWriterConnected()), "no connection to the peer")
            IsLogQsAtAllStations = True
            ' Contacts are logged until this station's checksum of the last two hours is a CRC at
            ' or above 2^31 (about every second log is).
            Dim ts As Date = SharedCode.GMTNow().AddHours(-1)
            ts = ts.AddTicks(-(ts.Ticks Mod TimeSpan.TicksPerMinute))
            Dim crc = Function() ComputeCheckSum(ts, Utility.LocalHostName, 120, True) And &HFFFFFFFFL
            Dim n As Integer = 0
            Do While logger.OnUi(crc) < &H80000000L
                n += 1
                EnterCall("ZD" & n & "CRC")
            Loop
            Dim signed As Integer = CInt(logger.OnUi(crc) - &H100000000L)
            ' The peer has the same contacts: its checksum is this station's.
            logger.OnUi(Sub() peer.DataArrivalProcessing("CHECKSUM", PctAppend(uTS(ts)) & PctAppend(uTS(ts.AddMinutes(120))) & PctAppend(signed) &
                                                          PctAppend(Station.CurrentContest.Name) & PctAppend(Station.MyCall) & PctAppend(120) & PctAppend(False) & PctAppend(False)))
            Using client As TcpClient = accept.Result, s As NetworkStream = client.GetStream
                s.ReadTimeout = 10000
                Dim text As New StringBuilder
                Do Until text.ToString.Contains("CONFIRMED%") AndAlso text.ToString.EndsWith("~")
                    text.Append(ChrW(s.ReadByte()))
                Loop
                Assert.Contains("CONFIRMED%" & PctAppend(uTS(ts)) & PctAppend(uTS(ts.AddMinutes(120))) & PctAppend(signed) & PctAppend(120), text.ToString)
            End Using
        Finally
            IsLogQsAtAllStations = atAll
            logger.OnUi(Sub()
                            peer?.CloseWriter()
                            MultiOpMgr = manager
                        End Sub)
            listener.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub ALoggedContactAndTheNewScoreAreBroadcastAsXml()
        Using udp As New UdpClient(New IPEndPoint(IPAddress.Loopback, 0))
            Dim addr As String() = {"127.0.0.1:" & CType(udp.Client.LocalEndPoint, IPEndPoint).Port}
            Dim before = (N1MMIF.IsBroadcastContactNonRealtime, N1MMIF.IsBroadcastScoreUDP, N1MMIF.BroadcastContactAddrs, N1MMIF.BroadcastScoreAddrs)
            N1MMIF.BroadcastContactAddrs = addr
            N1MMIF.BroadcastScoreAddrs = addr
            N1MMIF.IsBroadcastContactNonRealtime = True
            N1MMIF.IsBroadcastScoreUDP = True
            Try
                EnterCall("ZD9SPT")
                Dim roots As New List(Of String)
                For i As Integer = 1 To 2
                    Dim received = udp.ReceiveAsync()
                    Assert.True(received.Wait(10000), "no datagram")
                    Dim xml As XElement = XElement.Parse(Encoding.UTF8.GetString(received.Result.Buffer))
                    roots.Add(xml.Name.LocalName)
                    If xml.Name.LocalName = "contactinfo" Then Assert.Equal("ZD9SPT", xml.Element("call").Value)
                Next
                Assert.Equal({"contactinfo", "dynamicresults"}, roots.OrderBy(Function(r) r))
            Finally
                N1MMIF.IsBroadcastContactNonRealtime = before.Item1
                N1MMIF.IsBroadcastScoreUDP = before.Item2
                N1MMIF.BroadcastContactAddrs = before.Item3
                N1MMIF.BroadcastScoreAddrs = before.Item4
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub TheApplicationInfoIsBroadcastWhenTheProgramHasStarted()
        Using udp As New UdpClient(New IPEndPoint(IPAddress.Loopback, 0))
            Dim before = (N1MMIF.IsBroadcastAppInfo, N1MMIF.BroadcastAppAddrs)
            N1MMIF.BroadcastAppAddrs = {"127.0.0.1:" & CType(udp.Client.LocalEndPoint, IPEndPoint).Port}
            N1MMIF.IsBroadcastAppInfo = True
            Try
                ' The work the main window does once it is loaded and shown.
                logger.OnUi(Sub() w.GetType().GetMethod("DoAdditionalWorkAfterLoadAndShown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(w, Nothing))
                Dim received = udp.ReceiveAsync()
                Assert.True(received.Wait(10000), "no datagram")
                Dim xml As XElement = XElement.Parse(Encoding.UTF8.GetString(received.Result.Buffer))
                Assert.Equal(("AppInfo", CStr(Station.CurrentContestInstance.ContestNR)), (xml.Name.LocalName, xml.Element("contestnr").Value))
            Finally
                N1MMIF.IsBroadcastAppInfo = before.Item1
                N1MMIF.BroadcastAppAddrs = before.Item2
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ATunedRadioIsBroadcastAsRadioInfo()
        Using udp As New UdpClient(New IPEndPoint(IPAddress.Loopback, 0))
            Dim before = (N1MMIF.IsBroadcastRadio, N1MMIF.BroadcastRadioAddrs)
            Dim radio As RadioInterface = logger.OnUi(Function() Station.ActiveRadio)
            Dim freq As Double = logger.OnUi(Function() radio.Frequency)
            N1MMIF.BroadcastRadioAddrs = {"127.0.0.1:" & CType(udp.Client.LocalEndPoint, IPEndPoint).Port}
            N1MMIF.IsBroadcastRadio = True
            Try
                ' No stereo switch has been made yet.
                logger.OnUi(Sub() radio.SetFrequency(freq + 1))
                Dim received = udp.ReceiveAsync()
                Assert.True(received.Wait(10000), "no datagram")
                Dim xml As XElement = XElement.Parse(Encoding.UTF8.GetString(received.Result.Buffer))
                Assert.Equal(("RadioInfo", CLng((freq + 1) * 100), "False"), (xml.Name.LocalName, CLng(xml.Element("Freq").Value), xml.Element("IsStereo").Value))
            Finally
                N1MMIF.IsBroadcastRadio = before.Item1
                N1MMIF.BroadcastRadioAddrs = before.Item2
                logger.OnUi(Sub() radio.SetFrequency(freq))
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub TheScoreReportTimerPostsTheScoreToTheConfiguredAddress()
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim location As String = RunningScoreLocation
        Dim wasOn As Boolean = N1MMIF.IsBroadcastScore
        Dim interval As Integer = logger.OnUi(Function() w.ScoreReportingTimer.Interval)
        Try
            RunningScoreLocation = SetRunningScoreURL("http://127.0.0.1:" & CType(listener.LocalEndpoint, IPEndPoint).Port & "/score", "")
            N1MMIF.IsBroadcastScore = True
            logger.OnUi(Sub()
                            w.ScoreReportingTimer.Interval = 100
                            w.ScoreReportingTimer.Enabled = True
                        End Sub)
            Dim accept = listener.AcceptTcpClientAsync()
            Assert.True(accept.Wait(10000), "no score report came")
            logger.OnUi(Sub() w.ScoreReportingTimer.Enabled = False)
            Using client As TcpClient = accept.Result, s As NetworkStream = client.GetStream, reader As New StreamReader(s, Encoding.ASCII)
                s.ReadTimeout = 10000
                Assert.Equal("POST /score HTTP/1.1", reader.ReadLine())
                Dim length As Integer = 0
                Dim line As String = reader.ReadLine()
                Do While line.Length > 0
                    If line.StartsWith("Content-Length:", StringComparison.OrdinalIgnoreCase) Then length = CInt(line.Substring(15).Trim)
                    line = reader.ReadLine()
                Loop
                Dim body(length - 1) As Char
                reader.ReadBlock(body, 0, length)
                Assert.Contains("<dynamicresults>", Uri.UnescapeDataString(New String(body)))
                Dim ok As Byte() = Encoding.ASCII.GetBytes("HTTP/1.1 200 OK" & vbCrLf & "Content-Length: 0" & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                s.Write(ok, 0, ok.Length)
            End Using
        Finally
            logger.OnUi(Sub()
                            w.ScoreReportingTimer.Enabled = False
                            w.ScoreReportingTimer.Interval = interval
                        End Sub)
            N1MMIF.IsBroadcastScore = wasOn
            RunningScoreLocation = location
            listener.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub CtrlBPressedTwiceInTheAvailableWindowTogglesDuelingCQsTwice()
        logger.OnUi(Sub() w.mnu_WindowAvailableMultsAndQs.PerformClick())
        Dim amq As AvailableMultsAndQs = logger.OnUi(Function() Application.OpenForms.OfType(Of AvailableMultsAndQs).Single)
        Dim wasDueling As Boolean = IsDuelingCQs
        Dim wasRepeat As Boolean = IsCQRepeat
        ' A separate press each time: the key goes down and comes up again.
        Dim press = Sub()
                        logger.OnUi(Sub()
                                        Dim ctrlB As New KeyEventArgs(Keys.B Or Keys.Control)
                                        GetType(Control).GetMethod("OnKeyDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(amq, {ctrlB})
                                        GetType(Control).GetMethod("OnKeyUp", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(amq, {ctrlB})
                                    End Sub)
                    End Sub
        Try
            press()
            Assert.True(logger.WaitFor(Function() IsDuelingCQs <> wasDueling), "the first Ctrl+B")
            press()
            Assert.True(logger.WaitFor(Function() IsDuelingCQs = wasDueling), "the second Ctrl+B")
        Finally
            If IsDuelingCQs <> wasDueling Then logger.OnUi(Sub() w.EntryWindow_KeyDown(w, New KeyEventArgs(Keys.B Or Keys.Control)))
            If IsCQRepeat <> wasRepeat Then logger.OnUi(Sub() w.EntryWindow_KeyDown(w, New KeyEventArgs(Keys.R Or Keys.Alt)))
            logger.OnUi(Sub() amq.Close())
        End Try
    End Sub

    <Fact>
    Public Sub ASpotSavedToThePacketDatabaseUnderACommaDecimalCultureIsRatedWithoutAnError()
        Dim wasSave As Boolean = IsSaveSpotsToDatabase
        Dim errorsBefore As Integer = logger.LoggedExceptions().Length
        Try
            IsSaveSpotsToDatabase = True
            logger.OnUi(Sub()
                            Dim culture As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
                            System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("de-DE")
                            Try
                                Packet.AddRowForImmediateProcessing("ZD5SPT", SharedCode.GMTNow(), 14025, "CW", 0, "K9TST")
                            Finally
                                System.Threading.Thread.CurrentThread.CurrentCulture = culture
                            End Try
                        End Sub)
            Assert.Empty(logger.LoggedExceptions().Skip(errorsBefore))
        Finally
            IsSaveSpotsToDatabase = wasSave
            logger.OnUi(Sub() PacketManager.DeleteExactSpot("ZD5SPT", 14025))
        End Try
    End Sub
    <Fact>
    Public Sub AMessageWhoseFirstCharacterArrivesAloneAfterATildeIsQueuedWhole()
        Dim manager As MultiOpManager = MultiOpMgr
        Try
            ' A station not added to the manager: its messages stay queued for the test to read.
            Dim peer As MultiStation = logger.OnUi(Function()
                                                       MultiOpMgr = New MultiOpManager
                                                       Return MultiOpMgr.CreateStation("127.0.0.1", "PEERTLD")
                                                   End Function)
            logger.OnUi(Sub()
                            peer.DataArrivalQueing("00%PEERTLD%TALK%one%~0")
                            peer.DataArrivalQueing("0%PEERTLD%TALK%two%~")
                        End Sub)
            Dim queue = CType(GetType(MultiStation).GetField("receivedMessageQueueHighPriority", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(peer), Concurrent.ConcurrentQueue(Of Tuple(Of String, String)))
            Assert.Equal({"TALK", "TALK"}, queue.Select(Function(m) m.Item1).ToArray)
        Finally
            MultiOpMgr = manager
        End Try
    End Sub
    <Fact>
    Public Sub AClubNameWithAnAmpersandIsSentInWellFormedScoreXml()
        Dim club As String = logger.OnUi(Function() Station.Club)
        Try
            Dim text As String = logger.OnUi(Function()
                                                 Station.Club = "Rock & Roll <DX> Club"
                                                 Return Score.XMLDescription()
                                             End Function)
            Dim start As Integer = text.IndexOf("<dynamicresults>")
            Dim xml As XElement = XElement.Parse(text.Substring(start, text.IndexOf("</dynamicresults>") + "</dynamicresults>".Length - start))
            Assert.Equal("Rock & Roll <DX> Club", xml.Element("club").Value)
        Finally
            logger.OnUi(Sub() Station.Club = club)
        End Try
    End Sub
End Class
