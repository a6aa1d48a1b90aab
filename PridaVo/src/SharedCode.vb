' Shared helpers for the whole program, covering device-name prefix matching, per-device key=value
' settings files, error logging and dialogs, and single-instance detection. Registry lookups
' decide where data files live and fall back to the current directory when no value is stored.
' HandleError ties the error path together: it builds a report, writes it to the log, then shows
' it modally. MainWindow must be set before the message helpers run so their dialogs get an owner.
Imports System.Globalization
Imports System.Collections.Generic
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Imports System.Xml
Imports Microsoft.Win32
Module SharedCode

    ''' <summary>
    ''' Passed as a MessageBoxOptions value so the dialogs open above other windows.
    ''' </summary>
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
    ''' Case-insensitive prefix test that compares upper-cased copies, returning on the first marker
    ''' that matches; a Nothing name gives False.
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
    ''' Markers are tried in the order given, and the first prefix match wins. With markers "AB"
    ''' then "ABC", the name "ABC_7" becomes "C_7", but with "ABC" first it becomes "7", so longer
    ''' markers must come before their own prefixes. No match, or a Nothing name, gives "".
    ''' </summary>
    Friend Function StripMarkerPrefix(name As String, ParamArray markers() As String) As String
        If name Is Nothing Then Return ""
        Dim upper As String = name.ToUpper()
        For Each m As String In markers
            If upper.StartsWith(m.ToUpper()) Then
                ' Cuts by the marker's length from the original name so the caller's casing is
                ' kept, then drops any joining underscores.
                Return name.Substring(m.Length).TrimStart("_"c)
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Falls back to the current directory when the key is missing, the value is empty or not a
    ''' string, or the registry read throws.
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

    Friend Function NativeDeviceSettingsFilePath(model As String, serial As String, Optional tunerSuffix As String = "") As String
        ' For example, model "M", serial "123" and suffix "_B" give "M_123_B.ini".
        Dim fileName As String = model & "_" & serial & tunerSuffix & ".ini"
        Return System.IO.Path.Combine(GetCYRETECDataDirectory(), fileName)
    End Function

    Friend Function ReadNativeDeviceSettings(path As String) As Dictionary(Of String, String)
        ' Keys are matched without regard to case, so "Gain" and "GAIN" end up as one entry.
        Dim result As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Try
            If IO.File.Exists(path) Then
                For Each line As String In IO.File.ReadAllLines(path)
                    Dim trimmed As String = line.Trim()
                    ' Blank lines and lines starting with ";" are skipped.
                    If trimmed.Length = 0 OrElse trimmed.StartsWith(";") Then Continue For
                    Dim eqIdx As Integer = trimmed.IndexOf("="c)
                    ' Requiring eqIdx > 0 drops lines with no "=" and lines that start with one.
                    ' Only the first "=" splits, so "a=b=c" stores "b=c" under "a". A repeated key
                    ' keeps its last value.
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

    Friend Sub WriteNativeDeviceSettings(path As String, settings As Dictionary(Of String, String))
        Try
            Dim lines As New List(Of String)
            For Each kv As KeyValuePair(Of String, String) In settings
                lines.Add(kv.Key & "=" & kv.Value)
            Next
            ' Replaces the whole file, so comment lines from an earlier file are lost; write
            ' errors are silently ignored.
            IO.File.WriteAllLines(path, lines)
        Catch
        End Try
    End Sub

    Public Function AppInfo() As String
        Return NorveNix.SharedLib.AppInfo()
    End Function

    Public Function TimeGetTime() As Long  ' Return precise time so we can track latency
        Return NorveNix.SharedLib.TimeGetTime()
    End Function

    Public Sub ShowMessage(aStr As Object)
        MessageBox.Show(MainWindow, CType(aStr, String), "Error", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, 0 Or MB_Topmost)
    End Sub

    ''' <summary>
    ''' Behaves the same as ShowMessage, including the "Error" caption.
    ''' </summary>
    Public Sub ShowStatus(aStr As Object)

        MessageBox.Show(MainWindow, CType(aStr, String), "Error", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, 0 Or MB_Topmost)
    End Sub

    Friend Function NewWriter(ms As MemoryStream) As XmlWriter
        Return NorveNix.SharedCode.NewWriter(ms)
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

    Public Sub HandleError(ByVal e As Exception, Optional ByVal PortName As String = "", Optional ByVal Info As String = "", Optional ByVal additionalInfoForLogFile As String = "")
        Try
            Dim defaultTrace As String = NorveNix.SharedLib.ErrorReport(e, PortName, Info)

            ' The report is logged before the modal window is shown, so it reaches the log even if
            ' the user never closes the dialog.
            LogError("Logerror.txt", defaultTrace)
            ShowErrorMessageWindow(defaultTrace)

            If Not String.IsNullOrEmpty(additionalInfoForLogFile) Then
                LogError("Logerror.txt", String.Format("Last Error additional info:{1}{0}{1}", additionalInfoForLogFile, Environment.NewLine))
            End If
        Catch ex As Exception
            ' A failure while handling an error shows the exception and then ends the process with
            ' End.
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "A runtime error occurred during error processing")
            End
        End Try
    End Sub

    Public Sub LogError(ByVal fileName As String, ByVal aStr As String, Optional ByVal Portname As String = "", Optional ByVal ContinueMessage As Boolean = False)
        Try
            ' The log path is relative to the current directory, so it moves if the working
            ' directory changes.
            NorveNix.SharedLib.LogError("." & "\" & fileName, aStr, Portname, ContinueMessage)
        Catch ex2 As System.UnauthorizedAccessException
            MsgBox("Can't write to " & fileName & vbCrLf & vbCrLf & _
                "This is often caused by a antivirus software false positive. Make sure your antivirus software is not the cause of this error.", MsgBoxStyle.Critical, "Fatal Error!")
        Catch ex2 As System.IO.IOException
            MsgBox(ex2.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike GetCYRETECDataDirectory, this routes registry errors to HandleError and falls back to
    ''' CurDir(). CStr of a missing value gives "", which also triggers the fallback.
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
    ''' BeginInvoke queues the call on the form's UI thread and returns at once, so the caller never
    ''' waits for the method. The form's handle must already exist.
    ''' </summary>
    Friend Sub GenericInvoker(ByVal aForm As System.Windows.Forms.Form, ByVal InvokeMethod As String)
        'Make a delegate. Delegate name = GenericInvokerDelegate
        Dim deleg As GenericInvokerDelegate = AddressOf GenericMethod
        aForm.BeginInvoke(deleg, New Object() {aForm, InvokeMethod})
    End Sub

    Private Sub GenericMethod(ByVal aForm As System.Windows.Forms.Form, ByVal aMethod As String)
        ' The method name is resolved by late binding when the call runs, so a misspelled or
        ' parameterised name fails on the UI thread, not at the call site.
        CallByName(aForm, aMethod, CallType.Method)
    End Sub

    Friend Function IsAnotherInstanceRunning() As Boolean

        ' Static keeps the named mutex alive for the process lifetime, and holding it is what
        ' turns away later instances.
        Static activeMutex As System.Threading.Mutex = New System.Threading.Mutex(False, "PridaVo")
        ' A zero timeout makes this a non-blocking test of whether another process already owns
        ' the mutex.
        If Not activeMutex.WaitOne(0, False) Then
            activeMutex.Close()
            activeMutex = Nothing
            MessageBox.Show(MainWindow, "Another instance of PridaVo is already running!", "Error", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, 0 Or MB_Topmost)
            Return True 'exit this instance with End
        End If
        Return False

    End Function

    ''' <summary>
    ''' Returns the InstallDir value from the local-machine hive, or "" when the key is absent.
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


    Friend Sub WriteXMLElement(xmlwriter As System.Xml.XmlWriter, aType As String, aStr As String)
        NorveNix.SharedCode.WriteXMLElement(xmlwriter, aType, aStr)
    End Sub

End Module
