Public Module SharedCode
    Function ElapsedNanoSeconds(ByVal watch As Stopwatch) As Long
        ' Converting to Double before multiplying keeps ticks times 1e9 from overflowing Long. At
        ' 10,000,000 ticks per second, 25 ticks give 2,500 ns.
        Return CDbl(watch.ElapsedTicks) * 1000000000 / Stopwatch.Frequency
    End Function

    Public Function ElapsedMicroSeconds(ByVal watch As Stopwatch) As Long
        ' At 10,000,000 ticks per second, 25 ticks give 2.5, which becomes 2 when rounded to Long.
        Return watch.ElapsedTicks * 1000000L / Stopwatch.Frequency
    End Function

    ' ===================================================================
    ' * ReplaceWithStringComparison function
    ' *
    ' * Replace each substring of this string that matches the given sub with the given replacement. The string is processed using the specified StringComparison method.
    ' * This is used like REPLACE function in .Net.
    ' *
    ' * <param name="originalString">string that is having the substring replaced</param>
    ' * <param name="oldValue">substring that is being replaced</param>
    ' * <param name="newValue">value that is replacing the substring</param>
    ' * <param name="comparisonType">StringComparison used in the Replace</param>
    ' * <returns>
    ' * If no substring of this instance matches sub, then a copy of the original string is returned.
    ' * </returns>
    ' * 
    ' * ===============================================================
    Public Function ReplaceWithStringComparison(ByVal originalString As String, ByVal oldValue As String, ByVal newValue As String, ByVal comparisonType As StringComparison) As String
            Dim startingPos As Integer = 0
            Do
                startingPos = originalString.IndexOf(oldValue, startingPos, comparisonType)
                If startingPos <> -1 Then
                    originalString = originalString.Substring(0, startingPos) + newValue + originalString.Substring(startingPos + oldValue.Length)
                    ' Searching resumes after the inserted text, so a newValue that contains
                    ' oldValue is not matched again.
                    startingPos += newValue.Length
                Else
                    Exit Do
                End If
            Loop
            Return originalString
        End Function

    ''' <summary>
    ''' The seconds as a time of day on 1 January of year 1, for display as HH:mm:ss.
    ''' </summary>
    Public Function SecondsToTime(ByVal seconds As Long) As Date
        Return Date.MinValue.AddSeconds(seconds)
    End Function

    Public Sub InvokeIfRequired(ByVal control As Control, ByVal action As Action)
        If control.InvokeRequired Then
            control.Invoke(action)
        Else
            action()
        End If
    End Sub

    Public Sub ForEach(Of T)(ByVal items As IEnumerable(Of T), ByVal action As Action(Of T))
        For Each item As T In items
            action(item)
        Next
    End Sub

    ''' <summary>
    ''' Writes the error report to LogError.txt in the current folder (the program works in its
    ''' user folder) and tells the user where it is.
    ''' </summary>
    Public Sub HandleError(ByVal e As Exception)
        Dim fileName As String = IO.Path.Combine(Environment.CurrentDirectory, "LogError.txt")
        SharedLib.LogError(fileName, SharedLib.ErrorReport(e))
        MsgBox($"An error has occurred. {vbCrLf}{vbCrLf}See {fileName}")
    End Sub

    ''' <summary>
    ''' An indenting UTF-8 writer without byte-order mark, each attribute on its own line.
    ''' </summary>
    Public Function NewWriter(ByVal ms As IO.MemoryStream) As Xml.XmlWriter
        Dim settings As New Xml.XmlWriterSettings With {.NewLineOnAttributes = True, .NewLineChars = vbCrLf, .Indent = True, .IndentChars = vbTab, .Encoding = New Text.UTF8Encoding(False)}
        Return Xml.XmlWriter.Create(ms, settings)
    End Function

    ''' <summary>
    ''' Writes &lt;name&gt;value&lt;/name&gt;. Numbers and times are written culture-invariant (a time
    ''' as yyyy-MM-dd HH:mm:ss), characters XML does not allow are dropped, an empty text gives
    ''' &lt;name&gt;&lt;/name&gt; and Nothing &lt;name /&gt;; readers may treat the last two differently.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Sub WriteXMLElement(ByVal xmlwriter As Xml.XmlWriter, ByVal aType As String, ByVal aValue As Object)
        If aValue Is Nothing OrElse TypeOf aValue Is DBNull Then
            xmlwriter.WriteElementString(aType, "")
            Return
        End If
        Dim text As String
        If TypeOf aValue Is Date Then
            text = CDate(aValue).ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
        ElseIf TypeOf aValue Is IFormattable Then
            text = CType(aValue, IFormattable).ToString(Nothing, Globalization.CultureInfo.InvariantCulture)
        Else
            text = aValue.ToString()
        End If
        If text.Length > 0 Then
            xmlwriter.WriteElementString(aType, CleanInvalidXmlChars(text))
        Else
            xmlwriter.WriteStartElement(aType)
            xmlwriter.WriteFullEndElement()
        End If
    End Sub

    ''' <summary>
    ''' Drops the characters XML 1.0 does not allow (control characters other than tab, CR and LF,
    ''' lone surrogates, U+FFFE and U+FFFF); Nothing gives "".
    ''' </summary>
    Public Function CleanInvalidXmlChars(ByVal valueOrAttribute As String) As String
        If String.IsNullOrEmpty(valueOrAttribute) Then Return If(valueOrAttribute, "")
        Dim sb As New Text.StringBuilder(valueOrAttribute.Length)
        Dim i As Integer = 0
        While i < valueOrAttribute.Length
            Dim c As Char = valueOrAttribute(i)
            If Char.IsHighSurrogate(c) AndAlso i + 1 < valueOrAttribute.Length AndAlso Xml.XmlConvert.IsXmlSurrogatePair(valueOrAttribute(i + 1), c) Then
                sb.Append(c).Append(valueOrAttribute(i + 1))
                i += 2
                Continue While
            End If
            If Xml.XmlConvert.IsXmlChar(c) Then sb.Append(c)
            i += 1
        End While
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' An IP address is returned as given (with any ":port", not normalised); a host name is
    ''' resolved to its first IPv4 address, "" when that fails.
    ''' </summary>
    Public Function ForceToIP(ByVal anIPAddrOrComputerName As String) As String
        Dim ipAddress As String = Nothing
        Dim port As UInteger
        If TryParseAsIpAddress(anIPAddrOrComputerName, ipAddress, port) Then Return anIPAddrOrComputerName
        Return GetIPFromHostName(anIPAddrOrComputerName)
    End Function

    ''' <summary>
    ''' "a.b.c.d" or "a.b.c.d:port"; the address part and the port come back.
    ''' </summary>
    Public Function TryParseAsIpAddress(ByVal strIPAddress As String, ByRef ipPortion As String, ByRef portPortion As UInteger) As Boolean
        ipPortion = Nothing
        portPortion = 0UI
        If String.IsNullOrEmpty(strIPAddress) Then Return False
        Dim parts() As String = strIPAddress.Split(":"c)
        Dim address As Net.IPAddress = Nothing
        If Not Net.IPAddress.TryParse(parts(0), address) Then Return False
        ipPortion = address.ToString()
        If parts.Length = 2 Then Return UInteger.TryParse(parts(1), portPortion)
        Return parts.Length = 1
    End Function

    ''' <summary>
    ''' A blocking DNS look-up; "" when the name is Nothing, has no IPv4 address or cannot be
    ''' resolved.
    ''' </summary>
    Public Function GetIPFromHostName(ByVal sHostName As String) As String
        Try
            Dim address As Net.IPAddress = Nothing
            If TryGetIPV4AddressFromAddressList(Net.Dns.GetHostAddresses(sHostName.Trim()), address) Then Return address.ToString()
            Return ""
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' The first IPv4 entry in list order; IPv6 entries are skipped.
    ''' </summary>
    Public Function TryGetIPV4AddressFromAddressList(ByVal addressList As Net.IPAddress(), ByRef address As Net.IPAddress) As Boolean
        address = addressList.FirstOrDefault(Function(ip) ip.AddressFamily = Net.Sockets.AddressFamily.InterNetwork)
        Return address IsNot Nothing
    End Function

End Module
