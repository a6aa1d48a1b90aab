Namespace AlleRel.Net
''' <summary>
''' The CW keying state shared by the entry windows, the keyboard CW window and the keyers: the CW
''' port, the text waiting to be sent, the Winkey firmware version and cut numbers.
''' </summary>
Module CW

    ''' <summary>
    ''' The CW interface all windows send through.
    ''' </summary>
    Public CWPort As CWInt

    ''' <summary>
    ''' Winkey firmware: major revision (1 while the port is open but not yet answered) and minor
    ''' version.
    ''' </summary>
    Public Revision As Integer
    Public Minor_Version As Integer

    Private ReadOnly cwToSendLock As New Object()
    Private cwToSend As String = ""
    Private mIsWinkeyInitComplete As Boolean

    ''' <summary>
    ''' How digits are sent as letters; the values are the entries of the Configurer's cut number
    ''' list, NoCut sends digits as they are.
    ''' </summary>
    Public Enum CutStyle
        NoCut = -1
        LeadingT = 0      ' T1234567890
        LeadingO = 1      ' O1234567890
        AllT = 2          ' T123456789T
        AllO = 3          ' O123456789O
        TN = 4            ' T12345678NT
        [ON] = 5          ' O12345678NO
        TAN = 6           ' TA2345678NT
        TAEN = 7          ' TA234E678NT
        TAUEDN = 8        ' TAU34E67DNT
    End Enum

    Public Sub sSleep(ByVal lngMilliSec As Long)
        Threading.Thread.Sleep(CInt(Math.Max(0L, lngMilliSec)))
    End Sub

    ''' <summary>
    ''' The text the keyer sends; the keyboard CW window and the Winkey code rewrite it while it
    ''' goes out, from different threads.
    ''' </summary>
    Public Sub SetCWToSend(ByVal aStr As String)
        SyncLock cwToSendLock
            cwToSend = If(aStr, "")
        End SyncLock
    End Sub

    Public Function GetCWToSend() As String
        SyncLock cwToSendLock
            Return cwToSend
        End SyncLock
    End Function

    ''' <summary>
    ''' True once the Winkey has answered with its version and been set up.
    ''' </summary>
    Public ReadOnly Property IsWinkeyInitComplete As Boolean
        Get
            Return mIsWinkeyInitComplete
        End Get
    End Property

    Public Sub SetIsWinkeyInitComplete(ByVal value As Boolean)
        mIsWinkeyInitComplete = value
    End Sub

    ''' <summary>
    ''' Replaces digits by the letters of the style in every word made only of digits, so calls and
    ''' reports like 5NN keep their digits. With zeroFill a number shorter than three digits is first
    ''' padded to three ("7" gives "007"). The leading styles cut only the zeros before the first
    ''' other digit ("007" gives "TT7", "100" stays "100").
    ''' </summary>
    Public Function CutNumbers(ByVal style As CutStyle, ByVal aStr As String, Optional ByVal zeroFill As Boolean = False) As String
        If aStr Is Nothing Then Return ""
        Dim words() As String = aStr.Split(" "c)
        For i As Integer = 0 To words.Length - 1
            Dim w As String = words(i)
            If w.Length = 0 OrElse Not w.All(AddressOf Char.IsDigit) Then Continue For
            If zeroFill AndAlso w.Length < 3 Then w = w.PadLeft(3, "0"c)
            words(i) = CutWord(style, w)
        Next
        Return String.Join(" ", words)
    End Function

    Private Function CutWord(ByVal style As CutStyle, ByVal digits As String) As String
        Select Case style
            Case CutStyle.LeadingT, CutStyle.LeadingO
                Dim lead As Integer = digits.Length - digits.TrimStart("0"c).Length
                ' A number that is all zeros keeps its last zero as a digit.
                If lead = digits.Length Then lead -= 1
                Return New String(If(style = CutStyle.LeadingT, "T"c, "O"c), lead) & digits.Substring(lead)
            Case CutStyle.NoCut
                Return digits
        End Select
        Dim map As String = ""
        Select Case style
            Case CutStyle.AllT : map = "0T"
            Case CutStyle.AllO : map = "0O"
            Case CutStyle.TN : map = "0T9N"
            Case CutStyle.ON : map = "0O9N"
            Case CutStyle.TAN : map = "0T1A9N"
            Case CutStyle.TAEN : map = "0T1A5E9N"
            Case CutStyle.TAUEDN : map = "0T1A2U5E8D9N"
        End Select
        Dim sb As New Text.StringBuilder(digits.Length)
        For Each c As Char In digits
            Dim p As Integer = map.IndexOf(c)
            sb.Append(If(p >= 0 AndAlso p Mod 2 = 0, map(p + 1), c))
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' The standard I/O base address of a port: COM1-COM4, and LPT1-LPT3 numbered 101-103; 0 for
    ''' any other.
    ''' </summary>
    Public Function DefaultPortAddress(ByVal portNumber As Integer) As UShort
        Select Case portNumber
            Case 1 : Return &H3F8US
            Case 2 : Return &H2F8US
            Case 3 : Return &H3E8US
            Case 4 : Return &H2E8US
            Case 101 : Return &H378US
            Case 102 : Return &H278US
            Case 103 : Return &H3BCUS
            Case Else : Return 0US
        End Select
    End Function

    ''' <summary>
    ''' A short audible click to mark a status message.
    ''' </summary>
    Public Sub click()
        Try
            Media.SystemSounds.Asterisk.Play()
        Catch ex As Exception
            ' No sound device: the status text still shows.
        End Try
    End Sub

End Module
End Namespace
