Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports System.Windows.Forms
Imports System.Xml.Linq

' The tests share UDP 13064, the command-line values in SharedCode and the stand-in devices.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs with the stand-ins of stubs/sdr beside PridaVo.exe (an ExtIO plug-in, an Airspy HF and the
''' SDRplay RSP1A and RSPduo), whose carrier sits 5 kHz above the tuned frequency.
''' </summary>
Public Class SDRServerTests
    Private Const AirspyName As String = "Native_AirspyHF_3B52AB5DAB4E1C5D"

    Public Sub New()
        Environment.CurrentDirectory = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "PridaVo.Tests")).FullName
    End Sub

    ''' <summary>
    ''' A SpectrumCmd written as the logger's GetExtIOParms writes it.
    ''' </summary>
    Private Shared Function SpectrumCmd(dllName As String, freq As Double, zoomIndex As Integer) As Byte()
        Using ms As New MemoryStream
            Using writer As Xml.XmlWriter = NewWriter(ms)
                writer.WriteStartElement("SpectrumCmd")
                WriteXMLElement(writer, "Frequency", CStr(freq))
                WriteXMLElement(writer, "RadioNr", "1")
                WriteXMLElement(writer, "DisplayBins", "1024")
                WriteXMLElement(writer, "DLLName", dllName)
                WriteXMLElement(writer, "FrequencyBins", "16384")
                WriteXMLElement(writer, "ZoomIn", "False")
                WriteXMLElement(writer, "ZoomOut", "False")
                WriteXMLElement(writer, "RefLevel", "255")
                WriteXMLElement(writer, "ZoomIndex", CStr(zoomIndex))
                writer.WriteEndElement()
            End Using
            Return ms.ToArray
        End Using
    End Function

    Private Shared Sub Send(datagram As Byte(), port As Integer)
        Using client As New UdpClient
            client.Send(datagram, datagram.Length, "127.0.0.1", port)
        End Using
    End Sub

    Private Shared Function SpectrumListener(Optional timeoutMs As Integer = 10000) As UdpClient
        Dim listener As New UdpClient(New IPEndPoint(IPAddress.Loopback, SDRServer.SpectrumPort))
        listener.Client.ReceiveTimeout = timeoutMs
        Return listener
    End Function

    ''' <summary>
    ''' The next Spectrum message for name, held to the logger's reader rules: edges (kHz) and
    ''' scaling factor non-negative invariant numbers, exactly DataCount UShort values.
    ''' </summary>
    Private Shared Function NextSpectrum(listener As UdpClient, name As String) As (Low As Double, High As Double, Levels As UShort())
        Dim source As New IPEndPoint(IPAddress.Any, 0)
        Do
            Dim x As XElement = XElement.Parse(Encoding.ASCII.GetString(listener.Receive(source)))
            If x.Name <> "Spectrum" OrElse Not String.Equals(x.Element("Name").Value, name, StringComparison.OrdinalIgnoreCase) Then Continue Do
            Dim number = Function(element As String) Double.Parse(x.Element(element).Value, CultureInfo.InvariantCulture)
            Dim levels As UShort() = x.Element("SpectrumData").Value.Split(","c).Select(Function(v) UShort.Parse(v.Trim(), CultureInfo.InvariantCulture)).ToArray
            Assert.Equal(CInt(number("DataCount")), levels.Length)
            Assert.True(number("LowScopeFrequency") >= 0 AndAlso number("ScalingFactor") >= 0)
            Return (number("LowScopeFrequency"), number("HighScopeFrequency"), levels)
        Loop
    End Function

    ''' <summary>
    ''' The display bin the stand-in's carrier (5 kHz above freqKHz) falls in.
    ''' </summary>
    Private Shared Sub AssertPeakAtCarrier(s As (Low As Double, High As Double, Levels As UShort()), freqKHz As Double)
        Dim expected As Integer = CInt(Math.Floor((freqKHz + 5 - s.Low) / (s.High - s.Low) * s.Levels.Length))
        Assert.InRange(Array.IndexOf(s.Levels, s.Levels.Max), expected - 1, expected + 1)
    End Sub

    Private Shared Function StartedManager(port As Integer, Optional dllName As String = "") As SDRManager
        StartDLLName = dllName
        PassedPort = port.ToString
        Dim mgr As New SDRManager
        mgr.AddAllSDRs()
        mgr.StartAllSDRs()
        Return mgr
    End Function

    <Theory>
    <InlineData("ExtIO_Stub.dll", 3, 3)>
    <InlineData(AirspyName, 64, 16)>
    <InlineData("native_sdrplay_rsp1a_1811034521", 1, 1)>
    <InlineData(".\Native_SDRplay_RSPduo_1910076543", 3, 3)>
    Public Sub SpectrumCmdIsAnsweredWithTheCarrierWhereItIs(name As String, zoomIndex As Integer, zoom As Integer)
        Dim mgr As SDRManager = StartedManager(13081)
        Try
            Using listener As UdpClient = SpectrumListener()
                Send(SpectrumCmd(name, 14050000, zoomIndex), 13081)
                Dim s = NextSpectrum(listener, name)
                ' The span is the sample rate times the zoom over FrequencyBins / DisplayBins (16).
                Dim halfSpanKHz As Double = mgr.FindSDR(name).SampleFrequency * zoom / 2 / 16 / 1000
                Assert.Equal(14050 - halfSpanKHz, s.Low, 6)
                Assert.Equal(14050 + halfSpanKHz, s.High, 6)
                AssertPeakAtCarrier(s, 14050)
            End Using
        Finally
            mgr.Close()
        End Try
    End Sub

    <Fact>
    Public Sub SettingsDialogValuesAreSavedPerSerialAndReadBack()
        File.Delete("AirspyHF_3B52AB5DAB4E1C5D.ini")
        MainWindow = New Form
        Dim unused As IntPtr = MainWindow.Handle
        Dim shown As New List(Of String)
        Dim handled As Form = Nothing
        ' Each dialog: note what it shows; the first time set 18 dB and LNA off and press OK, the
        ' second time press Cancel.
        Dim timer As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   Dim dlg As NativeDeviceSettingsForm = Application.OpenForms.OfType(Of NativeDeviceSettingsForm).FirstOrDefault
                                   If dlg Is Nothing OrElse dlg Is handled OrElse Not dlg.Visible Then Exit Sub
                                   handled = dlg
                                   Dim att = DirectCast(dlg.Controls.Find("AttenuatorDb", True)(0), NumericUpDown)
                                   Dim lna = DirectCast(dlg.Controls.Find("LnaOn", True)(0), CheckBox)
                                   shown.Add(att.Value & "/" & lna.Checked)
                                   If shown.Count = 1 Then
                                       att.Value = 18
                                       lna.Checked = False
                                       dlg.AcceptButton.PerformClick()
                                   Else
                                       dlg.CancelButton.PerformClick()
                                   End If
                               End Sub
        Try
            timer.Start()
            For i As Integer = 1 To 2
                Dim device As New AirspyHfDevice
                device.UseLibrary(AirspyName)
                device.ShowGUI()
                device.CloseHW()
            Next
        Finally
            timer.Dispose()
            MainWindow.Dispose()
            MainWindow = Nothing
        End Try
        Assert.Equal({"0/True", "18/False"}, shown)
        Assert.Equal({"AttenuatorDb=18", "LnaOn=0", "AgcOn=0"}, File.ReadAllLines("AirspyHF_3B52AB5DAB4E1C5D.ini"))
    End Sub

    <Fact>
    Public Sub DLLNameOnTheCommandLineStartsThatSDRForThisMachine()
        Using listener As UdpClient = SpectrumListener(20000)
            Dim server As Process = Process.Start(New ProcessStartInfo("mono", """" & GetType(SDRManager).Assembly.Location & """ /Port:13083 /DLLName:extio_stub.dll /RadioNr:1") With {.UseShellExecute = False})
            Try
                ' The first timer tick asks for 14.050 MHz at the narrowest zoom: 192 kHz / 16 wide.
                Dim s = NextSpectrum(listener, "ExtIO_Stub.dll")
                Assert.Equal(14044, s.Low, 6)
                Assert.Equal(14056, s.High, 6)
                AssertPeakAtCarrier(s, 14050)
            Finally
                server.Kill()
                server.WaitForExit()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub CloseStopsAndClosesEverySDRAndTheListener()
        Dim mgr As SDRManager = StartedManager(13084)
        Assert.Equal({"ExtIO_Stub.dll", AirspyName, "Native_SDRplay_RSP1A_1811034521", "Native_SDRplay_RSPduo_1910076543"}, mgr.SDRs.Select(Function(s) s.DLLFilename))
        For Each sdr As SDRServer In mgr.SDRs
            sdr.SetParms(sdr.DLLFilename, 14050000, 1, 16384, 1024, False, False, 255, "127.0.0.1", 0)
            Assert.True(sdr.anExtIO.IsHardwareStarted)
        Next
        Thread.Sleep(300)
        mgr.Close()
        Dim counts As Long() = mgr.SDRs.Select(Function(s) s.TotalBuffersReceived).ToArray
        Thread.Sleep(300)
        Assert.Equal(counts, mgr.SDRs.Select(Function(s) s.TotalBuffersReceived))
        Assert.All(mgr.SDRs, Sub(s) Assert.False(s.anExtIO.IsHardwareOpen OrElse s.anExtIO.IsHardwareStarted))
        Using freed As New UdpClient(13084)
        End Using
    End Sub

    <Fact>
    Public Sub CommandsGoToTheSDRTheyNameWhateverTheCaseOrDotBackslash()
        Dim mgr As SDRManager = StartedManager(13085)
        Try
            Send(SpectrumCmd("ExtIO_Other.dll", 7100000, 2), 13085)
            Send(SpectrumCmd(".\EXTIO_STUB.DLL", 7100000, 2), 13085)
            Dim extio As SDRServer = mgr.FindSDR("extio_stub.dll")
            For i As Integer = 1 To 50
                If extio.anExtIO.IsHardwareStarted Then Exit For
                Thread.Sleep(100)
            Next
            Assert.Equal(7100000, extio.Frequency)
            Assert.Equal("127.0.0.1", extio.Owner)
            Assert.Equal(2, extio.ExtIOZoomFactor)
            Assert.All(mgr.SDRs.Where(Function(s) s IsNot extio), Sub(s) Assert.Equal("", s.Owner))
            Assert.Null(mgr.FindSDR("ExtIO_Other.dll"))
        Finally
            mgr.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AnSDRThatCannotBeOpenedShutsTheServerDown()
        Dim message As String = Nothing
        Dim raised As New ManualResetEventSlim
        StartDLLName = "EXTIO_MISSING.DLL"
        PassedPort = "13086"
        Dim mgr As New SDRManager
        AddHandler mgr.Shutdown, Sub(s)
                                     message = s
                                     raised.Set()
                                 End Sub
        mgr.AddAllSDRs()
        mgr.StartAllSDRs()
        Assert.True(raised.Wait(5000))
        Assert.Contains("EXTIO_MISSING.DLL", message)
        mgr.Close()
    End Sub
End Class
