Imports System.IO

Namespace AlleRel.Net
Partial Module AlleRelCommon

#Region "Macro text"

    ''' <summary>
    ''' The whole macro "{NAME …}" as it stands in the text (its first occurrence, any case), or ""
    ''' when there is none. The name may be given with or without its trailing blank.
    ''' </summary>
    Public Function MacroForPassMessage(ByVal macroName As String, ByVal aStr As String) As String
        Dim start As Integer = MacroStart(macroName, aStr)
        If start < 0 Then Return ""
        Dim close As Integer = aStr.IndexOf("}"c, start)
        If close < 0 Then Return ""
        Return aStr.Substring(start, close - start + 1)
    End Function

    ''' <summary>
    ''' The computer named in a pass macro ("{PASS k3lr-1}" gives "K3LR-1"), or "".
    ''' </summary>
    Public Function ComputerNameForPassMessage(ByVal macroName As String, ByVal aStr As String) As String
        Return GetMacroParm(aStr, macroName).ToUpperInvariant()
    End Function

    ''' <summary>
    ''' The parameter of a macro: "{TELNET sh/dx 5}" and "TELNET" give "sh/dx 5"; "" without it.
    ''' </summary>
    Public Function GetMacroParm(ByVal aStr As String, ByVal macroName As String) As String
        Dim macro As String = MacroForPassMessage(macroName, aStr)
        If macro.Length = 0 Then Return ""
        Return macro.Substring(macroName.Trim().Length + 1, macro.Length - macroName.Trim().Length - 2).Trim()
    End Function

    ''' <summary>
    ''' The text with every "{NAME …}" macro taken out.
    ''' </summary>
    Public Function RemoveMacro(ByVal aStr As String, ByVal macroName As String) As String
        Dim macro As String = MacroForPassMessage(macroName, aStr)
        While macro.Length > 0
            aStr = aStr.Replace(macro, "")
            macro = MacroForPassMessage(macroName, aStr)
        End While
        Return aStr
    End Function

    Private Function MacroStart(ByVal macroName As String, ByVal aStr As String) As Integer
        If String.IsNullOrEmpty(aStr) OrElse String.IsNullOrEmpty(macroName) Then Return -1
        Dim name As String = "{" & macroName.Trim()
        Dim pos As Integer = aStr.IndexOf(name, StringComparison.OrdinalIgnoreCase)
        While pos >= 0
            ' The name must end there: "{PASS " but not "{PASSMSG ".
            Dim after As Integer = pos + name.Length
            If after < aStr.Length AndAlso (aStr(after) = " "c OrElse aStr(after) = "}"c) Then Return pos
            pos = aStr.IndexOf(name, after, StringComparison.OrdinalIgnoreCase)
        End While
        Return -1
    End Function

    ''' <summary>
    ''' The text between the first two double quotes, "" when there is no closing quote.
    ''' </summary>
    Public Function ExtractQuotedString(ByVal aStr As String) As String
        If aStr Is Nothing Then Return ""
        Dim first As Integer = aStr.IndexOf(""""c)
        If first < 0 Then Return ""
        Dim second As Integer = aStr.IndexOf(""""c, first + 1)
        If second < 0 Then Return ""
        Return aStr.Substring(first + 1, second - first - 1)
    End Function

    ''' <summary>
    ''' {SETWAVDIR name} makes name the folder of the voice messages ({WAVDIR}); the macro is taken
    ''' out of the text.
    ''' </summary>
    Public Sub ChangeWavDir(ByRef aStr As String)
        Dim folder As String = GetMacroParm(aStr, "SETWAVDIR")
        If folder.Length > 0 Then WavDir = folder
        aStr = RemoveMacro(aStr, "SETWAVDIR")
    End Sub

    ''' <summary>
    ''' Starts a program named in a function key message, with what follows its .exe or .bat name as
    ''' its arguments ("C:\t\x.exe /a 1").
    ''' </summary>
    Public Sub RunProgramWithParameters(ByVal commandLine As String)
        Try
            Dim upper As String = commandLine.ToUpperInvariant()
            Dim extEnd As Integer = Math.Max(upper.IndexOf(".EXE", StringComparison.Ordinal), upper.IndexOf(".BAT", StringComparison.Ordinal)) + 4
            Dim program As String = commandLine.Substring(0, extEnd).Trim()
            Dim arguments As String = commandLine.Substring(extEnd).Trim()
            Process.Start(New ProcessStartInfo(program, arguments) With {.UseShellExecute = True})
        Catch ex As Exception When TypeOf ex Is ComponentModel.Win32Exception OrElse TypeOf ex Is FileNotFoundException OrElse TypeOf ex Is ArgumentException
            ShowStatus("Could not start " & commandLine & ": " & ex.Message, True)
        End Try
    End Sub

#End Region

#Region "Networks and files"

    ''' <summary>
    ''' True for this computer and the private networks: localhost, 127.x, 10.x, 172.16-31.x,
    ''' 192.168.x and 169.254.x (a ":port" is ignored).
    ''' </summary>
    Public Function IsLocalDestination(ByVal ipOrHost As String) As Boolean
        If String.IsNullOrWhiteSpace(ipOrHost) Then Return False
        Dim host As String = ipOrHost.Trim().Split(":"c)(0)
        If String.Equals(host, "localhost", StringComparison.OrdinalIgnoreCase) Then Return True
        Dim address As System.Net.IPAddress = Nothing
        If Not System.Net.IPAddress.TryParse(host, address) Then Return False
        If System.Net.IPAddress.IsLoopback(address) Then Return True
        If address.AddressFamily <> System.Net.Sockets.AddressFamily.InterNetwork Then Return False
        Dim b() As Byte = address.GetAddressBytes()
        Return b(0) = 10 OrElse (b(0) = 172 AndAlso b(1) >= 16 AndAlso b(1) <= 31) OrElse (b(0) = 192 AndAlso b(1) = 168) OrElse (b(0) = 169 AndAlso b(1) = 254)
    End Function

    ''' <summary>
    ''' True for a dotted IPv4 address: four numbers 0-255.
    ''' </summary>
    Public Function IsNormalIPAddress(ByVal ip As String) As Boolean
        If ip Is Nothing Then Return False
        Dim parts() As String = ip.Trim().Split("."c)
        If parts.Length <> 4 Then Return False
        Dim n As Integer
        Return parts.All(Function(p) p.Length > 0 AndAlso p.Length <= 3 AndAlso p.All(AddressOf Char.IsDigit) AndAlso Integer.TryParse(p, n) AndAlso n <= 255)
    End Function

    Public Function IsConnectedToInternet() As Boolean
        Return System.Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable()
    End Function

    Public Function IsFileReadOnly(ByVal fileName As String) As Boolean
        Return File.Exists(fileName) AndAlso (File.GetAttributes(fileName) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly
    End Function

    Public Function NumberOfProcessors() As Integer
        Return Environment.ProcessorCount
    End Function

    ''' <summary>
    ''' A message box that shows above every window.
    ''' </summary>
    Public Sub ShowTopmostMessageBox(ByVal text As String, ByVal caption As String)
        Using owner As New Form With {.TopMost = True, .ShowInTaskbar = False}
            MessageBox.Show(owner, text, caption)
        End Using
    End Sub

#End Region

#Region "Numbers and strings"

    ''' <summary>
    ''' A two-digit (or longer) hex text as a number ("1F" gives 31); 0 for text that is no hex.
    ''' </summary>
    Public Function HexToDec(ByVal hexText As String) As Integer
        Dim value As Integer
        If Integer.TryParse(hexText, Globalization.NumberStyles.AllowHexSpecifier, Globalization.CultureInfo.InvariantCulture, value) Then Return value
        Return 0
    End Function

    ''' <summary>
    ''' The CRC-32 (IEEE 802.3, as zip uses) of the text's UTF-8 bytes as a signed 32-bit value,
    ''' which the checksum callers' CInt takes; "123456789" (&amp;HCBF43926) gives -873187034.
    ''' </summary>
    Public Function CRC32(ByVal aStr As String) As Long
        Dim crc As UInteger = &HFFFFFFFFUI
        For Each b As Byte In Text.Encoding.UTF8.GetBytes(If(aStr, ""))
            crc = crc Xor b
            For i As Integer = 0 To 7
                crc = If((crc And 1UI) <> 0, (crc >> 1) Xor &HEDB88320UI, crc >> 1)
            Next
        Next
        crc = crc Xor &HFFFFFFFFUI
        Return If(crc > Integer.MaxValue, CLng(crc) - &H100000000L, CLng(crc))
    End Function

    ''' <summary>
    ''' The number of single-character insertions, deletions and substitutions between two texts.
    ''' </summary>
    Public Function LevenshteinDistance(ByVal a As String, ByVal b As String) As Integer
        a = If(a, "") : b = If(b, "")
        Dim previous(b.Length) As Integer
        Dim current(b.Length) As Integer
        For j As Integer = 0 To b.Length
            previous(j) = j
        Next
        For i As Integer = 1 To a.Length
            current(0) = i
            For j As Integer = 1 To b.Length
                Dim cost As Integer = If(a(i - 1) = b(j - 1), 0, 1)
                current(j) = Math.Min(Math.Min(current(j - 1) + 1, previous(j) + 1), previous(j - 1) + cost)
            Next
            Dim t() As Integer = previous : previous = current : current = t
        Next
        Return previous(b.Length)
    End Function

    ''' <summary>
    ''' The first line of at most width characters, broken after the last blank within it (a word
    ''' longer than the line is cut). The caller takes the rest of the text after it.
    ''' </summary>
    Public Function WordWrappedString(ByVal aStr As String, ByVal width As Integer) As String
        If aStr Is Nothing Then Return ""
        If aStr.Length <= width Then Return aStr
        Dim blank As Integer = aStr.LastIndexOf(" "c, width)
        Return If(blank > 0, aStr.Substring(0, blank + 1), aStr.Substring(0, width))
    End Function

    ''' <summary>
    ''' Light or dark themed scroll bars and borders for a control, to match its background; only
    ''' where the system has themes.
    ''' </summary>
    Public Sub FixDarkThemeControl(ByVal ctl As Control)
        If ctl Is Nothing OrElse Not ctl.IsHandleCreated Then Return
        Try
            SafeNativeMethods.SetWindowTheme(ctl.Handle, If(Islightcolor(ctl.BackColor), "Explorer", "DarkMode_Explorer"), Nothing)
        Catch ex As Exception When TypeOf ex Is EntryPointNotFoundException OrElse TypeOf ex Is DllNotFoundException
        End Try
    End Sub

#End Region

End Module
End Namespace
