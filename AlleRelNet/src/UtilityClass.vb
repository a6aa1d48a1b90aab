' Gathers machine and environment facts for the rest of the program and checks a remote listing
' for newer releases. StartTasks must run first: it finds a local IPv4 address, then the MAC of
' the adapter that owns that address, and only then marks setup complete and raises SetupComplete.
' Fonts are loaded lazily into a private collection on first font request. LatestVersion fills the
' shared CYRETECVers collection from a downloaded text page. It then publishes entry 0 through the
' LatestVersionOnWebsite properties. The two small classes at the end hold those parsed entries.
Imports System.Data.SqlClient
Imports System.Net
Imports System.Environment
Imports System.Net.Sockets
Imports System.Text
Imports System.IO
Imports System.Reflection
Imports System.Management

Namespace AlleRel.Net
''' <summary>
''' Caches its results in the backing fields below, so callers should read the properties after
''' SetupComplete fires rather than calling the private setters again.
''' </summary>
Friend Class UtilityClass
    Inherits CYRETECObject

    Public Event SetupComplete()
    Private mvarIsSetupComplete As Boolean = False
    Private mvarLocalIP As String = ""
    Private mvarMACForLocalIP As String = ""
    Private mvarCPUID As String = ""
    ''' <summary>
    ''' Tri-state cache for IsAdmin: -1 means not yet checked, 1 means administrator, 0 means not.
    ''' </summary>
    Private mvarIsAdmin As Integer = -1
    Private pfc As System.Drawing.Text.PrivateFontCollection = Nothing
    Private ifc As System.Drawing.Text.InstalledFontCollection = Nothing
    Public Property LatestVersionOnWebsite As String = "0.0.0.0"
    Public Property LatestVersionOnWebsiteURL As String = ""
    Public Property LatestVersionOnWebsitePostID As String = ""
    ''' <summary>
    ''' Filled by LatestVersion in list order; slot 0 is taken as the newest entry because the
    ''' request asks for posts sorted by date descending.
    ''' </summary>
    Public CYRETECVers As New CYRETECUpdateVersions

    Public Property IsSetupComplete() As Boolean
        Get
            Return mvarIsSetupComplete
        End Get
        Set(ByVal value As Boolean)
            mvarIsSetupComplete = value
        End Set
    End Property
    Public Property LocalIP() As String
        Get
            Return mvarLocalIP
        End Get
        Set(ByVal value As String)
            mvarLocalIP = value
        End Set
    End Property
    Public Property MacForLocalIP() As String
        Get
            Return mvarMACForLocalIP
        End Get
        Set(ByVal value As String)
            mvarMACForLocalIP = value
        End Set
    End Property
    Public Property CPUID() As String
        Get
            Return mvarCPUID
        End Get
        Set(ByVal value As String)
            mvarCPUID = value
        End Set
    End Property

    ''' <summary>
    ''' The order matters: SetMACForLocalIP matches adapter addresses against LocalIP, so LocalIP
    ''' must be assigned before it runs, or the MAC comes back as an empty string.
    ''' </summary>
    Public Sub StartTasks()

        LocalIP = SetLocalIP()
        MacForLocalIP = SetMACForLocalIP()

        If System.IO.Directory.Exists(FilePathMgr.FolderPathUserTransactionLogs) = False Then System.IO.Directory.CreateDirectory(FilePathMgr.FolderPathUserTransactionLogs)

        IsSetupComplete = True
        RaiseEvent SetupComplete()

    End Sub
    ''' <summary>
    ''' Only adapters with at least one gateway are searched. The first IPv4 address that
    ''' IsLocalDestination accepts on an adapter that is Up ends the search. A matching address on a
    ''' down adapter is remembered, but the search continues.
    ''' </summary>
    Private Function SetLocalIP() As String
        Dim ip As String = "?"
        Dim n As Integer
        Dim BTemp As String
        Dim myIP() As String

        For Each adapter As System.Net.NetworkInformation.NetworkInterface In
                 System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces
            If adapter.GetIPProperties.GatewayAddresses.Count > 0 Then
                Dim adapterProperties As System.Net.NetworkInformation.IPInterfaceProperties = adapter.GetIPProperties()
                Dim uniCast = adapterProperties.UnicastAddresses
                For Each UnicastIPAddressInformation In uniCast
                    If UnicastIPAddressInformation.Address.AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork Then
                        ip = UnicastIPAddressInformation.Address.ToString()
                        myIP = Split(ip, ".")
                        n = 0
                        BTemp = myIP(1)
                        If IsNumeric(myIP(1)) Then
                            n = myIP(1)
                        End If
                        If IsLocalDestination(ip) Then
                            ' Assigning the function name records a candidate without leaving, so
                            ' a later match on an Up adapter can still replace it.
                            SetLocalIP = ip
                            If adapter.OperationalStatus = System.Net.NetworkInformation.OperationalStatus.Up Then
                                Exit Function
                            End If
                        End If
                    End If
                Next
            End If
        Next
        ' If no candidate was ever assigned, the function's own value is Nothing. In that case it
        ' falls back to the last IPv4 address seen, or "?" when no gateway adapter had one.
        Return If(SetLocalIP, ip)
    End Function
    Friend Function LocalHostName() As String
        Return SystemInformation.ComputerName.ToUpperInvariant()
    End Function
    Friend Function IsWineDll() As Boolean
        ' Determines whether the ntdll.dll module exports the wine_get_version function, 
        'which indicates it is the Wine version of ntdll.dll (not the Windows version).
        Try
            ' GetModuleHandle returns zero when ntdll.dll is not loaded in this process, which is
            ' treated as not Wine.
            Dim moduleHandle As IntPtr = SafeNativeMethods.GetModuleHandle("ntdll.dll")
            If moduleHandle = IntPtr.Zero Then Return False
            If SafeNativeMethods.GetProcAddress(moduleHandle, "wine_get_version") <> IntPtr.Zero Then Return True
            Return False
        Catch ex As Exception
            HandleError(ex)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Unlike SetLocalIP, this walks every adapter, not just those with a gateway. It returns the
    ''' physical address as the hex digits PhysicalAddress.ToString produces, or "" on no match or
    ''' error.
    ''' </summary>
    Private Function SetMACForLocalIP() As String
        Try
            ' Enumerate the list of adapters and locate those that are hooked up to a gateway
            For Each adapter As System.Net.NetworkInformation.NetworkInterface In
                     System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces

                Dim adapterProperties As System.Net.NetworkInformation.IPInterfaceProperties = adapter.GetIPProperties()
                ' Get the unicast information, look  thru list of addresses for this adapter, and match address with local IP.  
                ' Get MAC and bail out on first match

                Dim unicastInfo = adapterProperties.UnicastAddresses
                For Each unicast In unicastInfo
                    Dim uniAddr As System.Net.NetworkInformation.UnicastIPAddressInformation = unicast
                    If uniAddr.Address.ToString = LocalIP Then

                        Return adapter.GetPhysicalAddress.ToString
                    End If
                Next
            Next
        Catch ex As Exception
            HandleError(ex)
        End Try

        Return ""
    End Function
    ''' <summary>
    ''' Keeps only the first processor's ProcessorId, so on multi-socket machines later processors
    ''' are ignored; any WMI failure is reported and yields "".
    ''' </summary>
    Private Function SetCPUID() As String
        Dim cpu As String = ""
        Dim collection As ManagementObjectCollection
        Try
            Dim mc As New ManagementClass("Win32_Processor")
            collection = mc.GetInstances()
            For Each obji As ManagementObject In collection
                If cpu = "" Then
                    cpu = obji.Properties("ProcessorId").Value.ToString()
                End If
            Next
        Catch ex As Exception
            HandleError(ex)
        End Try
        Return cpu

    End Function

    ''' <summary>
    ''' Any exception, such as an unknown host or a null name, makes the result "". A host with only
    ''' IPv6 addresses also gives "".
    ''' </summary>
    Public Function GetIPFromHostName(ByVal sHostName As String) As String
        Dim dwStart As Integer
        Dim IPV4 As IPAddress = Nothing
        dwStart = TimeGetTime()
        Try
            Dim AddressList() As IPAddress = Dns.GetHostAddresses(sHostName.Trim)
            GetIPFromHostName = ""

            If Utility.TryGetIPV4AddressFromAddressList(AddressList, IPV4) Then
                GetIPFromHostName = IPV4.ToString
            End If

        Catch ex As Exception

            GetIPFromHostName = ""
        End Try
        Return GetIPFromHostName

    End Function
    ''' <summary>
    ''' Returns the first InterNetwork (IPv4) address with non-empty text. On False, address is left
    ''' as Nothing, which is also the result for an empty list.
    ''' </summary>
    Public Function TryGetIPV4AddressFromAddressList(ByVal addressList() As IPAddress, ByRef address As IPAddress) As Boolean
        address = Nothing
        For Each a In addressList
            ' We're only interested in IPV4 addresses right now.
            If a.AddressFamily <> AddressFamily.InterNetwork Then
                Continue For
            End If

            If a.ToString.Length > 0 Then
                address = a
                Return True
            End If
        Next

        Return False
    End Function
    Friend Function IsAdmin() As Boolean
        ' After the first call the role check is skipped and the cached answer is returned.
        If mvarIsAdmin <> -1 Then Return mvarIsAdmin = 1
        If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
            mvarIsAdmin = 1
        Else
            mvarIsAdmin = 0
        End If
        Return mvarIsAdmin = 1
    End Function
    Public Sub LoadFonts()

        pfc = New System.Drawing.Text.PrivateFontCollection()
        ifc = New System.Drawing.Text.InstalledFontCollection()
        ' The font bytes come from an embedded resource, so this does not depend on the font being
        ' installed on the machine.
        LoadPrivateFonts(New Byte()() {My.Resources.WINGDNG3})
    End Sub
    Private Sub LoadPrivateFonts(ByVal fonts As IEnumerable(Of Byte()))

        For Each fbytes As Byte() In fonts
            ' AddMemoryFont takes a pointer, so the managed byte array is copied into unmanaged
            ' memory first. The collection reads the font from that block.
            Dim fontPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocCoTaskMem(fbytes.Length)
            System.Runtime.InteropServices.Marshal.Copy(fbytes, 0, fontPtr, fbytes.Length)
            pfc.AddMemoryFont(fontPtr, fbytes.Length)
        Next
    End Sub

    Private Function GetFontFamily(ByVal fontName As String, Optional ByVal defaultFamily As FontFamily = Nothing) As FontFamily
        If String.IsNullOrEmpty(fontName) Then Throw New ArgumentNullException(NameOf(fontName), "The name of the font cannont be null.")
        ' Matching ignores case, and installed families are searched before private ones. So an
        ' installed "Wingdings 3" wins over the embedded copy, and Union drops duplicate families.
        Dim matches As IEnumerable(Of FontFamily) = ifc.Families.Union(pfc.Families).Where(Function(font) font.Name.ToLowerInvariant() = fontName.ToLowerInvariant())
        If matches.Any() Then Return matches.First()
        ' A missing font does not throw; the caller gets defaultFamily or, when none is passed,
        ' the generic sans-serif family.
        Return If(defaultFamily, FontFamily.GenericSansSerif)
    End Function
    Friend Function WingDings3Font() As Font
        ' pfc being Nothing marks fonts as not loaded yet, so the first call loads both
        ' collections.
        If (pfc Is Nothing) Then LoadFonts()
        Return AppStyles.CreateOrGetFont(GetFontFamily("Wingdings 3"), 18)
    End Function

    ''' <summary>
    ''' Returns True only after at least one entry parsed into slot 0. Version and Url are
    ''' overwritten with that entry's values, and all failures show a message box and return False.
    ''' </summary>
    Friend Function LatestVersion(ByRef Version As String, ByRef Url As String) As Boolean
        Dim blurb As String = ""
        Dim t As String = ""
        Dim pDate As String = ""
        Dim d As String = ""
        Dim n As Integer = 0
        Dim idx As Integer = 1

        Try
            Dim Client As New WebClient
            Try
                ' enables TLS 1.2
                ServicePointManager.SecurityProtocol = CType(3072, SecurityProtocolType)
            Catch ex As Exception

                Return False

            End Try

            ' The connectivity check comes after the protocol setting but before any download, so
            ' an offline machine returns False without a message.
            If Not IsConnectedToInternet() Then
                Return False
            End If
            blurb = Client.DownloadString(CYRETECLibPrefix + "_getdownloadlink.php?category=programlatestupdate&order=wp_posts.post_date%20DESC&limit=10")
            ' A reply without the "file count" marker is treated as a server or script error, not
            ' as an empty list.
            If InStr(blurb, "file count") = 0 Then
                MessageBox.Show("Error checking for new version on website. Operation will continue with previously installed version.",
                                      "Download problem",
                                      MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
            If InStr(blurb, "file count:0<br>") > 0 Then
                MessageBox.Show("Error checking for new version on website. Zero records returned",
                                      "Download problem",
                                      MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If

            ' At most maxvers (10) entries are read. The loop also stops early when no further
            ' "PostID:" label remains after the cursor idx.
            For j As Integer = 0 To CYRETECVers.maxvers - 1
                If InStr(idx, blurb, "PostID:") = 0 Then Exit For
                Try
                    ' InStr is 1-based but Substring is 0-based. If "PostID:" starts at position
                    ' 50, idx becomes 56, and Substring(56) starts at 1-based 57, the first
                    ' character after the 7-character label. The other labels use length minus one
                    ' the same way: 7 for "Version:", 15 for the 16-character labels.
                    idx = InStr(idx, blurb, "PostID:") + 6
                    t = blurb.Substring(idx)
                    ' n is the length of the value before its "<br>" terminator; adding it to idx
                    ' moves the search start past the value just read.
                    n = InStr(t, "<br>") - 1
                    t = Left(t, n)
                    idx = idx + n
                    idx = InStr(idx, blurb, "Version:") + 7
                    Version = blurb.Substring(idx)
                    n = InStr(Version, "<br>") - 1
                    Version = Left(Version, n)
                    idx = idx + n
                    idx = InStr(idx, blurb, "ModifiedDateGMT:") + 15
                    d = blurb.Substring(idx)
                    n = InStr(d, "<br>") - 1
                    d = Left(d, n)
                    idx = idx + n
                    idx = InStr(idx, blurb, "PostDescription:") + 15
                    ' pDate holds the text after "PostDescription:", which is passed to add as the
                    ' post description.
                    pDate = blurb.Substring(idx)
                    n = InStr(pDate, "<br>") - 1
                    pDate = Left(pDate, n)
                    idx = idx + n
                    idx = InStr(idx, blurb, "FileURL:") + 7
                    Url = blurb.Substring(idx)
                    n = InStr(Url, "<br>") - 1
                    Url = Left(Url, n)
                    idx = idx + n
                Catch ex As Exception
                    MessageBox.Show(ex.Message,
                         "Error checking for new version on website.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    HandleError(ex)
                    ' A malformed entry is skipped, leaving its slot with whatever it held before,
                    ' and parsing continues with the next "PostID:".
                    Continue For
                End Try
                CYRETECVers.add(j, Version, d, Url, t, pDate)
            Next
            ' If slot 0 was never filled, nm is Nothing and the next line throws. The outer
            ' handler turns that into a message box and a False result.
            Dim nm As CYRETECUpdateVersion = CYRETECVers.Vers(0)
            Url = nm.URL
            LatestVersionOnWebsite = nm.Version
            Version = nm.Version
            LatestVersionOnWebsitePostID = nm.PostID
            LatestVersionOnWebsiteURL = nm.URL
            nm = Nothing
            Return True
        Catch ex As Exception

            MessageBox.Show(ex.Message,
                                  "Error checking for new version of the program.",
                                  MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Scrapes a fixed gallery page. The version is the 9 characters starting 16 positions after
    ''' the "+ FullInstaller" marker, which skips the 15-character marker and one separator.
    ''' </summary>
    Friend Function LatestFullVersion(ByRef Version As String, ByRef Url As String) As Boolean
        Dim S As String = ""

        Try
            Dim Client As New WebClient
            S = Client.DownloadString("https://downloads.example/tiki-list_file_gallery.php?galleryId=7")
            If InStr(S, "+ FullInstaller") = 0 Then Return False
            Version = Mid(S, InStr(S, "+ FullInstaller") + 16, 9)
            If Right(Version, 1) = "." Then
                Version = Left(Version, 8)
            End If
            LatestVersionOnWebsite = Version
            ' The URL is a fixed 34-character slice starting at the first download link in the
            ' page.
            Url = Mid(S, InStr(S, "tiki-download"), 34)
            LatestVersionOnWebsiteURL = Url
            Return True
        Catch ex As Exception

            MessageBox.Show(ex.Message,
                                  "Error checking for new version of the program.",
                                  MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        Return False
    End Function
    Friend Function ProgramAge() As Integer
        ' Age is measured from the executable's last write time to GMTNow, in whole days.
        Return CInt(DateDiff(DateInterval.Day, File.GetLastWriteTime(Application.ExecutablePath), GMTNow))
    End Function
    Friend Function IsProgramTooOld() As Boolean
        Dim n As Integer
        n = ProgramAge()
        ' Ages 0 to 24 pass silently, and 25 to 29 warn but still pass; for example, age 27
        ' reports 3 day(s) left. From 30 on the result is True unless Station.MyCall matches the
        ' exempt value.
        If n < 25 Then Return False
        If n < 30 Then
            MsgBox("This version of CYRETEC Logger+ will expire in " & vbCrLf & 30 - n & " day(s)." & "  New versions are issued frequently. Please install the latest version asap.")
            Return False
        End If
        If Station.MyCall = "CYRETEC" Then Return False
        MsgBox("You are running an expired version of CYRETEC Logger+. " &
               " New versions are issued daily. Please install the latest version asap.")
        Return True
    End Function
    ''' <summary>
    ''' Static locals are created on the first call and reused, so the first NextValue reading from
    ''' a new counter is 0. The raw counter can exceed 100 on multi-core machines, so it is divided
    ''' by the core count: 200 on 4 cores gives 50.
    ''' </summary>
    Public Function GetCpuUsagePercentage() As Single
        Static procName As String = Process.GetCurrentProcess().ProcessName

        Static PerfCounter As New PerformanceCounter("Process", "% Processor Time", procName, True)

        ' Return the current value of the cpu-time counter
        ' The counter already does an automatic Update() when reading its Nextvalue

        Return PerfCounter.NextValue() / Environment.ProcessorCount
    End Function

End Class
''' <summary>
''' Holds one parsed entry from the release listing; all fields are plain text as cut from the page.
''' </summary>
Friend Class CYRETECUpdateVersion
    Public Property Version As String = "0.0.0.0"
    Public TimeStamp As String = ""
    Public URL As String = ""
    Public PostID As String = ""
    Public PostDescription As String = ""
    Public Sub New(ver As String, dateStr As String, verurl As String, ByVal Post_ID As String, ByVal Post_Description As String)
        Version = ver
        TimeStamp = dateStr
        URL = verurl
        PostID = Post_ID
        PostDescription = Post_Description
    End Sub
    ''' <summary>
    ''' Joins a fixed prefix, version, URL and PostID into the display text. FindVersion compares
    ''' against this text, so changing the format changes what it can find.
    ''' </summary>
    Public Function Description() As String
        Dim S As New System.Text.StringBuilder

        S.Append("CYRETEC+ Version ")
        S.Append(Version)
        S.Append(" ")
        S.Append(URL)
        S.Append(" PostID: ")
        S.Append(PostID)
        Return S.ToString
    End Function
End Class
''' <summary>
''' Fixed-size store of up to maxvers entries filled by index, not appended.
''' </summary>
Friend Class CYRETECUpdateVersions
    Public maxvers As Integer = 10
    ''' <summary>
    ''' maxvers is declared earlier, so it is already 10 here, and the array has slots 0 to 9.
    ''' </summary>
    Public Vers(maxvers - 1) As CYRETECUpdateVersion
    ''' <summary>
    ''' Replaces whatever is in slot index; an index outside 0 to maxvers - 1 throws.
    ''' </summary>
    Public Sub add(index As Integer, ver As String, dateStr As String, verurl As String, Post_ID As String, Post_Description As String)
        Dim nm As CYRETECUpdateVersion
        nm = New CYRETECUpdateVersion(ver, dateStr, verurl, Post_ID, Post_Description)
        Vers(index) = nm
    End Sub
    ''' <summary>
    ''' Empty slots are skipped. The first entry whose Description equals aStr exactly is returned,
    ''' or Nothing when none match.
    ''' </summary>
    Public Function FindVersion(aStr As String) As CYRETECUpdateVersion
        For Each nm As CYRETECUpdateVersion In Vers
            If nm IsNot Nothing AndAlso nm.Description = aStr Then Return nm
        Next
        Return Nothing
    End Function
End Class
End Namespace
