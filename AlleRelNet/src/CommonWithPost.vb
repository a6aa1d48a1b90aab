' Reads and writes program settings in INI files, falling back to per-key defaults supplied by the
' admin database when one is loaded. Reads and saves both look up the key's section and default
' through DefaultForKey and use the shared INIFileName path. It also turns dotted version strings
' into comparable numbers and reads score-reporting settings from a separate INI file.
Imports System.Text.RegularExpressions
Imports System.IO
Namespace AlleRel.Net
Module CommonWithPost

    ''' <summary>
    ''' Path used by every read and save of these settings, so it must be set before either is
    ''' called.
    ''' </summary>
    Public INIFileName As String

Public Function GetPrivateProfString(ByVal IniFileName As String,
                                     ByVal section As String,
                                     ByVal Keyname As String) As String
    Return SharedCode.GetPrivateProfileString(section, Keyname, "", IniFileName)
End Function

Public Function GetCYRETECSetting(ByVal item As String, ByVal Defaultvar As String) As String
        Dim TotalString As String
        Dim s() As String
        Dim VarIni As String

        ' The pair holds the section in s(0) and the default value in s(1). Without a database
        ' default the key is read from the Configurer section, and Defaultvar applies only when
        ' the INI value is also empty.
        s = DefaultForKey(item)
        If s Is Nothing Then s = New String() {"", ""}
        If s(1).Length = 0 Then
            VarIni = GetPrivateProfString(INIFileName, "Configurer", item)
        Else
            VarIni = GetPrivateProfString(INIFileName, s(0), item)
        End If
        If VarIni.Length = 0 And s(1).Length > 0 Then
            TotalString = s(1)
        Else
            If VarIni.Length = 0 Then
                TotalString = Defaultvar
            Else
                TotalString = VarIni
            End If
        End If

        Return TotalString

    End Function

    Public Sub SaveCYRETECSetting(ByVal item As String, ByVal value As Object)

        Try
            Dim s() As String

            s = DefaultForKey(item)
            ' Keys with no database entry are skipped silently, but a known key with an empty
            ' default raises a message box instead.
            If s Is Nothing Then
                Exit Sub
            End If

            If s(1).Length = 0 Then
                MsgBox("Can't find default for " & item, MsgBoxStyle.Critical, "INI File Error")
                Exit Sub
            End If

            Dim val As String = CStr(value)

            If TypeName(value) = "Boolean" Then
                If CBool(value) Then
                    val = "True"
                Else
                    val = "False"
                End If
            End If


            ' A value equal to its default is written with Nothing in place of the text, except
            ' for the four port-related items, which are always written explicitly.
            If val = s(1) Then
                Select Case True
                    Case item.Contains("RTSFunction"), item.Contains("PortSpeed"), item.Contains("PortStopBits"), item.Contains("DTRFunction")
                        SharedCode.WritePrivateProfileString(s(0), item, val, INIFileName)
                    Case Else
                        SharedCode.WritePrivateProfileString(s(0), item, Nothing, INIFileName)
                End Select
            Else
                SharedCode.WritePrivateProfileString(s(0), item, val, INIFileName)
            End If


        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        End Try
    End Sub

    Public Function DefaultForKey(ByVal key As String, Optional ByVal Section As String = "") As String()

        ' Returns Nothing when no admin database is loaded, which callers treat as having no
        ' default.
        If AlleRelCommon.AdminDb IsNot Nothing Then
            Return AlleRelCommon.AdminDb.DefaultForSettingsKey(key, Section)
        End If

        Return Nothing

    End Function
    Public Function VersionAsNumber(ByVal aString As String) As Long

        aString = Replace(aString, ",", ".")
        Dim Version() As String

        ' Padding makes missing parts count as zero, so "2.5" becomes 2*1000000000 + 5*10000000 =
        ' 2050000000.
        Version = Split(aString & ".0.0.0", ".")

        VersionAsNumber = Version(0) * 1000000000 + Version(1) * 10000000 + Version(2) * 100 + Version(3)

    End Function
    Public Function IsValidVersionString(ByVal aString As String) As Boolean
        If String.IsNullOrWhiteSpace(aString) Then Return False

        ' Accepts two to four dot-separated digit groups, so "1.2" passes but "1" does not.
        Dim Regexp As String = "^\d+(\.\d+){1,3}$"
        Return Regex.IsMatch(aString.Trim(), Regexp)
    End Function

    Public Function GetScoreReportingSetting(item As String, def As Object) As String

        GetScoreReportingSetting = Space(255)
        GetScoreReportingSetting = SharedCode.GetPrivateProfileString("ExternalBroadcast", item, CStr(def), SharedCode.FilePathMgr.ScoreReporting_Ini.FilePath)

        ' The type of def decides the result: for non-string, non-boolean defaults the text goes
        ' through Val, so "12abc" returns "12".
        If String.IsNullOrEmpty(GetScoreReportingSetting) OrElse Asc(GetScoreReportingSetting) = 0 Then
            Return CStr(def)
        End If

        If TypeName(def) <> "String" And TypeName(def) <> "Boolean" Then
            Return CStr(Val(GetScoreReportingSetting))
        End If

        Return GetScoreReportingSetting  'String

    End Function


End Module

End Namespace
