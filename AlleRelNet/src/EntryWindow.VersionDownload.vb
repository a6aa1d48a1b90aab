Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Net
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Threading
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports NorveNix
Imports Timer = System.Timers.Timer

Namespace AlleRel.Net
Partial Public Class EntryWindow
    Inherits CYRETECBaseForm

    Private Function CurrentBandModeLabel() As Label

        If TlpBandLabels Is Nothing Then Return Nothing
        If Not TlpBandLabels.Visible Then Return Nothing
        Dim BandNumberArray As String()
        Dim ret As Boolean = False

        Try
            For Each ctl As Label In TlpBandLabels.Controls
                If TypeName(ctl) <> "Label" Then Return Nothing
                Select Case ctl.Text
                    Case "RTTY"
                        ret =
                            AlleRelCommon.ModeClass.ContactMode(RadioNr, -1) = ctl.Text
                    Case "CW"
                        ret = Strings.Left(MyRadio.Mode, 2) = ctl.Text
                    Case PhoneStringConst, "SSB"
                        ret =
                            Strings.Right(MyRadio.Mode, 2) = "SB" And Strings.Right(AlleRelCommon.ModeClass.ContactMode(RadioNr, -1), 2) _
                            = "SB" Or MyRadio.Mode = "FM"
                    Case "PSK"
                        ret = Strings.Left(AlleRelCommon.ModeClass.ContactMode(RadioNr, -1), 3) = ctl.Text
                    Case "DIG"
                        ret =
                            AlleRelCommon.ModeClass.ContactMode(RadioNr, -1) = "RTTY" OrElse
                            Strings.Left(AlleRelCommon.ModeClass.ContactMode(RadioNr, -1), 3) = "PSK"
                    Case Else
                        If ret Then
                            BandNumberArray = Split(ctl.Tag, "_")

                            If UBound(BandNumberArray) <> -1 Then
                                If IsNumeric(BandNumberArray(0)) Then
                                    If CSng(BandNumberArray(0)) <> 0 Then
                                        If CSng(BandNumberArray(0)) = MyRadio.Band Then
                                            Return ctl
                                        End If
                                    End If
                                End If
                            End If
                        End If
                End Select
            Next
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
        Return Nothing

    End Function

    Private Sub Download_Progress_Check()

        Dim recsize As Integer

        For i As Integer = 1 To 15
            CW.sSleep(2000)
            If File.Exists(FilePathMgr.FolderPathUserSupportFiles & "\latest.xxx") Then
                recsize =
                    CInt(My.Computer.FileSystem.GetFileInfo(FilePathMgr.FolderPathUserSupportFiles & "\latest.xxx").Length)
                NIMBAppendTextInvoke("Downloaded " & recsize & " bytes",
                                     ForeColorFor(AlleRelCommon.AppStyles.GridAlternateColor), True)
            End If
            If recsize > 5000000 Then
                CW.sSleep(2000)
                Exit For
            End If
        Next

    End Sub

    Private Sub Download_Version(ByVal url As String, ByVal postId As String, ByVal vString As String)

        Using client As New WebClient
            Dim uri As New UriBuilder(url)

            AddHandler client.DownloadFileCompleted, AddressOf Download_newexe_completed
            NIMBAppendTextInvoke("Downloading " & vString & " Please wait...", ForeColor, True)

            File.Delete(FilePathMgr.FolderPathUserSupportFiles & "\latest.xxx")
            Dim web_request As New System.Net.WebClient
            Try
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
            Catch ex As Exception
                HandleError(ex, "", "", "")
            End Try
            client.DownloadFileAsync(uri.Uri, FilePathMgr.FolderPathUserSupportFiles & "\latest.xxx")
            If My.Computer.Network.IsAvailable Then
                Task.Run(Sub()
                             Download_Progress_Check()
                         End Sub)
            End If
        End Using
    End Sub

    Private Sub Prompt_Download_Version(ver as CYRETECUpdateVersion )
        Try
            If MsgBoxResult.Ok = MsgBox("Install Version " & ver.Version & "?", MsgBoxStyle.OkCancel, "Install version") Then
                Download_Version(ver.URL, ver.PostID, ver.Version)
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub mnu_CheckForNewProgramVersion_Click(sender As Object, e As EventArgs) _
        Handles mnu_CheckForNewProgramVersion.Click

        Dim aVer As String = ""
        Dim Uri As String = ""
        Dim IsOkToUpdate As Boolean = False

        Try
            If Not My.Computer.Network.IsAvailable Then
                MsgBox(Me("NOINTERNET"), vbInformation, "No Internet")
                Return
            End If
            Try
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
            Catch ex As Exception
                MsgBox(Me("CKNEWVERNOTSUPPORTED"), vbCritical + vbOKOnly, "SSL Error")
                AlleRelCommon.ShowHelp(26)
                Return
            End Try
            If Not Utility.LatestVersion(aVer, Uri) Then Return

            If IsOkToUpdate OrElse VersionAsNumber(aVer & ".0") > VersionAsNumber(AppVersion()) Then
                If MsgBoxResult.Ok = MsgBox(Me("NEWVERP1") & aVer & Me("NEWVERP2"), vbOKCancel, "Install new version") Then
                    Download_Version(Utility.LatestVersionOnWebsiteURL, Utility.LatestVersionOnWebsitePostID, "latest version.")

                End If
            Else
                MsgBox(Me("RUNNINGLATESTVER"), MsgBoxStyle.OkOnly, "Version Check")
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub mnu_ShowVersionInfo_Click(sender As Object, e As EventArgs) Handles mnu_ShowVersionInfo.Click
        ShowPage("https://community.example/topic/new_version")
    End Sub
    Private Sub mnu_SpecificVersion1_Click(sender As Object, e As EventArgs) Handles mnu_SpecificVersion1.Click
        Prompt_Download_Version(Utility.CYRETECVers.Vers(0))
    End Sub

    Private Sub mnu_SpecificVersion2_Click(sender As Object, e As EventArgs) Handles mnu_SpecificVersion2.Click
        Prompt_Download_Version(Utility.CYRETECVers.Vers(1))
    End Sub

    Private Sub mnu_SpecificVersion3_Click(sender As Object, e As EventArgs) Handles mnu_SpecificVersion3.Click
        Prompt_Download_Version(Utility.CYRETECVers.Vers(2))
    End Sub

    Private Sub mnu_SpecificVersion4_Click(sender As Object, e As EventArgs) Handles mnu_SpecificVersion4.Click
        Prompt_Download_Version(Utility.CYRETECVers.Vers(3))
    End Sub

    Private Sub mnu_SpecificVersion5_Click(sender As Object, e As EventArgs) Handles mnu_SpecificVersion5.Click
        Prompt_Download_Version(Utility.CYRETECVers.Vers(4))
    End Sub

    Private Sub mnu_SpecificVersion6_Click(sender As Object, e As EventArgs) Handles mnu_SpecificVersion6.Click
        Prompt_Download_Version(Utility.CYRETECVers.Vers(5))
    End Sub

    Private Sub mnu_SpecificVersion7_Click(sender As Object, e As EventArgs) Handles mnu_SpecificVersion7.Click
        Prompt_Download_Version(Utility.CYRETECVers.Vers(6))
    End Sub

    Private Sub mnu_SpecificVersion8_Click(sender As Object, e As EventArgs) Handles mnu_SpecificVersion8.Click
        Prompt_Download_Version(Utility.CYRETECVers.Vers(7))
    End Sub

    Private Sub mnu_SpecificVersion9_Click(sender As Object, e As EventArgs) Handles mnu_SpecificVersion9.Click
        Prompt_Download_Version(Utility.CYRETECVers.Vers(8))
    End Sub

    Private Sub mnu_SpecificVersion10_Click(sender As Object, e As EventArgs) Handles mnu_SpecificVersion10.Click
        Prompt_Download_Version(Utility.CYRETECVers.Vers(9))
    End Sub

    Private Sub Download_newexe_completed(sender As Object, e As AsyncCompletedEventArgs)
        Const RETRYPAUSE = 10 'seconds
        Dim startInfo As New ProcessStartInfo

        Dim retries As Integer = 0
        Const maxretries As Integer = 3

        Try
            If e.Cancelled OrElse Not File.Exists(FilePathMgr.FolderPathUserSupportFiles & "\latest.xxx") Then
                NIMBAppendTextInvoke("Program Update Download Failed" & vbCrLf &
                                     "Do you have a working internet connection ?" & vbCrLf &
                                     "Your antivirus program may also be blocking the download", Color.Black, True)
                Exit Sub
            End If
            If e.Error IsNot Nothing Then
                NIMBAppendTextInvoke(
                    "Program Update Download Failed" & vbCrLf & "Error: " & e.Error.Message & vbCrLf &
                    "Do you have a working internet connection ?", Color.Black, True)
                Exit Sub
            End If

            NIMBAppendTextInvoke("Download complete.  Exiting program.",
                                 ForeColorFor(AlleRelCommon.AppStyles.GridAlternateColor), True)

            N1MMIF.StopRotorProgram(16)
            If Thread.CurrentThread.Name IsNot Nothing Then
                Refresh()
            End If

            CW.sSleep(1000)
            Try
                File.Delete(FilePathMgr.FolderPathUserSupportFiles & "\latest.exe")
            Catch ex As Exception
                MsgBox(Me("CANNOTDELETEP1") & ex.Message & Me("CANNOTDELETEP2"), MsgBoxStyle.Information,
                       "Download & Install Failed")
                Exit Sub
            End Try

            retries = 0
            Dim retrying As Boolean = True

            While retrying
                retrying = False
                Try
                    Rename(FilePathMgr.FolderPathUserSupportFiles & "\latest.xxx",
                           FilePathMgr.FolderPathUserSupportFiles & "\latest.exe")
                Catch ex As Exception
                    retrying = True
                    If retries >= maxretries Then
                        MsgBox(Me("CANNOTRENAMEP1") & ex.Message & Me("CANNOTDELETEP2"), MsgBoxStyle.Information,
                               "Download & Install Failed")
                        Exit Sub
                    End If
                    retries += 1
                    NIMBAppendTextInvoke("Attempt to install latest program update did not succeed. Retrying in 10 seconds.", Color.Black, True)
                    CW.sSleep(RETRYPAUSE * 1000)
                End Try
            End While

            startInfo.WorkingDirectory = AppPath
            startInfo.FileName = FilePathMgr.FolderPathUserSupportFiles & "\latest.exe"
            Dim sb As New StringBuilder

            Dim s As String = Nothing

            If TryGetCommandLineArgumentValue("UserDir", s) Then
                sb.AppendFormat("""/UserDir={0}"" ", s)
            End If

            If TryGetCommandLineArgumentValue("ini", s) Then
                sb.AppendFormat("""/Ini={0}""", s)
            End If

            startInfo.Arguments = sb.ToString()
            Try
                Process.Start(startInfo)

                Dim ws As New WebClient
                Try
                    System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
                Catch ex As Exception
                    HandleError(ex, "", "", "")
                End Try
                Dim ret As String = CYRETECLibPrefix & "_incrementcount.php/?postid=" &
                                    AlleRelCommon.Utility.LatestVersionOnWebsitePostID
                Try
                    ws.DownloadString(ret)
                Catch ex As WebException
                End Try
            Catch ex As System.ComponentModel.Win32Exception
                MsgBox(Me("INSTALLERNORUN"), MsgBoxStyle.Exclamation, "An error occurred")
                Exit Sub
            End Try

            IsSilentClose = True

            CLoseEntryWindowInvoke()
            CW.sSleep(5000)
            End
        Catch ex As System.Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    Private Sub mnu_GrabFocus_Click(sender As Object, e As EventArgs) Handles mnu_GrabFocus.Click

        mnu_GrabFocus.Checked = Not mnu_GrabFocus.Checked
        IsGrabFocus = mnu_GrabFocus.Checked
        SaveCYRETECSetting("Grab Focus", IsGrabFocus)
    End Sub

    Public Sub GrabFocus(Optional UseFocusInvoker As Boolean = True)

        Dim fg As IntPtr = Nothing
        Dim threadA As UInteger = 0
        Dim threadB As UInteger = 0

        fg = GetForegroundWindow()
        If fg = Station.FocusWindow.Handle() Then Return

        If Station.FocusWindow.WindowState = FormWindowState.Minimized Then
            Station.FocusWindow.WindowState = FormWindowState.Normal
        End If

        threadA = GetWindowThreadProcessId(fg, Nothing)
        threadB = GetWindowThreadProcessId(Station.FocusWindow.Handle, Nothing)

        AttachThreadInput(threadA, threadB, True)
        SetForegroundWindow(Station.FocusWindow.Handle)
        SetActiveWindow(Station.FocusWindow.Handle)
        BringAllFormsToTheFront(Station.FocusWindow)
        SetFocusMain(UseFocusInvoker)
        AttachThreadInput(threadA, threadB, False)
    End Sub

    ''' <summary>Brings a window of this program to the front (Form.Activate where the system call is missing).</summary>
    Private Shared Sub SetForegroundWindow(ByVal hWnd As IntPtr)
        Try
            SafeNativeMethods.SetForegroundWindow(hWnd)
        Catch ex As Exception When TypeOf ex Is DllNotFoundException OrElse TypeOf ex Is EntryPointNotFoundException
            Dim f As Control = Control.FromHandle(hWnd)
            If TypeOf f Is Form Then DirectCast(f, Form).Activate()
        End Try
    End Sub

    Public Sub GrabJustFocus()
        Try
            SetForegroundWindow(Station.FocusWindow.Handle)
            SetActiveWindow(Station.FocusWindow.Handle)
            SetFocusMain(True)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    Private Sub CheckForNewCallHistory()

    End Sub

    Private Sub CheckForNewVersion()
        If My.Computer.Network.IsAvailable Then
            ' Started once Load has returned: while Load runs, InvokeRequired reads False on other
            ' threads under Mono, and the nag's message would be written from the pool thread.
            BeginInvoke(Sub() Task.Run(Sub()
                                           NewVersionNag()
                                       End Sub))
        End If
    End Sub
    Private Sub NewVersionNag()
        Dim aVer As String = ""
        Dim Uri As String = ""
        Dim IsOkToUpdate As Boolean = False
        Try
            Dim pos As Integer = InStr(AppInfo(), ":", CompareMethod.Text)
            If AppInfo.Length > 35 AndAlso pos > 30 AndAlso DaysOld() > 29 Then
                NIMBAppendTextInvoke(
                    "The current version is " & DaysOld() & " days old. Please update.", ForeColor, True)
                KillTime(DaysOld() * 100)
            End If
            If Not IsCheckForUpdates Then Return
            If Not Utility.LatestVersion(aVer, Uri) Then Return

            If Not IsOkToUpdate AndAlso Not IsValidVersionString(aVer) Then
                MsgBox(Me("INVALIDWEBVERSION"), MsgBoxStyle.Exclamation, "Invalid update on website")
                Return
            End If
            If IsOkToUpdate OrElse VersionAsNumber(aVer & ".0") > VersionAsNumber(AppVersion()) AndAlso
                        aVer <> GetLastNagVersion() Then

                StoreLastNagVersion(aVer)

                If DidMajorVersionChange(AppVersion(), aVer) Then
                    MsgBox(Me("MAJORVERCHANGE"), MsgBoxStyle.Information, "Major Version Change")
                    Return
                End If

                If MsgBoxResult.Ok = MsgBox(Me("NEWVERSIONP1") & aVer & Me("NEWVERP2"),
                                            vbOKCancel + vbSystemModal, "Install new version") Then
                    Download_Version(Utility.LatestVersionOnWebsiteURL, Utility.LatestVersionOnWebsitePostID, "latest version.")
                End If
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Function DidMajorVersionChange(oldver As String, newver As String) As Boolean

        Dim oldidx As String() = Split(oldver, ".")
        Dim newidx As String() = Split(newver, ".")

        'for the moment, each field change is treated as a major version change.  So, bump major versions on each field change
        Return If(oldidx(0) & oldidx(1) <> newidx(0) & newidx(1), True, False)

    End Function

    Private Sub StoreLastNagVersion(ByVal aVer As String)
        AdminDb.LookupTable.DeleteByTypeAndAbbreviation("LASTNAGVER", "VERSION")
        AdminDb.LookupTable.InsertInto("LASTNAGVER", "VERSION", aVer)
    End Sub
    Private Function GetLastNagVersion() As String

        Dim ds As System.Data.SQLite.SQLiteDataReader = Nothing
        Dim rVer As String = ""

        Try
            ds = AdminDb.LookupTable.SelectByType("LASTNAGVER", "", "")
            If ds.Read Then
                rVer = ds.Item("Key")
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        Finally
            CloseSQLiteDataReader(ds)
        End Try
        Return rVer

    End Function

    Private Sub _mnu_ExecutionTracing_Click(sender As Object, e As EventArgs) _
        Handles _mnu_ExecutionTracing.Click, _mnu_PerformanceTracing.Click, _mnu_SqlitePerformanceTracing.Click,
                _mnu_SqliteQueryAnalysis.Click, _mnu_TracingDisableAll.Click, _mnu_NetworkTracing.Click
        Dim item As ToolStripMenuItem = sender

        Select Case True
            Case item Is _mnu_ExecutionTracing
                item.Checked = Not item.Checked
                IsNormalTracingOn = item.Checked
                WritePrivateProfileString("Tracing", "CYRETECTracer", IsNormalTracingOn, INIFileName)

            Case item Is _mnu_PerformanceTracing
                item.Checked = Not item.Checked
                IsPerformanceTracingOn = item.Checked
                WritePrivateProfileString("Tracing", "CYRETECPerformanceTracer", IsPerformanceTracingOn, INIFileName)

            Case item Is _mnu_SqlitePerformanceTracing
                item.Checked = Not item.Checked
                IsSqlitePerformanceTracingOn = item.Checked
                WritePrivateProfileString("Tracing", "CYRETECSqlitePerformanceTracer", IsSqlitePerformanceTracingOn,
                                          INIFileName)
            Case item Is _mnu_SqliteQueryAnalysis
                item.Checked = Not item.Checked
                IsSqliteDbProfilingEnabled = item.Checked
                WritePrivateProfileString("Tracing", "CYRETECSqliteQueryAnalyzer", IsSqliteDbProfilingEnabled, INIFileName)
            Case item Is _mnu_NetworkTracing
                item.Checked = Not item.Checked
                IsNetworkTracingEnabled = item.Checked
                WritePrivateProfileString("Tracing", "CYRETECNetworkTracer", IsNetworkTracingEnabled, INIFileName)

            Case item Is _mnu_TracingDisableAll
                item.Checked = True
                _mnu_ExecutionTracing.Checked = False
                IsNormalTracingOn = False
                WritePrivateProfileString("Tracing", "CYRETECTracer", False, INIFileName)
                _mnu_PerformanceTracing.Checked = False
                IsPerformanceTracingOn = False
                WritePrivateProfileString("Tracing", "CYRETECPerformanceTracer", False, INIFileName)
                _mnu_SqlitePerformanceTracing.Checked = False
                IsSqlitePerformanceTracingOn = False
                WritePrivateProfileString("Tracing", "CYRETECSqlitePerformanceTracer", False, INIFileName)
                _mnu_SqliteQueryAnalysis.Checked = False
                IsSqliteDbProfilingEnabled = False
                WritePrivateProfileString("Tracing", "CYRETECSqliteQueryAnalyzer", False, INIFileName)
                _mnu_NetworkTracing.Checked = False
                IsNetworkTracingEnabled = False
                WritePrivateProfileString("Tracing", "CYRETECNetworkTracer", False, INIFileName)

        End Select
        _mnu_TracingDisableAll.Checked = (Not IsNormalTracingOn AndAlso Not IsPerformanceTracingOn AndAlso
                                          Not IsSqlitePerformanceTracingOn AndAlso
                                          Not IsSqliteDbProfilingEnabled AndAlso Not IsNetworkTracingEnabled)
        If Not item Is _mnu_NetworkTracing Then
            MsgBox(Me("TRACINGAPPRESTART"))
        End If
    End Sub

    Private Sub ExperimentalDIWindowToolStripMenuItem_Click(sender As Object, e As EventArgs) _
        Handles ExperimentalDIWindowToolStripMenuItem.Click

        ShowAWindow(Of ExperimentalDITLP)(Nothing, True)

    End Sub

End Class
End Namespace
