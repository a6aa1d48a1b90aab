Namespace AlleRel.Net
' The Configurer's checks of typed network addresses and its check-box helper.
Partial Class Configurer

    ''' <summary>
    ''' Checks a typed address list: entries separated by spaces, each a host (a dotted IPv4
    ''' address or a computer name) and, when portRequired, ":port" with a port of 1-65535 (the
    ''' broadcast lists are read as "IP_Address:PortNumber" entries, CYRETECInterface.vb:807; a
    ''' port's TCP address as "host:port", TCPRadio.vb). Returns "" when the text is valid or
    ''' empty, else a message naming the first bad entry, for the error label beside the box.
    ''' </summary>
    Friend Shared Function IPValidString(ByVal text As String, ByVal portRequired As Boolean) As String
        If String.IsNullOrWhiteSpace(text) Then Return ""
        For Each entry As String In text.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            Dim parts() As String = entry.Split(":"c)
            If parts.Length > 2 Then Return "Invalid entry """ & entry & """: use IP_Address:PortNumber, such as 192.168.1.2:12060"
            Dim host As String = parts(0)
            If Not IsValidHost(host) Then Return "Invalid address """ & host & """ in """ & entry & """"
            If parts.Length = 2 Then
                Dim port As Integer
                If Not Integer.TryParse(parts(1), port) OrElse port < 1 OrElse port > 65535 Then
                    Return "Invalid port """ & parts(1) & """ in """ & entry & """ (1-65535)"
                End If
            ElseIf portRequired Then
                Return "Missing port in """ & entry & """: use IP_Address:PortNumber, such as 192.168.1.2:12060"
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' True for a dotted IPv4 address of four numbers 0-255, or for a computer name (letters,
    ''' digits, '-' and '.', not all digits and dots).
    ''' </summary>
    Private Shared Function IsValidHost(ByVal host As String) As Boolean
        If String.IsNullOrEmpty(host) Then Return False
        Dim allNumeric As Boolean = True
        For Each c As Char In host
            If Not (Char.IsDigit(c) OrElse c = "."c) Then allNumeric = False
            If Not (Char.IsLetterOrDigit(c) OrElse c = "-"c OrElse c = "."c OrElse c = "_"c) Then Return False
        Next
        If Not allNumeric Then Return Not host.StartsWith(".") AndAlso Not host.EndsWith(".")
        Dim octets() As String = host.Split("."c)
        If octets.Length <> 4 Then Return False
        For Each o As String In octets
            Dim v As Integer
            If o.Length = 0 OrElse o.Length > 3 OrElse Not Integer.TryParse(o, v) OrElse v > 255 Then Return False
        Next
        Return True
    End Function

    ''' <summary>A check box's state for a stored True/False: Checked or Unchecked.</summary>
    Friend Shared Function BoolToInt(ByVal value As Boolean) As CheckState
        Return If(value, CheckState.Checked, CheckState.Unchecked)
    End Function

End Class
End Namespace
