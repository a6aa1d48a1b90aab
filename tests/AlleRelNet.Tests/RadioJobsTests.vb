Imports System.Data.SQLite
Imports System.Threading
Imports System.Windows.Forms

''' <summary>
''' The radio jobs of the entry window. The radio is the stand-in stubs/rig/rigsim (Kenwood text
''' CAT) on a pseudo-terminal linked as COM47 in the working folder, which Mono opens only with
''' stubs/rotor/libptyshim.so preloaded into the test run (build-and-test.sh does it).
''' </summary>
<Collection("Logger")>
Public Class RadioJobsTests
    Private ReadOnly logger As StartedLogger
    Private ReadOnly w As EntryWindow

    Public Sub New(logger As StartedLogger)
        Me.logger = logger
        w = logger.Window
    End Sub

    Private Shared Function RepoFile(ByVal relative As String) As String
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(dir, relative))
            dir = Path.GetDirectoryName(dir.TrimEnd("/"c))
        Loop
        Return Path.Combine(dir, relative)
    End Function

    ''' <summary>
    ''' Port 1 set for a radio, and Config > Configure Ports closed with OK (the test's dialog
    ''' answerer presses it): the radios are set up on the ports.
    ''' </summary>
    Private Sub ConfigureRadio1(ByVal comPort As Integer, ByVal radioType As Integer, ByVal radioName As String)
        logger.OnUi(Sub()
                        SaveCYRETECSetting("ComPortNum1", comPort)
                        SaveCYRETECSetting("RadioType1", radioType)
                        SaveCYRETECSetting("RadioName1", radioName)
                        CYRETECPorts.GetSettings()
                        logger.MenuItem("mnu_ToolsConfigure").PerformClick()
                    End Sub)
    End Sub

    Private Sub EnterInCallBox(ByVal text As String)
        logger.OnUi(Sub()
                        w.CallSign.Text = text
                        w.EntryWindow_KeyDown(w, New KeyEventArgs(Keys.Return))
                    End Sub)
    End Sub

    <Fact>
    Public Sub TheRadiosFrequencyAndModeShowGoIntoTheContactAndATypedFrequencyTunesIt()
        Dim rigFreq As Long = 0
        Dim rig As Process = Process.Start(New ProcessStartInfo(RepoFile("stubs/rig/rigsim"), "-l COM47 -f 7012000 -m 3") With {
                                           .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardInput = True, .RedirectStandardError = True})
        AddHandler rig.OutputDataReceived, Sub(s, e)
                                               If e.Data IsNot Nothing AndAlso e.Data.StartsWith("freq ") Then rigFreq = CLng(e.Data.Split(" "c)(1))
                                           End Sub
        rig.BeginOutputReadLine()
        Dim manualFreq As Double = logger.OnUi(Function() Station.leftRadio.Frequency)
        Try
            ' A program start: a loaded machine may take seconds.
            Assert.True(SpinWait.SpinUntil(Function() rigFreq = 7012000, 30000), "the radio stand-in did not start")
            ConfigureRadio1(47, 100, "Kenwood")
            Assert.True(logger.WaitFor(Function() w.Text.StartsWith("7012.00 CW Kenwood")), "the entry window shows: " & logger.OnUi(Function() w.Text))

            ' The operator turns the radio to USB; a frequency typed in the call box tunes it.
            rig.StandardInput.WriteLine("MD2;")
            EnterInCallBox("14030")
            Assert.True(SpinWait.SpinUntil(Function() rigFreq = 14030000, 5000), "the radio is at " & rigFreq)
            Assert.True(logger.WaitFor(Function() w.Text.StartsWith("14030.00 USB")), "the entry window shows: " & logger.OnUi(Function() w.Text))

            EnterInCallBox("N1RIG")
            Dim p As New List(Of SQLiteParameter) From {New SQLiteParameter("@Call", "N1RIG")}
            Using rdr As SQLiteDataReader = DXLogDb.ExecuteQuery("Select Freq, Mode, RadioInterfaced from DXLOG where Call = @Call order by ID desc", p)
                Assert.True(rdr.Read())
                Assert.Equal((14030.0, "USB", 1), (CDbl(rdr("Freq")), CStr(rdr("Mode")), CInt(rdr("RadioInterfaced"))))
            End Using
        Finally
            ' The port is let go while the radio still answers: a vanished device makes its reads fail.
            ConfigureRadio1(0, 0, "Manual")
            rig.Kill()
            logger.OnUi(Sub() Station.leftRadio.SetFrequency(manualFreq, False, False, False, True))
        End Try
        ' The port taken out of the settings is let go.
        Assert.True(logger.WaitFor(Function() Not PortManager.ForHardware(47).SerialPort.IsOpen), "COM47 stays open")
    End Sub

    <Fact>
    Public Sub AltJSendsTheRotorProgramTheTypedBearing()
        Dim rotorProgram As New Net.Sockets.UdpClient(New Net.IPEndPoint(Net.IPAddress.Loopback, 0))
        rotorProgram.Client.ReceiveTimeout = 5000
        ' The rotor program's address as the Configurer stores it (its OK turns the default into an address).
        Dim rotorAddrs As String() = N1MMIF.BroadcastRotorAddrs
        Try
            N1MMIF.BroadcastRotorAddrs = {"127.0.0.1:" & CType(rotorProgram.Client.LocalEndPoint, Net.IPEndPoint).Port}
            logger.OnUi(Sub()
                            w.CallSign.Text = "90"
                            w.EntryWindow_KeyDown(w, New KeyEventArgs(Keys.J Or Keys.Alt))
                        End Sub)
            Dim order As String = System.Text.Encoding.ASCII.GetString(rotorProgram.Receive(Nothing))
            Assert.Contains("<goazi>90.0</goazi>", order)
        Finally
            N1MMIF.BroadcastRotorAddrs = rotorAddrs
            rotorProgram.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AnAntennaRowSavedByTheConfigurersOkIsTheRadiosAntennaWithoutABandChange()
        ' The Antennas grid's row 40 filled (or emptied again) and the Configurer closed with OK.
        Dim okWith = Sub(antenna As String, bands As String)
                         logger.OnUi(Sub()
                                         Dim cfg As New Configurer
                                         cfg.Show(w)
                                         Dim row As DataRow = DirectCast(cfg.AntennaDataGridView.DataSource, DataTable).Select("Code = 40")(0)
                                         row("Antenna") = antenna
                                         row("Bands") = bands
                                         cfg.cmdOk.PerformClick()
                                     End Sub)
                     End Sub
        Dim freq As Double = logger.OnUi(Function() Station.leftRadio.Frequency)
        Try
            logger.OnUi(Sub() Station.leftRadio.SetFrequency(14025, False, False, False, True))
            okWith("Tri", "14 21 28")
            Assert.Equal(40S, logger.OnUi(Function() Station.leftRadio.AntennaCode))
        Finally
            okWith("", "")
            logger.OnUi(Sub() Station.leftRadio.SetFrequency(freq, False, False, False, True))
        End Try
    End Sub

    <Fact>
    Public Sub RotorBoxesTickedInTheConfigurerAreReadBackAtTheNextStart()
        ' The rotor program runs (its settings in the test's user folder), so the OK that starts it finds it running.
        Dim start As New ProcessStartInfo(RepoFile("MelviLorNet/src/bin/Debug/net48/MelviLor.Net.exe")) With {.UseShellExecute = False}
        start.EnvironmentVariables("HOME") = logger.UserRoot
        Dim rotorProgram As Process = Process.Start(start)
        Try
            ' Mono's Process.Start returns before the new process runs the program: until then its
            ' command line is the test runner's, and the OK would not find the rotor program.
            Assert.True(SpinWait.SpinUntil(Function() IsRotorExeOpen(), 30000), "the rotor program is not seen running")
            logger.OnUi(Sub()
                            Dim cfg As New Configurer
                            cfg.Show(w)
                            For Each box As CheckBox In {cfg.StartRotorProgram, cfg.FixedDirectionalAutoSelect, cfg.DisplayMyRotors, cfg.DisplayNetworkRotors}
                                box.Checked = True
                            Next
                            cfg.cmdOk.PerformClick()
                        End Sub)
            ' What the next start reads back.
            logger.OnUi(Sub()
                            IsDisplayMyRotors = False
                            IsDisplayNetworkRotors = False
                            ReadSettings()
                            N1MMIF.Initialize()
                        End Sub)
            Assert.Equal((True, True, True, True), (N1MMIF.IsStartRotorProgram, N1MMIF.IsFixedDirectionalAutoSelect, IsDisplayMyRotors, IsDisplayNetworkRotors))
        Finally
            logger.OnUi(Sub()
                            For Each key As String In {"IsStartRotorProgram", "IsFixedDirectionalAutoSelect", "Display My Rotors", "Display All Rotors"}
                                SaveCYRETECSetting(key, False)
                            Next
                            ReadSettings()
                            N1MMIF.Initialize()
                        End Sub)
            rotorProgram.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub AHeadingFromTheNetworkShowsInADrawnRotorWindow()
        Dim heading = Sub(text As String)
                          Using station As New Net.Sockets.UdpClient()
                              Dim datagram As Byte() = System.Text.Encoding.ASCII.GetBytes(text)
                              station.Send(datagram, datagram.Length, "127.0.0.1", 13010)
                          End Using
                      End Sub
        Dim window = Function() If(RotorFormMgr.GetIndex("Beam40") < 0, Nothing, RotorFormInstance(RotorFormMgr.GetIndex("Beam40")))
        Try
            IsDisplayNetworkRotors = True
            heading("Beam40@2700")
            Assert.True(logger.WaitFor(Function() window() IsNot Nothing AndAlso window().Visible AndAlso window().AziLabel.Text = "270°"), "no window shows Beam40's heading")
            ' Made on the window thread, whose message loop draws it and takes the next heading.
            Assert.False(logger.OnUi(Function() window().InvokeRequired))
            heading("Beam40@900")
            Assert.True(logger.WaitFor(Function() window().AziLabel.Text = "90°"), "the window shows " & logger.OnUi(Function() window().AziLabel.Text))
        Finally
            IsDisplayNetworkRotors = False
            ' Hidden by its own thread (a window of another thread would wait for it forever).
            Dim f As RotorForm = window()
            If f IsNot Nothing Then f.BeginInvoke(New Action(AddressOf f.Hide))
            RotorFormMgr.Remove("Beam40")
        End Try
    End Sub

    <Fact>
    Public Sub AnElementClickedInTheDigitalReceiveWindowGoesIntoTheExchange()
        Try
            logger.OnUi(Sub() w.stn_NextDigitalElementReceived("TX14"))
            Assert.Equal("TX14", logger.OnUi(Function() w.Exchange1Text.Text))
        Finally
            logger.OnUi(Sub() w.Exchange1Text.Text = "")
        End Try
    End Sub

    ''' <summary>A big-endian field list as the weak-signal program's UDP messages carry them.</summary>
    Private Shared Function QtFields(ParamArray fields As Object()) As Byte()
        Dim bytes As New List(Of Byte)
        For Each f As Object In fields
            Dim b As Byte() = If(TypeOf f Is String, System.Text.Encoding.UTF8.GetBytes(CStr(f)), BitConverter.GetBytes(CUInt(f)))
            If TypeOf f Is String Then bytes.AddRange(BitConverter.GetBytes(CUInt(b.Length)).Reverse())
            bytes.AddRange(If(TypeOf f Is String, b, b.Reverse()))
        Next
        Return bytes.ToArray
    End Function

    <Fact>
    Public Sub AContactTheWeakSignalProgramLogsOverUdpIsLogged()
        Dim reader As WSJTCode = Nothing
        Try
            logger.OnUi(Sub()
                            SaveCYRETECSetting("EnableWSJTJTDXUDPReader", True)
                            SaveCYRETECSetting("WSJTJTDXUDPPort", 52237)
                            ' as the entry window's start makes radio 1's reader
                            reader = New WSJTCode()
                            reader.Initialize(1)
                            reader.Show()
                            reader.Visible = False
                            DigitalMMTYIo.WSJTCode1 = reader
                        End Sub)
            Dim adif As String = "<call:5>N1WSJ <band:3>20m <mode:3>FT8 <freq:9>14.074500 <qso_date:8>" & Date.UtcNow.ToString("yyyyMMdd") & " <time_on:6>" & Date.UtcNow.ToString("HHmmss") & " <rst_sent:3>-10 <rst_rcvd:3>-12 <eor>"
            Using program As New Net.Sockets.UdpClient()
                Dim datagram As Byte() = QtFields(&HADBCCBDAUI, 2UI, 12UI, "WSJT-X", adif)
                program.Send(datagram, datagram.Length, "127.0.0.1", 52237)
            End Using
            Dim p As New List(Of SQLiteParameter) From {New SQLiteParameter("@Call", "N1WSJ")}
            Assert.True(logger.WaitFor(Function() CInt(DXLogDb.ExecuteScalar("Select count(*) from DXLOG where Call = @Call and Mode = 'FT8'", p)) > 0))
        Finally
            logger.OnUi(Sub()
                            reader?.Close()
                            DigitalMMTYIo.WSJTCode1 = Nothing
                            SaveCYRETECSetting("EnableWSJTJTDXUDPReader", False)
                            SaveCYRETECSetting("WSJTJTDXUDPPort", 2237)
                        End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub InSO2RADecodeOfRadio2sWeakSignalProgramShowsInTheBandListOpenedInEntryWindow2()
        Dim so2r As SO2RSetup = logger.OnUi(Function() New SO2RSetup)
        Dim port2 As String = logger.OnUi(Function() GetCYRETECSetting("WSJTJTDXUDPPort2", "2239"))
        Try
            Dim window2 As EntryWindow = logger.OnUi(Function()
                                                         Dim ew As EntryWindow = so2r.Open()
                                                         SaveCYRETECSetting("EnableWSJTJTDXUDPReader2", True)
                                                         SaveCYRETECSetting("WSJTJTDXUDPPort2", 52239)
                                                         Return ew
                                                     End Function)
            logger.OnUi(Sub() window2.mnu_OpenWSJTBandList.PerformClick())
            Dim decode As Byte() = QtFields(&HADBCCBDAUI, 2UI, 2UI, "WSJT-X").Concat({CByte(1)}).Concat(QtFields(43200000UI, 5UI)) _
                                   .Concat(BitConverter.GetBytes(0.2).Reverse()).Concat(QtFields(1500UI, "~", "CQ K1ABC FN42")).ToArray
            Using program As New Net.Sockets.UdpClient()
                program.Send(decode, decode.Length, "127.0.0.1", 52239)
            End Using
            Assert.True(logger.WaitFor(Function() DigitalMMTYIo.WSJTBandDetails2.Controls.OfType(Of ListView).Single.Items.Cast(Of ListViewItem) _
                                                   .Any(Function(row) row.SubItems(3).Text = "CQ K1ABC FN42")), "radio 2's band list shows no decode")
        Finally
            logger.OnUi(Sub()
                            DigitalMMTYIo.WSJTCode2?.Close()
                            DigitalMMTYIo.WSJTCode2 = Nothing
                            DigitalMMTYIo.WSJTBandDetails2?.Close()
                            DigitalMMTYIo.WSJTBandDetails2 = Nothing
                            SaveCYRETECSetting("EnableWSJTJTDXUDPReader2", False)
                            SaveCYRETECSetting("WSJTJTDXUDPPort2", port2)
                            so2r.Restore()
                        End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub APortSavedAsTwoRadioPortByAnOldVersionIsReadBackAsAnMK2RPort()
        ' An old version's settings: the port flagged as the two-radio port, no protocol chosen.
        Dim port As New CYRETECPort With {.PortNumber = 7, .CYRETECCommPort = New CYRETECComm}
        Try
            logger.OnUi(Sub()
                            SaveCYRETECSetting("IsMK2RPort7", True)
                            SaveCYRETECSetting("TwoRadioProtocol7", "None")
                            port.GetSettings()
                        End Sub)
            Assert.Equal(("MK2R", True), (port.TwoRadioProtocol, port.IsMK2RPort))
        Finally
            logger.OnUi(Sub() SaveCYRETECSetting("IsMK2RPort7", False))
        End Try
    End Sub

    <Fact>
    Public Sub AFrequencyHeardInARadioModeAliasIsKeptUnderItsBandMode()
        ' DIG is the radio's name for RTTY, CW/DIG for CW.
        Dim mgr As New FrequencyManager
        Dim rtty As BandModeFrequency = logger.OnUi(Function() mgr.AddReplace("DIG", 14085.0))
        Dim cw As BandModeFrequency = logger.OnUi(Function() mgr.AddReplace("CW/DIG", 14025.0))
        Assert.Equal("RTTY 14085", If(rtty Is Nothing, "", rtty.Mode & " " & rtty.Frequency))
        Assert.Equal("CW 14025", If(cw Is Nothing, "", cw.Mode & " " & cw.Frequency))
    End Sub

    <Fact>
    Public Sub ARotorAddedWhenAllSlotsAreTakenGetsNoneAndOneAddedAfterARemoveGetsTheFreedSlot()
        Dim mgr As New RotorFormManager
        For i As Integer = 0 To 20
            Assert.Equal(CShort(i), mgr.Add("Rotor" & i))
        Next
        Assert.Equal(-1S, mgr.Add("Rotor21"))
        Assert.Equal(5S, mgr.Remove("Rotor5"))
        Assert.Equal(5S, mgr.Add("Rotor22"))
    End Sub

    <Fact>
    Public Sub ARadioLinkOverTcpClosedAndOpenedAgainStillHearsTheRadio()
        ' The radio's network end, as a TCP radio or the panadapter of a networked radio.
        Dim radioEnd As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        radioEnd.Start()
        Dim port As Integer = CType(radioEnd.LocalEndpoint, Net.IPEndPoint).Port
        Dim heard As New System.Collections.Concurrent.ConcurrentQueue(Of String)
        Dim link As New AsyncTcpClient()
        Dim first As Net.Sockets.Socket = Nothing
        Dim second As Net.Sockets.Socket = Nothing
        Try
            Assert.True(link.TryConnect("127.0.0.1", port, 5, Sub(bytes, text, count) heard.Enqueue(text)))
            first = radioEnd.AcceptSocket()
            first.Send(System.Text.Encoding.ASCII.GetBytes("FA00014025000;"))
            Assert.True(SpinWait.SpinUntil(Function() heard.Contains("FA00014025000;"), 5000), "the first link hears nothing")

            ' The address is changed and back (or a send failed): the link is closed and opened again.
            link.Close()
            Assert.True(link.TryConnect("127.0.0.1", port, 5, Sub(bytes, text, count) heard.Enqueue(text)))
            second = radioEnd.AcceptSocket()
            second.Send(System.Text.Encoding.ASCII.GetBytes("FA00007012000;"))
            Assert.True(SpinWait.SpinUntil(Function() heard.Contains("FA00007012000;"), 5000), "the link opened again hears nothing")
        Finally
            first?.Close()
            second?.Close()
            link.Close()
            radioEnd.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub AnElecraftReportingTransmitInItsStatusIsSeenTransmitting()
        ' The status reply: frequency, blanks, RIT offset, RIT and XIT off, a blank, memory 00,
        ' then transmit on (offset 28), mode CW and the remaining flags off.
        Dim status As Byte() = System.Text.Encoding.ASCII.GetBytes("IF00014025000     +000000 0013000001 ;")
        Dim radio As New RadioInterface()
        logger.OnUi(Sub() radio.InterpretK3Response(status))
        Assert.True(radio.RadioReportedTxState)
    End Sub
End Class
