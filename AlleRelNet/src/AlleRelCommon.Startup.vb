Imports System.Data.SQLite
Imports System.Threading

Namespace AlleRel.Net
Partial Module AlleRelCommon

#Region "Start"

    ''' <summary>
    ''' Makes the program-wide objects the first entry window needs, in the order they need each
    ''' other: the INI file (named with /Ini= on the command line, else the logger's INI in the user
    ''' folder) and the tracers it switches on, the admin database (whose Settings table gives the
    ''' setting defaults), the log database named by "DXLog Name", the packet spot database, then the
    ''' helpers, the broadcast interface, the CW port and the station. SingletonsInitialized is set
    ''' only when every step went through, so a later entry window tries again.
    ''' </summary>
    Public Sub InitializeSingletonClasses()
        Try
            Dim iniName As String = Nothing
            If TryGetCommandLineArgumentValue("Ini", iniName) AndAlso iniName.Trim.Length > 0 Then
                iniName = iniName.Trim
                CommonWithPost.INIFileName = If(IO.Path.IsPathRooted(iniName), iniName, IO.Path.Combine(FilePathMgr.FolderPathUser, iniName))
            Else
                CommonWithPost.INIFileName = FilePathMgr.Logger_Ini.FilePath
            End If
            ReadTracingSettings()

            AdminDb = AdminDatabase.GetSingletonInstance
            FilePathMgr.ChangeDxLogDbName(GetCYRETECSetting("DXLog Name", FilePathMgr.DxLogDb.FileName))
            ' No log database yet (a new user): the entry window's load then has one created and
            ' the station entered, and the notices about an empty log wait till then.
            CreateNewDXLogDB = Not FilePathMgr.DxLogDb.Exists
            DXLogDb = DXLogDatabase.GetSingletonInstance
            PacketDb = PacketDatabase.GetSingletonInstance

            AllocateStateTables()

            Utility = New UtilityClass
            Utility.StartTasks()
            ModeClass = New Mode
            SpottingFilter = New SpotFilter
            SpottingFilter.init()
            PacketManager = New PacketSpotManager
            LogWindowContacts = New LogContactManager
            LogWindowDupes = New DupeContactManager
            DBSupport.Calls = New HashSet(Of String)
            WorldMapFname = IO.Path.Combine(FilePathMgr.FolderPathUserSupportFiles, "WorldLoRes.png")
            AntennaMapper = New AntennaMap
            AntennaMapper.init()
            RotorFormMgr = New RotorFormManager
            MSAccessConversion = New MSAccessConversionClass
            Schedule = New Scheduler
            N1MMIF = New CYRETECInterface
            CW.CWPort = New CWInt
            CWSound = New CWSoundGenerator()

            StationClass.InitializeSingletonStationInstance()

            SingletonsInitialized = True
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The [Tracing] section of the INI, as the tracing menu writes it. The tracers take it at
    ''' start only (the menu says a restart is needed).
    ''' </summary>
    Private Sub ReadTracingSettings()
        IsNormalTracingOn = IsTracingKeyOn("CYRETECTracer")
        IsPerformanceTracingOn = IsTracingKeyOn("CYRETECPerformanceTracer")
        IsSqlitePerformanceTracingOn = IsTracingKeyOn("CYRETECSqlitePerformanceTracer")
        IsSqliteDbProfilingEnabled = IsTracingKeyOn("CYRETECSqliteQueryAnalyzer")
        IsNetworkTracingEnabled = IsTracingKeyOn("CYRETECNetworkTracer")
        CYRETECTracer.Enabled = IsNormalTracingOn
        CYRETECPerformanceTracer.Enabled = IsPerformanceTracingOn
        CYRETECSqlitePerformanceTracer.Enabled = IsSqlitePerformanceTracingOn
        ' A tracer that is on writes into the Diagnostics folder, as the tracing menu says.
        Dim folder As String = FilePathMgr.FolderPathUserDiagnostics
        If IsNormalTracingOn Then CYRETECTracer.Listeners.Add(New TextWriterTraceListener(IO.Path.Combine(folder, "CYRETECTracer.log")))
        If IsPerformanceTracingOn Then CYRETECPerformanceTracer.Listeners.Add(New TextWriterTraceListener(IO.Path.Combine(folder, "CYRETECPerformanceTracer.log")))
        If IsSqlitePerformanceTracingOn Then CYRETECSqlitePerformanceTracer.Listeners.Add(New TextWriterTraceListener(IO.Path.Combine(folder, "CYRETECSqlitePerformanceTracer.log")))
    End Sub

    Private Function IsTracingKeyOn(ByVal key As String) As Boolean
        Return UCase(Trim(SharedCode.GetPrivateProfileString("Tracing", key, "False", CommonWithPost.INIFileName))) = "TRUE"
    End Function

    ''' <summary>
    ''' The per-radio tables (index 1 and 2), the footswitch states per port and the collections
    ''' that the rest of the code fills and reads but never makes.
    ''' </summary>
    Private Sub AllocateStateTables()
        ReDim LastQSONr(2)
        ReDim ReservedQSONumber(2)
        ReDim LastTimeLogged(2)
        ReDim LastFrequencyPassed(2)
        ReDim Keyboard_Source(2)
        ReDim MRInstance(2)
        ReDim morseRunnerProcess(2)
        ReDim AMQOpen(2)
        ReDim IsReverseCw(2)
        ReDim MultBandDisplay(2)
        ReDim ShowModeOption(2)
        ReDim LastContactLogged(2)
        For i As Integer = 0 To 2
            LastContactLogged(i) = New Contact
            Keyboard_Source(i) = ""
        Next
        ReDim FSNow(MaxComPorts)
        ReDim FSPrev(MaxComPorts)
        For i As Integer = 0 To MaxComPorts
            FSNow(i) = "OFF"
            FSPrev(i) = "OFF"
        Next

        senttoradioEvent = New AutoResetEvent(False)
        SpectrumWindowDictionary = New Concurrent.ConcurrentDictionary(Of String, SpectrumWindow)
        OldExtIOSpectrumProcessing = New Dictionary(Of String, CYRETECExtIOInterface.ExtIO)
        KeyMaps = New List(Of String())
        SpecialCallsList = New List(Of String)
        Issued_Callsigns = New Dictionary(Of String, Integer)
        PiperFiles = New List(Of PiperFile)
        AllPiperProcesses = New List(Of PiperFile)
        PHONETICS = New Dictionary(Of String, String)
        AltPHONETICS = New Dictionary(Of String, String)
        LetterPHONETICS = New Dictionary(Of String, String)
        LetterPHONETICSDefault = New Dictionary(Of String, String)
    End Sub

    ''' <summary>
    ''' The rest of the start once the main entry window is loading: the log database's own setup
    ''' (settings import, station row, contest list, country prefixes), the sub-band tables, the
    ''' saved preferences and skin, the contest to work, then the broadcast interface (it reads its settings
    ''' and the main window's score timer).
    ''' </summary>
    Public Sub Program_Initialize()
        Try
            Database_Initialize()
            LoadBands()
            ReadSettings()
            ' The station's call is the operator (and names the operator's settings file) until Ctrl+O names another.
            CurrentOperator = Station.MyCall
            ' The skin last chosen in the skins editor.
            Dim skin As String = GetCYRETECSetting("Skin", "")
            If IsFilePathValid(skin) Then
                AppStyles.ReadFontSizeAdjustments(skin)
                AppStyles.LoadSkin(skin, "Both")
            End If
            ChooseAContest()
            N1MMIF.Initialize()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Makes the contest of the settings ("Contest Type", "Contest NR") one that the open log holds:
    ''' the saved one when the log has it, else the log's latest contest, else (a log without
    ''' contests) the default DX contest that a new database gets. Once the entry window runs, the
    ''' station switches to it at once; during the start Station.Initialize does that.
    ''' </summary>
    Public Sub ChooseAContest()
        Try
            Dim savedName As String = GetCYRETECSetting("Contest Type", "DX")
            Dim savedNr As Integer = CInt(Val(GetCYRETECSetting("Contest NR", "0")))
            Dim contestName As String = Nothing
            Dim contestNr As Integer = savedNr

            Dim p As New List(Of SQLiteParameter)
            AddSqlParam(p, "@NR", DbType.Int32, savedNr)
            Using rdr As SQLiteDataReader = DXLogDb.ExecuteQuery("Select ContestName from ContestInstance where ContestNR = @NR and ContestNR >= 0", p)
                If rdr IsNot Nothing AndAlso rdr.Read() Then contestName = NullsOk(rdr("ContestName"))
            End Using

            If contestName Is Nothing Then
                Using rdr As SQLiteDataReader = DXLogDb.ExecuteQuery("Select ContestName, ContestNR from ContestInstance where ContestNR >= 0 order by ContestNR desc limit 1")
                    If rdr IsNot Nothing AndAlso rdr.Read() Then
                        contestName = NullsOk(rdr("ContestName"))
                        contestNr = CInt(rdr("ContestNR"))
                    End If
                End Using
            End If

            If contestName Is Nothing Then
                AddDeletedContest()
                Dim dx As New ContestInstance
                dx.ContestName = "DX"
                dx.StartDate = #1900-01-01#
                dx.ContestNR = CShort(NextContestNR())
                dx.OperatorCategory = "SINGLE-OP"
                dx.BandCategory = "ALL"
                dx.PowerCategory = "HIGH"
                dx.ModeCategory = "MIXED"
                dx.OverlayCategory = "N/A"
                ' The new-contest defaults of the Open Log dialog, which refuses these empty.
                dx.TransmitterCategory = "ONE"
                dx.StationCategory = "FIXED"
                dx.AssistedCategory = "ASSISTED"
                dx.TimeCategory = "N/A"
                dx.Operators = Station.MyCall
                dx.ToRow()
                contestName = dx.ContestName
                contestNr = dx.ContestNR
                SaveContestList(dx.ContestName, dx.StartDate, FilePathMgr.FolderPathUserDatabases & "\" & strLogDBName, CStr(dx.ContestNR), Trim(dx.SubType))
            End If

            If contestName <> savedName OrElse contestNr <> savedNr Then
                SaveCYRETECSetting("Contest Type", contestName)
                SaveCYRETECSetting("Contest NR", contestNr)
            End If
            LogType = contestName

            If IsEntryWindowLoadComplete Then
                Station.RaiseContestChanged(contestName, contestNr)
            End If
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Starts the AutoHotkey script of the settings when start/stop is on, and notes its process
    ''' so that KillAutoHotKey ends that one only. A script still running from an earlier call is
    ''' left as it is.
    ''' </summary>
    Public Sub StartAHK()
        If Not IsStartStopAHK OrElse Len(Trim(AHK_File_Name)) = 0 Then Exit Sub
        Try
            If AHKPid <> 0 AndAlso Process.GetProcesses().Any(Function(pr) pr.Id = AHKPid) Then Exit Sub
            Dim script As Process = Process.Start(AHK_File_Name)
            If script IsNot Nothing Then AHKPid = script.Id
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

#End Region

End Module
End Namespace
