Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports System.Windows.Forms
Imports System.Windows.Forms.DataVisualization.Charting

''' <summary>
''' The spectrum window (Window > Spectrum Display) with its source the SDR server: the spectra the
''' server sends to the logger's UDP 13064 become the window's drawn trace.
''' </summary>
<Collection("Logger")>
Public Class SpectrumJobsTests
    Private ReadOnly logger As StartedLogger

    Public Sub New(logger As StartedLogger)
        Me.logger = logger
    End Sub

    ''' <summary>A Spectrum datagram as the server writes it: 1024 levels from low to high (kHz).</summary>
    Private Shared Function Served(ByVal name As String, ByVal low As Double, ByVal high As Double, ByVal levels As Integer()) As Byte()
        Return Encoding.UTF8.GetBytes(String.Format(Globalization.CultureInfo.InvariantCulture,
            "<?xml version=""1.0"" encoding=""utf-8""?><Spectrum><Name>{0}</Name><LowScopeFrequency>{1}</LowScopeFrequency><HighScopeFrequency>{2}</HighScopeFrequency>" &
            "<ScalingFactor>0.390625</ScalingFactor><DataCount>{3}</DataCount><SpectrumData>{4}</SpectrumData></Spectrum>",
            name, low, high, levels.Length, String.Join(",", levels)))
    End Function

    <Fact>
    Public Sub AServedSpectrumBecomesTheWindowsTrace()
        Dim mi As ToolStripMenuItem = logger.MenuItem("SpectrumWindowDisplayToolStripMenuItem")
        logger.OnUi(Sub() mi.PerformClick())
        Dim sw As SpectrumWindow = logger.OnUi(Function() Application.OpenForms.OfType(Of SpectrumWindow).Single)
        Try
            ' The Connect tab's box makes the server the window's source.
            logger.OnUi(Sub() sw.UseSDRServerCheckbox.Checked = True)
            Dim f As Double = logger.OnUi(Function() sw.Radio.Frequency())
            ' Noise at 20 and a carrier of 120 in bin 800: 17 kHz above the radio, 46.875 dB.
            Dim levels As Integer() = Enumerable.Repeat(20, 1024).ToArray
            levels(800) = 120
            Dim frame As Byte() = Served("ExtIO_Stub.dll", f - 8, f + 24, levels)
            Dim peak As Func(Of DataPoint) = Function()
                                                  Dim trace As Series = sw.Spectrum.Series.FindByName("Instantaneous")
                                                  If trace Is Nothing OrElse trace.Points.Count = 0 OrElse Not sw.Spectrum.Visible Then Return Nothing
                                                  Return trace.Points.OrderByDescending(Function(p) p.YValues(0)).First
                                              End Function
            Dim drawn As DataPoint = Nothing
            Using server As New UdpClient()
                ' The first frame names the window's source, the next are drawn.
                For i As Integer = 1 To 50
                    server.Send(frame, frame.Length, "127.0.0.1", 13064)
                    Thread.Sleep(200)
                    drawn = logger.OnUi(peak)
                    If drawn IsNot Nothing Then Exit For
                Next
            End Using
            Assert.NotNull(drawn)
            Assert.Equal(f + 17, drawn.XValue, 3)
            Assert.Equal(46.875, drawn.YValues(0), 3)
        Finally
            logger.OnUi(Sub()
                            sw.UseSDRServerCheckbox.Checked = False
                            sw.Close()
                        End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub TheFirstSourceHeardIsTunedToTheRadio()
        Dim mi As ToolStripMenuItem = logger.MenuItem("SpectrumWindowDisplayToolStripMenuItem")
        logger.OnUi(Sub() mi.PerformClick())
        Dim sw As SpectrumWindow = logger.OnUi(Function() Application.OpenForms.OfType(Of SpectrumWindow).Single)
        Try
            ' No source taken yet, as at a first start; the window's tune on opening finds no server listening.
            logger.OnUi(Sub() sw.SpectrumData.SourceName = "Enter source name")
            Thread.Sleep(2000)
            Dim f As Double = logger.OnUi(Function() sw.Radio.Frequency())
            Dim frame As Byte() = Served("ExtIO_Stub.dll", f - 8, f + 24, Enumerable.Repeat(20, 1024).ToArray)
            Dim cmd As String = ""
            Using server As New UdpClient(13065), source As New UdpClient()
                server.Client.ReceiveTimeout = 500
                For i As Integer = 1 To 20
                    source.Send(frame, frame.Length, "127.0.0.1", 13064)
                    Try
                        cmd = Encoding.UTF8.GetString(server.Receive(Nothing))
                        If cmd.Contains("ExtIO_Stub.dll") Then Exit For
                    Catch ex As SocketException
                    End Try
                Next
            End Using
            Assert.Contains("<DLLName>ExtIO_Stub.dll</DLLName>", cmd)
            Assert.Contains("<Frequency>" & CLng(f * 1000) & "</Frequency>", cmd)
        Finally
            logger.OnUi(Sub() sw.Close())
        End Try
    End Sub

    <Fact>
    Public Sub AStrongSignalAtTheSpectrumsLowEndIsScannedWithoutReadingPastIt()
        Dim errors As Integer = logger.LoggedExceptions.Length
        ' 1024 bins over 32 kHz; a strong signal (120) in bins 0 to 200 rises over four frames.
        Dim found As CorrelatedSignal() = logger.OnUi(Function()
                                                          Dim data As New AbstractSpectrumProcessing With {.Radio = Station.leftRadio, .SpectrumPixels = 1024, .LowScopeFrequency = 14000, .HighScopeFrequency = 14032, .ScalingFactor = 0.390625}
                                                          ReDim data.SpectrumLevels(1023)
                                                          For i As Integer = 0 To 200
                                                              data.SpectrumLevels(i) = 120
                                                          Next
                                                          Using buffer As New SpectrumFrameBuffer(1, 4, data)
                                                              For frame As Integer = 1 To 4
                                                                  Dim row(1023) As UShort
                                                                  For i As Integer = 0 To 200
                                                                      row(i) = CUShort(30 * frame)
                                                                  Next
                                                                  buffer.AddRow(row, 0)
                                                              Next
                                                              Return buffer.FindAllSignals().Values.ToArray
                                                          End Using
                                                      End Function)
        Assert.Empty(logger.LoggedExceptions.Skip(errors))
        Assert.All(found, Sub(s) Assert.InRange(s.Frequency, 14000.0, 14032.0))
    End Sub

    <Fact>
    Public Sub EachListedServerGetsEveryTuneSentToIt()
        Using server1 As New UdpClient(New Net.IPEndPoint(Net.IPAddress.Loopback, 0)), server2 As New UdpClient(New Net.IPEndPoint(Net.IPAddress.Loopback, 0))
            Dim ports As Integer() = {CType(server1.Client.LocalEndPoint, Net.IPEndPoint).Port, CType(server2.Client.LocalEndPoint, Net.IPEndPoint).Port}
            Dim spectrum As New WaterfallBandmapSpectrumProcessing With {.Radio = Station.leftRadio, .SourceName = "ExtIO_Stub.dll", .CurrentFrequency = 14025,
                                                                         .SDRServerConnectionAddress = "127.0.0.1:" & ports(0) & ",127.0.0.1:" & ports(1)}
            ' A tune starts a sender for each listed server, and each sender tunes every server.
            For i As Integer = 1 To 20
                spectrum.SendSpectrumCmd()
                Thread.Sleep(50)
            Next
            Dim received As Func(Of UdpClient, Integer) = Function(server)
                                                              server.Client.ReceiveTimeout = 2000
                                                              Dim n As Integer = 0
                                                              Try
                                                                  Do
                                                                      If Encoding.UTF8.GetString(server.Receive(Nothing)).Contains("<Frequency>14025</Frequency>") Then n += 1
                                                                  Loop
                                                              Catch ex As SocketException
                                                              End Try
                                                              Return n
                                                          End Function
            Assert.Equal((40, 40), (received(server1), received(server2)))
        End Using
    End Sub
End Class
