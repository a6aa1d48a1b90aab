' Global state and constants shared by the whole program. The code declares database handles, form
' and manager instances, user settings, per-radio arrays, and constants such as field length
' limits, timer intervals, function-key indices and Win32 API values. It has no methods, so every
' caller reads and writes these fields directly. A change to a field here is seen at once by all
' forms and threads that use it. A few fields get values inline, such as AppStyles,
' ResetDupesTime, the button indices, the URL prefixes and BandMapPaintTimerVal. All other fields
' start at the language defaults: Nothing, 0, False or Date.MinValue.
#Region "Imports"

Imports System.Threading
Imports AlleRel.Net
Imports System.Runtime.InteropServices
Imports System.Media
Imports System.IO.Ports
Imports System.Reflection
Imports System.Threading.Thread
Imports System.Net.Sockets
Imports System.Collections.Specialized
Imports System.Globalization
Imports System.Numerics
Imports System.Management
#End Region

Namespace AlleRel.Net
Partial Module AlleRelCommon
#Region " Delegate Form declarations"
    ''' <summary>
    ''' Handles to the program's databases. Each stays Nothing until something assigns it, so
    ''' callers that run early must check before use.
    ''' </summary>
    Public AdminDb As AdminDatabase
    Public DXLogDb As DXLogDatabase
    Public PacketDb As PacketDatabase
    Public CYRONEXDb As CYRONEXDatabase
    Public Utility As UtilityClass
    ''' <summary>
    ''' These are declared WithEvents, so any Handles clauses in this module bind to their events.
    ''' Assigning a new instance moves those handlers to it, and assigning Nothing detaches them.
    ''' </summary>
    Friend WithEvents LogWindowContacts As LogContactManager
    Friend WithEvents LogWindowDupes As DupeContactManager
    Public GraylineForm As Grayline
    Public MoveMultipliersForm As MoveMultipliers

    Public AvailableMultsAndQsForm As AvailableMultsAndQs

    Public CWSound As CWSoundGenerator

#End Region

    ''' <summary>
    ''' An AutoResetEvent releases one waiting thread for each Set and then resets itself. It must
    ''' be created before any thread waits on it.
    ''' </summary>
    Public senttoradioEvent As AutoResetEvent
    Friend WorldMapFname As String

    ''' <summary>
    ''' Keyed by a string. The field is Nothing until a dictionary is created and assigned to it.
    ''' </summary>
    Public OldExtIOSpectrumProcessing As Generic.Dictionary(Of String, CYRETECExtIOInterface.ExtIO)


    Public GlobStartTime As Long
    ''' <summary>
    ''' A single As Object clause types both names in the list, so DisplayConversionText and
    ''' FirstEntryWindowInit are both Object.
    ''' </summary>
    Public DisplayConversionText, FirstEntryWindowInit As Object

    Public ReadOnly GlobalEntryWindowStartUpSyncObject As Object


    ''' <summary>
    ''' A VB date literal is always read as month/day/year, whatever the culture, so this is 1
    ''' January 1900. ResetDupesTime starts at the same value.
    ''' </summary>
    Public Const EarliestDate As Date = #1/1/1900#
    Public Const KeyMapsName As String = "KEYMAPS"
    Public Const SCP_TelnetSpotThresholdMaxValue As Integer = 100

    ' hopefully an almost temporary fix for ETO issues 02/16/09
    Public CWBands(,) As Double
    ''' <summary>
    ''' Two-dimensional arrays that stay Nothing until ReDim sizes them. Indexing them before that
    ''' throws.
    ''' </summary>
    Public DigiBands(,) As Double
    Public SSBBands(,) As Double
    ''' <summary>
    ''' Created when the module is first accessed, so it is never Nothing, unlike most object fields
    ''' here.
    ''' </summary>
    Public AppStyles As New ApplicationStyles

    Public IsRandomizeSpots As Boolean
    Public MaxRandomizationValue As Integer

    Public QTCMode As String
    Public BonusStationCallsign As String
    ''' <summary>
    ''' The literal 9.0E+08 equals 900,000,000.
    ''' </summary>
    Public Const TotalFreq As Double = 9.0E+08
    ''' <summary>
    ''' Matches the 27 HF bands counted in TotalBandIndex's comment, which adds 1 WARC and 3 VHF
    ''' bands to reach 31.
    ''' </summary>
    Public Const MaxBands As Integer = 27

    Public IsDXSpider As Boolean
    Public IsAllowUserDataCollection As Boolean
    Public IsSendPartialCalls As Boolean
    Public IsRun2 As Boolean

    Public CallLookupURL As String

    Public CurrentOperator As String

    Public IsTwoWindow As Boolean
    Friend IsSilentClose As Boolean
    ''' <summary>
    ''' Typed Object, not Boolean, so any value can be stored in it, and tests on it bind late.
    ''' </summary>
    Friend IsBringAllFormsToFront As Object

    Public IsResetRadios As Boolean
    Public IsPlayDupeEnabled As Boolean
    Public IsPlayQSOErrorEnabled As Boolean
    Public IsPlayMultEnabled As Boolean
    Public IsPlayMultiMultEnabled As Boolean
    Public IsPlayIsSplitEnabled As Boolean
    Public DupeCWString As String
    Public QSOErrorCWString As String
    Public MultCWString As String
    Public MultiMultCWString As String
    Public IsSplitCWString As String
    Public SO2RWindow As EntryWindow
    Public MainEntryWindow As EntryWindow


    ''' <summary>
    ''' The initializer runs when the module is first touched, so the field holds 1 January 1900
    ''' from then on rather than Date.MinValue.
    ''' </summary>
    Public ResetDupesTime As Date = #1/1/1900#
    Public TourDurationMin As Integer
    Public LastSpotReceived As Long
    Public Const TotalBandIndex As Integer = 31        '27 HF bands + 1 WARC + 3 VHF bands

    Public Const ExchErrString As String = "ERR"
    Public Const BusyLiteral As String = "Busy@"
    Public Const CQLiteral As String = "CQ-Frequency"
    Public Const SelfSpottedLiteral As String = "Local spot"
    Public Const PassedStationLiteral As String = "Passed Station"
    Public Const CatMacroCmdSeperator As String = "\"   ' macro command separator character.
    Public Const Const_CALLHISTCONTEST As String = "CHCONTEST"

    'MAIN

    Public Const EmptyWavString As String = "Empty.Wav"

    ''' <summary>
    ''' A one-character marker string.
    ''' </summary>
    Public Const SpectrumScopeSpotCallString As String = "@"
    Public MaxSpotAge As Long
    Public IsSaveSpotsToDatabase As Boolean
    Public IsRemoveBustedSpots As Boolean
    Public IsStringDistanceTwo As Boolean
    ''' <summary>
    ''' A compile-time constant. MaxSpotAge, by contrast, is a Long variable that can change at run
    ''' time.
    ''' </summary>
    Public Const MaxSkimmerSpotAge As Integer = 20

    Public SpottingFilter As SpotFilter

    ''' <summary>
    ''' Has fewer digits than Math.PI, so results computed from it can differ from Math.PI results
    ''' in the last places.
    ''' </summary>
    Public Const PI As Double = 3.14159265358979
    ''' <summary>
    ''' Multiplying kilometres by this factor gives miles. For example, 100 km × 0.621371192237334 ≈
    ''' 62.14 miles.
    ''' </summary>
    Public Const MilePerKM As Double = 0.621371192237334

    Public IsMultiUser As Boolean
    Public IsCallHistoryLookup As Boolean
    Public MultiOpMgr As MultiOpManager


    Public PacketManager As PacketSpotManager


    Public CurrentLanguage As String

    Public BandPanelWindowSetting As Integer
    Public ModePanelWindowSetting As Integer
    ''' <summary>
    ''' Eight serial ports. The TCP port codes further down run from 1001 to 1008, one for each of
    ''' these eight.
    ''' </summary>
    Public Const MaxComPorts As Short = 8
    Public IsSendingCTRLFx As Boolean
    Public CreateNewDXLogDB As Boolean
    Public OpenExistingDXLogDB As Boolean

    Friend LogIsEditingCell As Boolean


    Public IsCWWindowOpen As Boolean

    ''' <summary>
    ''' A UInt16 holds values from 0 to 65535.
    ''' </summary>
    Private _numberOfProcessorsAvailable As UInt16

    Public SingletonsInitialized As Boolean

    Public IsGivePreferenceToPacketSpotMode As Boolean

    ''' <summary>
    ''' Arrays stay Nothing until ReDim sizes them.
    ''' </summary>
    Public FSNow() As String
    Public FSPrev() As String
    Public FSBandLockout As Boolean
    Public FSFunctStr As String

    Public IsSo2vDualRxRepeatingCqEndsWithEwText As Boolean
    Public IsTXOnly As Boolean
    Public CurrentPortnames_col As StringCollection

    Public DupePortWarning As Boolean

    Public Const FreqPointChar As String = ChrW(28)       'Settings file and network freq delimiter (Info Separator 4)
    Public Const ParseUpChar As String = ChrW(29)       'Settings file and network freq delimiter (Info Separator 3)
    Public BypassRun1Run2Prompt As Boolean '=False  if command line option -b

    Public AgnwasDisabled As Boolean
    Public OpenQTCSetupWindow As Boolean

    ''' <summary>
    ''' Nothing until ReDim sizes it.
    ''' </summary>
    Public LastFrequencyPassed() As Double

    Public AHK_File_Name As String

    Public Keyboard_Source() As String

    Public Current_Keyboard As String

    Public Two_Keyboards_Detected As Boolean

    Public Two_Keyboards As Boolean

    Public oldstereovalue As String = "1False" ' radio and stereo state as the stereo switch writes it; off until switched

    Public NORDARIO_special As Boolean
    Public MIVEVEX_special As Boolean
    Public MIVOVIO_special As Boolean
    Public QUANETIX_special As Boolean
    Public BELNETEC_special As Boolean
    Public DALRONOR_special As Boolean

    Public logthenpop_invoke As Boolean
    Public cwwindow_hasfocus As Boolean

    Public AltA_Executing As Boolean
    Public AltB_Executing As Boolean
    Friend IsFirstTimeComportOverflow As Boolean

    Friend IsReverseUpDown As Boolean
    ''' <summary>
    ''' A ConcurrentDictionary lets several threads add, remove and look up entries without an
    ''' outside lock.
    ''' </summary>
    Friend SpectrumWindowDictionary As Concurrent.ConcurrentDictionary(Of String, SpectrumWindow)

    ''' <summary>
    ''' Stays Nothing until a CultureInfo is assigned.
    ''' </summary>
    Friend USCulture As CultureInfo
    Public CurrentBackgroundColor As Color

    Public SO2RMinimumSwitchTime As Integer
    Public SO2RMinimumRadioSwapTransmitLeadTime As Integer

    Public QSOPartyBonusString As String
    Private TimeOffFound As Boolean
    Private QSODateOffFound As Boolean


    ''' <summary>
    ''' The constant has no As clause, so it takes the type of its literal, Integer. &amp;HA1 is the
    ''' Win32 message for a left button press in a window's non-client area.
    ''' </summary>
    Public Const WM_NCLBUTTONDOWN = &HA1
    ''' <summary>
    ''' Both arrays stay Nothing until ReDim sizes them.
    ''' </summary>
    Public MRInstance() As MorseRunner
    Public morseRunnerProcess() As Process
    Public mr_filename As String
    Public mrdb_filename As String

    Public IsAllFormsFirstLoadCompleted As Boolean
    Public AllCYRETECBaseFromsLoadedCount As UInteger
    Public ShowTelnetFiltersTabDelayedExecutor As DelayedFormExecutor(Of TelnetClient)
    Public ShowTelnetBandsModesTabDelayedExecutor As DelayedFormExecutor(Of TelnetClient)
    Public ShowTelnetFocusPacketEntryDelayedExecutor As DelayedFormExecutor(Of TelnetClient)
    Public ShowTelnetRestoreAWindowDelayedExecutor As DelayedFormExecutor(Of TelnetClient)
    Public IsStereo As Boolean
    Public TmpLastSentExch As String

    Public IsTelnetDirectAllowed As Boolean
    Public IsDontSendTelnet As Boolean
    Public IsTelnetAutoLogon As Boolean
    Public Scp_ExchangesLoaded As Boolean
    Public AutoStartedSDRServer As Boolean
    Public IsAlreadyTriedSDRServerStartAll As Boolean

    ''' <summary>
    ''' SyncLock throws on a Nothing reference, so an instance must be assigned before any SyncLock
    ''' uses these objects.
    ''' </summary>
    Public StartSDRsyncLockObject As Object
    Public CloseSDRsyncLockObject As Object
    Public SpectrumWindowLoad As Object
    '>>> Transceivers >>>

    'contest
    Public AntselName As String
    Public Antsel As Integer

    Public MaxCQ As Integer

    Public IsESMModeCW As Boolean
    Public IsESMModeSSB As Boolean
    Public IsESMModeRTTY As Boolean


    Private AHKPid As Integer

    Public SpectrumClickMakeActive As Boolean

    Friend AssignedSpectrumDLLs As Generic.List(Of String)

    ''' <summary>
    ''' Each entry is a string array.
    ''' </summary>
    Friend KeyMaps As Generic.List(Of String())
    Public MappableKeys As Generic.Dictionary(Of String, Integer)

    Public Issued_Callsigns As Generic.Dictionary(Of String, Integer)

    Public NeededQ As Contact

    ''' <summary>
    ''' The array stays Nothing until sized. CurrentAMQ and NumAMQ start at 0.
    ''' </summary>
    Public AMQOpen() As Boolean
    Public CurrentAMQ As Integer
    Public NumAMQ As Integer

    Public userfname As String
    Public WavDir As String
    Public SpecialCallsList As Generic.List(Of String)
    Public IsQsoPartySpecialCalls As Boolean

    Private TTS_Process As Process
    Private PiperTime As Integer


    Public PiperModelName As String


    Public IsPlayPiperPlaying As Boolean
    Private PiperWavFolder As String
    ''' <summary>
    ''' Keyed by an Integer. Each value is a Process.
    ''' </summary>
    Public PiperExeDictionary As Generic.Dictionary(Of Integer, Process)

    Private IsSpecialMsg As Boolean
    Private TTSVoiceSpeed As Single
    Private LastVoiceSpeed As Single
    Private TTS_noise_w As Single
    Private TTS_noise_scale As Single
    Public DisplaySentCWInEntryWindow As Boolean
    Public TTSEnableTrim As Boolean
    Public TTSTrimThreshold As Integer
    ''' <summary>
    ''' There are three pairs of dictionaries: PHONETICS, AltPHONETICS and LetterPHONETICS. Each
    ''' working dictionary has a matching ...Default dictionary declared beside it.
    ''' </summary>
    Public PHONETICSDefault As Generic.Dictionary(Of String, String)
    Public PHONETICS As Generic.Dictionary(Of String, String)
    Public AltPHONETICSDefault As Generic.Dictionary(Of String, String)
    Public AltPHONETICS As Generic.Dictionary(Of String, String)

    Public LetterPHONETICSDefault As Generic.Dictionary(Of String, String)
    Public LetterPHONETICS As Generic.Dictionary(Of String, String)
    Public PiperExeFileName As String
    Private PiperFiles As Generic.List(Of PiperFile)

    Private AllPiperProcesses As Generic.List(Of PiperFile)

    'If anyone enters zero as an operating frequency, use a special value instead.
    Public Const InvalidBandTop As Double = 1.0E+20


    'performance data
    Public IsNormalTracingOn As Boolean
    Public IsPerformanceTracingOn As Boolean
    Public IsSqlitePerformanceTracingOn As Boolean

    Public IsSqliteDbProfilingEnabled As Boolean

    Public IsNetworkTracingEnabled As Boolean

    ''' <summary>
    ''' Upper limits on field lengths, counted in characters.
    ''' </summary>
    Public Const MaxCallLen As Integer = 15
    Public Const MaxOpCallLen As Integer = 15
    Public Const MaxModeLen As Integer = 6
    Public Const MaxContestNameLen As Integer = 10
    Public Const MaxContestDisplayNameLen As Integer = 50
    Public Const MaxSNTLen As Integer = 10
    Public Const MaxRCVLen As Integer = 15
    Public Const MaxCountryPrefixLen As Integer = 8
    Public Const MaxStationPrefixLen As Integer = 15
    Public Const MaxQTHLen As Integer = 25
    Public Const MaxNameLen As Integer = 20
    Public Const MaxCommentLen As Integer = 60
    Public Const MaxSectLen As Integer = 8
    Public Const MaxPrecLen As Integer = 1
    Public Const MaxPowerLen As Integer = 8
    Public Const MaxWpxPrefixLen As Integer = 8
    Public Const MaxExchange1Len As Integer = 20
    Public Const MaxOperatorLen As Integer = 20
    Public Const MaxGridSquareLen As Integer = 6
    Public Const MaxMiscTextLen As Integer = 20
    Public Const MaxUserTextLen As Integer = 60
    Public Const MaxContactTypeLen As Integer = 1
    Public Const MaxContinentLen As Integer = 2
    Public Const MaxRoverLocationLen As Integer = 10
    ''' <summary>
    ''' Its value is Integer.MaxValue, which is 2,147,483,647.
    ''' </summary>
    Public Const MaxSizeOfLong As Integer = Integer.MaxValue
    ''' <summary>
    ''' 32767 equals Int16.MaxValue.
    ''' </summary>
    Public Const MaxSizeOfInteger As Integer = 32767
    ''' <summary>
    ''' 255 equals Byte.MaxValue.
    ''' </summary>
    Public Const MaxSizeOfByte As Integer = 255
    Public Const MaxSizeAbbreviationLen As Integer = 30

    Public Const MaxSizeKeyLen As Integer = 255
    Public Const TelnetMaxSizeKeyLen As Integer = 1000

    Public Const KeymapMaxSizeKeyLen As Integer = 1000

    Public Const MaxCountyLineLen As Integer = 50


    Public Const ConstRecentContest As String = "|"
    Public Const StarterDbCallsign As String = "WZ1ZZZ"


    ''' <summary>
    ''' SetWindowPos flags. Or-ing them gives flags = 3, so a call keeps the window's position and
    ''' size and changes only its Z order. HWND_TOPMOST (-1) and HWND_NOTOPMOST (-2) choose which Z
    ''' order it gets.
    ''' </summary>
    Private Const SWP_NOMOVE As Short = 2
    Private Const SWP_NOSIZE As Short = 1
    Private Const flags As Integer = SWP_NOMOVE Or SWP_NOSIZE
    Private Const HWND_TOPMOST As Short = -1
    Private Const HWND_NOTOPMOST As Short = -2

    ''' <summary>
    ''' The codes 1000 to 1003 lie far above TotalBandIndex (31), so they never clash with a real
    ''' band index.
    ''' </summary>
    Public Const kAllHFContestBands As Integer = 1000
    Public Const kAllHFBands As Integer = 1001
    Public Const kAllHFContestAnd6And2 As Integer = 1002
    Public Const kAllVHFBands As Integer = 1003

    Private Const CommitRecordSize As Integer = 100000

    ''' <summary>
    ''' A public field holding the station object.
    ''' </summary>
    Public _station As StationClass
    Public MSAccessConversion As MSAccessConversionClass

    Public RotorMgr As RotorManager
    Public Tracelevel As Long

    Public Const QuickEditLiteral As String = "QuickEdit"

    Public Const NoMoreSpotsMessage As String = "No more spots."

    Public Const DVKPulseLength As Integer = 100

    ''' <summary>
    ''' 15 trace levels. TraceLabels and TraceTime are private arrays that stay Nothing until sized.
    ''' </summary>
    Private Const MaxTraceDepth As Integer = 15

    Public Const CWMessageDefault As String = "CW Default Messages.mc"
    Public Const SSBMessageDefault As String = "SSB Default Messages.mc"
    Public Const DigiMessageDefault As String = "Digi Default Messages.mc"

    ''' <summary>
    ''' Each code is the base 1000 plus a port number from 1 to 8. For example, TCPComPort3 = 1000 +
    ''' 3 = 1003.
    ''' </summary>
    Public Const TCPComPort As Integer = 1000
    Public Const TCPComPort1 As Integer = 1001
    Public Const TCPComPort2 As Integer = 1002
    Public Const TCPComPort3 As Integer = 1003
    Public Const TCPComPort4 As Integer = 1004
    Public Const TCPComPort5 As Integer = 1005
    Public Const TCPComPort6 As Integer = 1006
    Public Const TCPComPort7 As Integer = 1007
    Public Const TCPComPort8 As Integer = 1008

    Public LastQSONr() As Long
    ''' <summary>
    ''' Despite the Is prefix, these are Integer codes, 0 and 1, not Booleans.
    ''' </summary>
    Public Const IsReadOnlyForm As Integer = 0
    Public Const IsMessageButtonEditor As Integer = 1
    Public LastTimeLogged() As Integer
    Public ReservedQSONumber() As Integer
    Public ReservedQsoNumberForCall() As String
    ''' <summary>
    ''' An unset Date field holds Date.MinValue, which is 1 January 0001, far earlier than
    ''' EarliestDate.
    ''' </summary>
    Public LastKeyTime As Date
    Public LastMessageNumber As Integer
    Public CTRLF1 As Boolean
    Public IsSendingCTRLF1 As Boolean
    Public IsFocusOther As Boolean
    Public IsFocusOtherAlwaysSwap As Boolean
    Public IsTwoKeyboardsConfiged As Boolean
    Public IsDisplayMyRotors As Boolean
    Public IsDisplayNetworkRotors As Boolean
    Public RepeatShort As Boolean
    Public Key_Nr As Integer

    Public IsCTRLFx_Toggle As Boolean
    Public IsStereoToggleMode As Boolean

    Public CtrlFx As String
    Public Jump_Switch As Boolean
    Private Arry() As String

    Public Const MaxConnections As Integer = 16

    Private TraceLabels() As String
    Private TraceDepth As Integer
    Private TraceTime() As Long
    Public TraceLogFileName As String
    Public TraceLogFileNum As Long

    Public IsIgnoreStackCallFrequency As Boolean
    Public IsWipePartnerCallsign As Boolean
    Public IsPartnerLogging As Boolean
    Public Const MultiopStartPort As Integer = 12070
    Public Const DefaultTelnetHost As String = "WELVONEX"
    ''' <summary>
    ''' 20 rotors.
    ''' </summary>
    Public Const MAXROTORS As Integer = 20

    ''' <summary>
    ''' Object used to determine if the EntryWindow Form is fully loaded.
    ''' </summary>
    Public EntryWindowWaveTimer As Object
    ''' <summary>
    ''' Flag used to determine if the EntryWindow Form is completed loading.
    ''' </summary>
    Public IsEntryWindowLoadComplete As Boolean

    Public IsContestSelectionChanged As Boolean
    Public LogType As String
    Public Score As ScoreClass
    Public ModeClass As Mode
    Public QSONumbers() As Long
    Public LastContactLogged() As Contact
    Public LastCQFrequency As Double
    Public LettersFilePath As String
    Public LeftBandMap As GraphicalBandmap
    Public RightBandmap As GraphicalBandmap
    Public LeftVisibleDupesheet As VisibleDupesheet
    Public RightVisibleDupesheet As VisibleDupesheet
    ''' <summary>
    ''' Stays Nothing until sized.
    ''' </summary>
    Public RotorFormInstance() As RotorForm
    Public Schedule As Scheduler
    Public AlreadyHandled As Boolean
    Public MailSocketResponse As String
    Public IsSSBSending As Boolean
    Public IsNeverShow2ndWindow As Boolean
    Public AutoSendChars As Integer
    Public QTCNumberForBandMap As Integer
    Public QTCRequest_Auto As Boolean

    ' The help pages and the download library, on the hosts the code names elsewhere.
    Public CYRETECUrlPrefix As String
    ''' <summary>
    ''' Both prefixes end with a slash, so a page or file name can be added straight after them.
    ''' </summary>
    Public CYRETECHelpPrefix As String = "https://loggerdocs.example/"
    Public CYRETECLibPrefix As String = "https://downloads.example/"
    ''' <summary>
    ''' Nothing until ReDim sizes it.
    ''' </summary>
    Public IsReverseCw() As Boolean
    Public EWFreqTuningIndicator As Boolean
    Public IsDontSetRunBox As Boolean
    Public IsDontWorkNonMults As Boolean
    Public IsDontAutoSP As Boolean
    Public IsDontRunCQ As Boolean
    Public RunMacroEnabled As Boolean
    Public IsLogQsAtAllStations As Boolean
    Public BackupLogFileName As String
    Public BackupLogFileNum As Long
    Public IsFillExchange As Boolean
    Public IsScoreSumTotalsOnly As Boolean
    Public ScoreReportUserName As String
    Public ScoreReportPassword As String
    Public ScoreReportInterval As Integer
    Public IsWorkDupes As Boolean
    Public IsContestWordSpacing As Boolean
    Public IsStartStopAHK As Boolean
    Public IsCutNumbers As Boolean
    Public IsDontStartAnotherCQ As Boolean
    Public LogRecentContactTime As Date
    Public IsPostQSODuelingCQDone As Boolean
    Public IsTwoRadioDualReceive As Boolean
    Public IsMuteMic As Boolean
    Public IsClearPopulatedExch As Boolean
    Public KeyingMode As Integer
    Public CutNumbersStyle As Integer
    Public IsWinkeyTwoLeadPot As Boolean
    Public IsWinkeyAutospace As Boolean
    Public IsWinkeySidetone As Boolean
    Public IsWinkeyUse2ndOutput As Boolean
    Public IsWinkeyPaddleOnlySidetone As Boolean
    Public IgnoreWinkeyPot As Boolean
    Public UseWinkeyPot As Boolean
    Public UseIndependentPot As Boolean
    Public WinkeyPin5Func As Integer
    Public WinkeyToneFreq As Integer
    Public IsReversePaddles As Boolean
    Public WinkeyLeadTime As Integer
    Public WinkeyTailTime As Integer
    Public WinkeyCharExtension As Integer
    Public WinkeyKeyCompensation As Integer
    Public WinkeyHangTime As Integer
    Public WinkeyRTTYEnabled As Boolean
    Public WinkeyDiddleEnabled As Boolean
    Public WinkeyFSKToPTT As Boolean
    Public WinkeyUOSEnabled As Boolean
    Public WinkeyAutoCRLFEnabled As Boolean
    Public WinkeyTxMonitorEnabled As Boolean
    Public WinkeyMarkSpaceReversed As Boolean
    Public WinkeyRTTYBaudRate As Integer
    Public SpotComment As String
    Public SelfSpotComment As String


    Public RunningScoreLocation As String
    Public ScoreReportServer As String

    Public AntennaMapper As AntennaMap
    Public RTTYIsSending As Boolean
    Public ReEditRadioNr As Integer
    Public IsCQRepeat As Boolean
    Public IsSo2rTemp As Boolean
    Public IsSO2R As Boolean
    Public IsSO2V As Boolean
    Public IsSO1V As Boolean
    Public SwappedRadios As Boolean
    Public IsAdvSO2V As Boolean
    Public IsSo2rFollowSpot As Boolean
    Public IsShowFontSizers As Boolean


    'Both ToolTipStyle and EntryTextBoxColorStyle start with the values programmed during design of the EntryWindow.
    ' These Both start-out with and contain an instance of the original Form deisgner-created "switches" object.
    ' when new values are read (possibly from the database), the object value is intantiated to a new 
    ' object with new held values.
    Friend ToolTipStyle As String
    Friend EntryTextBoxColorStyle As Object

    Public IsSnapWindows As Boolean
    Public CWBeingSent As String

    ''' <summary>
    ''' An enum field starts at whichever member has the value 0.
    ''' </summary>
    Public SO2RMode As SO2RModeType

    Public IsNPlus1 As Boolean

    'In.InteropService a 'Byte' is a 1-byte unsigned integer.

    Friend IsSCPShowLog As Boolean
    Friend IsSCPShowMaster As Boolean
    Friend IsSCPShowTelnet As Boolean
    Friend IsSCPShowExch As Boolean
    Friend IsSCPShowCallHistory As Boolean
    Friend IsSCPShowReverseLookup As Boolean
    ''' <summary>
    ''' A Byte holds values from 0 to 255. Converting a larger value with CByte throws an
    ''' OverflowException.
    ''' </summary>
    Friend ScpTelnetCallThreshold As Byte
    Friend IsSCPSortingFavorEndCharDifferences As Boolean
    Friend IsSCPAllowYankOfDupes As Boolean
    Friend YankConfigString As String
    Friend SCPReverseLookupThreshold As Byte

    Public IsSCPReverseLookupWithLeadingWildcard As Boolean

    ''' <summary>
    ''' These constants hold key name strings exactly as written, including their spelling.
    ''' </summary>
    Public Const IngorePacketSpotsBeforeTimeKeyName As String = "IngorePacketSpotsBefore"
    Public Const EmailCabrilloToSuperCheckPartialKeyName As String = "EmailCabrilloToSuperCheckPartial"
    Public Const EmailViaMapiWorkedKeyName As String = "EmailViaMapiWorked"
    Public Const PreferredSpottersEnabledKeyName As String = "PreferredSpottersEnabled"
    Public Const PreferredSpottersCommaSeparatedListKeyName As String = "PreferredSpottersCommaSeparatedList"

    Public IsShowNonWorkableSpots As Boolean
    Public IsSpotAllNonRunQSOs As Boolean
    Public IsSpotAllCallsLocally As Boolean
    Friend IsGrabFocus As Boolean
    Public IsRecordQSOs As Boolean
    Public MultBandDisplay() As Integer
    Public ShowModeOption() As Integer
    Public CYRETECPorts As CYRETECPortManager
    Public RotorFormMgr As RotorFormManager
    Public TULogKeycode As Integer        'keycodes are not available at form level
    Public SO2VSwitchover As Long
    Public InsKeycode As Integer
    Public WAEConfirmString As String

    ''' <summary>
    ''' LogModeRule is an Integer. The five constants below give its values from 0 to 4, so a rule
    ''' is set by assigning one of them.
    ''' </summary>
    Public LogModeRule As Integer
    Public Const UseRadioMode As Integer = 0
    Public Const FollowBandPlan As Integer = 1
    Public Const UseContestOrBandplan As Integer = 2
    Public Const UseContestOrRadio As Integer = 3
    Public Const AlwaysOneMode As Integer = 4

    Public BCC As BustedCallChecker
    Public N1MMIF As CYRETECInterface

    Public LastBandChangeTime As Date

    Public NumContactsMoreThanZero As Boolean

    Public IsSilentExtendedAntennas As Boolean

    Public GridCenter As String

    Public Transceiver1Timeout As Long
    Public Transceiver2Timeout As Long

    Public UsesDigitalTimeRoutine As Boolean
    Public DigitalReEditSntNr As Long

    'Button allocations (0 is F1). A new user's are the keys of the bundled function-key messages
    '(F1 Cq, F2 Exch, F3 Tu, F4 my call, F5 his call, F8 Agn?); they have no QSO B4 or next-call key.
    Public CQButton As Integer = 0
    Public ExchangeButton As Integer = 1
    Public TUButton As Integer = 2
    Public HisCallButton As Integer = 4
    Public MyCallButton As Integer = 3
    Public AgainButton As Integer = 7
    ''' <summary>
    ''' A constant can be used before the line that declares it, so DupeButton gets 12 here. Because
    ''' 0 is F1, index 12 would be F13, beyond the F1 to F12 keys, which leaves this key unassigned.
    ''' </summary>
    Public DupeButton As Integer = DisableButton
    Public Const DisableButton As Integer = 12
    Public NextCallButton As Integer = DisableButton
    Public F1Pressed As Boolean
    Public CallExchSeparator As String
    Public PacketPortSelection As Integer
    Public TelnetHostSelection As String
    Public NeverChangeAudioLevels As Boolean
    Public IsSO2RSoundControl As Boolean
    Public DVKSoundCard As Integer

    Public AnnounceAudioCard As Integer         'audio device number used to play "please wait" wav file when transmit wav file is being prepared
    Public TXNaudioCard1 As Integer
    Public TXNaudioCard2 As Integer

    Public TXSoundCard As Integer
    Public TXSoundCard2 As Integer

    Public MessageRecordingSoundCard As Integer
    Public QSORecordingSoundCard As Integer
    Public DVKInputLine As Integer
    Public DVKQSOLine As Integer            '1/2016 Added to support CYRETEC+ DC tone on channel on CYRETEC+ receive audio when saving a qso .wav file.
    Public DVKMuteLine As Integer
    Public DVKMuteLine2 As Integer
    Public DVKRecordingBits As Integer
    ''' <summary>
    ''' Both sample rates are Long fields and start at 0.
    ''' </summary>
    Public NaudioSampleRate As Long
    Public DVKSampleRate As Long
    Public DVKRecordLength As Integer
    Public DVKRecordChannels As Integer
    Public SO2RSoundCard As Integer
    Public SO2RLeftRadioPort As Integer
    Public SO2RRightRadioPort As Integer
    Public SO2RRadioPort As Integer
    Public SO2RNaudioOption As Integer
    Public SO2ROption As Integer
    Public SO2RIgnoreNextStop As Boolean
    Public SendingRadioNr As Integer
    Public MyNetworkedCompNr As Integer
    Public TalkStn As String
    Public TalkEnterBehavior As Boolean
    Public LastSentFreq As Double
    ''' <summary>
    ''' RepeatTime is one general value. RepeatTimeCW, RepeatTimeSSB and RepeatTimeDigi hold a
    ''' separate value for each mode.
    ''' </summary>
    Public RepeatTime As Integer
    'added 4-21-2013 support per radio repeat times
    Public RepeatTimeCW As Integer
    Public RepeatTimeSSB As Integer
    Public RepeatTimeDigi As Integer

    Public DuelingCQTime As Integer
    Public DefaultNrSpots As String
    Public CWWeight As Integer
    Public IsSendCorrectedCall As Boolean
    Public IsLastMessageCQ As Boolean
    Public MultiUserLogFileName As String
    Public MultiUserFileNumber As Long
    Public IstestingCWIF As Boolean

    Public IsShowQuestionMark As Boolean
    Public IsDualRx As Boolean
    Public IsDuelingCQs As Boolean
    Public IsResumeCQOnRunRadio As Boolean
    Public IsMorseRunnerMode As Boolean

    Public IsPaintFakeCaretMode As Boolean
    Public IsOverwriteSN As Boolean
    Public IsPerOperatorFKeyMessages As Boolean

    Public IsCheckForUpdates As Boolean
    Public IsDisableStereoKey As Boolean
    Public IsKeepTransactionLog As Boolean
    Public IsLeadingZeroFilled As Boolean
    Public IsStopSendingCQ As Boolean
    Public IsWinKey As Boolean

    Public SSBTuningTolerance As Double
    Public CWTuningTolerance As Double
    Public RTTYTuningTolerance As Double
    Public CWUpDownIncrement As Double
    Public SSBUpDownIncrement As Double
    Public PgUpPgDnIncrement As Double

    Public CwSpeedKeyIncr As Integer
    Public CwSpeedKeyIncr2 As Integer
    Public LastAdminVacuum As Long

    Public EndSubstitutions As String
    Public IsSuspendAutoComplete As Boolean
    Public BonusStationPoints As Long
    Public BonusStationQsos As Integer

    'Set to > 0 (currently 0, 1, or 2 (the case)) in 'ReadDefaultsFromDatabase'.
    Public QsoPartyDoneOnce As Integer

    Public DisplayOnce As Boolean
    Public ErrorOnce As Boolean
    Public Allowqsonrupdates As Boolean
    Public CYRETECDeveloper As Boolean
    Public CYRETECDeveloperCaption As String
    Public CountyGridLineStr As String
    Public CountyGridLineIncrSerNum As Boolean
    ''' <summary>
    ''' Nothing until ReDim sizes it. The four private mode constants that follow run from 0 to 3.
    ''' </summary>
    Private BandLimits(,) As Double
    Private Const CWBand As Integer = 0
    Private Const SSBBand As Integer = 1
    Private Const RTTYBand As Integer = 2
    Private Const PSKBand As Integer = 3

    ''' <summary>
    ''' PlaySound flags are combined with Or. For example, SND_ASYNC Or SND_NODEFAULT equals 3.
    ''' </summary>
    Private Const SND_SYNC As Integer = &H0
    Private Const SND_ASYNC As Integer = &H1
    Private Const SND_NODEFAULT As Integer = &H2
    Private Const SND_LOOP As Integer = &H8
    Private Const SND_NOSTOP As Integer = &H10
    ''' <summary>
    ''' Values passed to the Win32 GetLocaleInfo function: a locale identifier and the item to read
    ''' from it.
    ''' </summary>
    Private Const LOCALE_SSHORTDATE As Integer = &H1F
    Private Const LOCALE_USER_DEFAULT As Long = &H400

    '>>> audio specific >>>

    Public Const AUDIOTOGGLE As Integer = 0
    ''' <summary>
    ''' Three audio switching modes: 0 toggles, 1 forces audio on and 2 forces it off.
    ''' </summary>
    Public Const UNCONDITIONALAUDIOON As Integer = 1
    Public Const UNCONDITIONALAUDIOOFF As Integer = 2

    ''' <summary>
    ''' &amp;H100 to &amp;H108 is the range of Win32 keyboard messages, used as the message filter
    ''' for PeekMessage. PM_REMOVE takes matching messages off the queue, while PM_NOREMOVE leaves
    ''' them there.
    ''' </summary>
    Private Const WM_KEYFIRST As Integer = &H100
    Private Const WM_KEYLAST As Integer = &H108
    Private Const PM_REMOVE As Integer = &H1
    Public Const PM_NOREMOVE As Integer = &H0

    ''' <summary>
    ''' WM_KEYDOWN has the same value as WM_KEYFIRST, &amp;H100.
    ''' </summary>
    Public Const WM_KEYDOWN As Integer = &H100
    Public Const WM_KEYUP As Integer = &H101
    Public Const VK_RETURN As Integer = &HD
    Public Const LOCALE_SDECIMAL As Integer = &HE
    ''' <summary>
    ''' GW_OWNER is used with GetWindow and GWL_HWNDPARENT with Get/SetWindowLong. Both are declared
    ''' as VB Long, a 64-bit type.
    ''' </summary>
    Public Const GW_OWNER As Long = 4
    Public Const GWL_HWNDPARENT As Long = -8

    ''' <summary>
    ''' Timer intervals in milliseconds. For example, 1800 is 1.8 s, 60000 is one minute, and 59950
    ''' is 50 ms short of a minute.
    ''' </summary>
    Public Const MinSpotTableCount As Integer = 500
    Public Const MinCommStringSize As Integer = 164
    Public Const ThresholdFactor As Double = 0.7
    Public Const EntryRepeatTimerVal As Integer = 1800
    Public Const EntryGMTTimerVal As Integer = 1000
    Public Const EntryDeleteSpotTimerVal As Integer = 59950
    Public Const EntryCommPortEventTimerVal As Integer = 1
    Public Const EntryWipelogTimerVal As Integer = 60000
    Public Const EntryStatsTimerVal As Integer = 10000
    Public Const EntryScheduleTimerVal As Integer = 100
    Public BandMapPaintTimerVal As Integer = 100 ' ms; nothing else sets it, and an interval of 0 stops the bandmap timer's repaint
    Public Const AvailablePopupTimerVal As Integer = 1
    Public Const UpdateTimerVal As Integer = 4000
    Public Const InfoRefreshTimerVal As Integer = 60000
    Public Const TelnetTimerVal As Integer = 1000
    Public Const VisbleDupesheetTimerVal As Integer = 2333
    ''' <summary>
    ''' Declared without an As clause, so its type is Object and calls made on it bind late.
    ''' </summary>
    Public ttimer


    'from DWMAPI.h
    Private Const DWMWA_BORDER_COLOR As Integer = 34
    ''' <summary>
    ''' Attribute IDs and special colour values for DwmSetWindowAttribute. DWMWA_COLOR_DEFAULT (-1)
    ''' restores the system colour, and DWMWA_COLOR_NONE (-2) draws no border.
    ''' </summary>
    Private Const DWMWA_CAPTION_COLOR As Integer = 35
    Private Const DWMWA_TEXT_COLOR As Integer = 36
    Private Const DWMWA_COLOR_NONE As Integer = -2
    Private Const DWMWA_COLOR_DEFAULT As Integer = -1


#Region "ASource declarations"

#End Region


End Module
End Namespace
