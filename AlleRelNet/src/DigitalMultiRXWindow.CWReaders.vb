' Starts and monitors an external CW or digital decoder for one receive window, using CWGet
' through a native exchange library, Fldigi over XML-RPC, or a TNC command box. LoadCWEngine
' dispatches on CWInterfacetype: for CWGet it prepares a per-window INI and polls symbols with
' CWGetTimer, and for Fldigi it hands off to LoadFldigi. LoadFldigi launches Fldigi with a window
' title and an XML-RPC port derived from the window's numbers, then finds that window by title and
' starts three timers. The timers pull received text, TX/RX state and window status, and close the
' form when the external program's window disappears. Paths and the Fldigi window rectangle
' persist through GetCYRETECSetting and SaveCYRETECSetting under keys suffixed with
' MyRXWindowNumber or MyRXid.
Imports System.IO

Namespace AlleRel.Net
Partial Public Class DigitalMultiRXWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each early Return below skips the final save of DILastUsedCWInterface, so a failed setup
    ''' leaves the previous interface recorded.
    ''' </summary>
    Public Sub LoadCWEngine()
        Dim psi As New ProcessStartInfo
        ReaderMode = True
        Dim i As Short
        Dim ok As Integer

        Select Case CWInterfacetype
            Case "Fldigi"
                ' The key is suffixed with Trim(MyRXid), the same key Button2_Click writes.
                Fldigipath = GetCYRETECSetting("FldigiPath" & Trim(MyRXid), "Not Set")
                ' VB Dir returns an empty string when no file matches, so this catches both an
                ' unset and a stale path.
                If Fldigipath = "Not Set" Or Dir(Fldigipath, FileAttribute.Normal) = "" Then
                    MsgBox("There is a problem with your Fldigi Setup." & vbCr & "Fldigi could not be found in the set path or the path has not been set." & vbCr & "Please select Setup and reconfigure your settings.", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "Fldigi can't be found!")
                    Return
                End If
                ReaderMode = True
                LoadFldigi()

            Case "CWGet"
                ' The CWGet path key uses MyRXWindowNumber, matching Button1_Click, unlike the
                ' Fldigi key.
                CWGetPath = GetCYRETECSetting("DICWGetPath" & MyRXWindowNumber, "Not Set")
                If CWGetPath = "Not Set" Then
                    MsgBox("There is a problem with your CWGet Setup." & vbCr & "CWGet could not be found in the set path or the path has not been set." & vbCr & "Please select Setup and reconfigure your settings.", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "CWGet can't be found!")
                    Return
                End If
                If Dir(CWGetPath, FileAttribute.Normal) = "" Then
                    MsgBox("There is a problem with your CWGet Setup." & vbCr & "CWGet could not be found in the set path or the path has not been set." & vbCr & "Please select Setup and reconfigure your settings.", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "CWGet can't be found!")
                    Return
                End If

                FldigiRevCtrl.Visible = False
                FldigiAFCCtrl.Visible = False
                psi.FileName = CWGetPath

                ' Each window gets its own CWGETn.INI in the user folder. When it is missing it is
                ' seeded from CWGET.INI beside the executable, then from
                ' CommonApplicationData\CwGet, and otherwise created empty so the checks below
                ' still find a file.
                If Not File.Exists(SharedCode.FilePathMgr.FolderPathUser & "\CWGET" & MyRXWindowNumber & ".INI") Then
                    If File.Exists(File_ParsePath(CWGetPath) & "\CWGET.INI") Then
                        My.Computer.FileSystem.CopyFile(File_ParsePath(CWGetPath) & "\CWGET.INI", SharedCode.FilePathMgr.FolderPathUser & "\CWGET" & MyRXWindowNumber & ".INI")
                    ElseIf File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CwGet\CWGET.INI") Then
                        My.Computer.FileSystem.CopyFile(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CWGet\CWGET.INI", SharedCode.FilePathMgr.FolderPathUser & "\CWGET" & MyRXWindowNumber & ".INI")
                    Else
                        File.Create(SharedCode.FilePathMgr.FolderPathUser & "\CWGET" & MyRXWindowNumber & ".INI").Dispose()
                    End If
                End If

                ' CWGet is told to use the per-window INI through /F, and the same argument string
                ' is persisted for this window.
                CWGetCommandPrompts = "/F """ & SharedCode.FilePathMgr.FolderPathUser & "\CWGET" & MyRXWindowNumber & ".INI"""
                SaveCYRETECSetting("DICWGetCommandPrompts" & MyRXWindowNumber, CWGetCommandPrompts)

                If Dir(SharedCode.FilePathMgr.FolderPathUser & "\CWGET" & MyRXWindowNumber & ".INI", FileAttribute.Normal) = "" Then
                    MsgBox("CWGET.INI could not be found in" & vbCrLf & """" & SharedCode.FilePathMgr.FolderPathUser & """" & vbCrLf & "Please copy CWGET.INI into this directory for this to work correctly.", MsgBoxStyle.Critical, "CWGET.ini is not found!!")
                    Return
                End If

                Dim CWGetProcess As Process
                Dim IniPath As String = SharedCode.FilePathMgr.FolderPathUser & "\CWGET" & MyRXWindowNumber & ".INI"
                Dim CWGetIni As NorveNix.IniFileAccessor = New NorveNix.IniFileAccessor(IniPath, True)
                ' ExCanal in the INI is set to this window number; the file is written only when
                ' the value differs, so an unchanged INI is never rewritten.
                If CWGetIni.GetValue("ExCanal", "CwGet") = Trim(Str(MyRXWindowNumber)) Then
                    CWGetIni = Nothing
                Else
                    Try
                        ' The write is retried while the file is in use; access denied is reported
                        ' through WriteAccessDeniedNimbMessage and loading continues, while any
                        ' other error propagates to the caller.
                        NorveNix.SharedLib.InvokeActionWithRetryForFileInUseException(Sub() CWGetIni.SetValue("ExCanal", "CwGet", Trim(Str(MyRXWindowNumber))), 3UI, 10)
                    Catch ex As UnauthorizedAccessException
                        SharedCode.WriteAccessDeniedNimbMessage(IniPath)
                    Catch ex As Exception
                        Throw
                    End Try
                    CWGetIni = Nothing
                End If

                psi.Arguments = CWGetCommandPrompts
                ReaderMode = True
                ' MainWindowHandle is zero until the process shows a main window, so the pause
                ' after Start gives CWGet time to open before its handle is read below.
                CWGetProcess = Process.Start(psi)
                CW.sSleep(1000)

                ' Only window numbers 1 and 2 are handled; for any other number CWGet is started
                ' but no handle is stored and CWGetTimer is left as it was.
                Select Case MyRXWindowNumber
                    Case 1
                        CWGetHandle1 = CWGetProcess.MainWindowHandle.ToInt32
                        Try
                            ok = SafeNativeMethods.DxsoftExchangeInit(1)
                        Finally
                            ' Runs even if DxsoftExchangeInit throws, so ResetFPCR always follows
                            ' the init for window 1.
                            NorveNix.SharedLib.ResetFPCR()
                        End Try
                        If ok = 0 Then
                            MsgBox("Error connecting to DLL")
                            CWGetTimer.Enabled = False
                        Else
                            ' The 2500 reads discard their results before CWGetTimer starts taking
                            ' one symbol per tick.
                            For i = 1 To 2500
                                SafeNativeMethods.DxsoftGetSymFromRxBufferEx(1)
                            Next
                            CWGetTimer.Enabled = True
                        End If
                    Case 2
                        CWGetHandle2 = CWGetProcess.MainWindowHandle.ToInt32
                        ok = SafeNativeMethods.DxsoftExchangeInit(2)
                        If ok = 0 Then
                            MsgBox("Error connecting to DLL")
                            CWGetTimer.Enabled = False
                        Else
                            For i = 1 To 2500
                                SafeNativeMethods.DxsoftGetSymFromRxBufferEx(2)
                            Next
                            CWGetTimer.Enabled = True
                        End If
                End Select

            Case "TNC"
                TNCCmdWnd.Visible = True
                TNCCmdWndClr.Visible = True
                ' Shrinks the receive panes by the command box height and places the box and its
                ' clear button just below the current receive pane.
                rtfRX(CInt(MyRXid)).Height = Me.Height - 67 - TNCCmdWnd.Height
                rtfRX(6).Height = Me.Height - 67 - TNCCmdWnd.Height
                ChannelPause(CInt(MyRXid)).Height = Me.Height - 67 - TNCCmdWnd.Height
                TNCCmdWnd.Left = 1
                TNCCmdWnd.Width = Me.Width - 25 - TNCCmdWndClr.Width
                TNCCmdWndClr.Left = TNCCmdWnd.Left + TNCCmdWnd.Width + 5
                TNCCmdWnd.Top = CInt(rtfRX(CInt(MyRXid)).Top + rtfRX(CInt(MyRXid)).Height + 0.5)
                TNCCmdWndClr.Top = rtfRX(CInt(MyRXid)).Top + rtfRX(CInt(MyRXid)).Height - 1
                FldigiRevCtrl.Visible = False
                FldigiAFCCtrl.Visible = False
        End Select

        ' Reached after a TNC setup or after CWGet has been started; the Fldigi path also saves
        ' this inside LoadFldigi.
        SaveCYRETECSetting("DILastUsedCWInterface" & MyRXWindowNumber, CWInterfacetype)
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        With OpenFileDialog
            .Title = "Path to CWGet.exe"
            .Filter = ".exe Files (*.exe)|*.exe|All files (*.*)|*.*"
            .FileName = ""
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                ' Len returns a nonzero count for any chosen name, which VB treats as True, so
                ' only a non-empty path is stored.
                If Len(.FileName) Then
                    CWGetPath = .FileName
                    txtCWGetPath.Text = CWGetPath
                    SaveCYRETECSetting("DICWGetPath" & MyRXWindowNumber, CWGetPath)
                End If
            End If
        End With
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        With OpenFileDialog
            .Title = "Path to Fldigi.exe"
            .Filter = ".exe Files (*.exe)|*.exe|All files (*.*)|*.*"
            .FileName = ""
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                If Len(.FileName) Then
                    Fldigipath = .FileName
                    txtFldigiPath.Text = Fldigipath
                    SaveCYRETECSetting("FldigiPath" & Trim(MyRXid), Fldigipath)
                End If
            End If
        End With
    End Sub
    ''' <summary>
    ''' Takes at most one symbol per tick, where -1 means nothing is waiting, and forwards it as a
    ''' character to oDigi.RxComData tagged with this window's MyRXid.
    ''' </summary>
    Private Sub CWGetTimer_Tick(sender As Object, e As EventArgs) Handles CWGetTimer.Tick
        Dim CWGetCharOIC As Integer
        Select Case MyRXWindowNumber
            Case 1
                CWGetCharOIC = SafeNativeMethods.DxsoftGetSymFromRxBufferEx(1)
            Case 2
                CWGetCharOIC = SafeNativeMethods.DxsoftGetSymFromRxBufferEx(2)
        End Select

        If CWGetCharOIC <> -1 Then
            oDigi.RxComData(Chr(CWGetCharOIC), Val(MyRXid))
        End If

        ' IsWindow on the handle stored at startup detects that CWGet has exited, and the form
        ' closes itself with it.
        Select Case MyRXWindowNumber
            Case 1
                If SafeNativeMethods.IsWindow(CWGetHandle1) = CType(0, IntPtr) Then
                    [Close]()
                End If
            Case 2
                If SafeNativeMethods.IsWindow(CWGetHandle2) = CType(0, IntPtr) Then
                    [Close]()
                End If
        End Select
        Application.DoEvents()
    End Sub
    ' The Fldigi that LoadFldigi started; UnloadFldigi waits for it to end, so a new one can take its port.
    Private fldigiProcess As Process

    ''' <summary>
    ''' Builds a fresh Fldigi client pair, starts Fldigi on its own port and title, waits for its
    ''' window, restores its saved position, and starts the polling timers; any exception goes to
    ''' HandleError.
    ''' </summary>
    Sub LoadFldigi()

        Dim psi As New ProcessStartInfo
        Dim TCPPort As Integer = 7366
        Dim FldigiPath As String
        Dim FldigiParameters As String

        Try
            m_Fldigi = New TGG_LIB.FLDIGI.FLDIGI
            Fldigi1 = New clsFldigiXMLRPC

            FldigiPath = GetCYRETECSetting("FldigiPath" & Trim(MyRXid), "Not Set")

            If Not File.Exists(FldigiPath) Or FldigiPath = "Not Set" Then
                MsgBox("The path to Fldigi has not been set or is not set correctly!" & vbCrLf & "Please open the Setup Window and  set the correct path to where Fldigi.exe is located.", MsgBoxStyle.OkOnly, "Fldigi Path Error")
                m_Fldigi = Nothing
                Fldigi1 = Nothing
                Return
            End If

            ' One port per receive window, e.g. window 2 gives 7366 + 2 = 7368, so two Fldigi
            ' instances do not collide on XML-RPC.
            Dim RigPort As Integer = TCPPort + MyRXWindowNumber
            m_Fldigi.XmlRpcServerName = "http://localhost:" & RigPort

            Fldigi1.Initialize(RigPort, m_Fldigi)

            If ReaderMode Then
                ' Strings.Left drops the last 11 characters of the path, e.g. C:\Fl\fldigi.exe
                ' gives C:\Fl, which becomes both the config directory and the working directory.
                ' The -ti title uses MyParentNumber in reader mode and MyRXid otherwise.
                FldigiParameters = " --xmlrpc-server-port " & RigPort & " --wo  --config-dir " & """" & Strings.Left(FldigiPath, Len(FldigiPath) - 11) & """" & "  -ti " & """" & "Fldigi CW Engine " & Trim(CStr(MyParentNumber)) & """"
            Else
                FldigiParameters = " --xmlrpc-server-port " & RigPort & " --wo  --config-dir " & """" & Strings.Left(FldigiPath, Len(FldigiPath) - 11) & """" & "  -ti " & """" & "Fldigi Engine " & Trim(MyRXid) & """"
            End If

            psi.WorkingDirectory = Strings.Left(FldigiPath, Len(FldigiPath) - 11)
            psi.FileName = FldigiPath
            psi.Arguments = FldigiParameters

            ' A second existence check just before starting; exiting here leaves m_Fldigi and
            ' Fldigi1 created but no process started.
            If Dir(FldigiPath, FileAttribute.Normal) = "" Then
                Exit Sub
            End If

            fldigiProcess = Process.Start(psi)
            FldigiLoaded = True

            Fldigi1.sGetVersionOnceUp(fldigiProcess)

            ' This title must stay identical to the one passed with -ti, because both this search
            ' and FldigiStatusTimer_Tick locate the window by that text.
            Dim FldigiWindow As String = ""
            If ReaderMode Then
                FldigiWindow = "Fldigi CW Engine " & Trim(CStr(MyParentNumber))
            Else
                FldigiWindow = "Fldigi Engine " & Trim(MyRXid)
            End If

            If Fldigi1 IsNot Nothing Then
                ' Val yields 0 for non-numeric text, so an empty align box sets the carrier to 0.
                Fldigi1.iSetModemCarrier(Val(FldigiAlignFreq.Text))
            End If

            ' Makes up to 4001 lookups, with CW.sSleep(20) between misses, and stops at the first
            ' nonzero handle.
            For i = 0 To 4000
                FldigiHwnd = SharedCode.FindWindowContaining(FldigiWindow, False)

                If FldigiHwnd <> 0 Then
                    Exit For
                Else
                    CW.sSleep(20)
                End If
            Next

            ' A window that is never found only produces a message; setup continues with a zero
            ' handle.
            If FldigiHwnd = Nothing Then
                MsgBox($"The window '{FldigiWindow}' could not be found after multiple tries. This is likely a configuration issue.", MsgBoxStyle.OkOnly, "Could not find window")
            End If

            ' Must run after the window search because it positions the window through FldigiHwnd.
            SetFldigiWindowInformation()
            ' Timer intervals are milliseconds: received text is polled five times a second and
            ' window status every three seconds.
            FldigiRXTextTimer.Interval = 200
            FldigiStatusTimer.Interval = 3000

            If ReaderMode Then
                Fldigi1.sSetModembyName("CW")
            End If

            CW.sSleep(400)


            FldigiTRXStatus.Enabled = True
            FldigiStatusTimer.Enabled = True
            FldigiRXTextTimer.Enabled = True
            If ReaderMode Then
                CWInterfacetype = "Fldigi"
                SaveCYRETECSetting("DILastUsedCWInterface" & MyRXWindowNumber, CWInterfacetype)
            End If
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Each timer handler here disables its timer while working and re-enables it afterwards, so a
    ''' slow call cannot start a second overlapping tick.
    ''' </summary>
    Private Sub FldigiRXTextTimer_Tick(sender As Object, e As EventArgs) Handles FldigiRXTextTimer.Tick
        Try
            TimeGetTime()
            FldigiRXTextTimer.Enabled = False
            GetFldigiRXText()
            FldigiRXTextTimer.Enabled = True
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Sub FldigiStatusTimer_Tick(sender As Object, e As EventArgs) Handles FldigiStatusTimer.Tick
        Try
            FldigiStatusTimer.Enabled = False

            ' The title searched here must match the title LoadFldigi passed with -ti for the same
            ' ReaderMode.
            If ReaderMode Then
                FldigiHwnd = SharedCode.FindWindowContaining("Fldigi CW Engine " & Trim(CStr(MyParentNumber)), False)
            Else
                FldigiHwnd = SharedCode.FindWindowContaining("Fldigi Engine " & Trim(MyRXid), False)
            End If

            ' A missing Fldigi window means it was closed: text polling stops, Fldigi is unloaded
            ' and this form closes, with the status timer left disabled.
            If FldigiHwnd = 0 Then
                FldigiRXTextTimer.Enabled = False
                UnloadFldigi()
                [Close]()
                Return
            End If

            FldigiUpdateFreq()
            GetFldigiMode()
            FldigiStatusTimer.Enabled = True
            ' Saving on every status tick keeps the stored rectangle up to date with any move or
            ' resize of Fldigi.
            SaveFldigiWindowInformation()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub
    Private Sub FldigiTRXStatus_Tick(sender As Object, e As EventArgs) Handles FldigiTRXStatus.Tick
        Try
            FldigiTRXStatus.Enabled = False
            GetFldigiTRXStatus()
            FldigiTRXStatus.Enabled = True
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Sub GetFldigiMode()

    End Sub

    Private Sub GetFldigiRXText()
        Try
            Dim TempRXText As String
            Dim i As Long

            TempRXText = Fldigi1.sGetRXText()

            ' This exact text returned by sGetRXText means nothing arrived, so no characters are
            ' forwarded.
            If TempRXText = "empty rx buffer!" Then
                Exit Sub
            End If

            ' Each character goes to oDigi.RxComData. Outside reader mode it is also copied to
            ' DigitalInterface1 or DigitalInterface2, chosen by MyParentNumber, and only while
            ' that interface exists, its frame is visible, and its EnableAttachedRXWins flag is
            ' set.
            For i = 1 To Len(TempRXText)
                oDigi.RxComData(Mid(TempRXText, i, 1), Val(MyRXid))
                If Not ReaderMode Then
                    Select Case MyParentNumber
                        Case 1
                            If DigitalInterface1 IsNot Nothing AndAlso DigitalInterface1.FraContainer.Visible AndAlso EnableAttachedRXWins1 Then
                                DigitalInterface1.FillIntRXWindow(Mid(TempRXText, i, 1), Val(MyRXid))
                            End If
                        Case 2
                            If DigitalInterface2 IsNot Nothing AndAlso DigitalInterface2.FraContainer.Visible AndAlso EnableAttachedRXWins2 Then
                                DigitalInterface2.FillIntRXWindow(Mid(TempRXText, i, 1), Val(MyRXid))
                            End If
                    End Select
                End If
            Next
            TempRXText = ""
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub
    Private Sub GetFldigiTRXStatus()
        Try
            Dim temp As String
            If Fldigi1 IsNot Nothing Then
                temp = Fldigi1.sGetTRXStatus()
            Else
                Exit Sub
            End If

            ' Both "tx" and "tune" count as transmit; any other reply leaves FldigiTRXStatusString
            ' unchanged.
            Select Case temp
                Case "tx", "tune"
                    FldigiTRXStatusString = "transmit"
                Case "rx"
                    FldigiTRXStatusString = "receive"
            End Select
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Stores the rectangle as left/top/width/height, e.g. Left 100, Top 50, Right 900, Bottom 650
    ''' gives "100/50/800/600".
    ''' </summary>
    Private Sub SaveFldigiWindowInformation()
        Dim rct As New SafeNativeMethods.RECT()
        Dim WindowInformation As String
        Try
            SafeNativeMethods.GetWindowRect(FldigiHwnd, rct)
            WindowInformation = rct.Left & "/" & rct.Top & "/" & rct.Right - rct.Left & "/" & rct.Bottom - rct.Top
            SaveCYRETECSetting("FldigiWindowInformation" & Trim(MyRXid), WindowInformation)
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Reads the format written by SaveFldigiWindowInformation and expects all four fields. The
    ''' "Not Set" default has no slash, so InStr returns 0 and the window is left where Fldigi put
    ''' it.
    ''' </summary>
    Private Sub SetFldigiWindowInformation()
        Dim WindowInformation As String = ""
        Dim WindowPosition() As String
        Dim Pos1, pos2, pos3, pos4 As Integer

        WindowInformation = GetCYRETECSetting("FldigiWindowInformation" & Trim(MyRXid), "Not Set")

        If InStr(WindowInformation, "/") Then
            WindowPosition = Split(WindowInformation, "/")
            Pos1 = Val(WindowPosition(0))
            pos2 = Val(WindowPosition(1))
            pos3 = Val(WindowPosition(2))
            pos4 = Val(WindowPosition(3))

            ' HWND_NOTOPMOST places the window without keeping it above other windows.
            SafeNativeMethods.SetWindowPos(FldigiHwnd, New IntPtr(HWND_NOTOPMOST), Pos1, pos2, pos3, pos4, SWP_SHOWWINDOW)
            ' After the window is placed, it is minimized and then restored.
            SafeNativeMethods.ShowWindow(FldigiHwnd, SafeNativeMethods.SHOW_WINDOW.SW_MINIMIZE)
            SafeNativeMethods.ShowWindow(FldigiHwnd, SafeNativeMethods.SHOW_WINDOW.SW_RESTORE)
        End If
    End Sub
End Class
End Namespace
