Imports System.Globalization
Imports System.IO
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Threading

''' <summary>
''' Helpers shared by the programs: error log files, retries on files in use, socket state and
''' program information.
''' </summary>
Public NotInheritable Class SharedLib
    Private Shared ReadOnly logLock As New Object()

    Private Sub New()
    End Sub

    ''' <summary>
    ''' The version of the program that was started, not of this library.
    ''' </summary>
    Public Shared Function AppVersion() As String
        Return EntryAssembly().GetName().Version.ToString()
    End Function

    Public Shared Function AppInfo() As String
        Dim built As Date = File.GetLastWriteTime(Application.ExecutablePath)
        Return String.Format("{0} - Version {1} Built: {2} {3}", EntryAssembly().GetName().Name, AppVersion(), built.ToShortDateString(), built.ToLongTimeString())
    End Function

    Private Shared Function EntryAssembly() As Assembly
        Return If(Assembly.GetEntryAssembly(), Assembly.GetExecutingAssembly())
    End Function

    Public Shared Function StrToByteArray(ByVal str As String) As Byte()
        Return New UTF8Encoding().GetBytes(str)
    End Function

    ''' <summary>
    ''' Appends one entry to the file: a header line with port, thread and UTC time, then the text
    ''' indented. A continued message gets only the time before the text.
    ''' </summary>
    Public Shared Sub LogError(ByVal fileName As String, ByVal aStr As String, Optional ByVal Portname As String = "", Optional ByVal ContinueMessage As Boolean = False)
        Dim entry As String
        If ContinueMessage Then
            entry = DateTime.UtcNow.ToString("yyyy-MM-dd HH:mm:ss.fff tt") & " " & aStr
        Else
            entry = If(Len(Portname) > 0, "Port: " & Portname & " ", "") & "Thread # " & Thread.CurrentThread.ManagedThreadId & " @ " & DateTime.UtcNow.ToString("yyyy-MM-dd HH:mm:ss.fff tt") & vbCrLf & "  " & aStr
        End If
        LogSomething(fileName, entry, False)
    End Sub

    ''' <summary>
    ''' Appends the text as one line; with timeStamp the UTC time goes before it.
    ''' </summary>
    Public Shared Sub LogSomething(ByVal fileName As String, ByVal text As String, ByVal timeStamp As Boolean)
        If timeStamp Then text = DateTime.UtcNow.ToString("yyyy-MM-dd HH:mm:ss.fff") & " " & text
        SyncLock logLock
            Using stream As New FileStream(fileName, FileMode.Append, FileAccess.Write, FileShare.ReadWrite)
                Using sw As New StreamWriter(stream)
                    sw.WriteLine(text)
                End Using
            End Using
        End SyncLock
    End Sub

    ''' <summary>
    ''' When the file is larger than maxSize it is moved out of the way: appended to the backup
    ''' file when one is named (a backup that would pass maxBackupSize is started afresh), else
    ''' deleted.
    ''' </summary>
    Public Shared Sub LimitTextFileSizeIfNeeded(ByVal filePath As String, ByVal maxSize As Long, ByVal backupFilePath As String, ByVal maxBackupSize As Long)
        Dim info As New FileInfo(filePath)
        If Not info.Exists OrElse info.Length <= maxSize Then Return
        If Not String.IsNullOrEmpty(backupFilePath) Then
            Dim backup As New FileInfo(backupFilePath)
            If backup.Exists AndAlso backup.Length + info.Length > maxBackupSize Then backup.Delete()
            File.AppendAllText(backupFilePath, File.ReadAllText(filePath))
        End If
        File.Delete(filePath)
    End Sub

    Public Shared Function CallStackString() As String
        Try
            Return ShortenFilePathsForErrorLog(Environment.StackTrace)
        Catch ex As Exception
            Return "CallStackString failed with  " & ex.Message
        End Try
    End Function

    ''' <summary>
    ''' The text of an error report: program, system and the caller's culture names, the port and
    ''' info when given, time and thread, the exception chain and the call stack. The thread is
    ''' switched to en-US while it is built, so every report reads the same.
    ''' </summary>
    Public Shared Function ErrorReport(ByVal e As Exception, Optional ByVal portName As String = "", Optional ByVal info As String = "") As String
        Dim current As Thread = Thread.CurrentThread
        Dim origCulture As CultureInfo = current.CurrentCulture
        Dim origUICulture As CultureInfo = current.CurrentUICulture
        current.CurrentCulture = CultureInfo.CreateSpecificCulture("en-US")
        current.CurrentUICulture = CultureInfo.CreateSpecificCulture("en-US")
        Try
            ' Is64BitOperatingSystem is written as 0 or 1, for example "64:1".
            Dim trace As String = String.Format("{0}{1}{2},64:{3},{4},{5}", AppInfo(), Environment.NewLine, Environment.OSVersion, Convert.ToInt16(Environment.Is64BitOperatingSystem), origCulture.Name, origUICulture.Name)
            If Len(portName) > 0 Then trace &= vbTab & portName
            If Len(info) > 0 Then trace &= vbCrLf & info
            trace &= vbCrLf & "Error occurred at: " & Now() & " in Thread: " & DetailsForLogging(current) & vbCrLf & FlattenExceptionForLogging(e)
            Return trace & vbCrLf & vbCrLf & "Call Stack before the runtime error:" & CallStackString()
        Finally
            current.CurrentCulture = origCulture
            current.CurrentUICulture = origUICulture
        End Try
    End Function

    Public Shared Function DetailsForLogging(ByVal t As Thread) As String
        Return String.Format("Name: '{0}', Id: '{1}', Prio: '{2}'", t.Name, t.ManagedThreadId, t.Priority)
    End Function

    ''' <summary>
    ''' Milliseconds since the first call (which gives 0), from one stopwatch for the whole
    ''' program; only differences between calls mean anything.
    ''' </summary>
    Public Shared Function TimeGetTime() As Long
        Static watch As Stopwatch = Stopwatch.StartNew()
        Return watch.ElapsedMilliseconds
    End Function

    ''' <summary>
    ''' Walks the InnerException chain from the outermost exception inward. The HRESULT is added in
    ''' hex, for IOException only.
    ''' </summary>
    Public Shared Function FlattenExceptionForLogging(ByVal exception As Exception) As String
        Dim result As New StringBuilder()
        Const line As String = "---------------------------------------------------------------------------------------"
        If exception IsNot Nothing Then
            result.AppendLine(line)
            Do
                result.AppendLine(exception.ToString())
                If TypeOf exception Is IOException Then
                    result.AppendFormat("HRESULT = '{0}'" & Environment.NewLine, Hex(exception.HResult))
                End If
                result.AppendLine(line)
                exception = exception.InnerException
            Loop While exception IsNot Nothing
        End If
        Return ShortenFilePathsForErrorLog(result.ToString())
    End Function

    ''' <summary>
    ''' The longer pattern, ending in the product folder prefix, is removed before the bare one.
    ''' </summary>
    Private Shared Function ShortenFilePathsForErrorLog(ByVal s As String) As String
        Const devFolder As String = "C:\Users\DevUser\Documents\Visual Studio 2010\Projects\TeamFoundationServer\CYRETEC Logger on .NET"
        s = SharedCode.ReplaceWithStringComparison(s, devFolder & "\CYRETEC ", "", StringComparison.OrdinalIgnoreCase)
        Return SharedCode.ReplaceWithStringComparison(s, devFolder, "...", StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Runs the action up to retries times, waiting delayMs between tries, while it fails with a
    ''' plain IOException (a file in use). Other exceptions, a missing file included, pass to the
    ''' caller. False when every try failed.
    ''' </summary>
    Public Shared Function InvokeActionWithRetryForFileInUseException(ByVal action As Action, ByVal retries As UInteger, ByVal delayMs As Integer) As Boolean
        Dim unused As Boolean
        Return InvokeFunctionWithRetryForFileInUseException(Function()
                                                                action()
                                                                Return True
                                                            End Function, unused, retries, delayMs)
    End Function

    Public Shared Function InvokeFunctionWithRetryForFileInUseException(Of T)(ByVal func As Func(Of T), ByRef result As T, ByVal retries As UInteger, ByVal delayMs As Integer) As Boolean
        For attempt As UInteger = 1 To retries
            Try
                result = func()
                Return True
            Catch ex As IOException When ex.GetType() Is GetType(IOException)
                If attempt < retries Then Thread.Sleep(delayMs)
            End Try
        Next
        Return False
    End Function

    ''' <summary>
    ''' Calls the condition every intervalMs until it gives True or the timeout has passed.
    ''' </summary>
    Public Shared Function RetryUntilSuccessOrTimeout(ByVal condition As Func(Of Boolean), ByVal intervalMs As Integer, ByVal timeout As TimeSpan) As Boolean
        Dim watch As Stopwatch = Stopwatch.StartNew()
        Do
            If condition() Then Return True
            If watch.Elapsed >= timeout Then Return False
            Thread.Sleep(intervalMs)
        Loop
    End Function

    ''' <summary>
    ''' Finds an open form of type T; False and Nothing when none is open.
    ''' </summary>
    Public Shared Function TryGetFormIfOpen(Of T As Form)(ByRef form As T) As Boolean
        form = Application.OpenForms.OfType(Of T)().FirstOrDefault()
        Return form IsNot Nothing
    End Function

    ''' <summary>
    ''' Connected reads the state of the last operation only; with poll a readable socket with no
    ''' data (the peer closed) counts as not connected.
    ''' </summary>
    Public Shared Function IsConnected(ByVal socket As Socket, ByVal poll As Boolean) As Boolean
        If socket Is Nothing OrElse Not socket.Connected Then Return False
        If Not poll Then Return True
        Try
            Return Not (socket.Poll(0, SelectMode.SelectRead) AndAlso socket.Available = 0)
        Catch ex As Exception When TypeOf ex Is SocketException OrElse TypeOf ex Is ObjectDisposedException
            Return False
        End Try
    End Function

    Public Shared Function IsConnected(ByVal client As TcpClient, ByVal poll As Boolean) As Boolean
        Return client IsNot Nothing AndAlso client.Client IsNot Nothing AndAlso IsConnected(client.Client, poll)
    End Function

    Public Shared Sub CloseTcpClientConnection(ByVal client As TcpClient)
        If client Is Nothing Then Return
        Try
            If client.Client IsNot Nothing AndAlso client.Client.Connected Then client.Client.Shutdown(SocketShutdown.Both)
        Catch ex As SocketException
            ' The peer may already be gone; the client is closed all the same.
        End Try
        client.Close()
    End Sub

    Public Shared Sub CloseUpdClientConnection(ByVal client As UdpClient)
        If client IsNot Nothing Then client.Close()
    End Sub

    ''' <summary>
    ''' Native code may leave the floating point unit in another mode; this resets it. Only the
    ''' Windows C runtime has _fpreset.
    ''' </summary>
    Public Shared Sub ResetFPCR()
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then _fpreset()
    End Sub

    <DllImport("msvcrt.dll", CallingConvention:=CallingConvention.Cdecl)>
    Private Shared Sub _fpreset()
    End Sub

    ''' <summary>
    ''' True for a path under a OneDrive, Google Drive or Dropbox folder: a folder of that name in
    ''' the path, or a OneDrive root named by the environment.
    ''' </summary>
    Public Shared Function IsLocationInCloudFolder(ByVal path As String) As Boolean
        If String.IsNullOrEmpty(path) Then Return False
        For Each root As String In {"OneDrive", "OneDriveConsumer", "OneDriveCommercial"}.Select(AddressOf Environment.GetEnvironmentVariable)
            If Not String.IsNullOrEmpty(root) AndAlso path.StartsWith(root, StringComparison.OrdinalIgnoreCase) Then Return True
        Next
        Return {"OneDrive", "Google Drive", "GoogleDrive", "Dropbox"}.Any(Function(name) path.IndexOf(name, StringComparison.OrdinalIgnoreCase) >= 0)
    End Function
End Class
