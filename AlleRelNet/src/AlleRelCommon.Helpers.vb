Imports System.ComponentModel
Imports System.IO

Namespace AlleRel.Net
Partial Module AlleRelCommon

    ' Counters of the {VARYMSG1}/{VARYMSG2} macros, kept from one message to the next.
    Private indexvarymsg1 As Long
    Private indexvarymsg2 As Long

    ' Values the ADIF import reads from a record but that the contact does not keep.
    Private agy As Integer
    Private ImportedTimestamp As Date
    Private SPowe As String

#Region "Calls and text"

    ''' <summary>
    ''' The text without any of the given characters ("K1-ABC", "-" gives "K1ABC").
    ''' </summary>
    Public Function RemoveChars(ByVal aStr As String, ByVal chars As String) As String
        If String.IsNullOrEmpty(aStr) OrElse String.IsNullOrEmpty(chars) Then Return If(aStr, "")
        Return New String(aStr.Where(Function(c) chars.IndexOf(c) < 0).ToArray())
    End Function

    ''' <summary>
    ''' True for a non-empty text of digits only.
    ''' </summary>
    Public Function IsAllNumeric(ByVal aStr As String) As Boolean
        Return Not String.IsNullOrEmpty(aStr) AndAlso aStr.All(Function(c) c >= "0"c AndAlso c <= "9"c)
    End Function

    ''' <summary>
    ''' The call without portable designator or foreign prefix, upper case ("k1abc/3" gives
    ''' "K1ABC", "VE3/K1ABC" gives "K1ABC").
    ''' </summary>
    Public Function NormalizeCall(ByVal aCall As String) As String
        If aCall Is Nothing Then Return ""
        Return BaseCall(aCall.Trim().ToUpperInvariant())
    End Function

    ''' <summary>
    ''' Drops the suffixes that are no prefix (/P, /M, /MM, /AM, /QRP, /QRPP, /LH), so "DL/K1ABC/P"
    ''' gives "DL/K1ABC" and "K1ABC/QRP" gives "K1ABC".
    ''' </summary>
    Public Function CallExceptions(ByVal aCall As String) As String
        If aCall Is Nothing Then Return ""
        Dim result As String = aCall.Trim()
        Dim changed As Boolean = True
        While changed
            changed = False
            For Each suffix As String In {"/P", "/M", "/MM", "/AM", "/QRP", "/QRPP", "/LH"}
                If result.EndsWith(suffix, StringComparison.OrdinalIgnoreCase) AndAlso result.Length > suffix.Length Then
                    result = result.Substring(0, result.Length - suffix.Length)
                    changed = True
                End If
            Next
        End While
        Return result
    End Function

    ''' <summary>
    ''' The key code for a key name of the key maps ("F1", "A", "PrintScreen", "NumPadEnter"), any
    ''' case; 0 for an unknown name.
    ''' </summary>
    Public Function KeyForName(ByVal name As String) As Integer
        If String.IsNullOrEmpty(name) Then Return 0
        If KeyCodesByName Is Nothing Then CreateKeysDictionary()
        Dim code As Integer
        Return If(KeyCodesByName.TryGetValue(name, code), code, 0)
    End Function

    ''' <summary>
    ''' The key-map name of a key code, "" when the code has none.
    ''' </summary>
    Public Function NameForKey(ByVal keyCode As Integer) As String
        If KeyNamesByCode Is Nothing Then CreateKeysDictionary()
        Dim name As String = Nothing
        Return If(KeyNamesByCode.TryGetValue(keyCode, name), name, "")
    End Function

    Private KeyCodesByName As Dictionary(Of String, Integer)
    Private KeyNamesByCode As Dictionary(Of Integer, String)

    ''' <summary>
    ''' A code no key of the framework uses (0xE8 is unassigned).
    ''' </summary>
    Private Const NumPadEnterKeyCode As Integer = &HE8

    ''' <summary>
    ''' Builds the key-name table of the key maps: every key of the framework by each of its names,
    ''' one name per code for the way back (Enter, PrintScreen, CapsLock, PageUp, PageDown and Alt
    ''' where a code has several), and NumPadEnter for the keypad Enter key, which has no code of its
    ''' own (the entry windows tell it apart by its scan code and pass NumPadEnterKeyCode).
    ''' </summary>
    Public Sub CreateKeysDictionary()
        Dim byName As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
        Dim byCode As New Dictionary(Of Integer, String)
        Dim preferred As New List(Of KeyValuePair(Of String, Integer)) From {
            New KeyValuePair(Of String, Integer)("NumPadEnter", NumPadEnterKeyCode),
            New KeyValuePair(Of String, Integer)("Enter", CInt(Keys.Enter)),
            New KeyValuePair(Of String, Integer)("PrintScreen", CInt(Keys.PrintScreen)),
            New KeyValuePair(Of String, Integer)("CapsLock", CInt(Keys.CapsLock)),
            New KeyValuePair(Of String, Integer)("PageUp", CInt(Keys.PageUp)),
            New KeyValuePair(Of String, Integer)("PageDown", CInt(Keys.PageDown)),
            New KeyValuePair(Of String, Integer)("Alt", CInt(Keys.Menu))}
        For Each pair As KeyValuePair(Of String, Integer) In preferred
            byName(pair.Key) = pair.Value
            byCode(pair.Value) = pair.Key
        Next
        For Each name As String In [Enum].GetNames(GetType(Keys))
            Dim code As Integer = CInt([Enum].Parse(GetType(Keys), name))
            If code <= 0 OrElse code > CInt(Keys.KeyCode) Then Continue For
            If Not byName.ContainsKey(name) Then byName(name) = code
            If Not byCode.ContainsKey(code) Then byCode(code) = name
        Next
        KeyCodesByName = byName
        KeyNamesByCode = byCode
    End Sub

#End Region

#Region "Places"

    ''' <summary>
    ''' Initial great-circle heading in degrees (0-360) from the first to the second point;
    ''' longitudes are degrees west, as LongFromGrid and LongitudeForState give them.
    ''' </summary>
    Public Function Bearing(ByVal lat1 As Double, ByVal lonWest1 As Double, ByVal lat2 As Double, ByVal lonWest2 As Double) As Single
        If lat1 = lat2 AndAlso lonWest1 = lonWest2 Then Return 0
        Dim phi1 As Double = lat1 * Math.PI / 180
        Dim phi2 As Double = lat2 * Math.PI / 180
        Dim dLon As Double = -(lonWest2 - lonWest1) * Math.PI / 180
        Dim y As Double = Math.Sin(dLon) * Math.Cos(phi2)
        Dim x As Double = Math.Cos(phi1) * Math.Sin(phi2) - Math.Sin(phi1) * Math.Cos(phi2) * Math.Cos(dLon)
        Dim deg As Double = Math.Atan2(y, x) * 180 / Math.PI
        Return CSng((deg + 360) Mod 360)
    End Function

    ''' <summary>
    ''' Heading from the station to a state or province; 0 when its position is unknown.
    ''' </summary>
    Public Function BearingToState(ByVal StateOrCallSign As String) As Single
        Dim lat As Double = LatitudeForState(StateOrCallSign)
        Dim lon As Double = LongitudeForState(StateOrCallSign)
        If lat = 180 OrElse lon = 360 OrElse Station Is Nothing Then Return 0
        Return Bearing(Station.Latitude, Station.Longitude, lat, lon)
    End Function

    ''' <summary>
    ''' The angle in radians whose cosine is x; x is limited to -1..1 against rounding.
    ''' </summary>
    Public Function ArcCos(ByVal x As Double) As Double
        Return Math.Acos(Math.Max(-1.0, Math.Min(1.0, x)))
    End Function

    ''' <summary>
    ''' The grid square of the contact being entered on the radio.
    ''' </summary>
    Public Function GridSquareFor(ByVal RadioNR As Integer) As String
        Dim c As Contact = Station.CurrentContact(RadioNR)
        Return If(c Is Nothing, "", If(c.GridSquare, ""))
    End Function

#End Region

#Region "Settings"

    ''' <summary>
    ''' Minutes a spot is kept (the Packet Timeout setting).
    ''' </summary>
    Public ReadOnly Property PacketTimeout As String
        Get
            Return GetCYRETECSetting("Packet Timeout", "60")
        End Get
    End Property

    Public Function GetDupeString() As String
        Return GetCYRETECSetting("Dupe String", "DUPE")
    End Function

    Public Function GetQSOErrorString() As String
        Return GetCYRETECSetting("QSOError String", ExchErrString)
    End Function

    Public Function GetMultString() As String
        Return GetCYRETECSetting("Mult String", "MULT")
    End Function

    Public Function GetMultiMultString() As String
        Return GetCYRETECSetting("MultiMult String", "MM")
    End Function

    Public Function GetIsSplitString() As String
        Return GetCYRETECSetting("IsSplit String", "SPLIT")
    End Function

    ''' <summary>
    ''' Spotting of S&amp;P contacts to the cluster is switched on.
    ''' </summary>
    Public ReadOnly Property IsSpotAllNonRunQSOsActive As Boolean
        Get
            Return IsSpotAllNonRunQSOs
        End Get
    End Property

    ''' <summary>
    ''' Scrambles a password for the INI file with the user's own key (the system's data
    ''' protection); DecryptString reverses it.
    ''' </summary>
    Public Function EncryptData(ByVal plainText As String) As String
        Dim bytes() As Byte = Text.Encoding.UTF8.GetBytes(If(plainText, ""))
        Return Convert.ToBase64String(Security.Cryptography.ProtectedData.Protect(bytes, Nothing, Security.Cryptography.DataProtectionScope.CurrentUser))
    End Function

    Public Function DecryptString(ByVal encrypted As String) As String
        Dim bytes() As Byte = Convert.FromBase64String(encrypted)
        Return Text.Encoding.UTF8.GetString(Security.Cryptography.ProtectedData.Unprotect(bytes, Nothing, Security.Cryptography.DataProtectionScope.CurrentUser))
    End Function

#End Region

#Region "Program"

    Private ReadOnly sdrPortLock As New Object()
    Private lastAssignedSDRPort As Integer = 13064

    ''' <summary>
    ''' The UDP port for the next SDR server the logger starts: 13065 for the first, then one more
    ''' for each further server.
    ''' </summary>
    Public Function NextAssignedSDRPort() As Integer
        SyncLock sdrPortLock
            lastAssignedSDRPort += 1
            Return lastAssignedSDRPort
        End SyncLock
    End Function

    ''' <summary>
    ''' False in the forms designer, True when the program runs.
    ''' </summary>
    Public Function IsRuntime() As Boolean
        Return LicenseManager.UsageMode = LicenseUsageMode.Runtime
    End Function

    Public Function AppVersion() As String
        Return NorveNix.SharedLib.AppVersion()
    End Function

    Public Function AppInfo() As String
        Return NorveNix.SharedLib.AppInfo()
    End Function

    Public Function CallStackString() As String
        Return NorveNix.SharedLib.CallStackString()
    End Function

    Public Function FlattenExceptionForLogging(ByVal ex As Exception) As String
        Return NorveNix.SharedLib.FlattenExceptionForLogging(ex)
    End Function

    Public Sub CloseTcpClientConnection(ByVal client As System.Net.Sockets.TcpClient)
        NorveNix.SharedLib.CloseTcpClientConnection(client)
    End Sub

    Public Function IsConnected(ByVal client As System.Net.Sockets.TcpClient, Optional ByVal poll As Boolean = True) As Boolean
        Return NorveNix.SharedLib.IsConnected(client, poll)
    End Function

    ''' <summary>
    ''' Makes the folder when it is missing; a failure is reported.
    ''' </summary>
    Public Sub MkDirErrCk(ByVal path As String)
        Try
            If Not Directory.Exists(path) Then Directory.CreateDirectory(path)
        Catch ex As Exception
            HandleError(ex, "", "Could not create folder " & path)
        End Try
    End Sub

    ''' <summary>
    ''' Renames the file to the same name with the first free number before its extension
    ''' ("a.ini" becomes "a_1.ini"), so a new file can take its place; the new name is returned.
    ''' </summary>
    Public Function RenameFileToUniqueName(ByVal fileName As String) As String
        If Not File.Exists(fileName) Then Return ""
        Dim folder As String = Path.GetDirectoryName(Path.GetFullPath(fileName))
        Dim stem As String = Path.GetFileNameWithoutExtension(fileName)
        Dim ext As String = Path.GetExtension(fileName)
        Dim n As Integer = 1
        Dim newName As String
        Do
            newName = Path.Combine(folder, stem & "_" & n & ext)
            n += 1
        Loop While File.Exists(newName)
        File.Move(fileName, newName)
        Return newName
    End Function

    ''' <summary>
    ''' The user-defined contest settings back to their defaults, before another contest is set
    ''' up. The defaults are taken from the settings module the first time.
    ''' </summary>
    Public Sub ClearUDCvariables()
        For Each pair As KeyValuePair(Of Reflection.FieldInfo, Object) In UdcDefaults.Value
            pair.Key.SetValue(Nothing, pair.Value)
        Next
    End Sub

    Private ReadOnly UdcDefaults As New Lazy(Of List(Of KeyValuePair(Of Reflection.FieldInfo, Object)))(
        Function() GetType(UserDefContest).GetFields(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static).
                   Where(Function(f) f.Name.StartsWith("C") AndAlso Not f.IsLiteral AndAlso Not f.IsInitOnly AndAlso f.Name <> "CONFileName").
                   Select(Function(f) New KeyValuePair(Of Reflection.FieldInfo, Object)(f, f.GetValue(Nothing))).ToList())

#End Region

End Module
End Namespace
