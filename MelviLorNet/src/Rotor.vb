Imports System.Globalization
Imports System.IO.Ports
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading

''' <summary>
''' One rotor controller on serial port Com1..Com16: its type and description from the INI, and
''' the go-to, stop and position query of that controller's own command set. The position is
''' polled every PollSeconds seconds and each reading is reported to the logger.
''' </summary>
Friend Class Rotor
    Public ReadOnly Index As Short
    ''' <summary>-1 never set up, 0 none, 1-12 a RotorTypeCode.</summary>
    Public RotorType As Short
    Public Description As String
    Public commport As SerialPort
    ''' <summary>Last heading read from the controller in degrees, -1 while unknown.</summary>
    Public Heading As Single = -1
    Private pollTimer As Timer
    Private ReadOnly portLock As New Object

    Public Sub New(ByVal idx As Short)
        Index = idx
        commport = New SerialPort("COM" & idx)
        RotorType = CShort(Val(GetPrivateSetting("Com" & idx, "RotorType", "-1")))
        Description = GetPrivateSetting("Com" & idx, "Description", "")
    End Sub

    Private ReadOnly Property Code As RotorTypeCode
        Get
            Return CType(Math.Max(RotorType, 0S), RotorTypeCode)
        End Get
    End Property

    Public Sub OpenPort()
        If RotorType <= 0 Then Exit Sub
        Try
            commport.BaudRate = BaudRateFor(Code)
            commport.DataBits = 8
            commport.Parity = Parity.None
            commport.StopBits = StopBits.One
            commport.ReadTimeout = 500
            commport.WriteTimeout = 500
            commport.Open()
            Heading = -1
            pollTimer = New Timer(AddressOf Poll, Nothing, 200, CInt(Math.Max(PollSeconds, 0.2!) * 1000))
            Status(commport.PortName & " open: " & Description)
        Catch ex As Exception
            LogError("Cannot open " & commport.PortName & " for " & Description & ": " & ex.Message, commport.PortName)
            Status(commport.PortName & " cannot be opened: " & ex.Message)
        End Try
    End Sub

    Public Sub ClosePort()
        If pollTimer IsNot Nothing Then pollTimer.Dispose()
        pollTimer = Nothing
        SyncLock portLock
            If commport.IsOpen Then commport.Close()
        End SyncLock
        Heading = -1
    End Sub

    Public Sub SaveINI()
        WritePrivateProfileString("Com" & Index, "RotorType", CStr(RotorType), INIFileName)
        WritePrivateProfileString("Com" & Index, "Description", Description, INIFileName)
    End Sub

    ''' <summary>
    ''' The rotor heading for a bearing: less the antenna's offset; a bidirectional antenna takes
    ''' the nearer of both ends, and a rotor that turns past 360 (RotationLimit) the nearer turn.
    ''' </summary>
    Public Function TargetFor(ByVal bearing As Double, ByVal offset As Double, ByVal bidirectional As Boolean) As Single
        Dim t As Double = ((bearing - offset) Mod 360 + 360) Mod 360
        If Heading >= 0 Then
            If bidirectional AndAlso Math.Abs(Heading - (t + 180) Mod 360) < Math.Abs(Heading - t) Then t = (t + 180) Mod 360
            If t + 360 <= RotationLimit AndAlso Math.Abs(Heading - (t + 360)) < Math.Abs(Heading - t) Then t += 360
        End If
        Return CSng(t)
    End Function

    Public Sub GoAzi(ByVal azimuth As Single)
        Send(GoCommand(Code, azimuth))
        Status(Description & " turning to " & Format(azimuth Mod 360, "0"))
    End Sub

    Public Sub StopRotor()
        Send(StopCommand(Code))
        Status(Description & " stopped")
    End Sub

    Private Sub Send(ByVal command As Byte())
        If command Is Nothing Then Exit Sub
        SyncLock portLock
            Try
                If commport.IsOpen Then commport.Write(command, 0, command.Length)
            Catch ex As Exception
                LogError("Write to " & commport.PortName & " failed: " & ex.Message, commport.PortName)
            End Try
        End SyncLock
    End Sub

    Private Sub Poll(ByVal state As Object)
        If Not Monitor.TryEnter(portLock) Then Exit Sub
        Try
            If Not commport.IsOpen Then Exit Sub
            commport.DiscardInBuffer()
            Dim query As Byte() = QueryCommand(Code)
            commport.Write(query, 0, query.Length)
            Dim reply As New List(Of Byte)
            Dim az As Single = -1
            Do While az < 0 AndAlso reply.Count < 64
                reply.Add(CByte(commport.ReadByte()))
                az = ParseReply(Code, reply.ToArray())
            Loop
            Heading = az
        Catch ex As TimeoutException
            Heading = -1
        Catch ex As Exception
            Heading = -1
            LogError("Poll of " & commport.PortName & " failed: " & ex.Message, commport.PortName)
        Finally
            Monitor.Exit(portLock)
        End Try
        If commport.IsOpen Then Rotors.ReportHeading(Me)
    End Sub

    ''' <summary>The report to the logger: description@heading in tenths, or description@? unknown.</summary>
    Public Function HeadingReport() As String
        If Heading < 0 Then Return Description & "@?"
        Return Description & "@" & CStr(CInt(Heading * 10) Mod 3600)
    End Function

    Private Sub Status(ByVal text As String)
        If MainRotorForm IsNot Nothing Then ShowStatus(text)
    End Sub

#Region "Command sets, from each controller's published protocol"
    Public Shared Function BaudRateFor(ByVal t As RotorTypeCode) As Integer
        Select Case t
            Case RotorTypeCode.RT21, RotorTypeCode.RotorEZ, RotorTypeCode.DCU
                Return 4800
            Case RotorTypeCode.Alfaspid, RotorTypeCode.AlfaSpidROT2
                Return 600
            Case Else
                Return 9600
        End Select
    End Function

    Public Shared Function GoCommand(ByVal t As RotorTypeCode, ByVal azimuth As Single) As Byte()
        Dim deg As String = Math.Round(azimuth).ToString("000", CultureInfo.InvariantCulture)
        Select Case t
            Case RotorTypeCode.RT21, RotorTypeCode.RotorEZ
                Return Ascii("AP1" & deg & vbCr)           ' set and execute
            Case RotorTypeCode.DCU
                Return Ascii("AP1" & deg & ";AM1;")        ' set, then execute
            Case RotorTypeCode.Yaesu
                Return Ascii("M" & deg & vbCr)
            Case RotorTypeCode.M2Orion
                Return Ascii("A" & vbCr & deg & vbCr)      ' select azimuth, then the heading
            Case RotorTypeCode.RC2800PA
                Return Ascii("A" & deg & vbCr)
            Case RotorTypeCode.RC2800PX
                Return Ascii("A" & azimuth.ToString("0.0", CultureInfo.InvariantCulture) & vbCr)
            Case RotorTypeCode.Prosistel, RotorTypeCode.ProsistelD
                Return Ascii(ChrW(2) & "AG" & deg & vbCr)
            Case RotorTypeCode.ProsistelC
                Return Ascii(ChrW(2) & "AG" & Math.Round(azimuth * 10).ToString("0000", CultureInfo.InvariantCulture) & vbCr)
            Case RotorTypeCode.Alfaspid
                Return SpidPacket(azimuth, 1, &H2F)
            Case RotorTypeCode.AlfaSpidROT2
                Return SpidPacket(azimuth, 10, &H2F)
        End Select
        Return Nothing
    End Function

    Public Shared Function StopCommand(ByVal t As RotorTypeCode) As Byte()
        Select Case t
            Case RotorTypeCode.RT21, RotorTypeCode.RotorEZ, RotorTypeCode.DCU
                Return Ascii(";")
            Case RotorTypeCode.Yaesu, RotorTypeCode.M2Orion, RotorTypeCode.RC2800PA, RotorTypeCode.RC2800PX
                Return Ascii("S" & vbCr)
            Case RotorTypeCode.Prosistel, RotorTypeCode.ProsistelD
                Return Ascii(ChrW(2) & "AG997" & vbCr)
            Case RotorTypeCode.ProsistelC
                Return Ascii(ChrW(2) & "AG9970" & vbCr)
            Case RotorTypeCode.Alfaspid, RotorTypeCode.AlfaSpidROT2
                Return SpidPacket(0, 0, &HF)
        End Select
        Return Nothing
    End Function

    Public Shared Function QueryCommand(ByVal t As RotorTypeCode) As Byte()
        Select Case t
            Case RotorTypeCode.RT21
                Return Ascii("BI1;")                       ' heading with tenths
            Case RotorTypeCode.RotorEZ, RotorTypeCode.DCU
                Return Ascii("AI1;")
            Case RotorTypeCode.Yaesu
                Return Ascii("C" & vbCr)
            Case RotorTypeCode.M2Orion, RotorTypeCode.RC2800PA, RotorTypeCode.RC2800PX
                Return Ascii("A" & vbCr)
            Case RotorTypeCode.Prosistel, RotorTypeCode.ProsistelD, RotorTypeCode.ProsistelC
                Return Ascii(ChrW(2) & "A?" & vbCr)
            Case RotorTypeCode.Alfaspid, RotorTypeCode.AlfaSpidROT2
                Return SpidPacket(0, 0, &H1F)
        End Select
        Return New Byte() {}
    End Function

    ''' <summary>The heading in a complete reply to QueryCommand, or -1 while it is incomplete.</summary>
    Public Shared Function ParseReply(ByVal t As RotorTypeCode, ByVal reply As Byte()) As Single
        Dim pattern As String
        Dim scale As Single = 1
        Select Case t
            Case RotorTypeCode.Alfaspid, RotorTypeCode.AlfaSpidROT2
                Dim size As Integer = If(t = RotorTypeCode.Alfaspid, 5, 12)
                Dim i As Integer = Array.IndexOf(reply, CByte(&H57))
                If i < 0 OrElse reply.Length < i + size OrElse reply(i + size - 1) <> &H20 Then Return -1
                Dim az As Single = reply(i + 1) * 100 + reply(i + 2) * 10 + reply(i + 3) - 360
                If size = 12 Then az += reply(i + 4) / 10.0!
                Return az
            Case RotorTypeCode.RT21
                pattern = "(\d+(?:\.\d+)?);"
            Case RotorTypeCode.RotorEZ, RotorTypeCode.DCU
                pattern = ";(\d{3})"
            Case RotorTypeCode.Yaesu
                pattern = "(?:\+0?|AZ=)(\d{3})\s*[\r\n]"
            Case RotorTypeCode.M2Orion, RotorTypeCode.RC2800PA, RotorTypeCode.RC2800PX
                pattern = "(\d+(?:\.\d+)?)[^\r\n]*[\r\n]"
            Case RotorTypeCode.Prosistel, RotorTypeCode.ProsistelD, RotorTypeCode.ProsistelC
                pattern = "A,\?,(\d+),"
                If t = RotorTypeCode.ProsistelC Then scale = 0.1!
            Case Else
                Return -1
        End Select
        Dim m As Match = Regex.Match(Encoding.ASCII.GetString(reply), pattern)
        If Not m.Success Then Return -1
        Return Single.Parse(m.Groups(1).Value, CultureInfo.InvariantCulture) * scale
    End Function

    ''' <summary>
    ''' The SPID (Rot1Prog/Rot2Prog) 13-byte packet: 'W', four ASCII digits of (360 + azimuth)
    ''' times the resolution PH, PH, the same for the elevation (0), the command byte, space.
    ''' </summary>
    Private Shared Function SpidPacket(ByVal azimuth As Single, ByVal ph As Integer, ByVal command As Byte) As Byte()
        Dim p(12) As Byte
        p(0) = &H57
        If ph > 0 Then
            Dim h As String = Math.Round((360 + azimuth) * ph).ToString("0000", CultureInfo.InvariantCulture)
            Dim v As String = (360 * ph).ToString("0000", CultureInfo.InvariantCulture)
            For i As Integer = 0 To 3
                p(1 + i) = CByte(AscW(h(i)))
                p(6 + i) = CByte(AscW(v(i)))
            Next
            p(5) = CByte(ph)
            p(10) = CByte(ph)
        End If
        p(11) = command
        p(12) = &H20
        Return p
    End Function

    Private Shared Function Ascii(ByVal text As String) As Byte()
        Return Encoding.ASCII.GetBytes(text)
    End Function
#End Region
End Class
