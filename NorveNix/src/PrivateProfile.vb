''' <summary>
''' The INI functions the programs use in place of the Windows calls of the same names, and the
''' form placement they keep in their INI file. One IniFileAccessor serves each file for the whole
''' program, whoever asks; a file in use is tried three times. Each program makes one, naming its
''' own INI file and how it reports a file it could not read.
''' </summary>
Public Class PrivateProfile
    Private Shared ReadOnly accessors As New Dictionary(Of String, IniFileAccessor)()
    Private ReadOnly iniFileName As Func(Of String)
    Private ReadOnly reportError As Action(Of Exception)

    ''' <param name="iniFileName">The program's INI file, asked for at each call.</param>
    Public Sub New(ByVal iniFileName As Func(Of String), ByVal reportError As Action(Of Exception))
        Me.iniFileName = iniFileName
        Me.reportError = reportError
    End Sub

    ''' <summary>
    ''' The value of key in section of the file, or defaultValue. After three failed tries the error
    ''' is reported and the caller's default is returned, so a locked file still yields a usable value.
    ''' </summary>
    Public Function GetPrivateProfileString(ByVal sectionName As String, ByVal keyName As String, ByVal defaultValue As String, ByVal fileName As String) As String
        Dim actualValue As String = String.Empty
        If SharedLib.InvokeFunctionWithRetryForFileInUseException(Function() AccessorFor(fileName).GetValue(keyName, sectionName, defaultValue), actualValue, 3UI, 10) Then Return actualValue
        reportError(New IO.IOException($"Was not able to read from ini file {fileName} in 3 tries."))
        Return defaultValue
    End Function

    ''' <summary>
    ''' Writes key=value into section of the file (Nothing as ""). Returns False when every try
    ''' fails; the form save routines ignore this result, so a failed save does not stop them.
    ''' </summary>
    Public Function WritePrivateProfileString(ByVal sectionName As String, ByVal keyName As String, ByVal value As String, ByVal fileName As String) As Boolean
        Return SharedLib.InvokeActionWithRetryForFileInUseException(Sub() AccessorFor(fileName).SetValue(keyName, sectionName, If(value, "")), 3UI, 10)
    End Function

    ''' <summary>Removes the section and its keys from the file; False when every try fails.</summary>
    Public Function RemovePrivateProfileSection(ByVal sectionName As String, ByVal fileName As String) As Boolean
        Return SharedLib.InvokeActionWithRetryForFileInUseException(Sub() AccessorFor(fileName).RemoveSection(sectionName), 3UI, 10)
    End Function

    ''' <summary>
    ''' One accessor per file, however callers spell its name (in any case where file names ignore
    ''' case); the lock makes look-up and add one step, so two threads never make two accessors.
    ''' </summary>
    Private Shared Function AccessorFor(ByVal fileName As String) As IniFileAccessor
        Dim key As String = IO.Path.GetFullPath(fileName)
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then key = key.ToLowerInvariant()
        SyncLock accessors
            Dim accessor As IniFileAccessor = Nothing
            If Not accessors.TryGetValue(key, accessor) Then
                accessor = New IniFileAccessor(fileName, True)
                accessors.Add(key, accessor)
            End If
            Return accessor
        End SyncLock
    End Function

    ''' <summary>
    ''' A setting of the program's INI file, or of AlternateINI when one is named.
    ''' </summary>
    Public Function GetPrivateSetting(ByVal Section As String, ByVal item As String, ByVal Def As String, Optional ByVal AlternateINI As String = "") As String
        Return GetPrivateProfileString(Section, item, Def, FileFor(AlternateINI))
    End Function

    Private Function FileFor(ByVal AlternateINI As String) As String
        Return If(Len(AlternateINI) = 0, iniFileName(), AlternateINI)
    End Function

    Public Sub RestoreFormPosition(ByVal aForm As Form, Optional ByVal suffix As String = "", Optional ByVal AlternateINI As String = "")
        ' Val gives 0 for text that isn't a number, so a damaged entry places the form at that
        ' edge.
        aForm.Top = CInt(Val(GetPrivateSetting(aForm.Name & suffix, "Top", CStr(aForm.Top), AlternateINI)))
        aForm.Left = CInt(Val(GetPrivateSetting(aForm.Name & suffix, "Left", CStr(aForm.Left), AlternateINI)))
        If Not IsOnScreen(aForm) Then
            aForm.Top = 0
            aForm.Left = 0
        End If
    End Sub

    Public Sub RestoreFormSize(ByVal aForm As Form, Optional ByVal suffix As String = "", Optional ByVal AlternateINI As String = "")
        ' Height is the marker: with no Height entry the form keeps its designer size, and Width
        ' is applied only together with Height.
        If GetPrivateSetting(aForm.Name & suffix, "Height", "", AlternateINI).Length > 0 Then
            aForm.Height = CInt(Val(GetPrivateSetting(aForm.Name & suffix, "Height", CStr(aForm.Height), AlternateINI)))
            aForm.Width = CInt(Val(GetPrivateSetting(aForm.Name & suffix, "Width", CStr(aForm.Width), AlternateINI)))
        End If
    End Sub

    ''' <summary>
    ''' A saved minimized state is restored as Normal, so a window never starts hidden.
    ''' </summary>
    Public Sub RestoreFormWindowState(ByVal aForm As Form, Optional ByVal suffix As String = "", Optional ByVal AlternateINI As String = "")
        Dim state As FormWindowState = CType(CInt(Val(GetPrivateSetting(aForm.Name & suffix, "WindowState", CStr(CInt(FormWindowState.Normal)), AlternateINI))), FormWindowState)
        If state = FormWindowState.Minimized Then state = FormWindowState.Normal
        aForm.WindowState = state
    End Sub

    Public Sub SaveFormPosition(ByVal aForm As Form, Optional ByVal suffix As String = "", Optional ByVal AlternateINI As String = "")
        ' Bounds of a minimized or maximized form are not its normal bounds, so only a Normal form
        ' is saved and the last normal position is kept.
        If aForm.WindowState <> FormWindowState.Normal Then Exit Sub
        WritePrivateProfileString(aForm.Name & suffix, "Top", CStr(aForm.Top), FileFor(AlternateINI))
        WritePrivateProfileString(aForm.Name & suffix, "Left", CStr(aForm.Left), FileFor(AlternateINI))
    End Sub

    Public Sub SaveFormSize(ByVal aForm As Form, Optional ByVal suffix As String = "", Optional ByVal AlternateINI As String = "")
        If aForm.WindowState <> FormWindowState.Normal Then Exit Sub
        WritePrivateProfileString(aForm.Name & suffix, "Height", CStr(aForm.Height), FileFor(AlternateINI))
        WritePrivateProfileString(aForm.Name & suffix, "Width", CStr(aForm.Width), FileFor(AlternateINI))
    End Sub

    Public Sub SaveFormWindowState(ByVal aForm As Form, Optional ByVal suffix As String = "", Optional ByVal AlternateINI As String = "")
        WritePrivateProfileString(aForm.Name & suffix, "WindowState", CStr(CInt(aForm.WindowState)), FileFor(AlternateINI))
    End Sub

    ''' <summary>
    ''' This tests a 30x30 square 10 px inside the top-left corner. Saved Left=-5, Top=100 gives a
    ''' square at 5,110 to 35,140. If that square lies on no monitor's working area, the form is
    ''' off screen.
    ''' </summary>
    Public Shared Function IsOnScreen(ByVal form As Form) As Boolean
        Dim formRectangle As New Rectangle(form.Left + 10, form.Top + 10, 30, 30)
        Return Screen.AllScreens.Any(Function(s) s.WorkingArea.Contains(formRectangle))
    End Function
End Class
