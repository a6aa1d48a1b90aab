' Holds the per-window state of the main entry form and builds the form. The fields cover sending,
' band buttons, contact records and timing, and a case-insensitive table maps short message keys
' to user-facing text. Field initializers, the message table among them, run before the
' constructor body, so they exist by the time InitializeComponent and the later setup steps run.
' The constructor builds the designer controls, then runs once-per-process initialization under a
' shared lock, then adds eleven hidden exchange labels to the frame. On each activation the form
' asks the shared routine to bring all forms forward, may pass focus to an open QTC window, and
' re-highlights the call.
Imports System.ComponentModel
Imports FLDG
Imports System.Threading
Imports NorveNix
Imports AlleRel.ReadOnlySharedFuncs
Imports AlleRel.ReadOnlySharedVars


Namespace AlleRel.Net
Partial Public Class EntryWindow
    Inherits CYRETECBaseForm

    ''' <summary>
    ''' Starts False on every new window; nothing in the constructor sets it, so it still reads
    ''' False while the constructor body runs.
    ''' </summary>
    Private IsFormloadComplete As Boolean = False
    Private IsWaitingForStop As Boolean = False
    ''' <summary>
    ''' Starts at a fixed early date instead of Date.MinValue, so time arithmetic against it gives a
    ''' large but well-defined span rather than reaching the minimum date.
    ''' </summary>
    Private LastQuickEditTS As Date = #1/1/1900#
    ''' <summary>
    ''' Typed Object although it starts as an empty string, so any use of it is late-bound.
    ''' </summary>
    Private OldCallsign As Object = ""
    Private LastCallSent As String = ""
    Private SerialNrMsg As String = ""
    Public dispmsg As String = ""

    ''' <summary>
    ''' The base command buttons, which should be treated like a collection, per Bands
    ''' </summary>
    Dim SendBtn As New CommandButtonCollection(Nothing)

    '''<summary>
    ''' Pen that sets color of Band Labels (depends on bands and QTC settings)
    ''' </summary>

    Friend BandPen As Pen = DirectCast(Pens.Black.Clone, Pen)

    Private bandLabelsListForCleanup As New SimplifiedConcurrentList(Of Label)


    ''' <summary>
    ''' A private contact record, separate from the public HoldCurrentContact and WipedContact
    ''' below; being instance fields created with New, each window gets its own three records.
    ''' </summary>
    Private ct As New Contact

    ''' <summary>
    ''' Paired with AreWindowsLoading below; both start False, so a new window reports neither
    ''' loading nor loaded.
    ''' </summary>
    Private AreWindowsLoaded As Boolean = False

    Private AreWindowsLoading As Boolean = False

    ''' <summary>
    ''' Both fonts come from the shared style helper at size 8. They are typed Object, so code that
    ''' passes them where a Font is expected relies on late binding.
    ''' </summary>
    Dim OKCheckFont As Object = AlleRelCommon.AppStyles.CreateOrGetFont("Wingdings", 8)
    Dim OKQuestionMarkFont As Object = AlleRelCommon.AppStyles.CreateOrGetFont("Arial", 8)
    ''' <summary>
    ''' Declared Long, the width of tick counts and of the UTC-tick timestamps used by MaxCQEndTime,
    ''' and starts at zero.
    ''' </summary>
    Dim LastActivation As Long = 0

    Public HoldCurrentContact As New Contact

    Public WipedContact As New Contact
    Public FootSwitch_OnOff As Boolean = False
    Dim SentCharacters As String = ""

    ''' <summary>
    ''' The initializer is a Single literal widened to Double; zero converts exactly, so the field
    ''' starts at exactly 0.
    ''' </summary>
    Dim LastSpotAllSPQSOSFrequency As Double = 0.0F

    ''' <summary>
    ''' Number of calls stacked for DUPE message and Control-shift-D
    ''' </summary>
    Public NumCallsStacked As Integer = 0
    ''' <summary>
    ''' Array for the User selected band buttons
    ''' Matches ButtonTags
    ''' </summary>
    Dim ButtonBands(9) As String, ButtonTags(9) As Single, ButtonModes(4) As String
    Dim ClearBandPanelColorsWithTimerTickValue As Int32 = -1

    ''' <summary>
    ''' Band Panel Delay Color Changes (QTC feature) Control Numbers
    ''' </summary>
    Dim BandPanelColorArray(1) As System.Drawing.Color, IncrBtnColor(1) As Boolean
    ''' <summary>
    ''' Starts True, so this switch begins enabled for every new window.
    ''' </summary>
    Dim SendCTRLFx As Boolean = True
    Dim HoldCWSpeed As Integer = -1

    Private sendingQTCcorrectedcall As Boolean = False


    Public Bordercolor As Color = Color.Red
    Private CmdQSXMode As String = ""

    ''' <summary>
    ''' Path to MorseRunner.EXE
    ''' </summary>
    Dim mrpath As String = SharedCode.FilePathMgr.FolderPathUserSupportFiles & "\morserunner.exe"
    Dim DoNotAdvance As Boolean = False

    ''' <summary>
    ''' When sending QnCQ, the QSO number we are calling QnCQ for.
    ''' </summary>
    ''' <remarks>When not sending QnCQ, this value is 1.</remarks>
    Public CurrentCQCounter As Int32 = 1

    ''' <summary>
    ''' When sending QnCQ, the timestamp (UTCTicks) when to stop sending CQ
    ''' </summary>
    Public MaxCQEndTime As Long = 0

    ''' <summary>
    ''' A private object used only as a lock target, so only code in this class can take the lock,
    ''' and the lock does not depend on any field that might be replaced.
    ''' </summary>
    Private ProcessKeyMapLock As New Object
    Public TTSCallSent As String = ""

    ''' <summary>
    ''' Starts from the shared default value; each new window starts from that default.
    ''' </summary>
    Private NoRadioSerialNumberTimer As Integer = SN_Normal_Time_Value

    ''' <summary>
    ''' Lookups ignore case because the dictionary uses StringComparer.OrdinalIgnoreCase, so "yes"
    ''' finds the "YES" entry. The field is typed Object, so calls such as dict("YES") are
    ''' late-bound and a missing key throws KeyNotFoundException at run time. Keys must stay unique
    ''' ignoring case, because a repeated key in the initializer throws ArgumentException while the
    ''' field initializes, before the constructor's Try blocks can catch it. Several messages are
    ''' split into P1/P2 parts that callers join around other values.
    ''' </summary>
    Public dict As Object = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From
    {
    {"ADDED", " added"},
    {"ADDEDBLACKLIST", " added to blacklisted"},
    {"ADIFIMPORT", "ADIF Import"},
    {"ADIFSTRING", "Enter ADIF string to be processed."},
    {"ALLCONTESTEXPORT", "ALL contacts from all logs will be exported."},
    {"ALREADYXISTS", " already exists. "},
    {"ANOTHERSTASEND", "Another station is already sending"},
    {"ANOTHERSTATIONSEND", "-><-1 Another station is already sending"},
    {"ARFFANTIBOUNCETIME", "Enter ARFF Anti Bounce time in seconds or milliseconds"},
    {"BANDWIDTHNARROW", "Bandwidth set to NARROW"},
    {"BANDWIDTHWIDE", "Bandwidth set to WIDE"},
    {"BKUPMADEP1", "Made backup of current ini with current date & time in filename"},
    {"BKUPMADEP2", "Backup made"},
    {"BLACKLISTOFF", "Blacklisting is OFF. "},
    {"CABRILLOCOUNTYP1","Your Cabrillo log will be generated as a county line log using the following SENT EXCHANGE:"},
    {"CABRILLONOTSUPPORTED ","Cabrillo not supported for this contest."},
    {"CABRILLOROVERP1","Your Cabrillo log will be generated using the Rover Location field from your log." & vbCrLf & vbCrLf &
                        "RST will be added if needed for this contest.  Place a 001 in the correct position if serial number is required for this contest (EXCEPT ARRL SS!).  If" },
    {"CABRILLOSENTP1","Your Cabrillo log will be generated using the following SENT EXCHANGE:"},
    {"CABRILLOSENTP2","RST will be added if needed for this contest.  Place a 001 in the correct position if serial number is required for this contest (EXCEPT ARRL SS!).  If the sent exchange is not correct, use File, Open Log in Database and correct it!"},
    {"CALLHISTFILEMISSING", "The contest specific Call History file is missing: "},
    {"CALLHISTHERE", "Call history UserText appears here when enabled."},
    {"CALLHISTUPATED", "Call History updated with " },
    {"CALLSIGNERR","Operator callsign contains invalid characters" & vbCr & "The invalid characters have been removed."},
    {"CANCEL", "Cancel"},
    {"CANNOTDELETEP1", "Cannot delete old latest.exe ("},
    {"CANNOTDELETEP2", "). Obtain permission to write to your \SupportFiles folder, or download and install manually from the CYRETEC web site"},
    {"CANNOTRENAMEP1", "Cannot rename latest.xxx to latest.exe ("},
    {"CANNOTUSEDBNAME", "You can not open or use this database name!"},
    {"CANTCREATEDUPDB", "Can not create a new database with the same name."},
    {"CANTOPENFNKEYEDITOR", "The program is unable to open the Function Key editor because the operating Mode is not set or the Mode Control is set to Always: RTTY."},
    {"CANTRECOERINTOTHISDB", "You cannot recover into this database.  Choose File/New Database to create one, then create a new contest of the type you would like to recover."},
    {"CHKPARTIALCOMPLETE", "Check Partial File Download & Install Complete" & vbCrLf & vbCrLf & "New File saved in "},
    {"CHKPARTIALFAILED", "Check Partial File Download Failed" & vbCrLf & vbCrLf & "Do you have a working internet connection ?"},
    {"CHOOSETGTDB", "Choose target database"},
    {"CKNEWVERNOTSUPPORTED","Checking for new version not supported with this operating system. Download manually."},
    {"CLEARCONGISETTINGS?", "Are you sure you want to clear all configuration settings and exit the program?"},
    {"CLEARSETTINGS", "Clear Settings"},
    {"CONTACTERRORP1", "This contact cannot be logged because the "},
    {"CONTACTERRORP2", " field contains an error. "},
    {"CONTACTNOTMULT", "This contact cannot be logged because it is not a multiplier." & Chr(13) & "To log non-mults on this computer, uncheck 'Don't work non-mults' in the Network Status window Options tab." & Chr(13) & "Use Ctrl-Alt-Enter to force logging of this QSO."},
    {"CONTACTSEXPOK", "Contacts exported successfully"},
    {"CONTACTSEXPNOK", "Contacts not exported due to error or termination. "},
    {"CONTESTNOEXISTP1", "The contest that you are trying to open does not exist: "},
    {"CONTESTNOEXISTP2", "To create a New contest, use the menu selection """"File, New Log in Database""""."},
    {"CORRECTCATEGORY", "Correct the category using File->Open Log in Database" },
    {"COUNTRYPREFIX","Country Prefix: "},
    {"COUNTYLINEMODEENA", "Approve existing county line counties."},
    {"CPULOADLIMIT", "CPU Load Limit set to "},
    {"CPYALLTODB1", "Export All to Another Database"},
    {"CPYALLTODB2", "Choose whether to export all to the DX Contest or create separate contests."},
    {"CPYCREATECONTESTS", "Creating contests."},
    {"CPYDXFAILED", "No QSOs to copy - Source DB empty or QSOs already exist in the DX or another set of contests."},
    {"CPYANOTHERDBFAILED", "Copy to another database failed.  This is usually caused by trying to copy to a database that already has the same QSOs." & vbCrLf & vbCrLf & "The error message returned was: "},
    {"CPYINSERTFAIL", "INSERT problem with record: "},
    {"CPYOPFAILED", "Copy operation failed!"},
    {"CPYWORKING","Working..."},
    {"CPYALLEXIST", "Copy All Contests to an Existing Database"},
    {"CQREPEATOFF", "CQ Repeat is off"},
    {"CQREPEATON", "CQ Repeat is on"},
    {"CREATDBERR", "Create New Database Error"},
    {"CREATENEWDB", "Create New Database" },
    {"CTRLFMACOFF", "CTRLFx Macro is off"},
    {"CTRLFMACON", "CTRLFx Macro is on"},
    {"CTYFILEDNLOADERR", "Country File Download Failed" & vbCrLf & vbCrLf & "Do you have a working internet connection ?"},
    {"CTYFILEERROR", "Country File Download Error"},
    {"CTYFILEINSTALLED","Country File Download & Install Complete"},
    {"CTYPREFIXP2", " does not exist. If it is a new country, it must be added manually to wl_cty.dat and imported."},
    {"CURSESSBEGANATP1", "Current session began at "},
    {"CUTNUMOFF", "Cut Numbers is OFF"},
    {"CUTNUMON", "Cut Numbers is ON"},
    {"CWREADERONLYCWMODE", "CW Readers can only be loaded when in CW mode"},
    {"CWSENDERRP2", "Error Sending CW"},
    {"CWSENRERRP1", "Error sending CW.  Check port selection in the Configuration dialog."},
    {"DBCONVERTFAILED", "Database Conversion failed"},
    {"DBFOR", "This database is for: "},
    {"DBNAMEIS", "Your new database name is "},
    {"DBNOEXISTP1", "The database that you are trying to open does not exist: "},
    {"DBNOEXISTP2", "To create a New database, use the menu selection """"File, New Database""""."},
    {"DEFRAGDONE", "Defrag done."},
    {"DIGIINTNOTCONFIGURED","Digital Interface needs to be configured"},
    {"DIGIMODEONLY", "The selected contest or the User selectable contest 'Mode Category' designated this as a Digital Mode only contest!" & vbCrLf & "Switching to SSB or CW has been disabled with the current program configuration."},
    {"DISABLEAUTOCALLSIGNLOOKUP", "Disabling 'External Callsign Lookup' as you are participating in a non-assisted category. If this is incorrect, update the current contest and go to 'Config/Configurer.../Broadcast Data' to re-enable it."},
    {"DUALRXDISABLED", "Dual Rx always on disabled"},
    {"DUALRXENABLED", "Dual Rx always on enabled"},
    {"DUELCQ", "Dueling CQ Time"},
    {"DUELCQOFF", "Dueling CQ off"},
    {"DUELCQON", "Dueling CQ on"},
    {"DUELCQTIME", "Enter Dueling CQ delay time in seconds or milliseconds"},
    {"DVKRECENDED", "DVK Recording Ended"},
    {"ENTERCALLRCVSTA", "Enter callsign of receiving station"},
    {"ENTERCOMPNAME", "Enter the MultiUser computer name for the export."},
    {"ENTERCQREPTIME", "Enter CQ repeat time in seconds or milliseconds for mode"},
    {"ENTERCTYPREFIX", "Enter country prefix for "},
    {"ENTERDATETIME", "Enter the starting date & time for the export. The default timestamp is the last time you exported or 1900-01-01."},
    {"ENTERNEWDBNAME", "Please enter the name for your new database (no directory, no file extension):" },
    {"ENTEROPERCALL", "Enter Operator Call (Min 3 characters, no spaces, only numbers and letters)"},
    {"ENTERPASSFREQ", "Enter your pass frequency, or 0 to reset:"},
    {"ENTERWAECONFSTRING","Enter WAE Confirmation string or .WAV file"},
    {"ENTRYERROR", "Entry Error"},
    {"ERRORPLAYINGWAV", "Error playing wavefile."},
    {"ESCQWIKEDIT", "Press Esc to escape Quick Edit"},
    {"ESMOFF", "ESM is OFF."},
    {"ESMON", "ESM is ON."},
    {"EXITQUESTION", "Do you want to exit?"},
    {"EXITREALLYQUESTION", "Do you really want to exit?"},
    {"EXPABOTEDNOSB", "Export contest aborted because the database does not exist." & vbCr & vbCr & " Can not find: "},
    {"EXPCOMPNAME", "Export by Computer Name"},
    {"EXPORTCONTACTSFOR", "Do you want to Export contacts for "},
    {"EXPORTCONTACTSFORALL", "Do you want to Export contacts for all contests to the DX contest in "},
    {"EXPORTERORP1", "Error exporting data"},
    {"EXPORTERROR", "Export Error"},
    {"FREQ0","The frequency is 0.  The radio may not be connected."},
    {"FREQOUTOFBANDP1","The frequency "},
    {"FREQOUTOFBANDP2"," is out of band.  The radio may not be connected."},
    {"GOALSMISSING", "The contest specific Goals file is missing: "},
    {"GRAYINENOTINSTALLED","Gray Line program is not installed"},
    {"HASCONTATSIMPORTANYWAY", "This contest already has contacts, do you want to import anyway?"},
    {"HDINHEREWHENENA", "Heading appears here when enabled."},
    {"HOURSTORESYNC", "Enter number of hours to resync"},
    {"IGNOREDNOTROVER", "Ignored, contest category is not Rover."},
    {"IMPORTCALLHIST","Large call history file imports can take several minutes." & vbCrLf & vbCrLf & "Should the associated Call History file be imported now?"},
    {"INPUTPKTPROCCPU", "Input Packet Processing CPU Load Limit (enter 1.005 to 1.1)"},
    {"INSTALLERNORUN", "Windows refuses to run the installer. Do you have rights to install programs?"},
    {"INSTALLERRP1", "A mistake was made installing CYRETEC Logger+."},
    {"INSTALLERRP2", "You must choose a new database name after pressing OK"},
    {"INSTALLERRP3", "Can not use Do_Not_Use_Or_Erase.s3db"},
    {"INVALIDCALLSIGN", "You need to enter a valid callsign in the callsign textbox"},
    {"INVALIDDIR", "Invalid Directory"},
    {"INVALIDPATH", "Invalid path. Databases must be in: "},
    {"INVALIDQSOERROR", "The program detected the above error.  It should be fixed before submitting your log or it may be rejected by the contest sponsors. The error message above will appear in the contact comment. Use View/Notes in the entry window to find them." & vbCrLf & vbCrLf & "Force logging of contact anyway?"},
    {"INVALIDRECORDFNAME", "Invalid recording filename, abort"},
    {"INVALIDTIME", "Invalid time: "},
    {"INVALIDWEBVERSION","The latest version information posted on the CYRETEC website appears to be invalid (missing or malformed version number). Please notify CYRETEC Support so the website update can be corrected."},
    {"INVNUMBER", "Invalid Number!"},
    {"INVSENEXCHP1","Invalid Sent Exchange value: '"},
    {"INVSENEXCHP2","'.  Use File, Open Log in Database to correct."},
    {"INVSENEXCHP3","'.  Use File, Open Log in Database to correct. Format must be 'B 68 NM'"},
    {"ISMULT", "Is Mult Station"},
    {"ISRUN2", "Is Run 2 Station"},
    {"LOADPDFIN", "You must load n1mmplus.pdf in "},
    {"LOGMULT", "Logging contacts as Mult"},
    {"LOGRUN", "Logging contacts as Run"},
    {"MAJORVERCHANGE", "Major Version change. You must upgrade manually"},
    {"MASTERSCPMISSING", "The contest specific Master.scp file is missing: "},
    {"MAXQTC", "Already exchanged Max QTC amount!"},
    {"MAXREPEATCQ", "Maximum number of minutes of consecutive repeat or dueling CQs (0 = unlimited)"},
    {"MINSO2RSWPLEADTIME", "Enter Minimum SO2R Radio Swap Transmit Lead Time in Milliseconds"},
    {"MINSO2RSWPTAILTIME", "Enter Minimum SO2R Radio Swap Transmit Tail Time in Milliseconds"},
    {"MINUTES", " minutes." },
    {"MORESERUNNERENABLED", "MorseRunner Mode Enabled"},
    {"MORESERUNNNOTENABLED", "MorseRunner is running, but MorseRunner Mode has not been enabled."},
    {"MORSERUNHDR", "Have you forgotten to enable MorseRunner Mode in Configurer->Other ?"},
    {"MULTI2NCM", "To have MULTI-TWO transmitter number recorded correctly, you must be in Networked-computer mode. Be sure to set your station number (Alt-Ctl-M) for Cabrillo." },
    {"MULTNOCQ", "Do not work non-mults is enabled, CQ not allowed"},
    {"N1MMRESTART", "CYRETEC Logger+ must be restarted. Press OK and then restart CYRETEC Logger+"},
    {"MELVILORNOTINSTALLED", "The CYRETEC Rotor program is not installed"},
    {"NEVERSEEAGN", "Never see this again"},
    {"NEWCALLHISTP1", "A new call history file for: "},
    {"NEWLOGINDB", "New Log in Database: "},
    {"NEWVERP1", "A new version: "},
    {"NEWVERP2", " is available. Would you like to install it now?"},
    {"NEWVERSIONP1", "A new version: "},
    {"NO", "No"},
    {"NO2KEYBOARDS", "You cannot use two keyboards with CYRETEC+ due to a security issue with your anti-malware software or you are running Windows XP"},
    {"NO2RADIOSAMEBAND", "Can Not set both radios to the same band!"},
    {"NOCANUSEDB", "You can not create a new contest log in the Do_Not_Use_Or_Erase database !"},
    {"NOCONTACTSEXP", "No contacts were exported."},
    {"NOCWPORT", "No CW port defined"},
    {"NOCWPORT2", "Unable to send this CW because there is no CW port set in Config:"},
    {"NODIGIMODES", "The selected contest or the User selectable contest 'Mode Category' does not include Digital Modes!" & vbCrLf & "Switching to digital mode has been disabled with the current program configuration."},
    {"NODISABLENCM", "Networked-computer mode should not be disabled during a contest." & Chr(13) & "Contacts made while in single-user mode may be deleted" & vbCr & "during a Networked-computer sync." & vbCr & vbCr & "To disable a non-working computer," & " right click its 'cue-ball'"},
    {"NODXCONTEST", "No DX Contest in Taget Database!"},
    {"NOINTERNET", "No internet connection detected"},
    {"NOQTC", "No QTC to Send!"},
    {"NOQTCSAMECONT", "Can't TX/RX QTC with same Continent"},
    {"NOROVERCHANGECAT", "Not Rover Mode, Change Contest Category."},
    {"NORSTP1","Your sent exchange: '"},
    {"NORSTP2","' contains 59 or 5N." & vbCrLf & vbCrLf & "If this is the RST, use File, Open Log in Database and remove the RST from the 'Sent Exchange' box."},
    {"NOSHHIFTSP", "Radio will not automatically shift to S&P mode"},
    {"NOSHIFTRUNCQ", "Radio will not automatically shift to Run mode on CQ Frequency"},
    {"NOTIMPLEMENTED", "Not yet implemented"},
    {"NUMCHARSSEND", "Number of characters entered after the last prefix number character before sending starts, or zero to disable"},
    {"NUMHRSTORESCORE", "Enter number of hours to rescore"},
    {"NUMQTCCOLOR", "Number of QTC to be used to set color to the callsign in the Band Map, from 1 to 10"},
    {"ONECONTESTEXPORT", "ONLY contacts from this log will be exported."},
    {"OPERCHANGE", "Operator Change"},
    {"OPERUNCHANGED", "Operator callsign is blank." & Chr(13) & "Operator callsign is unchanged."},
    {"OPNLOGINDB", "Open Log in Database: "},
    {"OPNEXISTDB", "Open Existing Database"},
    {"PASSFREQ", "Pass Frequency = "},
    {"QSOBONUS", "QSO Party Bonus Stations for the "},
    {"QTCNONEYU", "Can only exchange QTC with non EU stations!"},
    {"QTCONLYEU", "Can only exchange QTC with EU stations!"},
    {"RADIOMODENOTSET", "The radio mode is not set. The radio may not be connected."},
    {"RCVVFOBNOTREC", "Receiving on VFO B not recommended with SO2R"} ,
    {"REALYERASELOG", "Do you really want to erase this log ?"},
    {"RECDVK1", "Recording DVK message "},
    {"RECORDINGSTARTED", "Recording Started: "},
    {"RECORDSAVED", "Recording saved in "},
    {"RECOVERMTDB","Recovery must be made into an empty database. Choose File/New Database to create one, then create a new contest of the type you would like to recover."},
    {"REPTTIME", "Repeat time"},
    {"RESCORE1","It's good to rescore the contest before exporting the log." & vbCrLf & vbCrLf & "Would you like to rescore it?"},
    {"RESCORE2", "Rescoring information"},
    {"RESYNC", "Resync"},
    {"RESYNCENTER", "Enter start of 48 hour period for resync process"},
    {"RESYNCPERIOD", "Resync period: "},
    {"REVCWSEL","Reverse CW Selected"},
    {"RTCLICKEDIT", "Right-Click to edit"},
    {"RTSCOREREPNOTINSTALLED", "Realtime score reporting program is not installed"},
    {"RUNNINGLATESTVER", "You are running the latest version!"},
    {"RUSUREALIDCATEGORY", "Are you sure this a valid category for this contest and this is the category you intended to enter ?"},
    {"SECONDIGINOTCONFIGURED", "Second Digital Interface needs to be configured"},
    {"SEND", "Send "},
    {"SENDSTOREDEXCH","Sending stored exchange:  "},
    {"SENTEXCHPREC", "Sent Exchange Precedence "},
    {"SENTEXCHPRECP2"," is inconsistent with Operator Category, Power Category, or Assisted Category. Use File, Open Log in Database to correct. Do you want to continue to generate Cabrillo ?"},
    {"SENTEXCHWILLB", "Sent Exchange will be: "},
    {"SEPARATE", "Separate"},
    {"SESSDURATION", ". Session duration = "},
    {"SESSIONBEGAN", "This session began at "},
    {"SESSIONDUR", ". Session duration = "},
    {"SESSPARAMSNOTSET", "Sessions parameters are Not set !!!"},
    {"SETPASSFREQALTZ", "Set Pass Frequency (Alt+Z)!" },
    {"SHHIFTSP", "Radio will automatically shift to S&P mode"},
    {"SHIFTRUNCQ", "Radio will automatically shift to Run mode on CQ Frequency"},
    {"SO2RAUTO", "SO2R Mode = Auto"},
    {"SO2RAUTO1", "SO2R Mode = One-Rig Auto"},
    {"SO2RMAN", "SO2R Mode = Manual"},
    {"SPLITFREQP1", "Enter split frequency or" & vbCrLf & "offset from "},
    {"SPLITGREQP2","000 kHz or" & vbCrLf & " offset from current frequency as +offset or -offset." & vbCrLf & "No input, Enter or OK click clears split."},
    {"STDCWSEL","Standard CW Selected"},
    {"STEREOTOGOFF", "STEREO Toggle is OFF"},
    {"STEREOTOGON", "STEREO Toggle is ON"},
    {"TGTDBCANTBEOPENDB","The target database can not be the current open database."},
    {"TRACINGAPPRESTART","The tracing changes were saved but require an application restart." },
    {"UNLOGGEDP1","You have an unlogged contact ("},
    {"UNLOGGEDP2",")." &  " Do want to log it before exiting " },
    {"UPDCALLHIST", "Updating Call History...."},
    {"URCATEGORY", "Your category is "},
    {"USERCONFIGERR", "User Config Error!"},
    {"USERSELERR", "User Selection Error"},
    {"VALUETOOHIGH", "Value Is too high (> 2400) - " },
    {"VALUETOOHIGH2", "Value Is too high (> 2400) Or < 10 - " },
    {"WAITSENDINGSTOP","Waiting for sending to stop!"},
    {"WASNOTLOGGED", " was NOT logged!"},
    {"WKANY", "Work any station." },
    {"WKMULTSONLY", "Work only mults"},
    {"WRONGPARAM", "Wrong parameter (missing /) - "},
    {"WRONGPARAMCONTESTSTART", "Wrong parameter for contest start time - "},
    {"WRONGPARAMSESSDUR", "Wrong parameter for session duration - "},
    {"WSJTONLY1", "Only one instance of WSJT-X Messages List can be open at a time." },
    {"XMITDIGSUBP1", "You are attempting to transmit in a digital sub-band, but there is no Digital Interface window open."},
    {"XMITDIGSUBP2", "If you are not operating a digital mode, then change your mode control or digital sub-band frequency range."},
    {"YES", "Yes"}
}

    ''' <summary>
    ''' Construction runs in two guarded stages. If the first stage fails, the application ends,
    ''' because without designer controls the form cannot work. If the second stage fails, the error
    ''' is reported and construction goes on, so the window still opens, though it may lack the
    ''' once-only initialization or some exchange labels.
    ''' </summary>
    Public Sub New()
        Try
            ' Names only a thread that has no name yet, so a name set elsewhere is kept. The label
            ' goes on whichever thread runs this constructor.
            If String.IsNullOrWhiteSpace(Thread.CurrentThread.Name) Then
                Thread.CurrentThread.Name = "Main UI Thread"
            End If
            ' Takes the directory part of the running executable's full path, so later file
            ' lookups are relative to the install folder and not to the current working directory.
            SharedCode.AppPath = New System.IO.FileInfo(Application.ExecutablePath).DirectoryName
            InitializeComponent()
            ' Mono can't shrink a control's X window to nothing: the window, sized to its rows, leaves the
            ' run box no height, and the size Mono reports back re-anchors it, so it grew over the keys.
            If Type.GetType("Mono.Runtime") IsNot Nothing Then RunBox.Anchor = AnchorStyles.Top Or AnchorStyles.Left
        Catch ex As Exception
            ' Shows the full exception text, stack trace included, then End stops the whole
            ' process at once, without further form events.
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly)
            End
        End Try
        ' Errors from here on go through the shared error handler and do not stop the application.
        Try
            ' With no station loaded yet, the About window is shown first, and DoEvents pumps
            ' pending messages so it can paint before the slower initialization below holds the UI
            ' thread.
            If AlleRelCommon.Station Is Nothing Then
                SharedCode.ShowAWindow(Of About)(Nothing, True)
                Application.DoEvents()
            End If
            Dim labelIndex As Short
            ' The shared lock and flag make user-file and singleton setup run once per process,
            ' even when several entry windows are constructed. The flag is set inside the lock, so
            ' a second window waits and then skips the block.
            SyncLock AlleRelCommon.GlobalEntryWindowStartUpSyncObject
                If AlleRelCommon.FirstEntryWindowInit = False Then
                    ' User files are initialized before the singletons, and the singletons only
                    ' when they are not already flagged as initialized, so no setup runs twice.
                    UserFileInitializationManager.InitializeAllUserFiles()
                    If Not AlleRelCommon.SingletonsInitialized Then
                        InitializeSingletonClasses()
                    End If
                    ' Set only after both steps finish without an exception. If one throws, the
                    ' flag stays False and the next entry window tries again.
                    AlleRelCommon.FirstEntryWindowInit = True
                End If
            End SyncLock
            ' The loop below runs from 0 to maxLabelIndex inclusive, so with 10 it creates 11
            ' labels, indexes 0 through 10.
            Dim maxLabelIndex As Integer = 10
            ' Takes the CW port value now, before the label collection exists, so it is set even
            ' if label creation later fails.
            CWIFInt = CW.CWPort
            ' The collection is given this form as its owner, and it is replaced on every
            ' construction, so each window has its own labels.
            Exchlabelcoll = New LabelCollection(Me)
            For labelIndex = 0 To maxLabelIndex
                ' Each label is read back by labelIndex right after AddNewBox, which depends on
                ' every call adding exactly one label at the end of the collection.
                Exchlabelcoll.AddNewBox()
                ' Labels start hidden and are added to DXLOGFrame one by one, so the frame holds
                ' all 11 even though none show until code elsewhere makes them visible.
                Exchlabelcoll(labelIndex).Visible = False
                DXLOGFrame.Controls.Add(Exchlabelcoll(labelIndex))
            Next
            ' Set after the labels, so if label creation throws, the menu keeps its default
            ' renderer.
            MainMenu1.Renderer = New SharedCode.MyRenderer()
        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' A public wrapper for Focus. The Boolean that Focus returns is discarded, so callers cannot
    ''' tell whether the form actually took focus.
    ''' </summary>
    Public Sub SetFocus()
        Me.Focus()
    End Sub

    ''' <summary>
    ''' Runs each time the form becomes active. Forms are brought forward first, so the focus call
    ''' that follows is not undone by that reordering.
    ''' </summary>
    Private Sub EntryWindow_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        AlleRelCommon.BringAllFormsToTheFront(Me)
        ' VB's And evaluates all three tests with no short-circuit, so Station and CurrentContest
        ' must be non-null even when the QTC window is closed. Focus moves only when the mode is
        ' exactly "RTTY", QTCMode is exactly "RQTC", and the QTC window exists.
        If AlleRelCommon.Station.CurrentContest.Mode = "RTTY" And AlleRelCommon.QTCMode = "RQTC" And DigitalMMTYIo.QTCWindow1 IsNot Nothing Then
            DigitalMMTYIo.QTCWindow1.Focus()
        End If
        ' Runs on every activation, whether or not focus moved to the QTC window above.
        Highlightcall()
    End Sub

End Class

End Namespace
