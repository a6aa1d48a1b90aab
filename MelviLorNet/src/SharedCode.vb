' Gives the program one place to log errors, read and write its INI settings, save and restore
' form positions, and dispose shape containers. Errors flow from HandleError into LogError, which
' writes to the error log file under a lock and then sets the error_occurred flag. The INI and
' form-position calls all delegate to a single PrivateProfile instance, which is given the INI
' file name as a function returning RotorModule.INIFileName. The two network trace helpers are
' gated by a check that returns False, so they write nothing.
Imports NorveNix

Module SharedCode
    ''' <summary>
    ''' Set to True by every LogError call; nothing in this module clears it.
    ''' </summary>
    Public error_occurred As Boolean = False
    ''' <summary>
    ''' Guards only the log write; error_occurred is set after the lock is released.
    ''' </summary>
    Private aSyncLock As New Object()
    Public FilePathMgr As FilePathManager = FilePathManager.GetInstance()

    Public Sub LogError(ByVal aStr As String, Optional ByVal Portname As String = "", Optional ByVal ContinueMessage As Boolean = False)
        ' Holding the lock keeps concurrent callers from interleaving their writes to the same log
        ' file.
        SyncLock aSyncLock
            SharedLib.LogError(FilePathMgr.LogErrorTxt.FilePath, aStr, Portname, ContinueMessage)
        End SyncLock
        error_occurred = True
    End Sub

#Region "INI file handlers"
    ' The INI functions and the form placement are NorveNix.PrivateProfile's, on this program's
    ' INI file; a file it cannot read is reported here.
    Private ReadOnly profile As New PrivateProfile(Function() RotorModule.INIFileName, Sub(ex) HandleError(ex))

    Friend Function GetPrivateProfileString(sectionName As String, keyName As String, defaultValue As String, fileName As String) As String
        Return profile.GetPrivateProfileString(sectionName, keyName, defaultValue, fileName)
    End Function

    Friend Function WritePrivateProfileString(sectionName As String, keyName As String, value As String, fileName As String) As Boolean
        Return profile.WritePrivateProfileString(sectionName, keyName, value, fileName)
    End Function

#End Region

    Public Sub RestoreFormPosition(ByRef aForm As System.Windows.Forms.Form, Optional ByVal suffix As String = "", Optional ByVal suffix2 As String = "")
        profile.RestoreFormPosition(aForm, suffix, suffix2)
    End Sub

    Public Function GetPrivateSetting(Section As String, item As String, Def As String, Optional ByVal AlternateINI As String = "") As String
        Return profile.GetPrivateSetting(Section, item, Def, AlternateINI)
    End Function

    Public Sub SaveFormPosition(ByRef aForm As System.Windows.Forms.Form, Optional ByVal suffix As String = "", Optional ByVal AlternateINI As String = "")
        profile.SaveFormPosition(aForm, suffix, AlternateINI)
    End Sub

    Public Sub HandleError(e As Exception, Optional PortName As String = "", Optional Info As String = "")
        ' Because the report goes through LogError, HandleError also sets error_occurred before
        ' showing the message box.
        LogError(SharedLib.ErrorReport(e, PortName, Info))
        MsgBox($"An error has occurred. {vbCrLf}{vbCrLf}See {FilePathMgr.LogErrorTxt.FilePath}")
    End Sub

    Friend Sub DisposeShapeContainer(AShapeContainer As Microsoft.VisualBasic.PowerPacks.ShapeContainer)
        If AShapeContainer Is Nothing Then Exit Sub
        ' Iterate the shapes collection to dispose of them.
        If AShapeContainer.Shapes IsNot Nothing Then
            ' The shapes are copied out first because the collection is cleared and disposed
            ' before the shapes themselves are disposed.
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
        ' Returns False unconditionally, so both trace helpers below skip their write.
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
