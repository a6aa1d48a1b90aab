Imports System.Data.SQLite
Imports System.IO
Imports System.Text
Imports System.Xml
Imports NorveNix

Namespace AlleRel.Net
''' <summary>
''' The logger's shared helpers: error log, INI files, form placement, window lookups, time and
''' small string and byte helpers. Callers write them as SharedCode.X or by name alone.
''' </summary>
Partial Module SharedCode

    Private ReadOnly logErrorLock As New Object()
    ' The INI functions and the form placement are NorveNix.PrivateProfile's, on the logger's INI
    ' file; a file it cannot read is reported here.
    Private ReadOnly profile As New PrivateProfile(Function() CommonWithPost.INIFileName, Sub(ex) HandleError(ex))

    ''' <summary>
    ''' True while CW, a voice message or a digital transmission is being sent.
    ''' </summary>
    Public IsSending As Boolean

    ''' <summary>
    ''' The folder of the running program; the entry window's constructor sets it.
    ''' </summary>
    Public AppPath As String = ""

    ''' <summary>
    ''' All file and folder names of the logger. The manager is made on first use.
    ''' </summary>
    Public ReadOnly Property FilePathMgr As FilePathManager
        Get
            Return FilePathManager.GetInstance()
        End Get
    End Property

#Region "Errors and tracing"

    ''' <summary>
    ''' Writes the error report (SharedLib.ErrorReport) to LogError.txt and shows it in the message
    ''' window.
    ''' </summary>
    Public Sub HandleError(ByVal e As Exception, Optional ByVal PortName As String = "", Optional ByVal Info As String = "", Optional ByVal additionalInfoForLogFile As String = "")
        Try
            Dim trace As String = SharedLib.ErrorReport(e, PortName, Info)
            ' The log is written before the window opens, so the record exists even if the window
            ' never closes.
            LogError(trace)
            If Len(additionalInfoForLogFile) > 0 Then
                LogError("Last Error additional info:" & Environment.NewLine & additionalInfoForLogFile & Environment.NewLine)
            End If
            ShowErrorMessageWindow(trace)
        Catch ex As Exception
            ' A failure while reporting an error must not start another report.
            Debug.WriteLine("HandleError failed: " & ex.ToString())
        End Try
    End Sub

    Private Sub ShowErrorMessageWindow(ByVal txt As String)
        ' No window is shown while the program closes or when there is no desktop to show it on.
        If CWIFMain.IsShuttingDown OrElse Not Environment.UserInteractive Then Return
        ' Under Mono a worker thread's error (a port reader's, the rescore's) is shown on the main
        ' window's thread, as libgdiplus is not safe for windows drawn on two threads at once.
        Dim main As EntryWindow = AlleRelCommon.MainEntryWindow
        If Type.GetType("Mono.Runtime") IsNot Nothing AndAlso main IsNot Nothing AndAlso main.IsHandleCreated AndAlso main.InvokeRequired Then
            main.BeginInvoke(Sub() ShowErrorMessageWindow(txt))
            Return
        End If
        Try
            Using msgw As New MessageWindow
                msgw.Text = "A runtime error occurred. Use Copy to Clipboard and paste the text into an email to the support team."
                msgw.MessageText = txt
                msgw.ShowDialog()
            End Using
        Catch
            MsgBox(txt, MsgBoxStyle.Exclamation, "An error occurred.")
        End Try
    End Sub

    ''' <summary>
    ''' Appends the text to LogError.txt in the user folder. A continued message gets only a time
    ''' before it.
    ''' </summary>
    Public Sub LogError(ByVal aStr As String, Optional ByVal Portname As String = "", Optional ByVal ContinueMessage As Boolean = False)
        SyncLock logErrorLock
            Try
                SharedLib.LogError(FilePathMgr.LogErrorTxt.FilePath, aStr, Portname, ContinueMessage)
            Catch ex As UnauthorizedAccessException
                WriteAccessDeniedNimbMessage(FilePathMgr.LogErrorTxt.FilePath)
            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' An SQLite failure: the statement and database go into the report with the exception.
    ''' </summary>
    Public Sub HandleSqliteException(ByVal cnn As SQLiteConnection, ByVal ex As Exception, ByVal sql As String, ByVal info As String)
        Dim details As String = "SQL: " & sql
        If cnn IsNot Nothing Then details &= vbCrLf & "Database: " & cnn.DataSource & " (" & cnn.State.ToString() & ")"
        HandleError(ex, "", details, info)
    End Sub

    ''' <summary>
    ''' Tells the user, in the main entry window's message box, that a file could not be written,
    ''' and logs it.
    ''' </summary>
    Public Sub WriteAccessDeniedNimbMessage(ByVal path As String)
        Dim msg As String = "Can't write to " & path & ". This is often caused by antivirus software; make sure it does not block CYRETEC Logger."
        Debug.WriteLine(msg)
        Dim w As EntryWindow = AlleRelCommon.MainEntryWindow
        If w IsNot Nothing AndAlso Not w.IsDisposed Then w.NIMBAppendTextInvoke(msg, Color.Red, True)
    End Sub

    ''' <summary>
    ''' Writes a line to the debug output, which a debugger or trace listener shows.
    ''' </summary>
    Public Sub CYRETECDebug(ByVal msg As String)
        Debug.WriteLine(msg)
    End Sub

    Public Function DetailsForLogging(ByVal t As Threading.Thread) As String
        Return SharedLib.DetailsForLogging(t)
    End Function

    ''' <summary>
    ''' Network traces are written only while the Network Tracing menu item is checked.
    ''' </summary>
    Public Function IsNetworkTracingEnabledCheck() As Boolean
        Return AlleRelCommon.IsNetworkTracingEnabled
    End Function

    Public Sub LogUdpNetworkTraceMessageIfEnabled(ByVal message As String)
        If IsNetworkTracingEnabledCheck() Then SharedLib.LogSomething(FilePathMgr.UpdClientTraceFile.FilePath, message, True)
    End Sub

    Public Sub LogTcpNetworkTraceMessageIfEnabled(ByVal message As String)
        If IsNetworkTracingEnabledCheck() Then SharedLib.LogSomething(FilePathMgr.TcpClientTraceFile.FilePath, message, True)
    End Sub

#End Region

#Region "INI files"

    Public Function GetPrivateProfileString(ByVal sectionName As String, ByVal keyName As String, ByVal defaultValue As String, ByVal fileName As String) As String
        Return profile.GetPrivateProfileString(sectionName, keyName, defaultValue, fileName)
    End Function

    Public Function WritePrivateProfileString(ByVal sectionName As String, ByVal keyName As String, ByVal value As String, ByVal fileName As String) As Boolean
        Return profile.WritePrivateProfileString(sectionName, keyName, value, fileName)
    End Function

    Public Function RemovePrivateProfileSection(ByVal sectionName As String, ByVal fileName As String) As Boolean
        Return profile.RemovePrivateProfileSection(sectionName, fileName)
    End Function

    Public Sub WriteIni(ByVal fileName As String, ByVal sectionName As String, ByVal keyName As String, ByVal value As String)
        WritePrivateProfileString(sectionName, keyName, value, fileName)
    End Sub

    ''' <summary>
    ''' A setting of the logger's INI file, or of AlternateINI when one is named.
    ''' </summary>
    Public Function GetPrivateSetting(ByVal Section As String, ByVal item As String, ByVal Def As String, Optional ByVal AlternateINI As String = "") As String
        Return profile.GetPrivateSetting(Section, item, Def, AlternateINI)
    End Function

#End Region

#Region "Form placement"

    Public Sub RestoreFormPosition(ByVal aForm As Form, Optional ByVal suffix As String = "", Optional ByVal AlternateINI As String = "")
        profile.RestoreFormPosition(aForm, suffix, AlternateINI)
    End Sub

    Public Sub RestoreFormSize(ByVal aForm As Form, Optional ByVal suffix As String = "", Optional ByVal AlternateINI As String = "")
        profile.RestoreFormSize(aForm, suffix, AlternateINI)
    End Sub

    Public Sub RestoreFormWindowState(ByVal aForm As Form, Optional ByVal suffix As String = "", Optional ByVal AlternateINI As String = "")
        profile.RestoreFormWindowState(aForm, suffix, AlternateINI)
    End Sub

    Public Sub SaveFormPosition(ByVal aForm As Form, Optional ByVal suffix As String = "", Optional ByVal AlternateINI As String = "")
        profile.SaveFormPosition(aForm, suffix, AlternateINI)
    End Sub

    Public Sub SaveFormSize(ByVal aForm As Form, Optional ByVal suffix As String = "", Optional ByVal AlternateINI As String = "")
        profile.SaveFormSize(aForm, suffix, AlternateINI)
    End Sub

    Public Sub SaveFormWindowState(ByVal aForm As Form, Optional ByVal suffix As String = "", Optional ByVal AlternateINI As String = "")
        profile.SaveFormWindowState(aForm, suffix, AlternateINI)
    End Sub

    ''' <summary>
    ''' The state saved for a window name, Normal when none is saved.
    ''' </summary>
    Public Function GetWindowStateByName(ByVal name As String) As FormWindowState
        Return CType(CInt(Val(GetPrivateSetting(name, "WindowState", CStr(CInt(FormWindowState.Normal))))), FormWindowState)
    End Function

    ''' <summary>
    ''' Records whether the window is open, so the next start opens it again.
    ''' </summary>
    Public Sub SaveIsWindowOpen(ByVal isOpen As Boolean, ByVal name As String, Optional ByVal suffix As String = "")
        WritePrivateProfileString(name & suffix, "IsOpen", CStr(isOpen), CommonWithPost.INIFileName)
    End Sub

    ''' <summary>
    ''' The open flag saved for the window name plus suffix.
    ''' </summary>
    Public Function IsWindowOpen(ByVal name As String, Optional ByVal suffix As String = "") As Boolean
        Return String.Equals(GetPrivateSetting(name & suffix, "IsOpen", "False"), "True", StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' True while a window of type T is open.
    ''' </summary>
    Public Function IsWindowOpen(Of T As Form)() As Boolean
        Return Application.OpenForms.OfType(Of T)().Any()
    End Function

    ''' <summary>
    ''' Moves a window that lies partly off its screen back inside that screen's working area, when
    ''' snapping windows is on (IsSnapWindows).
    ''' </summary>
    Public Sub SnapWindowToScreen(ByVal aForm As Form)
        If Not IsSnapWindows OrElse aForm.WindowState <> FormWindowState.Normal Then Return
        Dim area As Rectangle = Screen.FromControl(aForm).WorkingArea
        Dim left As Integer = Math.Max(area.Left, Math.Min(aForm.Left, area.Right - aForm.Width))
        Dim top As Integer = Math.Max(area.Top, Math.Min(aForm.Top, area.Bottom - aForm.Height))
        If left <> aForm.Left OrElse top <> aForm.Top Then aForm.Location = New Point(left, top)
    End Sub

#End Region

#Region "Windows"

    ''' <summary>
    ''' The open form with this Name (any case), or Nothing.
    ''' </summary>
    Public Function WindowNamed(ByVal name As String) As Form
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If String.Equals(f.Name, name, StringComparison.OrdinalIgnoreCase) Then Return f
        Next
        Return Nothing
    End Function

    Public Function IsLoaded(ByVal name As String) As Boolean
        Return WindowNamed(name) IsNot Nothing
    End Function

    Public Function TryGetFormIfOpen(Of T As Form)(ByRef form As T) As Boolean
        Return SharedLib.TryGetFormIfOpen(form)
    End Function

    ''' <summary>
    ''' An open and visible form of type T.
    ''' </summary>
    Public Function TryGetFormIfVisible(Of T As Form)(ByRef form As T) As Boolean
        Return SharedLib.TryGetFormIfOpen(form) AndAlso form.Visible
    End Function

    ''' <summary>
    ''' Shows the window of type T, making it first when none is open. A key names one of several
    ''' windows of a type ("AvailableMultsAndQs 2" for key "2"); the new window gets that name and,
    ''' when it has an inst field, the number. Called off the UI thread, the window is shown on the
    ''' main window's thread and Nothing is returned.
    ''' </summary>
    Public Function ShowAWindow(Of T As Form)(Optional ByVal key As String = Nothing, Optional ByVal activate As Boolean = True) As T
        Dim main As EntryWindow = AlleRelCommon.MainEntryWindow
        If main IsNot Nothing AndAlso main.IsHandleCreated AndAlso main.InvokeRequired Then
            main.BeginInvoke(Sub() ShowAWindow(Of T)(key, activate))
            Return Nothing
        End If
        Dim wantedName As String = If(key Is Nothing, Nothing, GetType(T).Name & " " & key)
        Dim w As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) wantedName Is Nothing OrElse String.Equals(f.Name, wantedName, StringComparison.OrdinalIgnoreCase))
        If w Is Nothing OrElse w.IsDisposed Then
            ' Singleton windows have a private constructor and a Shared GetInstance; a window
            ' made per radio may take the number its key gives.
            Dim getInstance As Reflection.MethodInfo = GetType(T).GetMethod("GetInstance", Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static, Nothing, Type.EmptyTypes, Nothing)
            Dim number As Integer
            Dim byNumber As Reflection.ConstructorInfo = If(Integer.TryParse(key, number), GetType(T).GetConstructor({GetType(Integer)}), Nothing)
            w = If(getInstance IsNot Nothing, CType(getInstance.Invoke(Nothing, Nothing), T), If(byNumber IsNot Nothing, CType(byNumber.Invoke({number}), T), CType(Activator.CreateInstance(GetType(T), True), T)))
            If wantedName IsNot Nothing Then
                w.Name = wantedName
                Dim instField As Reflection.FieldInfo = GetType(T).GetField("inst")
                If instField IsNot Nothing AndAlso Integer.TryParse(key, number) Then instField.SetValue(w, Convert.ChangeType(number, instField.FieldType))
            End If
        End If
        ShowRestored(w, activate)
        Return w
    End Function

    ''' <summary>
    ''' Shows the window whose form class has this name ("StatsGrid"), making it when none is open.
    ''' </summary>
    Public Function ShowAWindow(ByVal formTypeName As String, Optional ByVal activate As Boolean = True) As Form
        Dim w As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) String.Equals(f.GetType().Name, formTypeName, StringComparison.OrdinalIgnoreCase))
        If w Is Nothing OrElse w.IsDisposed Then
            Dim formType As Type = GetType(SharedCode).Assembly.GetTypes().FirstOrDefault(Function(t) GetType(Form).IsAssignableFrom(t) AndAlso String.Equals(t.Name, formTypeName, StringComparison.OrdinalIgnoreCase))
            If formType Is Nothing Then
                LogError("ShowAWindow: no window named " & formTypeName)
                Return Nothing
            End If
            w = CType(Activator.CreateInstance(formType), Form)
        End If
        ShowRestored(w, activate)
        Return w
    End Function

    ''' <summary>
    ''' Draws a tab's caption, centred, for a tab control drawn by its owner: the selected tab in the
    ''' window's back colour, the others a shade darker.
    ''' </summary>
    Public Sub DrawTabCaption(ByVal tabs As TabControl, ByVal e As DrawItemEventArgs, ByVal backColor As Color, ByVal foreColor As Color)
        Dim selected As Boolean = (e.Index = tabs.SelectedIndex)
        Using back As New SolidBrush(If(selected, backColor, ControlPaint.Dark(backColor, 0.05!)))
            e.Graphics.FillRectangle(back, e.Bounds)
        End Using
        TextRenderer.DrawText(e.Graphics, tabs.TabPages(e.Index).Text, tabs.Font, e.Bounds, foreColor,
                              TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
    End Sub

    ''' <summary>Shows the window, restored if it was minimized, and brings it to the front when activate is set.</summary>
    Private Sub ShowRestored(ByVal w As Form, ByVal activate As Boolean)
        If Not w.Visible Then w.Show()
        If w.WindowState = FormWindowState.Minimized Then w.WindowState = FormWindowState.Normal
        If activate Then
            w.BringToFront()
            w.Activate()
        End If
    End Sub

    ''' <summary>
    ''' The handle of the first top-level window whose title contains the text (or equals it, with
    ''' exactMatch), or IntPtr.Zero. Where the system offers no window enumeration, this program's
    ''' windows and then the X display's top-level windows (an X window id) are searched.
    ''' </summary>
    Public Function FindWindowContaining(ByVal text As String, Optional ByVal exactMatch As Boolean = False) As IntPtr
        Dim found As IntPtr = IntPtr.Zero
        Try
            SafeNativeMethods.EnumWindows(Function(hWnd As IntPtr, lParam As IntPtr) As Boolean
                                              Dim title As String = SafeNativeMethods.WindowTitle(hWnd)
                                              If TitleMatches(title, text, exactMatch) Then
                                                  found = hWnd
                                                  Return False
                                              End If
                                              Return True
                                          End Function, IntPtr.Zero)
            Return found
        Catch ex As Exception When TypeOf ex Is EntryPointNotFoundException OrElse TypeOf ex Is DllNotFoundException
            For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                If TitleMatches(f.Text, text, exactMatch) Then Return f.Handle
            Next
            Return SafeNativeMethods.XTopLevelWindow(Function(title) TitleMatches(title, text, exactMatch))
        End Try
    End Function

    Private Function TitleMatches(ByVal title As String, ByVal text As String, ByVal exactMatch As Boolean) As Boolean
        If String.IsNullOrEmpty(title) Then Return False
        If exactMatch Then Return String.Equals(title, text, StringComparison.OrdinalIgnoreCase)
        Return title.IndexOf(text, StringComparison.OrdinalIgnoreCase) >= 0
    End Function

    ''' <summary>
    ''' Runs the action between SuspendLayout and ResumeLayout of the control, even when it throws.
    ''' </summary>
    Public Sub DoWhileSuspendLayout(ByVal control As Control, ByVal action As Action)
        control.SuspendLayout()
        Try
            action()
        Finally
            control.ResumeLayout()
        End Try
    End Sub

    ''' <summary>
    ''' Also stops painting (WM_SETREDRAW) while the action runs, then repaints once. Where the
    ''' system has no such message only the layout is suspended.
    ''' </summary>
    Public Sub DoWhileSuspendLayoutAndDrawing(ByVal control As Control, ByVal action As Action)
        Dim redrawStopped As Boolean = False
        If control.IsHandleCreated Then
            Try
                SafeNativeMethods.SendMessage(control.Handle, SafeNativeMethods.WM_SETREDRAW, IntPtr.Zero, IntPtr.Zero)
                redrawStopped = True
            Catch ex As Exception When TypeOf ex Is EntryPointNotFoundException OrElse TypeOf ex Is DllNotFoundException
            End Try
        End If
        Try
            DoWhileSuspendLayout(control, action)
        Finally
            If redrawStopped Then
                SafeNativeMethods.SendMessage(control.Handle, SafeNativeMethods.WM_SETREDRAW, New IntPtr(1), IntPtr.Zero)
            End If
            control.Refresh()
        End Try
    End Sub

    Public Sub InvokeIfRequired(ByVal control As Control, ByVal action As Action)
        NorveNix.SharedCode.InvokeIfRequired(control, action)
    End Sub

    ''' <summary>
    ''' Disposes the shapes of a shape container and then the container.
    ''' </summary>
    Public Sub DisposeShapeContainer(ByVal aShapeContainer As Microsoft.VisualBasic.PowerPacks.ShapeContainer)
        If aShapeContainer Is Nothing Then Exit Sub
        If aShapeContainer.Shapes IsNot Nothing Then
            ' Copied first, so each shape can still be disposed after the collection is cleared.
            Dim shapeList As New List(Of Microsoft.VisualBasic.PowerPacks.Shape)
            For Each aShape As Microsoft.VisualBasic.PowerPacks.Shape In aShapeContainer.Shapes
                shapeList.Add(aShape)
            Next
            aShapeContainer.Shapes.Clear()
            aShapeContainer.Shapes.Dispose()
            For Each aShape As Microsoft.VisualBasic.PowerPacks.Shape In shapeList
                aShape.Dispose()
            Next
        End If
        aShapeContainer.Dispose()
    End Sub

#End Region

#Region "Time"

    ''' <summary>
    ''' UTC now to the whole second, as the log keys contacts by their TS text (uTS) and as the
    ''' database stores it (GMTNowMsec gives the milliseconds).
    ''' </summary>
    Public Function GMTNow() As Date
        Dim n As Date = DateTime.UtcNow
        Return New Date(n.Year, n.Month, n.Day, n.Hour, n.Minute, n.Second)
    End Function

    Public Function GMT() As Date
        Return DateTime.UtcNow
    End Function

    ''' <summary>
    ''' UTC now with its milliseconds, as text that sorts by time: yyyy-MM-dd HH:mm:ss.fff.
    ''' </summary>
    Public Function GMTNowMsec() As String
        Return DateTime.UtcNow.ToString("yyyy-MM-dd HH:mm:ss.fff", Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' The UTC time of day in hours, so 06:30 UTC is 6.5 (compared with sunrise and sunset hours).
    ''' </summary>
    Public Function GMTTimeAsDouble() As Double
        Return DateTime.UtcNow.TimeOfDay.TotalHours
    End Function

    ''' <summary>
    ''' The weekday's three-letter English name ("Sun" … "Sat").
    ''' </summary>
    Public Function DayOfWeek(ByVal aDate As Date) As String
        Return aDate.ToString("ddd", Globalization.CultureInfo.InvariantCulture)
    End Function

    Public Function ElapsedMicroSeconds(ByVal watch As Stopwatch) As Long
        Return NorveNix.SharedCode.ElapsedMicroSeconds(watch)
    End Function

#End Region

#Region "Strings and numbers"

    ''' <summary>
    ''' Upper case without regard to the user's language, so an "i" in a call always becomes "I";
    ''' Nothing gives "".
    ''' </summary>
    Public Function UCase(ByVal Value As String) As String
        If Value Is Nothing Then Return ""
        Return Value.ToUpperInvariant()
    End Function

    ''' <summary>
    ''' Replaces every occurrence, also those that a replacement forms again ("aaa" with "aa" by
    ''' "a" gives "a"). An empty search text leaves the string as it is.
    ''' </summary>
    Public Function ReplaceAll(ByVal aStr As String, ByVal find As String, ByVal replacement As String) As String
        If String.IsNullOrEmpty(aStr) OrElse String.IsNullOrEmpty(find) Then Return If(aStr, "")
        If replacement Is Nothing Then replacement = ""
        ' A replacement that contains the search text would never end.
        If replacement.Contains(find) Then Return aStr.Replace(find, replacement)
        Do While aStr.Contains(find)
            aStr = aStr.Replace(find, replacement)
        Loop
        Return aStr
    End Function

    Public Function ReplaceWithStringComparison(ByVal originalString As String, ByVal oldValue As String, ByVal newValue As String, ByVal comparisonType As StringComparison) As String
        Return NorveNix.SharedCode.ReplaceWithStringComparison(originalString, oldValue, newValue, comparisonType)
    End Function

    ''' <summary>
    ''' Ordinal search, the fastest .NET offers; -1 when not found.
    ''' </summary>
    Public Function FastIndexOf(ByVal source As String, ByVal value As String) As Integer
        If source Is Nothing OrElse value Is Nothing Then Return -1
        Return source.IndexOf(value, StringComparison.Ordinal)
    End Function

    ''' <summary>
    ''' The decimal separator of the user's number format.
    ''' </summary>
    Public Function DecimalSeparator() As String
        Return Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
    End Function

    ''' <summary>
    ''' A number text saved with "." or "," rewritten with the user's decimal separator, so CDbl
    ''' reads it in any culture.
    ''' </summary>
    Public Function CvtToLocalNumberString(ByVal aStr As String) As String
        If aStr Is Nothing Then Return ""
        Dim sep As String = DecimalSeparator()
        Return aStr.Trim().Replace(".", sep).Replace(",", sep)
    End Function

    ''' <summary>
    ''' Bytes as two-digit hex numbers separated by blanks ("0A FF").
    ''' </summary>
    Public Function CHex(ByVal bytes As Byte()) As String
        If bytes Is Nothing Then Return ""
        Return String.Join(" ", bytes.Select(Function(b) b.ToString("X2")))
    End Function

    Public Function CHex(ByVal aNum As Integer) As String
        Return aNum.ToString("X2")
    End Function

    Public Function ConcatByte(ByVal bytes As Byte(), ByVal more As Byte()) As Byte()
        Return If(bytes, New Byte() {}).Concat(If(more, New Byte() {})).ToArray()
    End Function

    ''' <summary>
    ''' The first count bytes (all of them when there are fewer).
    ''' </summary>
    Public Function LeftByte(ByVal bytes As Byte(), ByVal count As Integer) As Byte()
        If bytes Is Nothing OrElse count <= 0 Then Return New Byte() {}
        Return bytes.Take(count).ToArray()
    End Function

    ''' <summary>
    ''' The last count bytes (all of them when there are fewer).
    ''' </summary>
    Public Function RightByte(ByVal bytes As Byte(), ByVal count As Integer) As Byte()
        If bytes Is Nothing OrElse count <= 0 Then Return New Byte() {}
        Return bytes.Skip(Math.Max(0, bytes.Length - count)).ToArray()
    End Function

#End Region

#Region "Computer, ports and programs"

    Public Function ComputerName() As String
        Return AlleRelCommon.Utility.LocalHostName()
    End Function

    ''' <summary>
    ''' The number of a COM port name ("COM12" gives 12); 0 for any other name.
    ''' </summary>
    Public Function PortNumberFrom(ByVal portName As String) As Integer
        Dim number As Integer
        If portName IsNot Nothing AndAlso portName.StartsWith("COM", StringComparison.OrdinalIgnoreCase) AndAlso Integer.TryParse(portName.Substring(3), number) Then
            Return number
        End If
        Return 0
    End Function

    ''' <summary>
    ''' True when the parallel port exists: asked of Windows, or as a parport device elsewhere.
    ''' </summary>
    Public Function ParallelPortExists(ByVal lptName As String) As Boolean
        Dim number As Integer
        If lptName Is Nothing OrElse Not lptName.StartsWith("LPT", StringComparison.OrdinalIgnoreCase) OrElse Not Integer.TryParse(lptName.Substring(3), number) Then Return False
        If Environment.OSVersion.Platform <> PlatformID.Win32NT Then Return File.Exists("/dev/parport" & (number - 1))
        Try
            Using searcher As New Management.ManagementObjectSearcher("SELECT DeviceID FROM Win32_ParallelPort")
                For Each port As Management.ManagementBaseObject In searcher.Get()
                    If String.Equals(CStr(port("DeviceID")), lptName, StringComparison.OrdinalIgnoreCase) Then Return True
                Next
            End Using
        Catch ex As Exception
            LogError("ParallelPortExists: " & ex.Message)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' True while a process of that name (without .exe) runs.
    ''' </summary>
    Public Function IsRunning(ByVal processName As String) As Boolean
        Return Process.GetProcessesByName(processName).Length > 0
    End Function

    Public Function IsRunningAsAdmin() As Boolean
        Try
            Using identity As Security.Principal.WindowsIdentity = Security.Principal.WindowsIdentity.GetCurrent()
                Return New Security.Principal.WindowsPrincipal(identity).IsInRole(Security.Principal.WindowsBuiltInRole.Administrator)
            End Using
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The contest name sent with a contact; a QSO party adds its state or province.
    ''' </summary>
    Public Function CurrentContestWithQsoParty() As String
        Dim ci As ContestInstance = AlleRelCommon.Station.CurrentContestInstance
        If ci Is Nothing Then Return ""
        If ci.ContestName = "QSOPARTY" AndAlso Len(ci.SubType) > 0 Then Return ci.ContestName & "-" & ci.SubType
        Return ci.ContestName
    End Function

#End Region

#Region "XML and addresses"

    Public Function NewWriter(ByVal ms As MemoryStream) As XmlWriter
        Return NorveNix.SharedCode.NewWriter(ms)
    End Function

    Public Function ForceToIP(ByVal anIPAddrOrComputerName As String) As String
        Return NorveNix.SharedCode.ForceToIP(anIPAddrOrComputerName)
    End Function

#End Region

End Module
End Namespace
