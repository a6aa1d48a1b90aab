Imports System.Globalization
Imports System.Collections.Generic
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.InteropServices.Marshal
Imports System.Text
Imports System.Threading

Imports System.Xml
Imports Microsoft.Win32
Module SharedCode

    Public Const MB_Topmost As Integer = &H40000
    Public MainWindow As Form = Nothing

    Public ReadOnly UIBackgroundColor As Color = Color.FromArgb(&HFFE5E5CD)
    Public ReadOnly UILabelFont As Font = New Font("Arial", 12)
    Public ReadOnly UIButtonFont As Font = New Font("Arial", 11, FontStyle.Bold)

    Public IsNetworkTracingEnabled As Boolean = False
    Public IsShuttingDown As Boolean = False

    Friend StartDLLName As String = ""
    Friend SDRRadioNr As Integer = 1
    Friend PassedPort As String = ""

    ' Native SDRplay RSP1A marker constants.
    Friend Const NativeSdrPlayMarker As String = "Native_SDRplay_RSP1A"
    Friend Const NativeSdrPlayMarkerShort As String = "RSP1A"

    Friend Const NativeSdrPlayMarkerShortAlt As String = "RSP1"

    Friend Const NativeAirspyHfMarker As String = "Native_AirspyHF"
    Friend Const NativeAirspyHfMarkerShort As String = "AirspyHF"

    Friend Const NativeSdrPlayDuoMarker As String = "Native_SDRplay_RSPduo"
    Friend Const NativeSdrPlayDuoMarkerShort As String = "RSPduo"

    ''' <summary>
    ''' A null name gives False. The comparison is a case-insensitive prefix match.
    ''' </summary>
    Friend Function StartsWithAnyMarker(name As String, ParamArray markers() As String) As Boolean
        If name Is Nothing Then Return False
        Dim upper As String = name.ToUpper()
        For Each m As String In markers
            If upper.StartsWith(m.ToUpper()) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns "" both when nothing matches and when the marker is all there is, so callers can't
    ''' tell these apart. List longer markers first: "RSP1A_1234" with ("RSP1A", "RSP1") gives
    ''' "1234", but with ("RSP1", "RSP1A") it gives "A_1234".
    ''' </summary>
    Friend Function StripMarkerPrefix(name As String, ParamArray markers() As String) As String
        If name Is Nothing Then Return ""
        Dim upper As String = name.ToUpper()
        For Each m As String In markers
            If upper.StartsWith(m.ToUpper()) Then
                Return name.Substring(m.Length).TrimStart("_"c)
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Any registry failure or missing value falls back to the current directory.
    ''' </summary>
    Friend Function GetCYRETECDataDirectory() As String
        Try
            Using rk As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\CYRETEC Logger+")
                If rk IsNot Nothing Then
                    Dim userDir As String = TryCast(rk.GetValue("UserDir"), String)
                    If Not String.IsNullOrEmpty(userDir) Then
                        Return userDir
                    End If
                End If
            End Using
        Catch
        End Try
        Return System.Environment.CurrentDirectory
    End Function

    ''' <summary>
    ''' The suffix is appended with no separator, so callers include their own. For example
    ''' "RSPduo", "1234", "_A" gives "RSPduo_1234_A.ini".
    ''' </summary>
    Friend Function NativeDeviceSettingsFilePath(model As String, serial As String, Optional tunerSuffix As String = "") As String
        Dim fileName As String = model & "_" & serial & tunerSuffix & ".ini"
        Return System.IO.Path.Combine(GetCYRETECDataDirectory(), fileName)
    End Function

    ''' <summary>
    ''' Keys ignore case, and a later duplicate key overwrites an earlier one. The split is at the
    ''' first "=", so values may contain "=". Lines starting with ";", lines without "=", and lines
    ''' with "=" in first position are skipped. A missing file or a read error gives an empty
    ''' dictionary.
    ''' </summary>
    Friend Function ReadNativeDeviceSettings(path As String) As Dictionary(Of String, String)
        Dim result As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Try
            If IO.File.Exists(path) Then
                For Each line As String In IO.File.ReadAllLines(path)
                    Dim trimmed As String = line.Trim()
                    If trimmed.Length = 0 OrElse trimmed.StartsWith(";") Then Continue For
                    Dim eqIdx As Integer = trimmed.IndexOf("="c)
                    If eqIdx > 0 Then
                        Dim key As String = trimmed.Substring(0, eqIdx).Trim()
                        Dim val As String = trimmed.Substring(eqIdx + 1).Trim()
                        result(key) = val
                    End If
                Next
            End If
        Catch
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Replaces the whole file. Errors are swallowed, so callers cannot detect a failed write. Keys
    ''' containing "=" or starting with ";", and values with outer spaces, do not read back
    ''' unchanged.
    ''' </summary>
    Friend Sub WriteNativeDeviceSettings(path As String, settings As Dictionary(Of String, String))
        Try
            Dim lines As New List(Of String)
            For Each kv As KeyValuePair(Of String, String) In settings
                lines.Add(kv.Key & "=" & kv.Value)
            Next
            IO.File.WriteAllLines(path, lines)
        Catch
        End Try
    End Sub

    Public Function AppInfo() As String
        Dim bthdat, bthtym As String
        bthdat = File.GetLastWriteTime(Application.ExecutablePath).ToShortDateString
        bthtym = File.GetLastWriteTime(Application.ExecutablePath).ToLongTimeString
        Return String.Format("{0} - Version {1}{2}Built: {3} {4}", My.Application.Info.AssemblyName, AppVersion, " ", bthdat, bthtym)
    End Function

    ''' <summary>
    ''' Times are in milliseconds since the first call, so the first call returns 0. Only
    ''' differences between calls are meaningful.
    ''' </summary>
    Public Function TimeGetTime() As Long  ' Return precise time so we can track latency
        Static start As Stopwatch = Nothing
        If start Is Nothing Then
            start = New Stopwatch()
            start.Start()
        End If
        Return start.ElapsedMilliseconds
    End Function

    Public Function GMT() As DateTime
        Return DateTime.UtcNow
    End Function

    Public Sub AppendTextLineToFile(fileName As String, textToWrite As String)
        Using stream As New FileStream(fileName, FileMode.Append, FileAccess.Write, FileShare.ReadWrite)
            Using sw As New StreamWriter(stream)
                sw.WriteLine(textToWrite)
            End Using
        End Using
    End Sub

    Public Sub sSleep(lngMilliSec As Long)
        ' CInt throws OverflowException for values above Integer.MaxValue.
        System.Threading.Thread.Sleep(CInt(lngMilliSec))
    End Sub

    Public Function AppVersion() As String
        Return My.Application.Info.Version.ToString
    End Function

    Public Sub ShowMessage(aStr As Object)
        MessageBox.Show(MainWindow, CType(aStr, String), "Error", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, 0 Or MB_Topmost)
    End Sub

    Public Sub ShowStatus(aStr As Object)

        MessageBox.Show(MainWindow, CType(aStr, String), "Error", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, 0 Or MB_Topmost)
    End Sub

    Public Function StrToByteArray(ByVal str As String) As Byte()
        Dim encoding As New System.Text.UTF8Encoding
        Return encoding.GetBytes(str)
    End Function

    Friend Function NewWriter(ms As MemoryStream) As XmlWriter
        ' UTF8Encoding(False) suppresses the byte-order mark. Each attribute goes on its own line.
        Dim settings As New XmlWriterSettings With {.NewLineOnAttributes = True, .NewLineChars = vbCrLf, .Indent = True, .IndentChars = vbTab, .Encoding = New UTF8Encoding(False)} 'don't output utf-8 preamble
        Return XmlWriter.Create(ms, settings)
    End Function
    Public Sub ShowErrorMessageWindow(txt As String)
        Dim msgw As New MessageWindow
        msgw.Text = "A runtime error occurred. Use Copy to Clipboard and paste text in an email to problem@support.example." & vbCrLf & "Please include a few words about what you were doing when this error occurred."
        msgw.MessageText = txt
        Try
            msgw.ShowDialog()
        Catch
            MsgBox(txt, MsgBoxStyle.Exclamation, "An error occurred.")
        End Try
    End Sub

    ''' <summary>
    ''' Switches the thread to en-US so that exception text and dates in the log share one format.
    ''' The caller's culture names are still reported, and the Finally block restores them.
    ''' </summary>
    Public Sub HandleError(ByVal e As Exception, Optional ByVal PortName As String = "", Optional ByVal Info As String = "", Optional ByVal additionalInfoForLogFile As String = "")
        Dim InvariantCulture As CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
        Dim InvariantCultureUI As CultureInfo = System.Threading.Thread.CurrentThread.CurrentUICulture
        System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.CreateSpecificCulture("en-US")
        System.Threading.Thread.CurrentThread.CurrentUICulture = System.Globalization.CultureInfo.CreateSpecificCulture("en-US")
        Try
            ' Is64BitOperatingSystem is written as 0 or 1, for example "64:1".
            Dim defaultTrace As String = String.Format("{0}{1}{2},64:{3},{4},{5}", AppInfo(), Environment.NewLine, Environment.OSVersion.ToString(), Convert.ToInt16(Environment.Is64BitOperatingSystem), InvariantCulture.Name, InvariantCultureUI.Name)
            If PortName.Length > 0 Then defaultTrace &= vbTab & PortName
            If Info.Length > 0 Then defaultTrace &= vbCrLf & Info
            defaultTrace &= vbCrLf & "Error occurred at: " & Now() & " in Thread: " & DetailsForLogging(Threading.Thread.CurrentThread) & vbCrLf & FlattenExceptionForLogging(e)
            defaultTrace &= vbCrLf & vbCrLf & "Call Stack before the runtime error:"
            defaultTrace &= CallStackString()

            ' The log is written before the modal window, so the record exists even if the window
            ' never closes. The additional info is only logged after the window is dismissed.
            LogError("Logerror.txt", defaultTrace)
            ShowErrorMessageWindow(defaultTrace)

            If Not String.IsNullOrEmpty(additionalInfoForLogFile) Then
                LogError("Logerror.txt", String.Format("Last Error additional info:{1}{0}{1}", additionalInfoForLogFile, Environment.NewLine))
            End If
        Catch ex As Exception
            ' A failure while handling an error ends the process.
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "A runtime error occurred during error processing")
            End
        Finally
            System.Threading.Thread.CurrentThread.CurrentCulture = InvariantCulture
            System.Threading.Thread.CurrentThread.CurrentUICulture = InvariantCultureUI
        End Try
    End Sub

    ''' <summary>
    ''' LastError and InLogError are Static, so text from a call that arrives while a write is in
    ''' progress stays in LastError. It is written together with the next call's text.
    ''' </summary>
    Public Sub LogError(ByVal fileName As String, ByVal aStr As String, Optional ByVal Portname As String = "", Optional ByVal ContinueMessage As Boolean = False)
        Static LastError As String = ""
        Static InLogError As Boolean
        Try
            If ContinueMessage = False Then
                If Len(Portname) > 0 Then LastError &= "Port: " & Portname & " "
                LastError &= "Thread # " & System.Threading.Thread.CurrentThread.ManagedThreadId & " @ " & GMT.ToString("yyyy-MM-dd HH:mm:ss.fff tt") & vbCrLf
                LastError &= "  " & aStr
            Else
                ' A continuation line gets only a timestamp and no thread or port header.
                LastError &= GMT.ToString("yyyy-MM-dd HH:mm:ss.fff tt") & " " & aStr
            End If
            If InLogError Then Exit Sub 'if already in Logerror()
            InLogError = True
            ' Relative to the current directory, not the executable's folder.
            AppendTextLineToFile("." & "\" & fileName, LastError)
            LastError = ""
            InLogError = False
        Catch ex2 As System.UnauthorizedAccessException
            MsgBox("Can't write to " & fileName & vbCrLf & vbCrLf & _
                "This is often caused by a antivirus software false positive. Make sure your antivirus software is not the cause of this error.", MsgBoxStyle.Critical, "Fatal Error!")
        Catch ex2 As System.IO.IOException
            MsgBox(ex2.ToString)
        End Try
    End Sub

    Public Function CallStackString() As String
        Try
            Dim buffer As New StringBuilder()
            Dim s As String = Environment.StackTrace
            buffer.Append(s)

            Return ShortenFilePathsForErrorLog(buffer.ToString())

        Catch ex As Exception
            Return "CallStackString failed with  " & ex.Message.ToString
        End Try
    End Function

    ''' <summary>
    ''' Walks the InnerException chain from the outermost exception inward. The HRESULT is added in
    ''' hex, for IOException only.
    ''' </summary>
    Public Function FlattenExceptionForLogging(ByVal exception As Exception) As String
        Dim result As New StringBuilder()
        If exception IsNot Nothing Then
            result.AppendLine("---------------------------------------------------------------------------------------")
            Do
                'Exception is an elaborate object. 
                'We need to see what exactly our error object contains
                result.AppendLine(exception.ToString())
                If TypeOf exception Is IO.IOException Then
                    result.AppendFormat("HRESULT = '{0}'" & Environment.NewLine, Hex(GetHRForException(exception)))
                End If
                result.AppendLine("---------------------------------------------------------------------------------------")
                exception = exception.InnerException
            Loop While exception IsNot Nothing
        End If
        Return (ShortenFilePathsForErrorLog(result.ToString()))
    End Function

    ''' <summary>
    ''' Order matters. The longer pattern, which ends in the product folder prefix, is removed
    ''' first. If the bare prefix were replaced with "..." first, the longer pattern could never
    ''' match.
    ''' </summary>
    Private Function ShortenFilePathsForErrorLog(ByVal s As String) As String
        s = ReplaceWithStringComparison(s, String.Format("{0}\CYRETEC ", "C:\Users\DevUser\Documents\Visual Studio 2010\Projects\TeamFoundationServer\CYRETEC Logger on .NET"), "", System.StringComparison.InvariantCultureIgnoreCase)
        s = ReplaceWithStringComparison(s, "C:\Users\DevUser\Documents\Visual Studio 2010\Projects\TeamFoundationServer\CYRETEC Logger on .NET", "...", System.StringComparison.InvariantCultureIgnoreCase)
        Return s
    End Function

    ''' <summary>
    ''' A registry error is reported through HandleError and then still falls back to CurDir. A
    ''' missing key or value also falls back to CurDir.
    ''' </summary>
    Friend Function CYRETECUserDir() As String
        Dim Dir As String = ""

        Try
            Using RK As RegistryKey = RegistryKey.OpenBaseKey(RegistryHive.CurrentUser, RegistryView.Default)
                Using rk1 As RegistryKey = RK.OpenSubKey("Software\CYRETEC Logger+")
                    If rk1 IsNot Nothing Then
                        Dir = CStr(rk1.GetValue("UserDir"))
                    End If
                End Using
            End Using
        Catch ex As Exception
            HandleError(ex)
        End Try

        If Dir = "" Then                                'no UserDir in the Registry
            CYRETECUserDir = CurDir()
        Else
            CYRETECUserDir = Dir
        End If

    End Function

    Private Delegate Sub GenericInvokerDelegate(ByVal aForm As System.Windows.Forms.Form, ByVal aMethod As String)

    ''' <summary>
    ''' BeginInvoke queues the call on the form's UI thread and returns at once. The form's handle
    ''' must already exist. The method is found by name at run time, so renaming it breaks only when
    ''' called.
    ''' </summary>
    Friend Sub GenericInvoker(ByVal aForm As System.Windows.Forms.Form, ByVal InvokeMethod As String)
        'Make a delegate. Delegate name = GenericInvokerDelegate
        Dim deleg As GenericInvokerDelegate = AddressOf GenericMethod
        aForm.BeginInvoke(deleg, New Object() {aForm, InvokeMethod})
    End Sub

    Private Sub GenericMethod(ByVal aForm As System.Windows.Forms.Form, ByVal aMethod As String)
        CallByName(aForm, aMethod, CallType.Method)
    End Sub

    ''' <summary>
    ''' The mutex name must stay identical across builds for the check to work. WaitOne(0) tests
    ''' without blocking.
    ''' </summary>
    Friend Function IsAnotherInstanceRunning() As Boolean

        Dim activeMutex As System.Threading.Mutex = New System.Threading.Mutex(False, "PridaVo")
        If Not activeMutex.WaitOne(0, False) Then
            activeMutex.Close()
            activeMutex = Nothing
            MessageBox.Show(MainWindow, "Another instance of PridaVo is already running!", "Error", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, 0 Or MB_Topmost)
            Return True 'exit this instance with End
        End If
        Return False

    End Function

    ''' <summary>
    ''' Reads InstallDir from the LocalMachine hive, and returns "" when the key is absent.
    ''' </summary>
    Public Function UserDir() As String
        Dim avar As String
        'Here's the file used to synch to CYRETEC
        avar = String.Concat(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "\tempCYRETEC.txt")
        Using rk As RegistryKey = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Default)
            Using rk1 As RegistryKey = rk.OpenSubKey("Software\CYRETEC Logger+")
                If rk1 IsNot Nothing Then
                    Return CStr(rk1.GetValue("InstallDir"))
                End If
            End Using
        End Using
        Return ""
    End Function


    ''' <summary>
    ''' Nothing writes the short form &lt;a /&gt;, while "" forces the long form
    ''' &lt;a&gt;&lt;/a&gt;. Readers may treat the two differently.
    ''' </summary>
    Friend Sub WriteXMLElement(xmlwriter As System.Xml.XmlWriter, aType As String, aStr As String)
        With xmlwriter
            If aStr Is Nothing Then
                .WriteElementString(aType, "")
            Else
                If aStr.Length > 0 Then
                    .WriteElementString(aType, aStr)
                Else
                    .WriteStartElement(aType)
                    .WriteFullEndElement()
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' if anIPAddrOrComputerName is already a valid IP-address, it will be returned.
    ''' Otherwise, if anIPAddrOrComputerName is a hostname, it resolves it to an IP 
    ''' address and returns it. Empty String if it can't be resolved.
    ''' 
    ''' </summary>
    ''' <param name="anIPAddrOrComputerName"></param>
    ''' <returns></returns>
    Public Function ForceToIP(ByVal anIPAddrOrComputerName As String) As String
        Dim uiPort As UInt32 = 0UI
        Dim ipAddress As String = Nothing
        ' On success the input is returned as given, including any ":port", not the normalised
        ' address.
        If TryParseAsIpAddress(anIPAddrOrComputerName, ipAddress, uiPort) Then
            ' Return original if it's an IP Address
            Return anIPAddrOrComputerName
        Else
            ' Else try to get the IP address from the name
            Return GetIPFromHostName(anIPAddrOrComputerName)
        End If
    End Function

    Public Function TryParseAsIpAddress(strIPAddress As String, ByRef ipPortion As String, ByRef portPortion As UInt32) As Boolean
        ipPortion = Nothing
        portPortion = 0UI
        Dim result As Boolean = False
        If String.IsNullOrEmpty(strIPAddress) = False Then
            Dim portion() As String = strIPAddress.Split(":"c)
            Dim ipAddress As System.Net.IPAddress = Nothing
            If System.Net.IPAddress.TryParse(portion(0), ipAddress) Then

                ipPortion = ipAddress.ToString()

                If portion.Length = 2 Then

                    If UInt32.TryParse(portion(1), portPortion) Then
                        result = True
                    End If
                Else
                    result = True
                End If
            End If
        End If
        Return result
    End Function
    
    ''' <summary>
    ''' This is a blocking DNS lookup. It returns "" when there is no IPv4 entry, when the name is
    ''' Nothing, or on any resolution error.
    ''' </summary>
    Public Function GetIPFromHostName(sHostName As String) As String

        ' resolves IP address given the hostname, find the first ipv4 entry
        Dim lngTxStart As Long
        Dim addressList As System.Net.IPAddress()
        Dim ipaddress As String
        Dim address As System.Net.IPAddress = Nothing
        lngTxStart = Sharedcode.TimeGetTime
        Try
            addressList = System.Net.Dns.GetHostAddresses(sHostName.Trim())
            ipaddress = ""

            If TryGetIPV4AddressFromAddressList(addressList, address) Then
                ' We found the first IPV4 Address
                ipaddress = address.ToString()

            End If

            Return ipaddress
        Catch ex As Exception

            Return ""
        End Try

    End Function

    ''' <summary>
    ''' addressList must not be Nothing. The first IPv4 entry in list order wins, and IPv6 entries
    ''' are skipped.
    ''' </summary>
    Public Function TryGetIPV4AddressFromAddressList(addressList As System.Net.IPAddress(), ByRef address As System.Net.IPAddress) As Boolean
        address = Nothing
        Dim result As Boolean = False
        For Each ip As System.Net.IPAddress In addressList

            If ip.AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork Then
                Dim ipstr As String = ip.ToString()
                If ipstr.Length > 0 Then
                    address = ip
                    result = True
                    Exit For
                End If
            End If
        Next ip
        Return result
    End Function

    ''' <summary>
    ''' Valid only while ElapsedTicks * 1,000,000,000 fits in a Long. At a 10 MHz tick rate that is
    ''' about 922 seconds; past that the multiply overflows. The "/" divides as Double, and CLng
    ''' then rounds.
    ''' </summary>
    Public Function ElapsedNanoSeconds(watch As System.Diagnostics.Stopwatch) As Long
        Return CLng((watch.ElapsedTicks * 1000000000L) / System.Diagnostics.Stopwatch.Frequency)
    End Function

    ''' <summary>
    ''' Same limit, a thousand times later: about 922,000 seconds at a 10 MHz tick rate.
    ''' </summary>
    Public Function ElapsedMicroSeconds(watch As System.Diagnostics.Stopwatch) As Long
        Return CLng((watch.ElapsedTicks * 1000000L) / System.Diagnostics.Stopwatch.Frequency)
    End Function

    ''' <summary>
    ''' oldValue must be non-empty, or the search never moves forward. The search resumes after the
    ''' inserted newValue, so replacement text is never scanned again.
    ''' </summary>
    Public Function ReplaceWithStringComparison(ByVal originalString As String,
    ByVal oldValue As String, ByVal newValue As String,
    ByVal comparisonType As System.StringComparison) As String

        Dim startIndex As Integer = 0

        While True
            startIndex = originalString.IndexOf(oldValue, startIndex, comparisonType)
            If startIndex = -1 Then
                Exit While
            End If

            originalString = originalString.Substring(0, startIndex) &
                newValue & originalString.Substring(startIndex + oldValue.Length)

            startIndex += newValue.Length
        End While

        Return originalString

    End Function

    Public Function DetailsForLogging(t As System.Threading.Thread) As String

        Return String.Format("Name: '{0}', Id: '{1}', Prio: '{2}'", t.Name, t.ManagedThreadId, t.Priority)
    End Function

End Module
