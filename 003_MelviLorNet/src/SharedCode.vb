Imports System.Collections.Concurrent
Imports NorveNix

Module SharedCode
    Public error_occurred As Boolean = False
    Private aSyncLock As New Object()
    Public FilePathMgr As FilePathManager = FilePathManager.GetInstance()
    Private iniFileAccessors As New ConcurrentDictionary(Of String, IniFileAccessor)()
    Private iniFileLockObject As New Object()

    Public Sub LogError(ByVal aStr As String, Optional ByVal Portname As String = "", Optional ByVal ContinueMessage As Boolean = False)
        ' The lock serializes log file writes from several threads.
        SyncLock aSyncLock
            SharedLib.LogError(FilePathMgr.LogErrorTxt.FilePath, aStr, Portname, ContinueMessage)
        End SyncLock
        error_occurred = True
    End Sub

#Region "INI file handlers"
    Friend Function GetPrivateProfileString(sectionName As String, keyName As String, defaultValue As String, fileName As String) As String
        Dim actualValue As String = String.Empty
        ' After three failed tries the error is reported and the caller's default is returned, so
        ' a locked file still yields a usable value.
        If Not SharedLib.InvokeFunctionWithRetryForFileInUseException(Function() GetIniFileAccessor(fileName).GetValue(keyName, sectionName, defaultValue), actualValue, 3, 10) Then
            HandleError(New Exception($"Was not able to read from ini file {fileName} in 3 tries."))
            Return defaultValue
        End If
        Return actualValue
    End Function

    Friend Function WritePrivateProfileString(sectionName As String, keyName As String, value As String, fileName As String) As Boolean
        ' Returns False when every try fails; the form save routines ignore this result, so a
        ' failed save does not stop them.
        Return SharedLib.InvokeActionWithRetryForFileInUseException(Sub() GetIniFileAccessor(fileName).SaveValue(keyName, sectionName, value), 3, 10)
    End Function

    Private Function GetIniFileAccessor(fileName As String) As IniFileAccessor
        Dim outputIniFileAccessor As IniFileAccessor
        ' The lock makes the check and the add one step, so two threads asking for the same file
        ' never create two accessors.
        SyncLock iniFileLockObject
            ' Windows paths ignore case, so the name is lowercased to give one accessor per file,
            ' however callers spell it.
            Dim cleanFilePath As String = fileName.ToLowerInvariant()
            If iniFileAccessors.ContainsKey(cleanFilePath) Then
                outputIniFileAccessor = iniFileAccessors(cleanFilePath)
            Else
                Dim newIniFileAccessor As New IniFileAccessor(fileName, True)
                If Not iniFileAccessors.TryAdd(cleanFilePath, newIniFileAccessor) Then
                    LogError("GetIniFileAccessor TryAdd failed = " & cleanFilePath)
                    HandleError(New SystemException())    ' Since this can never happen, go the the expensive way to find out why.
                End If
                outputIniFileAccessor = newIniFileAccessor
            End If
        End SyncLock
        Return outputIniFileAccessor
    End Function

#End Region

    Public Function TimeGetTime() As Long
        ' One stopwatch is kept across calls and started on the first call, so values count
        ' milliseconds since that first call, not since system start.
        Static sTimer As Stopwatch = Nothing
        If sTimer Is Nothing Then
            sTimer = New Stopwatch
            sTimer.Start()
        End If
        Return sTimer.ElapsedMilliseconds
    End Function

    Public Sub RestoreFormPosition(ByRef aForm As System.Windows.Forms.Form, Optional ByVal suffix As String = "", Optional ByVal suffix2 As String = "")
        ' Val gives 0 for text that isn't a number, so a damaged entry places the form at that
        ' edge.
        aForm.Top = Val(GetPrivateSetting(aForm.Name + suffix, "Top", aForm.Top, suffix2))
        aForm.Left = Val(GetPrivateSetting(aForm.Name + suffix, "Left", aForm.Left, suffix2))
        ' This tests a 30x30 square 10 px inside the top-left corner. Saved Left=-5, Top=100 gives
        ' a square at 5,110 to 35,140. If that square lies on no monitor's working area, the form
        ' is moved to 0,0.
        If Not IsOnScreen(aForm) Then
            aForm.Top = 0
            aForm.Left = 0
        End If
    End Sub

    Public Sub RestoreFormSize(ByRef aForm As System.Windows.Forms.Form, Optional ByVal suffix As String = "", Optional ByVal suffix2 As String = "")
        ' Height is the marker: with no Height entry the form keeps its designer size, and Width
        ' is applied only together with Height.
        If GetPrivateSetting(aForm.Name + suffix, "Height", "", suffix2).Length > 0 Then
            aForm.Height = Val(GetPrivateSetting(aForm.Name + suffix, "Height", aForm.Height, suffix2))
            aForm.Width = Val(GetPrivateSetting(aForm.Name + suffix, "Width", aForm.Width, suffix2))
        End If
    End Sub

    Public Function GetPrivateSetting(Section As String, item As String, Def As String, Optional ByVal AlternateINI As String = "") As String
        If AlternateINI.Length = 0 Then
            Dim rValue = GetPrivateProfileString(Section, item, Def, RotorModule.INIFileName)
            Return rValue
        Else
            Dim rValue = GetPrivateProfileString(Section, item, Def, AlternateINI)
            Return rValue
        End If
    End Function

    Public Function IsOnScreen(form As Form) As Boolean
        Dim screens() As Screen = Screen.AllScreens
        Dim formRectangle As New Rectangle(form.Left + 10, form.Top + 10, 30, 30)

        For Each screen As Screen In screens
            If screen.WorkingArea.Contains(formRectangle) Then
                Return True
            End If
        Next

        Return False
    End Function

    Public Sub SaveFormPosition(ByRef aForm As System.Windows.Forms.Form, Optional ByVal suffix As String = "", Optional ByVal AlternateINI As String = "")
        ' Bounds of a minimized or maximized form are not its normal bounds, so only a Normal form
        ' is saved and the last normal position is kept.
        If aForm.WindowState <> FormWindowState.Normal Then Exit Sub
        If AlternateINI.Length = 0 Then
            WritePrivateProfileString(aForm.Name + suffix, "Top", aForm.Top, RotorModule.INIFileName)
            WritePrivateProfileString(aForm.Name + suffix, "Left", aForm.Left, RotorModule.INIFileName)
        Else
            WritePrivateProfileString(aForm.Name + suffix, "Top", aForm.Top, AlternateINI)
            WritePrivateProfileString(aForm.Name + suffix, "Left", aForm.Left, AlternateINI)
        End If
    End Sub

    Public Sub SaveFormSize(ByRef aForm As System.Windows.Forms.Form, Optional ByVal suffix As String = "", Optional ByVal AlternateINI As String = "")
        If aForm.WindowState <> FormWindowState.Normal Then Exit Sub
        If AlternateINI.Length = 0 Then
            WritePrivateProfileString(aForm.Name + suffix, "Height", aForm.Height, RotorModule.INIFileName)
            WritePrivateProfileString(aForm.Name + suffix, "Width", aForm.Width, RotorModule.INIFileName)
        Else
            WritePrivateProfileString(aForm.Name + suffix, "Height", aForm.Height, AlternateINI)
            WritePrivateProfileString(aForm.Name + suffix, "Width", aForm.Width, AlternateINI)
        End If
    End Sub

    Public Sub HandleError(e As Exception, Optional PortName As String = "", Optional Info As String = "")
        ' The culture is switched to en-US while the report is built so the time and exception
        ' text read the same everywhere. Finally restores it even if logging or the message box
        ' throws.
        Dim origCulture As Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
        Dim origUICulture As Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentUICulture
        ' Always handle exceptions in a culture neutral way - English
        System.Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.CreateSpecificCulture("en-US")
        System.Threading.Thread.CurrentThread.CurrentUICulture = Globalization.CultureInfo.CreateSpecificCulture("en-US")
        Try
            Dim aStr$ = $"{SharedLib.AppInfo()}{Environment.NewLine}{Environment.OSVersion.ToString}, 64 bit:{Environment.Is64BitOperatingSystem}"
            If PortName.Length > 0 Then aStr = aStr & vbTab & PortName
            If Info.Length > 0 Then aStr = aStr & vbCrLf & Info
            aStr = aStr & vbCrLf & "Error occurred at: " & Now & vbCrLf
            aStr = aStr & SharedLib.FlattenExceptionForLogging(e)
            aStr = aStr & vbCrLf & vbCrLf & "Call Stack before the runtime error:"
            aStr = aStr & SharedLib.CallStackString()
            LogError(aStr)
            MsgBox($"An error has occurred. {vbCrLf}{vbCrLf}See {FilePathMgr.LogErrorTxt.FilePath}")
        Finally
            ' Set culture back
            System.Threading.Thread.CurrentThread.CurrentCulture = origCulture
            System.Threading.Thread.CurrentThread.CurrentUICulture = origUICulture
        End Try
    End Sub

    Friend Sub DisposeShapeContainer(AShapeContainer As Microsoft.VisualBasic.PowerPacks.ShapeContainer)
        If AShapeContainer Is Nothing Then Exit Sub
        ' Iterate the shapes collection to dispose of them.
        If AShapeContainer.Shapes IsNot Nothing Then
            ' The shapes are copied first so each one can still be disposed after the collection
            ' is cleared and disposed.
            Dim shapelist As New List(Of Microsoft.VisualBasic.PowerPacks.Shape)
            For Each aShape As Microsoft.VisualBasic.PowerPacks.Shape In AShapeContainer.Shapes
                shapelist.Add(aShape)
            Next
            AShapeContainer.Shapes.Clear()
            AShapeContainer.Shapes.Dispose()
            For Each aShape As Microsoft.VisualBasic.PowerPacks.Shape In shapelist
                aShape.Dispose()
            Next
        End If
        ' Dispose the Shapecontainer
        AShapeContainer.Dispose()
    End Sub


    Public Function IsNetworkTracingEnabledCheck() As Boolean
        ' This always returns False, so the two trace helpers below never write.
        Return False
    End Function

    Public Sub LogUdpNetworkTraceMessageIfEnabled(message As String)
        If IsNetworkTracingEnabledCheck() Then
            SharedLib.LogSomething(FilePathManager.GetInstance().UpdClientTraceFile.FilePath, message, False)
        End If
    End Sub

    Public Sub LogTcpNetworkTraceMessageIfEnabled(message As String)
        If IsNetworkTracingEnabledCheck() Then
            SharedLib.LogSomething(FilePathManager.GetInstance().TcpClientTraceFile.FilePath, message, False)
        End If
    End Sub
End Module
