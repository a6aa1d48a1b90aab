Imports System.Threading

Namespace AlleRel.Net
''' <summary>
''' A CW keyer port (CW.CWPort, and one per port thread of CWIFMain): the keyer settings, the
''' message being sent with its macros (! = the call, # = the serial number, * = my call), and the
''' keying itself. A Winkey does its own timing (WinkeyObj); otherwise the message is keyed here on
''' the DTR line (or RTS, when that line is set to CW) of the serial port, with the element timing
''' of wpm and Weight. Events go to the entry windows through CWIFInterfaceClass.
''' </summary>
Public Class CWInt
    Inherits CWIFInterfaceClass

#Region "Settings"
    Public Property PortMgr As PortManager
    Public Property PortNum As Integer
    ''' <summary>The port selection of the radio (CWPortSelection).</summary>
    Public Property CWPort As Integer
    Public Property CWPortAddress As UShort
    Public Property RadioNr As Integer = 1
    Public Property wpm As Integer = 30
    Public Property Weight As Double = 0.5
    Public Property ContestWordSpacing As Integer = 7
    Public Property PTTDelay As Integer
    Public Property IsWinkey As Boolean
    Public Property IsCWWindowOpen As Boolean

    Public Property MyCall As String = ""
    Public Property CallToSend As String = ""
    Public Property CallSent As String = ""
    Public Property NumToSend As Integer
    Public Property CutNumberStyle As Integer
    Public Property IsLeadingZeroFilled As Boolean

    Public Property WinkeyKeyingMode As Integer
    Public Property WinkeyPin5Func As Integer
    Public Property WinkeyToneFreq As Integer
    Public Property WinkeyRTTYPort As String
    Public Property WinkeyRTTYSetBaudRate As Integer
    Public Property IsWinkeyAutospace As Boolean
    Public Property IsWinkeySidetone As Boolean
    Public Property IsWinkeyPaddelOnlySidetone As Boolean
    Public Property IsWinkeyTwoLeadPot As Boolean
    Public Property IsWinkeyUse2ndOutput As Boolean
    Public Property IsWinkeyRTTYEnabled As Boolean
    Public Property IsWinkeyAutoCRLFEnabled As Boolean
    Public Property IsWinkeyDiddleEnabled As Boolean
    Public Property IsWinkeyFSKtoPTT As Boolean
    Public Property IsWinkeyMarkSpaceReversed As Boolean
    Public Property IsWinkeyTxMonitorEnabled As Boolean
    Public Property IsWinkeyUOSEnabled As Boolean
    Public Property IgnoreWinkeyPot As Boolean
    Public Property UseSpeedPot As Boolean
    Public Property IndependentPot As Boolean

    ''' <summary>The RTTY baud rate the Winkey keys FSK at.</summary>
    Public WriteOnly Property SetBaudRate As Integer
        Set(value As Integer)
            WinkeyRTTYSetBaudRate = value
        End Set
    End Property

    Public Sub ReversePaddles(ByVal isReversed As Boolean)
        WinkeyObj().ReversePaddles = isReversed
    End Sub

    Public Sub LeadTime(ByVal ms As Integer)
        WinkeyObj().LeadTime = ms
    End Sub

    Public Sub TailTime(ByVal ms As Integer)
        WinkeyObj().TailTime = ms
    End Sub

    Public Sub CharExtension(ByVal value As Integer)
        WinkeyObj().CharExtension = value
    End Sub

    Public Sub KeyComp(ByVal value As Integer)
        WinkeyObj().KeyComp = value
    End Sub

    Public Sub HangTime(ByVal value As Integer)
        WinkeyObj().HangTime = value
    End Sub
#End Region

    Private _winkey As Winkey

    Public Function WinkeyObj() As Winkey
        If _winkey Is Nothing Then _winkey = New Winkey With {.CWIntObj = Me}
        Return _winkey
    End Function

    ''' <summary>The serial port of the CW port, owned by its port thread.</summary>
    Public ReadOnly Property CommPort As SafeSerialPort
        Get
            Return If(PortMgr Is Nothing, Nothing, PortMgr.SerialPort)
        End Get
    End Property

    ''' <summary>Takes the logger's port PortNumber as the CW port.</summary>
    Public Sub SetCWport(ByVal portNumber As Integer)
        PortNum = portNumber
        Dim mgr As PortManager = PortManager.ForPortNum(portNumber)
        If mgr IsNot Nothing Then PortMgr = mgr
    End Sub

    ''' <summary>Binds the CW port (0 keeps the one set) and starts the Winkey on it.</summary>
    Public Sub Initialize(ByVal portNumber As Integer)
        If portNumber > 0 Then SetCWport(portNumber)
        If IsWinkey AndAlso CommPort IsNot Nothing Then WinkeyObj().init(PortNum)
    End Sub

    Public Sub CWWindowOpen(ByVal isOpen As Boolean)
        IsCWWindowOpen = isOpen
        If CWIFMain.UDPListener IsNot Nothing Then CWIFMain.UDPListener.RaiseIsCWWindowOpen(isOpen)
    End Sub

    ''' <summary>
    ''' The call, serial number and speed the macros of the next message use. IsCallChanged tells
    ''' a Winkey already sending that the call being sent was corrected.
    ''' </summary>
    Public Sub SetCWControlString(ByVal aMyCall As String, ByVal aCallToSend As String, ByVal speed As Integer, ByVal nr As Integer,
                                  ByVal IsCallChanged As Boolean, ByVal unused As Object)
        MyCall = aMyCall
        CallToSend = If(aCallToSend, "")
        NumToSend = nr
        If speed > 0 Then wpm = speed
        If IsCallChanged AndAlso IsWinkey AndAlso IsSending Then WinkeyObj().CallChanged()
    End Sub

    ''' <summary>Bytes from a port thread: Winkey replies, or data for the port's owner.</summary>
    Public Sub HandleMessage(ByVal arr() As Byte)
        If arr Is Nothing OrElse arr.Length < 2 Then Return
        Dim portNumber As Integer = CInt(Val(System.Text.Encoding.ASCII.GetString(arr, 0, 2)))
        Dim data(arr.Length - 3) As Byte
        Array.Copy(arr, 2, data, 0, data.Length)
        If IsWinkey AndAlso portNumber = PortNum Then
            WinkeyObj().HandleData(data, CShort(data.Length))
        Else
            RaiseReceivedCommData(portNumber, data)
        End If
    End Sub

#Region "Sending"
    Private keyer As Thread
    Private stopRequested As Boolean

    ''' <summary>
    ''' Sends a message ("" sends CW.GetCWToSend). A Winkey sends it itself, in CW or as FSK for
    ''' RTTY; otherwise it is keyed here on a thread of its own.
    ''' </summary>
    Public Sub sendstr(ByVal aText As String, ByVal aMode As String, ByVal pttDelayMs As Integer)
        If Len(aText) = 0 Then aText = CW.GetCWToSend()
        If Len(aText) = 0 Then Return
        IsSending = True
        If IsWinkey Then
            WinkeyObj().sendCW(aText)
            Return
        End If
        StopSending()
        stopRequested = False
        Dim message As String = ExpandMacros(aText)
        keyer = New Thread(Sub() KeyMessage(message, pttDelayMs)) With {.IsBackground = True, .Name = "CW keyer"}
        keyer.Start()
    End Sub

    Friend Function ExpandMacros(ByVal aText As String) As String
        Dim s As String = aText
        If InStr(s, "#") > 0 Then s = Replace(s, "#", CW.CutNumbers(CutNumberStyle, NumToSend, IsLeadingZeroFilled))
        s = Replace(s, "*", MyCall)
        Return s
    End Function

    Private Sub KeyMessage(ByVal message As String, ByVal pttDelayMs As Integer)
        Try
            If pttDelayMs > 0 Then Thread.Sleep(pttDelayMs)
            For Each c As Char In message.ToUpperInvariant()
                If stopRequested Then Exit For
                If c = "!"c Then
                    Dim theCall As String = CallToSend
                    For Each cc As Char In theCall.ToUpperInvariant()
                        If stopRequested Then Exit For
                        KeyCharacter(cc)
                    Next
                    CallSent = theCall
                    RaiseCallFinished()
                Else
                    KeyCharacter(c)
                End If
            Next
            If Not stopRequested Then RaiseMessageCompleted()
        Catch ex As Exception
            HandleError(ex, "", "CW keyer", "")
        Finally
            KeyLine(False)
            RaiseStoppedSending()
        End Try
    End Sub

    ''' <summary>Milliseconds of one dit at the current speed (PARIS: 1200 / wpm).</summary>
    Friend ReadOnly Property DitMs As Double
        Get
            Return 1200.0 / Math.Max(5, wpm)
        End Get
    End Property

    Private Sub KeyCharacter(ByVal c As Char)
        Dim code As String = MorseCode.CodeFor(c)
        If c = " "c Then
            ' The character gap already waited makes 3 of the word gap.
            Thread.Sleep(CInt(DitMs * (ContestWordSpacing - 3)))
        ElseIf code.Length > 0 Then
            Dim weightFactor As Double = Weight / 0.5
            For Each element As Char In code
                If stopRequested Then Exit For
                KeyLine(True)
                Thread.Sleep(CInt(DitMs * If(element = "-"c, 3, 1) * weightFactor))
                KeyLine(False)
                Thread.Sleep(CInt(DitMs * (2 - weightFactor)))
            Next
            Thread.Sleep(CInt(DitMs * 2))
        End If
        RaiseSentCharacter(c.ToString())
    End Sub

    Private Sub KeyLine(ByVal isDown As Boolean)
        Dim port As SafeSerialPort = CommPort
        If port Is Nothing OrElse Not port.IsOpen Then Return
        Dim portSettings As CYRETECPort = If(CYRETECPorts Is Nothing, Nothing, CYRETECPorts.Item(PortNum))
        If portSettings IsNot Nothing AndAlso portSettings.RTSFunction = "CW" Then
            port.RtsEnable = isDown
        Else
            port.DtrEnable = isDown
        End If
    End Sub

    Public Sub StopSending()
        If IsWinkey Then
            WinkeyObj().StopSending()
            Return
        End If
        stopRequested = True
        If keyer IsNot Nothing AndAlso keyer.IsAlive AndAlso keyer IsNot Thread.CurrentThread Then keyer.Join(2000)
        keyer = Nothing
    End Sub

    ''' <summary>Key down until TuneStop.</summary>
    Public Sub Tune()
        If IsWinkey Then
            WinkeyObj().Tune()
        Else
            StopSending()
            KeyLine(True)
        End If
        IsSending = True
    End Sub

    Public Sub TuneStop()
        If IsWinkey Then
            WinkeyObj().StopSending()
        Else
            KeyLine(False)
        End If
        IsSending = False
    End Sub

    ''' <summary>Ends keying and closes the Winkey.</summary>
    Public Sub term()
        StopSending()
        If _winkey IsNot Nothing Then _winkey.term()
    End Sub
#End Region

#Region "Footswitch"
    Private Shared ReadOnly footswitchPorts As New Dictionary(Of Integer, Boolean)
    Private footswitchTimer As Timer

    ''' <summary>
    ''' Watches the footswitch of a port (DSR of its serial port) and raises FootswitchChanged with
    ''' "True" or "False" when it changes.
    ''' </summary>
    Public Sub InitializeFootswitch(ByVal portNumber As Integer)
        SyncLock footswitchPorts
            footswitchPorts(portNumber) = False
            If footswitchTimer Is Nothing Then footswitchTimer = New Timer(AddressOf PollFootswitches, Nothing, 50, 50)
        End SyncLock
    End Sub

    Public Sub ClearFootswitch(ByVal portNumber As Integer)
        SyncLock footswitchPorts
            footswitchPorts.Remove(portNumber)
        End SyncLock
    End Sub

    Private Sub PollFootswitches(ByVal state As Object)
        Dim changed As New List(Of KeyValuePair(Of Integer, Boolean))
        SyncLock footswitchPorts
            For Each portNumber As Integer In footswitchPorts.Keys.ToList()
                Dim mgr As PortManager = PortManager.ForPortNum(portNumber)
                If mgr Is Nothing OrElse mgr.SerialPort Is Nothing OrElse Not mgr.SerialPort.IsOpen Then Continue For
                Dim isOn As Boolean = mgr.SerialPort.DsrHolding
                If isOn <> footswitchPorts(portNumber) Then
                    footswitchPorts(portNumber) = isOn
                    changed.Add(New KeyValuePair(Of Integer, Boolean)(portNumber, isOn))
                End If
            Next
        End SyncLock
        For Each c In changed
            RaiseFootswitchChanged(c.Key, c.Value.ToString())
        Next
    End Sub
#End Region

End Class

''' <summary>International Morse code of the characters a keyer sends.</summary>
Friend NotInheritable Class MorseCode
    Private Shared ReadOnly codes As New Dictionary(Of Char, String) From {
        {"A"c, ".-"}, {"B"c, "-..."}, {"C"c, "-.-."}, {"D"c, "-.."}, {"E"c, "."}, {"F"c, "..-."}, {"G"c, "--."},
        {"H"c, "...."}, {"I"c, ".."}, {"J"c, ".---"}, {"K"c, "-.-"}, {"L"c, ".-.."}, {"M"c, "--"}, {"N"c, "-."},
        {"O"c, "---"}, {"P"c, ".--."}, {"Q"c, "--.-"}, {"R"c, ".-."}, {"S"c, "..."}, {"T"c, "-"}, {"U"c, "..-"},
        {"V"c, "...-"}, {"W"c, ".--"}, {"X"c, "-..-"}, {"Y"c, "-.--"}, {"Z"c, "--.."},
        {"0"c, "-----"}, {"1"c, ".----"}, {"2"c, "..---"}, {"3"c, "...--"}, {"4"c, "....-"}, {"5"c, "....."},
        {"6"c, "-...."}, {"7"c, "--..."}, {"8"c, "---.."}, {"9"c, "----."},
        {"/"c, "-..-."}, {"?"c, "..--.."}, {"."c, ".-.-.-"}, {","c, "--..--"}, {"="c, "-...-"}, {"+"c, ".-.-."},
        {"-"c, "-....-"}, {"<"c, ".-.-."}, {">"c, "...-.-"}, {":"c, "-.--."}}

    Private Sub New()
    End Sub

    ''' <summary>Dots and dashes of a character, "" for a space or a character without a code.</summary>
    Public Shared Function CodeFor(ByVal c As Char) As String
        Dim code As String = Nothing
        If codes.TryGetValue(Char.ToUpperInvariant(c), code) Then Return code
        Return ""
    End Function
End Class
End Namespace
