Imports System.Windows.Forms

''' <summary>
''' The digital jobs with a serial TNC. The TNC is a socat pseudo-terminal pair: one end linked
''' under a COM name in the working folder (the logger's port), the other written as the TNC sends.
''' Mono opens it only with stubs/rotor/libptyshim.so preloaded into the test run.
''' </summary>
<Collection("Logger")>
Public Class DigitalJobsTests
    Private ReadOnly logger As StartedLogger
    Private ReadOnly w As EntryWindow

    Public Sub New(logger As StartedLogger)
        Me.logger = logger
        w = logger.Window
    End Sub

    ''' <summary>A TNC linked as comName; its other end is the returned path's file.</summary>
    Private Shared Function StartTnc(ByVal comName As String, ByRef tncEnd As String) As Process
        tncEnd = Path.Combine(Path.GetTempPath(), comName & "-tnc-" & Guid.NewGuid().ToString("N"))
        Dim socat As Process = Process.Start(New ProcessStartInfo("socat", "pty,raw,echo=0,link=" & comName & " pty,raw,echo=0,link=" & tncEnd) With {.UseShellExecute = False})
        Dim linked As String = tncEnd
        Assert.True(Threading.SpinWait.SpinUntil(Function() File.Exists(comName) AndAlso File.Exists(linked), 30000), "socat made no pty pair")
        Return socat
    End Function

    ''' <summary>Text typed in the call box (of radio 1's window unless told) and Enter, as the user types a mode or a frequency.</summary>
    Private Sub EnterInCallBox(ByVal text As String, Optional ByVal window As EntryWindow = Nothing)
        window = If(window, w)
        window.CallSign.Text = text
        window.EntryWindow_KeyDown(window, New KeyEventArgs(Keys.Return))
    End Sub

    ''' <summary>An MMTTY in its own folder whose saved settings have reverse on; it never starts here, so its window never shows.</summary>
    Private Function MmttyWithReverseOn(ByVal folderName As String) As String
        Dim folder As String = Directory.CreateDirectory(Path.Combine(logger.UserRoot, folderName)).FullName
        File.WriteAllText(Path.Combine(folder, "mmtty.exe"), "")
        File.WriteAllText(Path.Combine(folder, "Mmtty.INI"), "[Define]" & vbCrLf & "Rev=1" & vbCrLf)
        Return folder
    End Function

    <Fact>
    Public Sub ALineTheTncSendsOnTheDigitalPortShowsInItsDigitalInterface()
        Dim tncEnd As String = Nothing
        Dim tnc As Process = StartTnc("COM48", tncEnd)
        ' The Digital Interface puts the entry window in RTTY.
        Dim mode As String = logger.OnUi(Function() ModeClass.ContactMode(1))
        Try
            ' Port 2 is COM48, the digital port of Digital Interface 1, whose TNC is a Dxp38.
            logger.OnUi(Sub()
                            SaveCYRETECSetting("ComPortNum2", 48)
                            SaveCYRETECSetting("IsDigitalPort2", True)
                            SaveCYRETECSetting("AssociatedDigWndNr2", 1)
                            SaveCYRETECSetting("DigitalType1", "Dxp38")
                            SaveCYRETECSetting("DILastUsedInterface1", "Dxp38")
                            CYRETECPorts.GetSettings()
                            logger.MenuItem("mnu_WindowDigitalInterface1").PerformClick()
                        End Sub)
            Assert.True(logger.WaitFor(Function() DigitalInterface1 IsNot Nothing AndAlso DigitalInterface1.InterfaceType = "Dxp38"), "the Digital Interface did not start its TNC")
            File.WriteAllText(tncEnd, "CQ TEST DE K1TNC K1TNC" & vbCrLf)
            Assert.True(logger.WaitFor(Function() DigitalInterface1.rtfRX(4).Text.Contains("CQ TEST DE K1TNC K1TNC")), "the receive window shows: " & logger.OnUi(Function() DigitalInterface1.rtfRX(4).Text))
        Finally
            logger.OnUi(Sub()
                            DigitalInterface1?.Close()
                            EnterInCallBox(mode)
                            CYRETECPorts(2).ClosePort()
                            SaveCYRETECSetting("ComPortNum2", 0)
                            SaveCYRETECSetting("IsDigitalPort2", False)
                            SaveCYRETECSetting("AssociatedDigWndNr2", 0)
                            SaveCYRETECSetting("DigitalType1", "None")
                            SaveCYRETECSetting("DILastUsedInterface1", "MMVARI")
                            CYRETECPorts.GetSettings()
                        End Sub)
            tnc.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub TheCwReadersTncPortIsReadIntoItsWindow()
        Dim tncEnd As String = Nothing
        Dim tnc As Process = StartTnc("COM49", tncEnd)
        Dim mode As String = logger.OnUi(Function() ModeClass.ContactMode(1))
        Dim reader As DigitalMultiRXWindow = Nothing
        Try
            ' Radio 1's CW reader reads a TNC on COM49, as its setup box stores it.
            logger.OnUi(Sub()
                            SaveCYRETECSetting("DILastUsedCWInterface1", "TNC")
                            SaveCYRETECSetting("DICWTNCComPort1", "COM49")
                            EnterInCallBox("CW")
                            logger.MenuItem("mnu_WindowCWReader").PerformClick()
                        End Sub)
            reader = logger.OnUi(Function() CType(CWReader1, DigitalMultiRXWindow))
            ' The reader starts its engine five seconds after its window shows (its LoadTimer): up to 30 s.
            Assert.True(logger.WaitFor(Function() reader.MSComm1.IsOpen, 30), "the CW reader did not open its TNC port")
            File.WriteAllText(tncEnd, "CQ CQ DE K9CWR K9CWR K" & vbCrLf)
            Assert.True(logger.WaitFor(Function() reader.rtfRX0.Text.Contains("CQ CQ DE K9CWR K9CWR K")), "the CW reader shows: " & logger.OnUi(Function() reader.rtfRX0.Text))
        Finally
            logger.OnUi(Sub()
                            reader?.Close()
                            EnterInCallBox(mode)
                            SaveCYRETECSetting("DILastUsedCWInterface1", "Fldigi")
                            SaveCYRETECSetting("DICWTNCComPort1", "None")
                        End Sub)
            tnc.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub APskModeTypedInTheCallBoxSetsThePskModemsModeAndSpeed()
        Dim mode As String = logger.OnUi(Function() ModeClass.ContactMode(1))
        Dim errors As Integer = logger.LoggedExceptions.Length
        Try
            ' A sound card on Digital Interface 1 and the default Preferred PSK Interface: the PSK modem.
            logger.OnUi(Sub()
                            SaveCYRETECSetting("DigitalType1", "Soundcard")
                            EnterInCallBox("PSK31")
                        End Sub)
            Assert.True(logger.WaitFor(Function() PSKEngine1 IsNot Nothing AndAlso PSKEngine1.ModeSelect0.Text = "bpsk"), "the PSK modem did not come up in bpsk")
            ' The digital mode a contact is logged with: 2 is PSK31, 3 PSK63.
            Assert.Equal(2S, logger.OnUi(Function() DigitalMMTYIo.DigitalMode))
            logger.OnUi(Sub() EnterInCallBox("PSK63"))
            Assert.Equal(1, logger.OnUi(Function() PSKEngine1.Speed0.SelectedIndex))
            Assert.Equal(3S, logger.OnUi(Function() DigitalMMTYIo.DigitalMode))
            Assert.Empty(logger.LoggedExceptions.Skip(errors))
        Finally
            logger.OnUi(Sub()
                            DigitalInterface1?.Close()
                            EnterInCallBox(mode)
                            SaveCYRETECSetting("DigitalType1", "None")
                        End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub ClosingTheDigitalInterfaceWaitsUntilItsFldigiHasEndedAndFreedItsPort()
        ' Debian's fldigi as the README sets it up: a link named fldigi.exe in its config folder,
        ' whose config lets it quit without asking. It ends about two seconds after it is told to.
        Dim folder As String = Directory.CreateDirectory(Path.Combine(logger.UserRoot, "fldigi")).FullName
        File.WriteAllText(Path.Combine(folder, "fldigi_def.xml"), "<FLDIGI_DEFS><CONFIRMEXIT>0</CONFIRMEXIT></FLDIGI_DEFS>")
        Process.Start(New ProcessStartInfo("ln", "-s /usr/bin/fldigi " & Path.Combine(folder, "fldigi.exe")) With {.UseShellExecute = False}).WaitForExit()
        Dim mode As String = logger.OnUi(Function() ModeClass.ContactMode(1))
        Try
            logger.OnUi(Sub()
                            SaveCYRETECSetting("FldigiPath1", Path.Combine(folder, "fldigi.exe"))
                            SaveCYRETECSetting("DigitalType1", "Soundcard")
                            SaveCYRETECSetting("DILastUsedInterface1", "Fldigi")
                            logger.MenuItem("mnu_WindowDigitalInterface1").PerformClick()
                        End Sub)
            Assert.True(logger.WaitFor(Function() DigitalInterface1 IsNot Nothing AndAlso DigitalInterface1.InterfaceType = "Fldigi"), "the Digital Interface did not start fldigi")
            Call New Net.Sockets.TcpClient("127.0.0.1", 7362).Close()
            logger.OnUi(Sub() DigitalInterface1.Close())
            ' Nothing holds fldigi's XML-RPC port any more, so the next fldigi can take it.
            Assert.Throws(Of Net.Sockets.SocketException)(Sub() Call New Net.Sockets.TcpClient("127.0.0.1", 7362).Close())
        Finally
            logger.OnUi(Sub()
                            DigitalInterface1?.Close()
                            EnterInCallBox(mode)
                            SaveCYRETECSetting("DigitalType1", "None")
                            SaveCYRETECSetting("DILastUsedInterface1", "MMVARI")
                        End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub TheWordUnderTheMouseAtTheStartOfALineIsThatWordUpperCased()
        ' The mouse rests on the first letter of the second received line.
        Dim word As String = logger.OnUi(Function()
                                             Using f As New Form With {.Width = 600, .Height = 200}
                                                 Dim rtb As New RichTextBox With {.Dock = DockStyle.Fill}
                                                 f.Controls.Add(rtb)
                                                 f.Show()
                                                 rtb.Text = "CQ TEST" & vbLf & "k1abc k1abc"
                                                 Dim at As Drawing.Point = rtb.GetPositionFromCharIndex(rtb.Text.IndexOf("k1abc"))
                                                 Return New DigitalProcessing().GetWordUnderMouse(rtb, at.X + 2, at.Y + 2)
                                             End Using
                                         End Function)
        Assert.Equal("K1ABC", word)
    End Sub

    <Fact>
    Public Sub FldigisDialFollowsARadioTunedBelowTenMegahertz()
        Dim folder As String = Directory.CreateDirectory(Path.Combine(logger.UserRoot, "fldigi")).FullName
        File.WriteAllText(Path.Combine(folder, "fldigi_def.xml"), "<FLDIGI_DEFS><CONFIRMEXIT>0</CONFIRMEXIT></FLDIGI_DEFS>")
        If Not File.Exists(Path.Combine(folder, "fldigi.exe")) Then Process.Start(New ProcessStartInfo("ln", "-s /usr/bin/fldigi " & Path.Combine(folder, "fldigi.exe")) With {.UseShellExecute = False}).WaitForExit()
        ' fldigi's dial frequency in Hz, asked over its XML-RPC port.
        Dim dialHz As Func(Of Double) = Function()
                                            Using web As New Net.WebClient()
                                                Dim answer As String = web.UploadString("http://127.0.0.1:7362/RPC2", "<?xml version=""1.0""?><methodCall><methodName>main.get_frequency</methodName><params></params></methodCall>")
                                                Return Double.Parse(Text.RegularExpressions.Regex.Match(answer, "<double>([^<]*)</double>").Groups(1).Value, Globalization.CultureInfo.InvariantCulture)
                                            End Using
                                        End Function
        Dim mode As String = logger.OnUi(Function() ModeClass.ContactMode(1))
        Dim freq As Double = logger.OnUi(Function() Station.leftRadio.Frequency)
        Try
            logger.OnUi(Sub()
                            SaveCYRETECSetting("FldigiPath1", Path.Combine(folder, "fldigi.exe"))
                            SaveCYRETECSetting("DigitalType1", "Soundcard")
                            SaveCYRETECSetting("DILastUsedInterface1", "Fldigi")
                            logger.MenuItem("mnu_WindowDigitalInterface1").PerformClick()
                        End Sub)
            Assert.True(logger.WaitFor(Function() DigitalInterface1 IsNot Nothing AndAlso DigitalInterface1.InterfaceType = "Fldigi"), "the Digital Interface did not start fldigi")
            logger.OnUi(Sub() Station.leftRadio.SetFrequency(3580.125, False, False, False, True))
            ' The radio's 3580.125 kHz, less the audio offset where one is set: not ten times as much.
            Dim last As Double
            Assert.True(Threading.SpinWait.SpinUntil(Function()
                                                         last = dialHz()
                                                         Return Math.Abs(last - 3580125) < 5000
                                                     End Function, 10000), "fldigi's dial is at " & last & " Hz")
        Finally
            logger.OnUi(Sub()
                            DigitalInterface1?.Close()
                            Station.leftRadio.SetFrequency(freq, False, False, False, True)
                            EnterInCallBox(mode)
                            SaveCYRETECSetting("DigitalType1", "None")
                            SaveCYRETECSetting("DILastUsedInterface1", "MMVARI")
                        End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub AligningAPskSignalAlreadyOnItsToneLeavesLocalSpottingOn()
        Dim mode As String = logger.OnUi(Function() ModeClass.ContactMode(1))
        Dim spotting As Boolean = logger.OnUi(Function() IsSpotAllCallsLocally)
        Try
            logger.OnUi(Sub()
                            SaveCYRETECSetting("DigitalType1", "Soundcard")
                            EnterInCallBox("PSK31")
                        End Sub)
            Assert.True(logger.WaitFor(Function() PSKEngine1 IsNot Nothing AndAlso PSKEngine1.ModeSelect0.Text = "bpsk"), "the PSK modem did not come up in bpsk")
            ' The signal on channel 0 already sits on the align tone (1500 Hz by default): nothing moves.
            logger.OnUi(Sub()
                            IsSpotAllCallsLocally = True
                            PSKEngine1.MMVARI.wRxCarrier(0) = CShort(Val(GetCYRETECSetting("DigitalMMVARIAlignFreqOther", "1500")))
                            PSKEngine1.Alignbtn_OnLButtonClick()
                        End Sub)
            Assert.True(logger.OnUi(Function() IsSpotAllCallsLocally), "the align button left local spotting off")
        Finally
            logger.OnUi(Sub()
                            IsSpotAllCallsLocally = spotting
                            DigitalInterface1?.Close()
                            EnterInCallBox(mode)
                            SaveCYRETECSetting("DigitalType1", "None")
                        End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub JTTYTypedInTheCallBoxSetsTheDigitalModeOfJTTY()
        Dim mode As String = logger.OnUi(Function() ModeClass.ContactMode(1))
        Try
            ' No digital interface window is open; the mode is set for the one opened next.
            logger.OnUi(Sub() EnterInCallBox("JTTY"))
            Assert.Equal(26S, logger.OnUi(Function() DigitalMMTYIo.DigitalMode))
        Finally
            logger.OnUi(Sub() EnterInCallBox(mode))
        End Try
    End Sub

    <Fact>
    Public Sub WithReverseOnTheAutomaticTxOffsetIsTakenFromTheUpperTone()
        Dim mode As String = logger.OnUi(Function() ModeClass.ContactMode(1))
        Dim offset As Double = logger.OnUi(Function() Station.leftRadio.DigiOffset)
        Dim auto As Boolean = DigitalMMTYIo.AutoTXOffset
        Dim reverse As Boolean = DigitalMMTYIo.ReverseOn1
        Try
            ' RTTY on radio 1, MMTTY's mark at 2125 Hz with a 170 Hz shift, automatic TX offset and reverse on.
            Dim got As Double = logger.OnUi(Function()
                                                EnterInCallBox("RTTY")
                                                Using di As New DigitalInterface
                                                    di.InitializeHostform(w, 1)
                                                    di.MarkFreq = 2125
                                                    di.ShiftFreq = 170
                                                    DigitalMMTYIo.AutoTXOffset = True
                                                    DigitalMMTYIo.ReverseOn1 = True
                                                    Dim fft As Reflection.MethodInfo = GetType(DigitalInterface).GetMethod("XMMR_OnNotifyFFT", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                                    fft.Invoke(di, {di.XMMR, Activator.CreateInstance(fft.GetParameters()(1).ParameterType)})
                                                End Using
                                                Return Station.leftRadio.DigiOffset
                                            End Function)
            ' RTTY is sent on the lower sideband: the offset is the upper tone, 2295 Hz, below the dial.
            Assert.Equal(-2.295, got, 6)
        Finally
            DigitalMMTYIo.AutoTXOffset = auto
            DigitalMMTYIo.ReverseOn1 = reverse
            logger.OnUi(Sub()
                            Station.leftRadio.DigiOffset = offset
                            EnterInCallBox(mode)
                        End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub WithReverseOnTheRttyEngineSetupEndsWhenTheEngineWindowNeverShows()
        Dim folder As String = MmttyWithReverseOn("mmtty")
        File.WriteAllText(Path.Combine(folder, "TinyFSK.fsk"), "")
        Dim mode As String = logger.OnUi(Function() ModeClass.ContactMode(1))
        Try
            logger.OnUi(Sub()
                            SaveCYRETECSetting("MMTTYPath1", Path.Combine(folder, "mmtty.exe"))
                            SaveCYRETECSetting("DigitalType1", "Soundcard")
                            SaveCYRETECSetting("DILastUsedInterface1", "MMTTY")
                            DigitalMMTYIo.MacroSetName1 = ""
                        End Sub)
            ' Posted: the setup runs on the window's thread while this one watches.
            w.BeginInvoke(New Action(Sub() logger.MenuItem("mnu_WindowDigitalInterface1").PerformClick()))
            ' The setup goes on to load the RTTY macros once it has stopped waiting for the engine.
            Assert.True(logger.WaitFor(Function() DigitalMMTYIo.MacroSetName1 = "SoundcardRTTY", 60), "the RTTY setup is still waiting for the engine's window")
            Assert.True(logger.OnUi(Function() DigitalMMTYIo.ReverseOn1), "the saved reverse setting was not read")
        Finally
            logger.OnUi(Sub()
                            DigitalInterface1?.Close()
                            DigitalMMTYIo.ReverseOn1 = False
                            EnterInCallBox(mode)
                            SaveCYRETECSetting("DigitalType1", "None")
                            SaveCYRETECSetting("DILastUsedInterface1", "MMVARI")
                            SaveCYRETECSetting("MMTTYPath1", "Not Set")
                        End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub WithReverseOnTheKeyersMmttyReceiverSetupEndsWhenTheEngineWindowNeverShows()
        Dim folder As String = MmttyWithReverseOn("mmtty-tinyfsk")
        Dim tncEnd As String = Nothing
        Dim keyer As Process = StartTnc("COM50", tncEnd)
        Dim receiver As String = logger.OnUi(Function() GetCYRETECSetting("TinyFSKReciever", "MMTTY"))
        Dim mode As String = logger.OnUi(Function() ModeClass.ContactMode(1))
        Try
            ' A TinyFSK keyer on COM50, the digital port of Digital Interface 1, received with MMTTY.
            logger.OnUi(Sub()
                            SaveCYRETECSetting("ComPortNum2", 50)
                            SaveCYRETECSetting("IsDigitalPort2", True)
                            SaveCYRETECSetting("AssociatedDigWndNr2", 1)
                            CYRETECPorts.GetSettings()
                            SaveCYRETECSetting("MMTTYPath1", Path.Combine(folder, "mmtty.exe"))
                            SaveCYRETECSetting("DigitalType1", "TinyFSK")
                            SaveCYRETECSetting("DILastUsedInterface1", "TinyFSK")
                            SaveCYRETECSetting("TinyFSKReciever", "MMTTY")
                            DigitalMMTYIo.MacroSetName1 = ""
                        End Sub)
            ' Posted: the setup runs on the window's thread while this one watches.
            w.BeginInvoke(New Action(Sub() logger.MenuItem("mnu_WindowDigitalInterface1").PerformClick()))
            ' The setup goes on to load the keyer's macros once the receiver has stopped waiting for the engine.
            Assert.True(logger.WaitFor(Function() DigitalMMTYIo.MacroSetName1 = "Other", 60), "the keyer's receiver setup is still waiting for the engine's window")
            Assert.True(logger.OnUi(Function() DigitalMMTYIo.ReverseOn1), "the saved reverse setting was not read")
        Finally
            logger.OnUi(Sub()
                            DigitalInterface1?.Close()
                            DigitalMMTYIo.ReverseOn1 = False
                            ' The polarity command marks RTTY as sending until the keyer answers; this one never does.
                            RTTYIsSending = False
                            EnterInCallBox(mode)
                            CYRETECPorts(2).ClosePort()
                            SaveCYRETECSetting("ComPortNum2", 0)
                            SaveCYRETECSetting("IsDigitalPort2", False)
                            SaveCYRETECSetting("AssociatedDigWndNr2", 0)
                            SaveCYRETECSetting("DigitalType1", "None")
                            SaveCYRETECSetting("DILastUsedInterface1", "MMVARI")
                            SaveCYRETECSetting("MMTTYPath1", "Not Set")
                            SaveCYRETECSetting("TinyFSKReciever", receiver)
                            CYRETECPorts.GetSettings()
                        End Sub)
            keyer.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub WinkeyRttyOnTheSecondInterfaceKeysThroughThePortChosenForIt()
        Dim receiver As String = logger.OnUi(Function() GetCYRETECSetting("TinyFSKReciever", "MMTTY"))
        Try
            ' Winkey RTTY enabled for the second interface only, keyed on KEY2, received with the PSK modem.
            logger.OnUi(Sub()
                            SaveCYRETECSetting("DigitalType2", "Winkey")
                            SaveCYRETECSetting("DILastUsedInterface2", "Winkey")
                            SaveCYRETECSetting("Winkey1RTTYEnabled", False)
                            SaveCYRETECSetting("Winkey2RTTYEnabled", True)
                            SaveCYRETECSetting("Winkey2RTTYPort", "KEY2")
                            SaveCYRETECSetting("TinyFSKReciever", "MMVARI")
                            ' Digital Interface 2 made as its menu makes it (the menu offers it in SO2V or SO2R).
                            DigitalInterface2 = New DigitalInterface
                            DigitalInterface2.InitializeHostform(w, 2)
                            DigitalInterface2.Show()
                        End Sub)
            Assert.True(logger.WaitFor(Function() DigitalInterface2 IsNot Nothing AndAlso DigitalInterface2.InterfaceType = "Winkey"), "the Digital Interface did not start Winkey RTTY")
            Assert.Equal("KEY2", logger.OnUi(Function() CStr(CW.CWPort.WinkeyRTTYPort)))
        Finally
            logger.OnUi(Sub()
                            DigitalInterface2?.Close()
                            DigitalInterface2 = Nothing
                            CW.CWPort.IsWinkeyRTTYEnabled = False
                            SaveCYRETECSetting("DigitalType2", "None")
                            SaveCYRETECSetting("DILastUsedInterface2", "MMVARI")
                            SaveCYRETECSetting("Winkey2RTTYEnabled", False)
                            SaveCYRETECSetting("Winkey2RTTYPort", "KEY2 (SO1R/SO2V only)")
                            SaveCYRETECSetting("TinyFSKReciever", receiver)
                        End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub InSO2RRadio2TurnedToRttyLeavesDigitalInterface1SendingToItsOwnTnc()
        Dim tnc1End As String = Nothing, tnc2End As String = Nothing
        Dim tnc1 As Process = StartTnc("COM51", tnc1End)
        Dim tnc2 As Process = StartTnc("COM52", tnc2End)
        Dim so2r As SO2RSetup = logger.OnUi(Function() New SO2RSetup)
        Dim mode As String = logger.OnUi(Function() ModeClass.ContactMode(1))
        Dim mode2 As String = logger.OnUi(Function() ModeClass.ContactMode(2))
        Dim lastUsed2 As String = logger.OnUi(Function() GetCYRETECSetting("DILastUsedInterface2", "MMVARI"))
        Dim digitalMode2 As String = logger.OnUi(Function() GetCYRETECSetting("DigitalMode2", "0"))
        Dim window2 As EntryWindow = Nothing
        ' What the TNC of Digital Interface 1 is sent, read from its end of the pair.
        Dim heard As New Text.StringBuilder
        Dim listener As New Threading.Thread(Sub()
                                                 Try
                                                     Using tncIn As New FileStream(tnc1End, FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1)
                                                         Dim buf(255) As Byte
                                                         Dim n As Integer = tncIn.Read(buf, 0, buf.Length)
                                                         Do While n > 0
                                                             SyncLock heard
                                                                 heard.Append(Text.Encoding.GetEncoding(28591).GetString(buf, 0, n))
                                                             End SyncLock
                                                             n = tncIn.Read(buf, 0, buf.Length)
                                                         Loop
                                                     End Using
                                                 Catch ex As IOException
                                                 End Try
                                             End Sub) With {.IsBackground = True}
        listener.Start()
        Try
            ' SO2R with a TNC for each radio: port 2 (COM51) is Digital Interface 1's, port 3 (COM52)
            ' Digital Interface 2's. Interface 1 runs a Dxp38; interface 2 has no digital type, so
            ' radio 2 turned to RTTY opens no window of its own.
            window2 = logger.OnUi(Function()
                                      SaveCYRETECSetting("ComPortNum2", 51)
                                      SaveCYRETECSetting("IsDigitalPort2", True)
                                      SaveCYRETECSetting("AssociatedDigWndNr2", 1)
                                      SaveCYRETECSetting("ComPortNum3", 52)
                                      SaveCYRETECSetting("IsDigitalPort3", True)
                                      SaveCYRETECSetting("AssociatedDigWndNr3", 2)
                                      SaveCYRETECSetting("DigitalType1", "Dxp38")
                                      SaveCYRETECSetting("DILastUsedInterface1", "Dxp38")
                                      SaveCYRETECSetting("DigitalType2", "None")
                                      ' as the port dialog's OK reads the ports and sets them up
                                      CYRETECPorts.GetSettings()
                                      CYRETECPorts.SetRTSDTR()
                                      Return so2r.Open()
                                  End Function)
            logger.OnUi(Sub() logger.MenuItem("mnu_WindowDigitalInterface1").PerformClick())
            Assert.True(logger.WaitFor(Function() DigitalInterface1 IsNot Nothing AndAlso DigitalInterface1.InterfaceType = "Dxp38"), "the Digital Interface did not start its TNC")
            ' The operator types RTTY in radio 2's call box, then sends from Digital Interface 1.
            logger.OnUi(Sub()
                            EnterInCallBox("RTTY", window2)
                            DigitalInterface1.XmitMsg("CQ SO2R DE N1TST", "", 24)
                        End Sub)
            Assert.True(Threading.SpinWait.SpinUntil(Function()
                                                         SyncLock heard
                                                             Return heard.ToString.Contains("CQ SO2R DE N1TST")
                                                         End SyncLock
                                                     End Function, 10000), "Digital Interface 1 sends to the port on COM" & logger.OnUi(Function() DigitalPort.ComPortNum))
        Finally
            logger.OnUi(Sub()
                            DigitalInterface1?.Close()
                            EnterInCallBox(mode)
                            If window2 IsNot Nothing Then EnterInCallBox(mode2, window2)
                            so2r.Restore()
                            CYRETECPorts(2).ClosePort()
                            CYRETECPorts(3).ClosePort()
                            For Each n As Integer In {2, 3}
                                SaveCYRETECSetting("ComPortNum" & n, 0)
                                SaveCYRETECSetting("IsDigitalPort" & n, False)
                                SaveCYRETECSetting("AssociatedDigWndNr" & n, 0)
                            Next
                            SaveCYRETECSetting("DigitalType1", "None")
                            SaveCYRETECSetting("DILastUsedInterface1", "MMVARI")
                            SaveCYRETECSetting("DILastUsedInterface2", lastUsed2)
                            SaveCYRETECSetting("DigitalMode2", digitalMode2)
                            CYRETECPorts.GetSettings()
                            CYRETECPorts.SetRTSDTR()
                        End Sub)
            tnc1.Kill()
            tnc2.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub InSO2RRadio2TurnedToPskOpensDigitalInterface2WhenOnlyInterface2HasADigitalType()
        Dim so2r As SO2RSetup = logger.OnUi(Function() New SO2RSetup)
        Dim mode2 As String = logger.OnUi(Function() ModeClass.ContactMode(2))
        Dim saved As New Dictionary(Of String, String)
        Dim window2 As EntryWindow = Nothing
        Try
            ' SO2R; a sound card on Digital Interface 2 only, none on interface 1, no interface open.
            window2 = logger.OnUi(Function()
                                      ' each setting the job writes, with the default its readers take
                                      For Each kv As String() In {({"DigitalType1", "None"}), ({"DigitalType2", "None"}), ({"DILastUsedInterface2", "MMVARI"}), ({"DigitalMode2", "0"}), ({"PSKMODE21", "4"}), ({"PSKSpeed21", "0"})}
                                          saved(kv(0)) = GetCYRETECSetting(kv(0), kv(1))
                                      Next
                                      SaveCYRETECSetting("DigitalType1", "None")
                                      SaveCYRETECSetting("DigitalType2", "Soundcard")
                                      Return so2r.Open()
                                  End Function)
            Assert.Null(logger.OnUi(Function() DigitalInterface2))
            ' The operator types PSK31 in radio 2's call box.
            logger.OnUi(Sub() EnterInCallBox("PSK31", window2))
            Assert.True(logger.WaitFor(Function() DigitalInterface2 IsNot Nothing AndAlso DigitalInterface2.Visible), "radio 2 turned to PSK31 did not open Digital Interface 2")
        Finally
            logger.OnUi(Sub()
                            DigitalInterface2?.Close()
                            DigitalInterface2 = Nothing
                            For Each kv As KeyValuePair(Of String, String) In saved
                                SaveCYRETECSetting(kv.Key, kv.Value)
                            Next
                            If window2 IsNot Nothing Then EnterInCallBox(mode2, window2)
                            so2r.Restore()
                        End Sub)
        End Try
    End Sub

End Class
