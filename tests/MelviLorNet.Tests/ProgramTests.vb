Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports System.Windows.Forms
Imports MelviLor.Net

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>A folder for the tests' INI and user files, and the way to the stand-ins in stubs/.</summary>
Friend Module TestFolder
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "MelviLorNet.Tests." & Process.GetCurrentProcess().Id)

    Public Sub Prepare()
        If INIFileName IsNot Nothing Then Exit Sub
        Directory.CreateDirectory(Root)
        NorveNix.FilePathManagerBase.PathRoot = Root
        INIFileName = Path.Combine(Root, "rotor.ini")
    End Sub

    Public Function RepoFile(ByVal relative As String) As String
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(dir, relative))
            dir = Path.GetDirectoryName(dir.TrimEnd("/"c))
        Loop
        Return Path.Combine(dir, relative)
    End Function
End Module

''' <summary>
''' The rotor program's jobs: Setup in this process; the program itself (started as the logger
''' starts it) with the stand-in GS-232 controller on a pseudo-terminal linked as COM3.
''' </summary>
Public Class ProgramTests
    Implements IDisposable
    Private ReadOnly work As String = Path.Combine(TestFolder.Root, Guid.NewGuid().ToString("N"))
    Private ReadOnly headings As New UdpClient(13010)
    Private sim, program As Process
    Private simHeading As Integer = -1

    Public Sub New()
        TestFolder.Prepare()
        headings.Client.ReceiveTimeout = 1000
    End Sub

    <Fact>
    Public Sub SetupSavesTheRotorsInTheIniAndReadsThemBack()
        File.WriteAllText(INIFileName, "[Settings]" & vbLf & "StartPort=0" & vbLf)
        Rotors = New RotorManager
        Using f As New Setup
            f.Show()
            CType(f.Controls("RotorType3"), ComboBox).SelectedIndex = RotorTypeCode.Yaesu
            f.Controls("Description3").Text = "Tribander"
            CType(f.Controls("RotorType4"), ComboBox).SelectedIndex = RotorTypeCode.DCU
            f.Controls("Description4").Text = "Beam40"
            f.OkButton.PerformClick()
        End Using
        Rotors.Close()
        Rotors = New RotorManager
        Rotors.Close()
        Assert.Equal("Tribander", Rotors.RotorFor(3).Description)
        Assert.Equal(CShort(RotorTypeCode.DCU), Rotors.RotorFor(4).RotorType)
        Assert.Null(Rotors.RotorFor(5))
        Assert.Contains("StartPort=12040", File.ReadAllText(INIFileName))
    End Sub

    <Fact>
    Public Sub GoaziTurnsTheControllerAndTheHeadingComesBack()
        StartProgram()
        Send("<MelviLor><rotor>Tribander</rotor><goazi>90.0</goazi><offset>0.0</offset><bidirectional>0</bidirectional><freqband>14.0</freqband></MelviLor>")
        Assert.True(HeadingReported(Function(h) h = 900))
        Assert.True(SpinWait.SpinUntil(Function() simHeading = 90, 5000))
    End Sub

    <Fact>
    Public Sub StopHaltsTheTurn()
        StartProgram()
        Send("<MelviLor><rotor>*</rotor><goazi>180.0</goazi><offset>0.0</offset><bidirectional>0</bidirectional><freqband>14.0</freqband></MelviLor>")
        ' The controller rounds its reply (+0030 from 29.5 degrees), the stand-in's heading line
        ' cuts the tenths off: once 31 is reported, the stand-in is past 30.
        Assert.True(HeadingReported(Function(h) h >= 310))
        Send("<MelviLor><stop><rotor>Tribander</rotor><freqband>14.0</freqband></stop></MelviLor>")
        ' Under load the stop may take more than a second to arrive: the heading stands once a
        ' second passes without a change (unstopped, the turn would stand only at 180).
        Dim stoppedAt As Integer
        Dim until As Date = Now.AddSeconds(15)
        Do
            stoppedAt = simHeading
            Thread.Sleep(1000)
        Loop While stoppedAt <> simHeading AndAlso Now < until
        Assert.Equal(stoppedAt, simHeading)
        Assert.InRange(stoppedAt, 30, 170)
    End Sub

    <Fact>
    Public Sub StopprogramEndsTheProgram()
        StartProgram()
        Send("<MelviLor><stopprogram></stopprogram></MelviLor>")
        Assert.True(program.WaitForExit(15000))
    End Sub

    ''' <summary>The stand-in on COM3 in a working folder, the program with its INI naming it.</summary>
    Private Sub StartProgram()
        Dim userDir As String = Path.Combine(work, "CYRETEC Logger+ User Files")
        Directory.CreateDirectory(userDir)
        File.WriteAllText(Path.Combine(userDir, "MelviLor.Net.ini"), "[Settings]" & vbLf & "PollSeconds=0.3" & vbLf & "[Com3]" & vbLf & "RotorType=5" & vbLf & "Description=Tribander" & vbLf)
        sim = Start(RepoFile("stubs/rotor/rotorsim"), "-t yaesu -l COM3 -s 30")
        AddHandler sim.OutputDataReceived, Sub(s, e) If e.Data IsNot Nothing AndAlso e.Data.StartsWith("heading ") Then simHeading = CInt(e.Data.Substring(8))
        sim.BeginOutputReadLine()
        Assert.True(SpinWait.SpinUntil(Function() simHeading = 0, 15000))
        program = Start("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MelviLor.Net.exe") & """")
        Assert.True(HeadingReported(Function(h) h = 0, 30))
    End Sub

    Private Function Start(ByVal file As String, ByVal args As String) As Process
        Dim info As New ProcessStartInfo(file, args) With {.UseShellExecute = False, .WorkingDirectory = work, .RedirectStandardOutput = True}
        Directory.CreateDirectory(work)
        info.EnvironmentVariables("HOME") = work
        info.EnvironmentVariables("LD_PRELOAD") = RepoFile("stubs/rotor/libptyshim.so")
        Return Process.Start(info)
    End Function

    Private Sub Send(ByVal order As String)
        Using c As New UdpClient()
            Dim data As Byte() = Encoding.ASCII.GetBytes(order)
            c.Send(data, data.Length, "127.0.0.1", 12040)
        End Using
    End Sub

    ''' <summary>Waits for a Tribander@tenths report on UDP 13010 that fits.</summary>
    Private Function HeadingReported(ByVal fits As Func(Of Integer, Boolean), Optional ByVal seconds As Integer = 15) As Boolean
        Dim until As Date = Now.AddSeconds(seconds)
        Dim remote As New IPEndPoint(IPAddress.Any, 0)
        Do While Now < until
            Try
                Dim report() As String = Encoding.ASCII.GetString(headings.Receive(remote)).Split("@"c)
                If report(0) = "Tribander" AndAlso IsNumeric(report(1)) AndAlso fits(CInt(report(1))) Then Return True
            Catch ex As SocketException
            End Try
        Loop
        Return False
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each p As Process In {program, sim}
            If p IsNot Nothing AndAlso Not p.HasExited Then
                p.Kill()
                p.WaitForExit()
            End If
        Next
        headings.Close()
    End Sub
End Class
