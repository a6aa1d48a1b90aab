' Edits contest definition files stored in the Windows INI layout, showing one setting at a time
' beside a tree of setting names. Selecting a tree node makes EnableControls pick a text box,
' numeric box or combo box from UDCControls, fill it from UDCValues and show the matching text
' from HelpDict. Leaving an editor writes its text back into UDCValues. Opening a file blanks
' UDCValues and refills it through GetPrivateProfileString, and saving walks UDCValues and writes
' every key through WritePrivateProfileString under an Author, File or Contest section. UDCValues
' is the shared state, keyed by the tree node's Name, and LoadDefaults seeds it from UDCDefaults
' on load and on close.
Namespace AlleRel.Net
''' <summary>
''' Every dictionary in this class is built with StringComparer.OrdinalIgnoreCase, so a node named
''' "callsign" and the key "Callsign" reach the same entry. The Select Case blocks below do not use
''' that comparer.
''' </summary>
Public Class UDCEditor

    ''' <summary>
    ''' Reads one value from the named section and key of an INI file into the StringBuilder,
    ''' copying at most nSize characters including the terminating null, and returns the count
    ''' copied. lpDefault, always an empty string in this class, is copied instead when the key or
    ''' the file is absent. Auto lets the runtime choose the Unicode or ANSI entry point.
    ''' </summary>
    Private Declare Auto Function GetPrivateProfileString Lib "kernel32" (ByVal lpAppName As String, _
        ByVal lpKeyName As String, _
        ByVal lpDefault As String, _
        ByVal lpReturnedString As System.Text.StringBuilder, _
        ByVal nSize As Integer, _
        ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Writes Key=Value into the named section of an INI file, creating the file, section or key as
    ''' needed and replacing an existing value, and returns nonzero on success. An empty lpString,
    ''' which the save loop passes for blank settings, still writes the key with nothing after the
    ''' equals sign.
    ''' </summary>
    Private Declare Auto Function WritePrivateProfileString Lib "kernel32" (ByVal lpSectionName As String, _
       ByVal lpKeyName As String, _
       ByVal lpString As String, _
       ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Message texts looked up through Msg. The field is declared without an As clause, so it is
    ''' typed Object and every index on it is late bound. GetMsgDict converts it back to a
    ''' dictionary on return.
    ''' </summary>
    Public dict = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"NUMERICENTRY", "Entry must be numeric"},
        {"SELECTUDC", "Please select a UDC file"}
    }

    ''' <summary>
    ''' Starting values for a new, unopened definition, copied into UDCValues by LoadDefaults. These
    ''' keys cover only part of UDCControls: keys such as QsoErrorString, SpecialInstructions and
    ''' MultipleSessions have no entry here, so they start blank. Values are stored exactly as the
    ''' editor shows them, including the trailing asterisk in "CW*".
    ''' </summary>
    Private UDCDefaults = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"Revision", "1.0.0"},
        {"LastUpdate", "12/30/09"},
        {"Mode", "CW*"},
        {"DupeType", "2"},
        {"Multiplier1Name", "N/A"},
        {"Multiplier2Name", "N/A"},
        {"Multiplier3Name", "N/A"},
        {"MultSqlString", "N/A"},
        {"MultSqlString2", "N/A"},
        {"MultSqlString3", "N/A"},
        {"Period", "2"},
        {"PointsPerContact", "1"},
        {"PointsMultAtTimeLocal", "0000, 2359, 2*"},
        {"PointsMultAtTimeGMT", "0000, 2359, 2*"},
        {"PointsMultByBand", "N/A"},
        {"PointsMultByMode", "CW, 3, USB, 2, LSB, 2"},
        {"PointsMultByContinent", "MyContinent, 1, OtherContinent, 2"},
        {"PointsMultByCountry", "SV5, 3, SV9, 3"},
        {"PointsMultByCategory", "QRP, 2"},
        {"ShowMyCountryStations", "True"},
        {"ShowWarcBands", "False"},
        {"ZoneType", "CQ"},
        {"MultWindowType", "Section"},
        {"CQZoneMultContest", "False"},
        {"NumMults", "1"},
        {"BonusPoints", "QQ1AA, 20, QQ1BB, 20, AF, 10, EU, 5, DL, 25, /M, 4, /P, 2, /QRP, 5, /QRPP, 10, IsComment, 6, IsMult1(2 or 3), 10"},
        {"BonusPoints2", "(+)5, BonusPoints.txt"},
        {"DoNotCountMeAsMult", "False"},
        {"DoNotCountMeAsMult2", "False"},
        {"DoNotCountMeAsMult3", "False"},
        {"CountMultOnlyFor", ""},
        {"CountMultOnlyFor2", ""},
        {"CountMultOnlyFor3", ""},
        {"DoNotCountMultOnlyFor", ""},
        {"DoNotCountMultOnlyFor2", ""},
        {"DoNotCountMultOnlyFor3", ""},
        {"CountMultOnlyForSec", ""},
        {"CountMultOnlyForSec2", ""},
        {"CountMultOnlyForSec3", ""},
        {"MultiplierBands", "2"},
        {"FrameText", "SntRpt  SntNR   RcvRpt   NR"},
        {"EntryWindowInfo", "SNTText, 500, SntNrText, 700, RCVText, 500, Exchange1Text, 500"},
        {"LogInfo", "SentReport, 500, SentNR, 500, ReceiveReport, 500, NR, 500, Points, 500"},
        {"DefaultContestExchange", "001"},
        {"IsWorkable", "ExceptMyCountry"},
        {"DupeSqlString", "0"},
        {"StartOfContest", "1, 0"},
        {"EndOfContest", "2, 24"},
        {"IsMultPer", "2"},
        {"IsMult1Per", "0"},
        {"IsMult2Per", "0"},
        {"IsMult3Per", "0"},
        {"MinimumOffTime", "30"},
        {"UsesWAECountries", "False"},
        {"SetSentTimeForContact", "False"},
        {"CabrilloFormat", "99"},
        {"CabrilloString", "SNT, 4, SentNr, 4, CallSign, 13, RCV, 4, RcvNr, 4, Comment, 40"},
        {"GenericPrintString", "SNT, 4, SentNr, 0, CallSign, 15, RCV, 4, RcvNr, 0, Comment, 12"},
        {"GenericPrintStringHeader", "Date     Time        Freq   Mode MyCall       RST  Snt  Call            RST  Rcvd    Comment"},
        {"QsoNumbersByBand", "0"},
        {"DigitalModeSqlString", "False"},
        {"ResetMultsEverySession", "0"},
        {"ResetSNEverySession", "0"},
        {"CabrilloVersion", "2.0"},
        {"MultMult", "1"},
        {"MultMult2", "1"},
        {"MultMult3", "1"},
        {"SingleOpCountableBandChange", "False"},
        {"MultiOpCountableBandChange", "False"},
        {"CountBandOrModeChange", "False"},
        {"SOBandChangeCountMax", "0"},
        {"MOBandChangeCountMax", "0"},
        {"CountBandChangesPerContest", "False"},
        {"CountBandChangesPerPeriod", "False"},
        {"SOBandChangeTimerDuration", "0"},
        {"MOBandChangeTimerDuration", "0"},
        {"UsesLASTEXCHmacro", "False"},
        {"DupeQSOMinutesAgo", "AllowableTime"},
        {"PowerMult", ""},
        {"ScoreSummaryMultNames", "Sec"},
        {"SelfSpotAllowed", "False"}
    }

    ''' <summary>
    ''' Help text for each setting, shown in lblHelpText by EnableControls and exposed through
    ''' GetHelpDict. A key with no entry here, such as SelfSpotAllowed, gives an empty help label
    ''' because MsgH returns "" on a failed lookup. Multi-line entries are multi-line string
    ''' literals, so their embedded tabs and line breaks reach the label as written.
    ''' </summary>
    Private HelpDict = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"AuthorName", "Put your name here. Users should know who would be able to help them with this contest file."},
        {"Callsign", "Enter your callsign."},
        {"Email", "Enter your Email address."},
        {"Revision", "It is recommended to increment it every time you change .udc file."},
        {"LastUpdate", "Will be automatically filled with current date if you create new file (using Save File As...) or edit current file."},
        {"Description", "Short description of the contest type (one line)."},
        {"Name", "Free to choose (10 characters max), capital letters only (if not it will be changed to all capital), no spaces allowed	Example: ARRLDXCW
   This name will show up in the contest selection window and new folder with this name will be created if recording is enabled.

	   NB RTTY contests need RTTY in the name!
	   NB VHF contests need VHF in the beginning of the name!"},
        {"DisplayName", "Free to choose, spaces allowed (50 characters max)	Example: ARRL DX CW"},
        {"CabrilloName", "Free to choose, no spaces allowed, (15 characters max). Example: ARRL-DX-CW
   This name will be used in the Cabrillo file."},
        {"Mode", "Valid modes are:  CW*  SSB  BOTH  RTTY  DIGITAL  (use BOTH if all modes)"},
        {"DupeType", "DupeType: (this is valid for qso's not for multipliers!)
	   Dupe types define what combination of band, mode and callsign constitute a duplicate entry.
	   1 = All bands			Stations may be worked only once on all bands
	   2 = each band (common)		Stations may be worked once on every band (mode independent)
	   3 = Each band & Mode		Stations may be worked once on every band and every mode (mode dependent!)
	   4 = no check			Stations may be worked multiple times per band/mode etc (NCJ sprint)

	   Also used in MultByBand window to show modes (when 2 or 3) in section window."},
        {"Multiplier1Name", "	   Name			Comment
	   CountryPrefix	Each country is a multiplier Example: DL, PA etc (uses WL_CTY.DAT)
	   WPXPrefix		Each Prefix is a multiplier
	   Sect			Each Section is a multiplier (Need a *.sec file loaded with button 'Import Section File' in the Contest Selection window. The MultWindowType below should match the name of .sec file and Type value in the first line of that file).
			The length of .sec file name and MultWindowType parameter should not be more than 9 characters.
	   ZN  			Each CQ Zone is a multiplier (max. 40)
	   MiscText          	Each misc. text is a multiplier
	   Continent		Each continent is a multiplier
	   GridSquare		Each GridSquare is a multiplier
	   Field		First 2 characters of grid is a multiplier
	   Comment		Each Comment is a multiplier
	   N/A*			There is NO multiplier (mostly only IsMultiplier2 and/or IsMultiplier3)
"},
        {"Multiplier2Name", "	   Name			Comment
	   CountryPrefix	Each country is a multiplier Example: DL, PA etc (uses WL_CTY.DAT)
	   WPXPrefix		Each Prefix is a multiplier
	   Sect			Each Section is a multiplier (Need a *.sec file loaded with button 'Import Section File' in the Contest Selection window. The MultWindowType below should match the name of .sec file and Type value in the first line of that file).
			The length of .sec file name and MultWindowType parameter should not be more than 9 characters.
	   ZN  			Each CQ Zone is a multiplier (max. 40)
	   MiscText          	Each misc. text is a multiplier
	   Continent		Each continent is a multiplier
	   GridSquare		Each GridSquare is a multiplier
	   Comment		Each Comment is a multiplier
	   N/A*			There is NO multiplier (mostly only IsMultiplier2 and/or IsMultiplier3)
"},
        {"Multiplier3Name", "	   Name			Comment
	   CountryPrefix	Each country is a multiplier Example: DL, PA etc (uses WL_CTY.DAT)
	   WPXPrefix		Each Prefix is a multiplier
	   Sect			Each Section is a multiplier (Need a *.sec file loaded with button 'Import Section File' in the Contest Selection window. The MultWindowType below should match the name of .sec file and Type value in the first line of that file).
			The length of .sec file name and MultWindowType parameter should not be more than 9 characters.
	   ZN  			Each CQ Zone is a multiplier (max. 40)
	   MiscText          	Each misc. text is a multiplier
	   Continent		Each continent is a multiplier
	   GridSquare		Each GridSquare is a multiplier
	   Comment		Each Comment is a multiplier
	   N/A*			There is NO multiplier (mostly only IsMultiplier2 and/or IsMultiplier3)
"},
        {"MultSqlString", "    CountryPrefix, Section, WPXprefix or N/A, i.e. no multipliers
   1. MultSqlString = CountryPrefix    (new country will be counted as multiplier). EU_Country, AS_Country, NA_Country, SA_Country, AF_Country are allowed to limit multipliers to one continent
   2. MultSqlString = Section    (new section will be counted as multiplier)
   3. MultSqlString = WPXPrefix    (new WPXPrefix will be counted as multiplier)
   4. MultSqlString = N/A*   (no multipliers)
   5. MultSqlString = Grid    (new 4 char. GridSquare will be counted as multiplier)
   5. MultSqlString = Field    (new 2 char. GridSquare will be counted as multiplier)
   6. MultSqlString = CallSign    (new CallSign will be counted as multiplier). NOTE - uses MiscText to store callsign
   7. MultSqlString = SGrid    (new 6 char. GridSquare will be counted as multiplier)
   8. MultSqlString = FirstQSO    (first QSO on every band (mode) will be counted as multiplier)
   9. MultSqlString = CAllHist    (count callsigns in CallHistory file as multiplier), make sure to import proper Call History file and turn Call History Lookup on.
   10. MultSqlString = Misc    (new value in MiscText will be counted as multiplier)
   11. MultSqlString = Exchange    (new value in Exchange will be counted as multiplier)
   12. MultSqlString = CQZONE    (new CQ Zone will be counted as multiplier)
   13. MultSqlString = IARUZONE    (new IARU Zone will be counted as multiplier). MiscText should be used to enter and keep IARU Zone for every QSO.
   14. MultSqlString = 2LPREFIX    (new 2-letter prefix will be counted as multiplier). MiscText will be used to keep 2-letter prefix for every QSO. Only works with some prefixes in CountMultOnlyFor.
   15. MultSqlString = LASTLETTER    (new last callsign letter will be counted as multiplier). MiscText will be used to keep last callsign letter for every QSO.
"},
        {"MultSqlString2", "    CountryPrefix, Section, WPXprefix or N/A, i.e. no multipliers
   1. MultSqlString = CountryPrefix    (new country will be counted as multiplier). EU_Country, AS_Country, NA_Country, SA_Country, AF_Country are allowed to limit multipliers to one continent
   2. MultSqlString = Section    (new section will be counted as multiplier)
   3. MultSqlString = WPXPrefix    (new WPXPrefix will be counted as multiplier)
   4. MultSqlString = N/A*   (no multipliers)
   5. MultSqlString = Grid    (new 4 char. GridSquare will be counted as multiplier)
   5. MultSqlString = FIELD    (new 2 char. GridSquare will be counted as multiplier)
   6. MultSqlString = CallSign    (new CallSign will be counted as multiplier). NOTE - uses MiscText to store callsign
   7. MultSqlString = SGrid    (new 6 char. GridSquare will be counted as multiplier)
   8. MultSqlString = FirstQSO    (first QSO on every band (mode) will be counted as multiplier)
   9. MultSqlString = CAllHist    (count callsigns in CallHistory file as multiplier), make sure to import proper Call History file and turn Call History Lookup on.
   10. MultSqlString = Misc    (new value in MiscText will be counted as multiplier)
   11. MultSqlString = Exchange    (new value in Exchange will be counted as multiplier)
   12. MultSqlString = CQZONE    (new CQ Zone will be counted as multiplier)
   13. MultSqlString = IARUZONE    (new IARU Zone will be counted as multiplier). MiscText should be used to enter and keep IARU Zone for every QSO.
   14. MultSqlString = 2LPREFIX    (new 2-letter prefix will be counted as multiplier). MiscText will be used to keep 2-letter prefix for every QSO. Only works with some prefixes in CountMultOnlyFor.
   15. MultSqlString = LASTLETTER    (new last callsign letter will be counted as multiplier). MiscText will be used to keep last callsign letter for every QSO.
"},
        {"MultSqlString3", "    CountryPrefix, Section, WPXprefix or N/A, i.e. no multipliers
   1. MultSqlString = CountryPrefix    (new country will be counted as multiplier). EU_Country, AS_Country, NA_Country, SA_Country, AF_Country are allowed to limit multipliers to one continent
   2. MultSqlString = Section    (new section will be counted as multiplier)
   3. MultSqlString = WPXPrefix    (new WPXPrefix will be counted as multiplier)
   4. MultSqlString = N/A*   (no multipliers)
   5. MultSqlString = Grid    (new 4 char. GridSquare will be counted as multiplier)
   5. MultSqlString = FIELD    (new 2 char. GridSquare will be counted as multiplier)
   6. MultSqlString = CallSign    (new CallSign will be counted as multiplier). NOTE - uses MiscText to store callsign
   7. MultSqlString = SGrid    (new 6 char. GridSquare will be counted as multiplier)
   8. MultSqlString = FirstQSO    (first QSO on every band (mode) will be counted as multiplier)
   9. MultSqlString = CAllHist    (count callsigns in CallHistory file as multiplier), make sure to import proper Call History file and turn Call History Lookup on.
   10. MultSqlString = Misc    (new value in MiscText will be counted as multiplier)
   11. MultSqlString = Exchange    (new value in Exchange will be counted as multiplier)
   12. MultSqlString = CQZONE    (new CQ Zone will be counted as multiplier)
   13. MultSqlString = IARUZONE    (new IARU Zone will be counted as multiplier). MiscText should be used to enter and keep IARU Zone for every QSO.
   14. MultSqlString = 2LPREFIX    (new 2-letter prefix will be counted as multiplier). MiscText will be used to keep 2-letter prefix for every QSO. Only works with some prefixes in CountMultOnlyFor.
   15. MultSqlString = LASTLETTER    (new last callsign letter will be counted as multiplier). MiscText will be used to keep last callsign letter for every QSO."},
        {"Period", "How many days is the contest (not used at the moment)"},
        {"PointsPerContact", "   Any integer		Default value for a contact (Points per QSO)
   Several parameters in one line: OH, 5, SM, 5, MyCountry, 1, SameContinent, 2, OtherContinent, 3 (NOTE: country prefixes should match those that are in wl_cty.dat file and be the first in this line if used)
   SSB, 2, CW, 3, DIGI, 4, RTTY, 4, PSK, 5, FM, 2 - 2 points for SSB, 3 points for CW, 4 for RTTY and so on.
   160m, 5, 80m, 4, 40m, 3 - 5 points for QSO on 160m and so on. Allowed bands: 160m, 80m, 40m, 20m, 15m, 10m, 6m, 4m, 2m, 1.25m, 70cm, 33cm, 23cm, 13cm, 9cm, 6cm, 3cm, 1cm, 6mm, 4mm, 2mm, 1mm and 75mc.
    The values for this parameter can be mixed, but if the QSO meets two or more settings then priority will be: band, mode (CW/SSB), Continent, Country. If point are 0 (like in '160m, 0') then all Qs on 160m band will be scored 0 points.
   IsMisc, 3, IsComment, 4 - give some point if there is any value in MiscText or Comment
   NOTE: for VHF contests the numeric value will be used as multiplier, i.e. KM*multiplier.
   Exchange, * - use numeric value entered in Exchange as Points (do not replace *, just use 'Exchange, *')
   Misc, * - use numeric value entered in MiscText as Points (do not replace *, just use 'Misc, *')
   Exch, 3 - if anything in Exchange - give 3 points (number of points can be different)
   ExchIsNum, 4 - if numeric value in Exchange - give 4 points (number of points can be different)
   MiscIsNum, 4 - if numeric value in MiscText - give 4 points (number of points can be different)
   ExchIsNotNum, 5 - if not numeric (i.e. alpha or alphanumeric) value in Exchange - give 5 points (number of points can be different)
   /P, 5 - if portable station - give 5 points (/A, /M, /AM, /MM, /QRP, /QRPP can be used as well)
   EU, 10 - give 10 points for QSO with EU station (SA, NA, AF, AS, OC can be used as well)
	SectIs_xxx, nnn, where xxx is a set of characters (max 10) and nnn - point for this Section (example: SectIs_TB, 7 - award 7 for TB oblast). NOTE: SectIs must be first in line, if there are several parameters for /PointsPerContact/.
	ExchIs_xxx, nnn or ExchIs_xxx, +nnn where xxx is a string of characters (up to 10) and nnn is the number of points to be allocated if xxx matches what is in Exchange1Text.
	MyGrid, nnn - give nnn points for Q's with the same Grid as mine (for VHF/UHF contests only)."},
        {"PointsMultAtTimeLocal", "Points for QSOs made from 00:00 to 23:59 LOCAL time will be multiplied by 2 (default) Note: 24 hours format should be used (no AM or PM) but do not use 24:00, use 23:59 instead."},
        {"PointsMultAtTimeGMT", "Points for QSOs made from 00:00 to 23:59 GMT time will be multiplied by 2 (default) Note: 24 hours format should be used (no AM or PM) but do not use 24:00, use 23:59 instead."},
        {"PointsMultByMode", "Points for QSOs made in specific mode will be multiplied by corresponding number. Supported modes are: CW, USB, LSB, DIGI, RTTY, PSK, FM, AM"},
        {"PointsMultByContinent", "Points for QSOs with specific continent(s) will be multiplied by corresponding number. Supported arguments are: MyContinent, OtherContinent, AS, AF, EU, SA, NA, OC"},
        {"PointsMultByCountry", "Points for QSOs with specific country(s) will be multiplied by corresponding number. Supported arguments are all countries from wl_cty.dat file "},
        {"PointsMultByCategory", "Points for QSOs with /QRP or /QRPP stations will be multiplied by corresponding number. Supported arguments are: QRP, QRPP"},
        {"ShowMyCountryStations", "       True*               Yes show My Country stations in the bandmap (normal)
       False               No don't show them in the bandmap"},
        {"ShowWarcBands", "       True                Yes show the WARC bands (only for general logging (DX)
       False*              No don't show them  (all contests)"},
        {"ZoneType", "       CQ*      CQ type zones should be shown (for most contests)
       IARU	IARU type zones should be shown"},
        {"MultWindowType", "       State           US states
       StateProvince       US states and Canadian Provinces are both valid entries
       Province        Canadian Provinces (or 13P)
       Section*        ARRL sections (or 48S14P, 48SDC14P, 49S8P, 50S8P, 50S10P, 50S13P, 50S13PCY0, 50S14P, 50SDC14P, 50SDC10P, 71SEC13WB, 50SDC13P, 50S13RAC, 50S9P, 50S11P, 50SNOLAB)
       Provincie       Netherlands Provinces (for PACC Contest)
       DOK             DOK letters letters: A to Z not Q for WAG contest
       UBA             ON contest
       Oblast	       Russian oblasts
       AnyName	       Prepare AnyName.sec file with the list of sections (look at any *.sec for sample). NOTE: This NAME should not be longer than 9 characters!"},
        {"CQZoneMultContest", "       True        Contest uses CQ zones as a second multiplier e.g. CQWW
       False*      It doesn't! (Mostly)"},
        {"NumMults", "       0 for Field Day or other contest with no multiplier
       1* for most contests
       2 for CQWW          (i.e. Country and Zone)
       3 if three multipliers"},
        {"BonusPoints", "QQ1AA, 20, QQ1BB, 20, AF, 10, EU, 5, DL, 25, /M, 4, /P, 2, /QRP, 5, /QRPP, 10, IsComment, 6, IsMult1(2 or 3), 10
   	Several bonus callsigns, continents, DXCC entities, /P, /M, /QRP or /QRPP stations are allowed, use comma to separate bonus call from bonus points.
	
	If IsComment is used: In case of 'IsComment, n' - give n points if there is any value in Comment. In case of 'IsComment, *' - give the number of points that are in Comment (if there are several parts in Comment only first will be used for points)
Leave empty if no bonus station(s) or countries.
	NOTE: During final points calculation if BonusPoints are not 0 then PointsPerContact value will be ignored.
	If you would like bonus points to be added to PointsPerContact add '+' character in front of the value like this: BonusPoints =F, +25, QQ9CC, +105, IsComment, +10, IsMult1, +50
	If you are using 'IsComment, *' then it should be 'IsComment, +*'
	If you would like bonus points to be multiplied by some factor add ' *' character in front of the value like this: BonusPoints =F, *4, QQ9CC, *5, IsComment, *10, IsMult1, *5
	If you are using 'IsComment, *' then it should be 'IsComment, **'
If IsMult1(2,3) is used it will work for all QSOs except the last one in the log. The last QSO in the log will give BonusPoints after manual rescore only. 
ExchIs_xxx, nnn or ExchIs_xxx, +nnn where xxx is a string of characters (up to 10) and nnn (or +nnn if bonus points should be added to other points) is the number of points to be allocated if xxx matches what is in Exchange1Text.
MiscIs_xxx, nnn or MiscIs_xxx, +nnn where xxx is a string of characters (up to 10) and nnn (or +nnn if bonus points should be added to other points) is the number of points to be allocated if xxx matches what is in MiscText"},
        {"BonusPoints2", " (+)5, BonusPoints.txt
	This allows using the file with large number of Callsigns that should give bonus points. Parameter format:  BonusPoints2 = 5, BonusPoints.txt (points, file name). File name can be any name like *.txt but it has to be in the logger folder C:\Users\{user}\Documents\CYRETEC Logger+\SupportFiles. Every callsign in the file should have comma at the end:
<file starts>Call1, Call2, Call3, ..., LastCall,<file ends>

Or

<file starts>
Call1,
Call2,
Call3,
...
LastCall,
<file ends>

	BonusPoints2 extends BonusPoints but has higher priority, in other words if the callsign will be found in BonusPoints string and also in the file BonusPoints.txt then bonus point assigned for BonuPoints2 will be used.
	If you would like bonus points to be added to PointsPerContact add  character in front of the value like this: /BonusPoints2/ = +5, BonusPoints.txt
	To give specific number of points for the grid use BonusPoints2 = (+)1, Grids.txt. File Grids.txt should be placed into C:\Users\{user}\Documents\CYRETEC Logger+\SupportFiles folder and it should have one or several lines of text:
<file starts>
Grid1, points1
Grid2, points2
Grid3, points3
...
<file ends>
NOTE: Grid1, Grid2, Grid3... - 4-letter GridSquare."},
        {"DoNotCountMeAsMult", "       True                Do not count Multiplier1 for my Country, Section or WPX prefix (depends on what was set as MultSqlString). Section from SentExchange (from contest setup window) will be used (first or last token).
       False*              Count Multiplier1 for my Country, Section or WPX prefix."},
        {"DoNotCountMeAsMult2", "       True                Do not count Multiplier2 for my Country, Section or WPX prefix (depends on what was set as MultSqlString2)
       False*              Count Multiplier2 for my Country, Section or WPX prefix."},
        {"DoNotCountMeAsMult3", "       True                Do not count Multiplier3 for my Country, Section or WPX prefix (depends on what was set as MultSqlString3)
       False*              Count Multiplier3 for my Country, Section or WPX prefix."},
        {"CountMultOnlyFor", "Default value is empty. Set it to one or several countries from the wl_cty.dat file to make the multiplier work for those countries only. Example: CountMultOnlyFor =G, GW, GM, GI, GD, GU, GJ. DO not use too many countries here - it may stop working if the line is too long and also will slow down the computer."},
        {"CountMultOnlyFor2", "Same as for /CountMultOnlyFor/ but will be applied for Multiplier2"},
        {"CountMultOnlyFor3", "Same as for /CountMultOnlyFor/ but will be applied for Multiplier3"},
        {"DoNotCountMultOnlyFor", "	Default value is empty. Set it to one or several countries from the wl_cty.dat file to make the multiplier not work for those countries only. Example: DoNotCountMultOnlyFor =G, GW, GM, GI, GD, GU, GJ. DO not use too many countries here - it may stop working if the line is too long and also will slow down the computer.
	You can also use continents abbreviations (NA, SA, EU, AF, OC, AS)"},
        {"DoNotCountMultOnlyFor2", "Same as for /DoNotCountMultOnlyFor/ but will be applied for Multiplier2"},
        {"DoNotCountMultOnlyFor3", "Same as for /DoNotCountMultOnlyFor/ but will be applied for Multiplier3"},
        {"CountMultOnlyForSec", "Default value is empty. Set it to one or several sections from the .sec file to make the multiplier work for those sections only. Example: CountMultOnlyForSec = MA, MO. DO not use too many Sections here - it may stop working if the line is too long and also will slow down the computer."},
        {"CountMultOnlyForSec2", "Same as for /CountMultOnlyForSec/ but will be applied for Multiplier2"},
        {"CountMultOnlyForSec3", "Same as for /CountMultOnlyForSec/ but will be applied for Multiplier3"},
        {"MultiplierBands", "   1*= All HF Contest Bands
   2 = All HF Bands
   3 = All HF Contest Bands plus 6 meters and 2 meters
   4 = All VHF Bands"},
        {"QsoErrorString", "   The exchange field will be checked according to this setting before logging QSO:
   Numeric - only numbers allowed (like serial number) 12 characters max, empty field will be accepted.
   Numeric_not_Empty - only numbers allowed (like serial number) 12 characters max, empty field will NOT be accepted.
   Any - both numbers and letters allowed (12 characters max), empty field will be accepted.
   Any_not_Empty - both numbers and letters allowed (12 characters max), empty field will NOT be accepted.
   Grid - Grid Square Text, 4 or 6 characters, empty field will not be accepted.
   If none of the above but some text ('Sect' for example), only exchange listed in XXXX.sec file will be accepted. The name (XXXX) of the .sec file should not be longer than 9 characters! 
   * If empty, then no check (anything including empty field will be accepted, 12 characters max)
   If this parameter has Or_Empty in it (like for example in Sect_Or_Empty), then only correct section or empty field will be accepted"},
        {"EntryWindowInfo", "   SNTText, SntNrText, RCVText, RcvNrText, GridSquareText, Exchange1Text, CommentText, NameText, MiscText
   Adjust the field names and spacing for the main window by adding/deleting relevant name and spacing (only names in the upper line are allowed)

Possible EntryWindow Items: 
Items shown in the Entry window followed by the width normally used.

Name			Width		Max.Length	Comment
SNTText			450		10		Sent exchange field
RCVText			450		15		Received exchange field (default 59 or 599)
NameText		855		20		Name field, only letters allowed
CommentText 		1695		60 		Comment field, space allowed so SPACE as tab does not work here!!
SntNrText		625		5		Sent following number field, autonumber by program
RcvNrText		625		5		Received following number field, only numbers are allowed!!
Exchange1Text		615		12		Exchange field, both numbers and letters allowed. (Must be used for Section, recommended for Zone,                                                         see note for FrameText below)
GridSquareText		600		6		textbox for Grid squares
MiscText		600		15		Misc. textbox
SectText		600		15		Sect. textbox"},
        {"FrameText", " These are the names displayed on top of each field of Entry Window, except for the callsign
   Adjust the field names and spacing for the frame text by adding/deleting spaces in this line
   Any names allowed

Note: If you would like to prefill proper zone from wl_cty.dat file (it will show up in Exchange1Text field) you should use 'CQ' or 'IARU'  in the ZoneType parameter (example: ZoneType =CQ) and put 'CQZone' or 'IARUZone' in FrameText (example: FrameText =SntRST RcvRST  CQZone)."},
        {"LogInfo", "   SentReport, SentNR, ReceiveReport, NR, IsMultiplier1, IsMultiplier2, CountryPrefix, GridSquare, Exchange1, MiscText, Points, opname, Comment, SectionText
   Adjust the field names and spacing for the log window by adding/deleting relevant name and spacing (only names in the line above are allowed)"},
        {"DefaultContestExchange", "This will show up in the contest selection window for editing. It may have two or three parts like this: '001 Prov',  '001 NA123'. If the first part is 001 the logger will generate serial number for every QSO and the second part will be sent with the number unchanged (button F2)
	Last2L - to set sent exchange = RS(T) + Last 2 letters of previous call (anything after '/' will be ignored). Use {SENTRST} in F2 macro to send RST and last 2 letters. NOTE: {SENTRSTCUT} will not send cut version of RST. Add GridSquareText in EntryWindowInfo parameter to display RS(T) + Last 2 letters on the screen (may be usefull in SSB mode).
	LastCallSuff - to set sent exchange = RS(T) + (SN) + suffix of previous call (anything after '/' will be ignored). Use {GRIDSQUARE} in F2 macro to send suffix of previous call. NOTE: {SENTRSTCUT} will not send cut version of RST. Do not add GridSquareText in EntryWindowInfo parameter to display suffix on the screen - this will break ESM.
	it can be combined with serial number, i.e. DefaultContestExchange = 001 LastCallSuff can be used; DO NOT use {EXCH} in Macro files."},
        {"IsWorkable", "   Any*, MyContinentOnly, NAonly, SAonly, EUonly, ASIAonly, AFonly, OConly, MyCountryOnly,ExceptMyCountry, list of countries (prefixes from wl_cty.dat file) separated by comma: UA2, UA, UA9. In the last case make sure you are using correct prefixes"},
        {"SpecialInstructions", "   Any text terminated by CR/LF
   This message will show up after Cabrillo file was generated - use it to send some note to the operator. Leave it empty if not needed."},
        {"DupeSqlString", "   Select clause that will uniquely identify a dupe: 0*- turns it off, 1 - use Section, 2 - use whatever is in ExchangeText, 3- use mode (this will allow QSO with same station but  different modes (CW, SSB, FM, AM), 4- use GridSquare; 
   This is needed for qso parties where you can have mobile stations in different counties."},
        {"StartOfContest", "   First number - day of week (Saturday=1, Sunday=2, Monday=3,....., Friday=7)
   Second number - offset in hours (1.5 = 1 hour and 30 minutes) relative to GMT time, i.e. if it starts at 00.00 GMT the offset should be 0. This will be used to calculate OFF times."},
        {"EndOfContest", "Same format as for StartOfContest. This will be used to calculate OFF times"},
        {"IsMultPer", "NoMults = 0*, OncePerBand = 1, OncePerMode = 2, OncePerBandAndMode = 3, OncePerContest = 4"},
        {"IsMult1Per", "Sets conditions for Multiplier1 only: OncePerBand = 1, OncePermMode = 2, OncePerBandAndMode = 3, OncePerContest = 4"},
        {"IsMult2Per", "Sets conditions for Multiplier2 only: OncePerBand = 1, OncePermMode = 2, OncePerBandAndMode = 3, OncePerContest = 4"},
        {"IsMult3Per", "Sets conditions for Multiplier3 only: OncePerBand = 1, OncePermMode = 2, OncePerBandAndMode = 3, OncePerContest = 4"},
        {"MinimumOffTime", "Min. Off time in minutes"},
        {"UsesWAECountries", "Answer whether this contest uses countries with '*' in cty.dat (e.g. for cqww it should be True)"},
        {"SetSentTimeForContact", "Used to set Sent Time in contests that require it. See CBARGT for use"},
        {"ScoreSummaryMultNames", "Used to set Mult(s) Headings in ScoreSummary Routines - three characters max"},
        {"CabrilloFormat", "    1*= standard (use 0 if Cabrillo is not supported)
    2 = NAQP format
    3 = NASPRINT format
    4 = SS (SweepStakes)
    5 = RFC contest
   99 = handcoded, uses CabrilloString (see below) "},
        {"CabrilloString", "   Format: value1 name, value1 width, value2 name, value2 width, ...
   Will work with: SNT, SentNr, CallSign, RCV, RcvNr, Comment, GridSquare, Exchange1, Name, SentExch, SentExchPart1, SentExchPart2, SentExchPart3, Misc
	To add some number of spaces use Space, N (N - number of spaces)."},
        {"GenericPrintString", "   Format: value1 name, value1 width, value2 name, value2 width, ...
   Will work with: SNT, SentNr, CallSign, RCV, RcvNr, Comment, GridSquare, Exchange1, Name, Misc, Points, SentExch, SentExchPart1, SentExchPart2, SentExchPart3, Multiplier1, Multiplier2, Multiplier3. This will configure Generic file that can be used instead of Cabrillo."},
        {"GenericPrintStringHeader", "Adjust the names and number of spaces here according to the values in GenericPrintString (above)"},
        {"QsoNumbersByBand", "   0*= use a single sequence of QSO numbers (common)
   1 = Qso Numbers by Band for all categories
   2 = Qso Numbers by Band for Multi-Multi category only"},
        {"DigitalModeSqlString", "Used to merge RTTY, PSK, QPSK, FSK, MT63, OLIVIA, MFSK8, GMSK, MFSK16, THOR and FT8/FT4 into one digital contest mode"},
        {"MultipleSessions", "   *Leave it empty if the contest time is not broken into sessions
   0000/30 - starting at 00:00 UTC, sessions = 30 minutes
   0000/60 - starting at 00:00 UTC, sessions = 60 minutes
   0000/200 - starting at 00:00 UTC, sessions = 2.00 hours
   It is OK to use 0000 for contest start time if it starts in the beginning of any other hour and sessions are < or = 60 minutes. Dupes will be allowed when new session starts.
   Dupes will be allowed when new session starts and the Multiplier window will be cleared upon first contact in the new session. Minimum session length is 10 minutes."},
        {"ResetMultsEverySession", "When MultipleSessions is used, this parameter will allow multipliers reset in the beginning of every new time session, if set to 1."},
        {"ResetSNEverySession", " When MultipleSessions is used, this parameter will allow sent serial numbers reset in the beginning of every new time session, if set to 1."},
        {"CabrilloVersion", "	When set to 3.0 the log file will be saved using version 3.0 of Cabrillo format. Also new fields will show up in the contest configuration window. Any other value or no value will turn on (the default) version 2.0"},
        {"MultMult", "When = 0 the multiplier will not be used for Total Score calculation.
	It is useful when you need to use multipliers for display purposes only (Band Maps and Available windows)."},
        {"MultMult2", "When = 0 the multiplier will not be used for Total Score calculation.
	It is useful when you need to use multipliers for display purposes only (Band Maps and Available windows)."},
        {"MultMult3", "When = 0 the multiplier will not be used for Total Score calculation.
	It is useful when you need to use multipliers for display purposes only (Band Maps and Available windows)."},
        {"SingleOpCountableBandChange", "If set to TRUE Band Change Counter in the Info window will be enabled for Single Op categories."},
        {"MultiOpCountableBandChange", "If set to TRUE Band Change Counter in the Info window will be enabled for Multi Op categories."},
        {"CountBandOrModeChange", "If set to TRUE Band Change Counter in the Info window will be counting both band and mode changes."},
        {"SOBandChangeCountMax", "Set to a number of band changes allowed for Single Op categories. By default (if CountBandChangesPerContest or CountBandChangesPerPeriod are not set to TRUE) only band changes per clock hour will be counted."},
        {"MOBandChangeCountMax", "Set to a number of band changes allowed for Multi Op categories. By default (if CountBandChangesPerContest or CountBandChangesPerPeriod are not set to TRUE) only band changes per clock hour will be counted."},
        {"CountBandChangesPerContest", "If set to TRUE Band Change Counter will never be reset during the whole contest time."},
        {"CountBandChangesPerPeriod", "If set to TRUE Band Change Counter will be reset for every contest period/session (see MultipleSessions parameter)."},
        {"SOBandChangeTimerDuration", "Set to a number of minutes Single Op station should stay on a new band. Band change timer will show up in Info window."},
        {"MOBandChangeTimerDuration", "Set to a number of minutes Multi Op station should stay on a new band. Band change timer will show up in Info window. 

NOTE: Counter will show up in Info window only if xxxxCountableBandChange param is set to true AND xxBandChangeCountMax is set a value > 0.
Timer will show up in Info window when it is set to a value > 0.To see a new value in the Counter or Timer you should make a QSO on the new band, that is how both Counter and Timer are getting initiated. The Timer will count down to tell operator how much time he/she will have to stay on this new band and Counter will count all band changes changing it's background color based on its value (if it is max-1, it will be yellow and if it is = max, it will be red). "},
        {"UsesLASTEXCHmacro", "   Answer whether this contest uses {LASTEXCH} in .mc files (it should be True if you are planning to use macro {LASTEXCH}).
    Note: use MiscText in the Entry Window for received exchange, and LastExch with Misc in the CabrilloString (see FRN_CN_US.udc as an example)"},
        {"DupeQSOMinutesAgo", "	AllowableTime (number), QSO with the same station is allowed after this amount of minutes (0 will disable this UDC parameter)
	CompareToSecond (default = True), if set to False compute time since last QSO based on minutes discarding seconds.
	IgnoreBand (default = False), if set to True search for a Dupe QSO regadless of the band.
	InfoStatus (default = True), if set to True the attemp to make a QSO too early will display this message in the Info window: 'CallSign worked nn minutes ago'.
	ThisMode (default = False), if set to False search for a Dupe QSO regadless of the mode.
	Note: /DupeType/ should be set to 4 to get this parameter working properly. Spots in the BandMaps are scanned every 30 seconds to repaint Callsigns (change Grey color to Blue or Red) is station can be worked again."},
        {"PowerMult", "QRPP, 5, QRP, 3, LP, 2, HP, 1 (this is an example, numbers can be different)
	
	Multiplies the score by specified multiplier depending on the station power category selected in the contest configuration window."}
    }

    ''' <summary>
    ''' Current value of every setting as edited, keyed by setting name. Open fills this dictionary,
    ''' the editors read and write it, and Save writes it out. Its 91 keys are the same names as the
    ''' 91 keys of UDCControls, so the reset loops that walk UDCControls and the save loop that
    ''' walks UDCValues cover the same settings.
    ''' </summary>
    Private UDCValues = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"AuthorName", ""},
        {"Callsign", ""},
        {"Email", ""},
        {"Revision", ""},
        {"LastUpdate", ""},
        {"Description", ""},
        {"Name", ""},
        {"DisplayName", ""},
        {"CabrilloName", ""},
        {"Mode", ""},
        {"DupeType", ""},
        {"Multiplier1Name", ""},
        {"Multiplier2Name", ""},
        {"Multiplier3Name", ""},
        {"MultSqlString", ""},
        {"MultSqlString2", ""},
        {"MultSqlString3", ""},
        {"Period", ""},
        {"PointsPerContact", ""},
        {"PointsMultAtTimeLocal", ""},
        {"PointsMultAtTimeGMT", ""},
        {"PointsMultByBand", ""},
        {"PointsMultByMode", ""},
        {"PointsMultByContinent", ""},
        {"PointsMultByCountry", ""},
        {"PointsMultByCategory", ""},
        {"ShowMyCountryStations", ""},
        {"ShowWarcBands", ""},
        {"ZoneType", ""},
        {"MultWindowType", ""},
        {"CQZoneMultContest", ""},
        {"NumMults", ""},
        {"BonusPoints", ""},
        {"BonusPoints2", ""},
        {"DoNotCountMeAsMult", ""},
        {"DoNotCountMeAsMult2", ""},
        {"DoNotCountMeAsMult3", ""},
        {"CountMultOnlyFor", ""},
        {"CountMultOnlyFor2", ""},
        {"CountMultOnlyFor3", ""},
        {"DoNotCountMultOnlyFor", ""},
        {"DoNotCountMultOnlyFor2", ""},
        {"DoNotCountMultOnlyFor3", ""},
        {"CountMultOnlyForSec", ""},
        {"CountMultOnlyForSec2", ""},
        {"CountMultOnlyForSec3", ""},
        {"MultiplierBands", ""},
        {"QsoErrorString", ""},
        {"EntryWindowInfo", ""},
        {"FrameText", ""},
        {"LogInfo", ""},
        {"DefaultContestExchange", ""},
        {"SpecialInstructions", ""},
        {"IsWorkable", ""},
        {"DupeSqlString", ""},
        {"StartOfContest", ""},
        {"EndOfContest", ""},
        {"IsMultPer", ""},
        {"IsMult1Per", ""},
        {"IsMult2Per", ""},
        {"IsMult3Per", ""},
        {"MinimumOffTime", ""},
        {"UsesWAECountries", ""},
        {"SetSentTimeForContact", ""},
        {"ScoreSummaryMultNames", ""},
        {"CabrilloFormat", ""},
        {"CabrilloString", ""},
        {"GenericPrintString", ""},
        {"GenericPrintStringHeader", ""},
        {"QsoNumbersByBand", ""},
        {"DigitalModeSqlString", ""},
        {"MultipleSessions", ""},
        {"ResetMultsEverySession", ""},
        {"ResetSNEverySession", ""},
        {"CabrilloVersion", ""},
        {"MultMult", ""},
        {"MultMult2", ""},
        {"MultMult3", ""},
        {"SingleOpCountableBandChange", ""},
        {"MultiOpCountableBandChange", ""},
        {"CountBandOrModeChange", ""},
        {"SOBandChangeCountMax", ""},
        {"MOBandChangeCountMax", ""},
        {"CountBandChangesPerContest", ""},
        {"CountBandChangesPerPeriod", ""},
        {"SOBandChangeTimerDuration", ""},
        {"MOBandChangeTimerDuration", ""},
        {"UsesLASTEXCHmacro", ""},
        {"DupeQSOMinutesAgo", ""},
        {"PowerMult", ""},
        {"SelfSpotAllowed", ""}
    }

    ''' <summary>
    ''' Names the editor control for each setting: txtString for free text, txtNumeric for values
    ''' checked with IsNumeric on leave, and cboSelection for values picked from a list filled by
    ''' PopulateCombo. EnableControls compares these strings exactly against the three names, so any
    ''' other string leaves all editors hidden. The key list also drives the reset loops in Open and
    ''' LoadDefaults and the per-key reads from the Contest section.
    ''' </summary>
    Private UDCControls = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"AuthorName", "txtString"},
        {"Callsign", "txtString"},
        {"Email", "txtString"},
        {"Revision", "txtString"},
        {"LastUpdate", "txtString"},
        {"Description", "txtString"},
        {"Name", "txtString"},
        {"DisplayName", "txtString"},
        {"CabrilloName", "txtString"},
        {"Mode", "cboSelection"},
        {"DupeType", "cboSelection"},
        {"Multiplier1Name", "cboSelection"},
        {"Multiplier2Name", "cboSelection"},
        {"Multiplier3Name", "cboSelection"},
        {"MultSqlString", "cboSelection"},
        {"MultSqlString2", "cboSelection"},
        {"MultSqlString3", "cboSelection"},
        {"Period", "txtNumeric"},
        {"PointsPerContact", "txtString"},
        {"PointsMultAtTimeLocal", "txtString"},
        {"PointsMultAtTimeGMT", "txtString"},
        {"PointsMultByBand", "txtString"},
        {"PointsMultByMode", "txtString"},
        {"PointsMultByContinent", "txtString"},
        {"PointsMultByCountry", "txtString"},
        {"PointsMultByCategory", "txtString"},
        {"ShowMyCountryStations", "cboSelection"},
        {"ShowWarcBands", "cboSelection"},
        {"ZoneType", "cboSelection"},
        {"MultWindowType", "cboSelection"},
        {"CQZoneMultContest", "cboSelection"},
        {"NumMults", "cboSelection"},
        {"BonusPoints", "txtString"},
        {"BonusPoints2", "txtString"},
        {"DoNotCountMeAsMult", "cboSelection"},
        {"DoNotCountMeAsMult2", "cboSelection"},
        {"DoNotCountMeAsMult3", "cboSelection"},
        {"CountMultOnlyFor", "txtString"},
        {"CountMultOnlyFor2", "txtString"},
        {"CountMultOnlyFor3", "txtString"},
        {"DoNotCountMultOnlyFor", "txtString"},
        {"DoNotCountMultOnlyFor2", "txtString"},
        {"DoNotCountMultOnlyFor3", "txtString"},
        {"CountMultOnlyForSec", "txtString"},
        {"CountMultOnlyForSec2", "txtString"},
        {"CountMultOnlyForSec3", "txtString"},
        {"MultiplierBands", "cboSelection"},
        {"QsoErrorString", "txtString"},
        {"EntryWindowInfo", "txtString"},
        {"FrameText", "txtString"},
        {"LogInfo", "txtString"},
        {"DefaultContestExchange", "txtString"},
        {"IsWorkable", "cboSelection"},
        {"SpecialInstructions", "txtString"},
        {"DupeSqlString", "cboSelection"},
        {"StartOfContest", "txtString"},
        {"EndOfContest", "txtString"},
        {"IsMultPer", "cboSelection"},
        {"IsMult1Per", "cboSelection"},
        {"IsMult2Per", "cboSelection"},
        {"IsMult3Per", "cboSelection"},
        {"MinimumOffTime", "txtNumeric"},
        {"UsesWAECountries", "cboSelection"},
        {"SetSentTimeForContact", "cboSelection"},
        {"ScoreSummaryMultNames", "cboSelection"},
        {"CabrilloFormat", "cboSelection"},
        {"CabrilloString", "txtString"},
        {"GenericPrintString", "txtString"},
        {"GenericPrintStringHeader", "txtString"},
        {"QsoNumbersByBand", "cboSelection"},
        {"DigitalModeSqlString", "cboSelection"},
        {"MultipleSessions", "txtString"},
        {"ResetMultsEverySession", "txtNumeric"},
        {"ResetSNEverySession", "txtNumeric"},
        {"CabrilloVersion", "txtString"},
        {"MultMult", "txtNumeric"},
        {"MultMult2", "txtNumeric"},
        {"MultMult3", "txtNumeric"},
        {"SingleOpCountableBandChange", "cboSelection"},
        {"MultiOpCountableBandChange", "cboSelection"},
        {"CountBandOrModeChange", "cboSelection"},
        {"SOBandChangeCountMax", "txtNumeric"},
        {"MOBandChangeCountMax", "txtNumeric"},
        {"CountBandChangesPerContest", "cboSelection"},
        {"CountBandChangesPerPeriod", "cboSelection"},
        {"SOBandChangeTimerDuration", "txtNumeric"},
        {"MOBandChangeTimerDuration", "txtNumeric"},
        {"UsesLASTEXCHmacro", "cboSelection"},
        {"DupeQSOMinutesAgo", "txtString"},
        {"PowerMult", "txtString"},
        {"SelfSpotAllowed", "cboSelection"}
    }

    ''' <summary>
    ''' Path of the file last opened, cleared on close. Save passes it to SaveUDCFile. While it is
    ''' Nothing or empty, Save falls back to the save dialog, because VB treats Nothing as equal to
    ''' "" in string comparison.
    ''' </summary>
    Private CurUDCFile As String

    ''' <summary>
    ''' The dialogs are created once with the form and reused; their title, start folder and filter
    ''' are set again before each use.
    ''' </summary>
    Private OFD1 As New OpenFileDialog
    Private SFD1 As New SaveFileDialog

    Private UDCv As String
    ''' <summary>
    ''' Holds the return value of the latest profile API call. Every read and every write overwrites
    ''' it.
    ''' </summary>
    Private UDCr As Integer = 0

    ''' <summary>
    ''' Receiving buffer for GetPrivateProfileString. A new one with a capacity of 300 is created
    ''' each time a file is opened, and it is reused for every key read from that file.
    ''' </summary>
    Private sb As System.Text.StringBuilder

    ''' <summary>
    ''' Shows the one editor that suits the selected setting and loads its current value and help
    ''' text. Example: after LoadDefaults, selecting node "Period" finds "txtNumeric" in
    ''' UDCControls, so only txtNumeric becomes visible with text "2", and the caption shows the
    ''' node's text.
    ''' </summary>
    Private Sub EnableControls(ByVal Node As TreeNode)

        ' All three editors and the caption are hidden first, so a node without an editor, or no
        ' node at all, leaves no stale control or value on screen.
        cboSelection.Visible = False
        txtString.Visible = False
        txtNumeric.Visible = False

        lblValue.Visible = False

        ' Returning here leaves every editor hidden. This happens when Open or Close refresh the
        ' view before any node has been picked.
        If Node Is Nothing Then Exit Sub

        ' A node whose Name is not a UDCControls key, such as a grouping node, keeps all editors
        ' hidden. It still gets its help text below, which is "" unless HelpDict has that name.
        If UDCControls.ContainsKey(Node.Name) Then
            cboSelection.Visible = UDCControls(Node.Name).ToString = "cboSelection"
            txtString.Visible = UDCControls(Node.Name).ToString = "txtString"
            txtNumeric.Visible = UDCControls(Node.Name).ToString = "txtNumeric"
        End If

        lblValue.Text = Node.Text
        ' The caption appears only when one of the editors is visible, so a node without an editor
        ' shows its help text alone.
        lblValue.Visible = (cboSelection.Visible Or txtString.Visible Or txtNumeric.Visible)

        ' Help is looked up on every selection, including nodes that have no editor.
        lblHelpText.Text = MsgH(Node.Name, HelpDict)

        ' Values are read through MsgH, so a setting missing from UDCValues shows as an empty box
        ' instead of raising an exception.
        If txtString.Visible Then
            txtString.Text = MsgH(Node.Name, UDCValues)
        End If
        If txtNumeric.Visible Then
            txtNumeric.Text = MsgH(Node.Name, UDCValues)
        End If

        ' The combo's list is rebuilt on every selection, because one combo serves all list-type
        ' settings and each needs its own choices. Its text is then set to the stored value.
        If cboSelection.Visible Then
            PopulateCombo(cboSelection, Node.Name, MsgH(Node.Name, UDCValues))
        End If

    End Sub

    ''' <summary>
    ''' Default two-argument indexer that returns the value for a key in any given dictionary. It
    ''' returns "" when the key is missing, null, or maps to Nothing, because every such failure
    ''' lands in the catch-all handler. EnableControls uses it for both help text and values.
    ''' Example: MsgH("selfspotallowed", HelpDict) returns "" because HelpDict has no such key,
    ''' while MsgH("Period", UDCValues) returns "2" after defaults are loaded.
    ''' </summary>
    Default Public ReadOnly Property MsgH(ByVal keyy As String, ByVal dic As Dictionary(Of String, String)) As String
        Get
            Try
                Return dic(keyy).ToString
            Catch
                Return ""
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Every change of tree selection, by mouse or keyboard, redraws the editor area through
    ''' EnableControls.
    ''' </summary>
    Private Sub TV1_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TV1.AfterSelect

        EnableControls(TV1.SelectedNode)

    End Sub

    ''' <summary>
    ''' Fills a combo with the allowed choices for the setting named Name, then shows Initial as its
    ''' text. Name is matched by Select Case under the module's Option Compare setting, not the
    ''' ignore-case comparer of the dictionaries, so the node's Name must match a Case label as
    ''' written to get a list. A name with no Case leaves the list empty.
    ''' </summary>
    Private Sub PopulateCombo(cb As ComboBox, Name As String, Initial As String)

        ' Clearing first keeps the choices of the previously selected setting out of the list.
        cb.Items.Clear()
        Select Case Name
            Case "Mode"
                cb.Items.Add("CW")
                cb.Items.Add("SSB")
                cb.Items.Add("BOTH")
                cb.Items.Add("RTTY")
                cb.Items.Add("DIGITAL")
            ' DupeType and MultiplierBands share the choices 1 through 4.
            Case "DupeType", "MultiplierBands"
                cb.Items.Add("1")
                cb.Items.Add("2")
                cb.Items.Add("3")
                cb.Items.Add("4")
            Case "ScoreSummaryMultNames"
                cb.Items.Add("Sec")
                cb.Items.Add("Cty")
                cb.Items.Add("Grd")
            ' Every on/off setting is offered as the strings True and False, and Save writes them
            ' to the file unchanged.
            Case "ShowMyCountryStations", "ShowWarcBands", "CQZoneMultContest", "DoNotCountMeAsMult", "DoNotCountMeAsMult2", "DoNotCountMeAsMult3", "SingleOpCountableBandChange", "MultiOpCountableBandChange", "CountBandOrModeChange", "CountBandChangesPerContest", "CountBandChangesPerPeriod", "UsesLASTEXCHmacro", "UsesWAECountries", "SetSentTimeForContact", "DigitalModeSqlString", "SelfSpotAllowed"
                cb.Items.Add("True")
                cb.Items.Add("False")
            ' The three multiplier-name settings share one list, so changing it here changes the
            ' choices for all three.
            Case "Multiplier1Name", "Multiplier2Name", "Multiplier3Name"
                cb.Items.Add("CountryPrefix")
                cb.Items.Add("WPXPrefix")
                cb.Items.Add("ZN")
                cb.Items.Add("MiscText")
                cb.Items.Add("Continent")
                cb.Items.Add("GridSquare")
                cb.Items.Add("Comment")
                cb.Items.Add("Sect")
                cb.Items.Add("N/A")
            ' The three MultSqlString settings likewise share one list of choices.
            Case "MultSqlString", "MultSqlString2", "MultSqlString3"
                cb.Items.Add("CountryPrefix")
                cb.Items.Add("Section")
                cb.Items.Add("WPXPrefix")
                cb.Items.Add("N/A")
                cb.Items.Add("Grid")
                cb.Items.Add("CallSign")
                cb.Items.Add("SGrid")
                cb.Items.Add("FirstQSO")
                cb.Items.Add("CAllHist")
                cb.Items.Add("Misc")
                cb.Items.Add("Exchange")
                cb.Items.Add("CQZONE")
                cb.Items.Add("IARUZONE")
                cb.Items.Add("2LPREFIX")
                cb.Items.Add("LASTLETTER")
            Case "ZoneType"
                cb.Items.Add("CQ")
                cb.Items.Add("IARU")
            Case "MultWindowType"
                cb.Items.Add("State")
                cb.Items.Add("StateProvince")
                cb.Items.Add("Province")
                cb.Items.Add("Section*")
                cb.Items.Add("Provincie")
                cb.Items.Add("DOK")
                cb.Items.Add("UBA")
                cb.Items.Add("Oblast")
                cb.Items.Add("AnyName")
            ' NumMults and DupeSqlString share the choices 0 through 3.
            Case "NumMults", "DupeSqlString"
                cb.Items.Add("0")
                cb.Items.Add("1")
                cb.Items.Add("2")
                cb.Items.Add("3")
            Case "IsWorkable"
                cb.Items.Add("Any*")
                cb.Items.Add("MyContinentOnly")
                cb.Items.Add("NAonly")
                cb.Items.Add("SAonly")
                cb.Items.Add("EUonly")
                cb.Items.Add("ASIAonly")
                cb.Items.Add("AFonly")
                cb.Items.Add("OConly")
                cb.Items.Add("MyCountryOnly")
                cb.Items.Add("ExceptMyCountry")
            ' The four IsMult…Per settings share 0 through 4; an IsMultPer value of 0 is offered
            ' for the per-multiplier settings as well.
            Case "IsMultPer", "IsMult1Per", "IsMult2Per", "IsMult3Per"
                cb.Items.Add("0")
                cb.Items.Add("1")
                cb.Items.Add("2")
                cb.Items.Add("3")
                cb.Items.Add("4")
            ' CabrilloFormat offers 1 to 5 and 99. The default from UDCDefaults is 99.
            Case "CabrilloFormat"
                cb.Items.Add("1")
                cb.Items.Add("2")
                cb.Items.Add("3")
                cb.Items.Add("4")
                cb.Items.Add("5")
                cb.Items.Add("99")
            Case "QsoNumbersByBand"
                cb.Items.Add("0")
                cb.Items.Add("1")
                cb.Items.Add("2")
        End Select
        ' The stored value is applied through Text rather than by choosing an index, so the
        ' display follows the stored string. Whether a value outside the list, such as the default
        ' "CW*" against the plain "CW" item, can show depends on the combo's drop-down style. An
        ' empty Initial clears the shown text.
        cboSelection.Text = Initial
    End Sub

    ''' <summary>
    ''' Looks up a message text in dict by key, ignoring case. A missing key does not throw: the
    ''' getter returns a sentence that names the key instead, so callers such as the NUMERICENTRY
    ''' warning always get printable text. The setter adds or replaces an entry.
    ''' </summary>
    Public Property Msg(ByVal keyy As String) As String
        Get
            Dim value As String
            Try
                ' When the key starts with ChrW(157), that one character is removed before the
                ' lookup, so the prefixed key and the bare key return the same text. An empty key
                ' passes through unchanged and ends in the missing-key message.
                If Strings.Left(keyy, 1) = ChrW(157) Then keyy = Strings.Right(keyy, Len(keyy) - 1)
                ' The index on dict is late bound because the field is typed Object. A missing or
                ' null key raises an exception that the catch below turns into the fallback text.
                value = dict(keyy).ToString
            Catch
                ' Example: Msg("FOO") returns the fallback sentence with FOO between the dashes.
                ' Msg("numericentry") still returns the NUMERICENTRY text, because lookups ignore
                ' case.
                value = "Invalid key - " + keyy + " - is missing from translation dictionary. Please contact the development team."
            End Try
            Return value
        End Get
        Set(ByVal Value As String)
            ' The setter stores the value under keyy as passed, without the prefix stripping that
            ' the getter applies.
            dict(keyy) = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the help dictionary object itself, so changes a caller makes to it appear in this
    ''' editor's help label.
    ''' </summary>
    Public ReadOnly Property GetHelpDict As Dictionary(Of String, String)
        Get
            Return HelpDict
        End Get
    End Property

    ''' <summary>
    ''' Returns dict converted from its Object field type. It is the same object that Msg reads and
    ''' writes.
    ''' </summary>
    Public ReadOnly Property GetMsgDict As Dictionary(Of String, String)
        Get
            Return dict
        End Get
    End Property

    ''' <summary>
    ''' On form load, localizes the form's texts and then seeds UDCValues with defaults, so
    ''' selecting a node before opening any file shows the default values.
    ''' </summary>
    Private Sub UDCEditor_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Localization.SetLocalStrings(Me, False)

        LoadDefaults()

    End Sub

    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem.Click
        Close()
    End Sub

    ''' <summary>
    ''' Stores the text box contents under the selected node's name whenever focus leaves the box.
    ''' Save repeats this step itself, because a menu click need not move focus away from the box.
    ''' </summary>
    Private Sub txtString_Leave(sender As Object, e As EventArgs) Handles txtString.Leave

        UDCValues(TV1.SelectedNode.Name) = txtString.Text

    End Sub

    ''' <summary>
    ''' Stores the combo's Text, whether it was typed or chosen from the list, under the selected
    ''' node's name.
    ''' </summary>
    Private Sub cboSelection_Leave(sender As Object, e As EventArgs) Handles cboSelection.Leave

        UDCValues(TV1.SelectedNode.Name) = cboSelection.Text

    End Sub

    ''' <summary>
    ''' Validates the box before storing its value. Example: "30" is stored as typed, and forms such
    ''' as "1.5" or "-2" also pass IsNumeric and are stored as typed.
    ''' </summary>
    Private Sub txtNumeric_Leave(sender As Object, e As EventArgs) Handles txtNumeric.Leave

        ' Text that IsNumeric rejects, including an empty box, shows the NUMERICENTRY message,
        ' puts focus back in the box and leaves UDCValues unchanged.
        If IsNumeric(txtNumeric.Text) = False Then
            MsgBox(Msg("NUMERICENTRY"), MsgBoxStyle.Exclamation)
            txtNumeric.Focus()
            Exit Sub
        End If

        UDCValues(TV1.SelectedNode.Name) = txtNumeric.Text

    End Sub

    ''' <summary>
    ''' Loads a definition picked in the open dialog into UDCValues. Settings absent from the chosen
    ''' file end up empty rather than keeping defaults or values from a previous file. Example: a
    ''' file without a Mode key leaves Mode as "" rather than "CW*".
    ''' </summary>
    Private Sub OpenUDCToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenUDCToolStripMenuItem.Click

        OFD1.Title = Msg("SELECTUDC")
        ' "\" makes the dialog start at the root of the current drive, and the filter limits the
        ' list to .UDC files.
        OFD1.InitialDirectory = "\"
        OFD1.Filter = "UDC Files|*.UDC"

        If OFD1.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' A confirmed dialog with an empty name leaves the current values untouched.
            If OFD1.FileName = "" Then Exit Sub

            ' Initialize the Keys and Blank the values
            For Each kvp As KeyValuePair(Of String, String) In UDCControls
                ' Blanking every key before reading is what keeps values from the previous file or
                ' from the defaults out of the new one.
                UDCValues(kvp.Key) = ""
            Next

            ' Get Contest Information
            sb = New System.Text.StringBuilder(300)
            ' Each UDCControls key is read from the Contest section with an empty default, so a
            ' missing key yields "". The buffer capacity of 300 bounds each value: the API returns
            ' at most 299 characters plus the terminating null, so a longer line comes back cut.
            For Each kvp As KeyValuePair(Of String, String) In UDCControls
                ' The same buffer is reused for every key. Each call rewrites its contents, so
                ' sb.ToString right after the call gives only that key's value.
                UDCr = GetPrivateProfileString("Contest", kvp.Key, "", sb, sb.Capacity, OFD1.FileName)
                UDCValues(kvp.Key) = sb.ToString
            Next

            ' The Contest pass also asked for AuthorName, Callsign, Email, Revision and
            ' LastUpdate, finding them empty when they sit in other sections. These later reads
            ' run afterwards so the values from their own sections overwrite those results.
            UDCr = GetPrivateProfileString("Author", "AuthorName", "", sb, sb.Capacity, OFD1.FileName)
            UDCValues("AuthorName") = sb.ToString

            ' The key is spelled "CallSign" here, but it lands in the "Callsign" entry because
            ' UDCValues ignores case. The INI lookup of the key name is case-insensitive as well.
            UDCr = GetPrivateProfileString("Author", "CallSign", "", sb, sb.Capacity, OFD1.FileName)
            UDCValues("CallSign") = sb.ToString

            UDCr = GetPrivateProfileString("Author", "Email", "", sb, sb.Capacity, OFD1.FileName)
            UDCValues("Email") = sb.ToString

            ' Revision comes from the File section, matching where SaveUDCFile writes it.
            UDCr = GetPrivateProfileString("File", "Revision", "", sb, sb.Capacity, OFD1.FileName)
            UDCValues("Revision") = sb.ToString

            UDCr = GetPrivateProfileString("Author", "LastUpdate", "", sb, sb.Capacity, OFD1.FileName)
            UDCValues("LastUpdate") = sb.ToString

            ' Recording the path lets a later Save write back to this same file without showing a
            ' dialog. The title bar shows the path.
            CurUDCFile = OFD1.FileName
            Text = "UDC Editor - " + CurUDCFile

            ' Refreshes the editors so the node already selected shows the value just read rather
            ' than the one from before.
            EnableControls(TV1.SelectedNode)
        End If

    End Sub

    ''' <summary>
    ''' Writes to the path of the last opened file. With no file open, the path is empty and
    ''' SaveUDCFile asks for one.
    ''' </summary>
    Private Sub SaveToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveToolStripMenuItem.Click

        SaveUDCFile(CurUDCFile)

    End Sub

    Private Sub SaveAsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveAsToolStripMenuItem.Click

        ' Passing "" makes SaveUDCFile always show the save dialog, whatever file is open.
        SaveUDCFile("")

    End Sub

    ''' <summary>
    ''' Writes every entry of UDCValues into the INI file fname, or into a file picked in the save
    ''' dialog when fname is empty. Each key goes to the Author, File or Contest section according
    ''' to its name, and LastUpdate is replaced by today's date. Keys already in the target file
    ''' that UDCValues does not name are left in place, because WritePrivateProfileString only
    ''' touches the keys it is given.
    ''' </summary>
    Private Sub SaveUDCFile(ByVal fname As String)

        Dim f As String = ""
        Dim section As String

        ' The visible editor's text is stored first, because choosing a menu item need not take
        ' focus from the editor, so its Leave handler may not have run yet.
        If txtString.Visible Then
            UDCValues(TV1.SelectedNode.Name) = txtString.Text
        ElseIf cboSelection.Visible Then
            UDCValues(TV1.SelectedNode.Name) = cboSelection.Text
        ElseIf txtNumeric.Visible Then
            UDCValues(TV1.SelectedNode.Name) = txtNumeric.Text
        End If

        ' An empty fname, which includes Nothing under VB string comparison, opens the save
        ' dialog.
        If fname = "" Then
            SFD1.Title = Msg("SELECTUDC")
            SFD1.InitialDirectory = "\"
            SFD1.Filter = "UDC Files|*.UDC"

            Dim resp As DialogResult

            resp = SFD1.ShowDialog

            ' OK with a name continues to the write loop, and Cancel returns without writing
            ' anything.
            If resp = Windows.Forms.DialogResult.OK Then
                If SFD1.FileName = "" Then
                    Exit Sub
                End If
                f = SFD1.FileName
            ElseIf resp = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
        Else
            ' A given path is used as is, and no dialog is shown.
            f = fname
        End If

        ' Each key goes to exactly one section: AuthorName, Callsign and Email to Author, Revision
        ' and LastUpdate to File, and every other key to Contest. Example: Mode holding CW* is
        ' written as Mode=CW* under the Contest section.
        For Each kvp As KeyValuePair(Of String, String) In UDCValues
            ' Select Case compares under Option Compare, not the dictionary's comparer. The keys
            ' come from the UDCValues initializer, spelled the same as these Case labels.
            Select Case kvp.Key
                Case "AuthorName", "Callsign", "Email"
                    section = "Author"
                Case "Revision", "LastUpdate"
                    section = "File"
                Case Else
                    section = "Contest"
            End Select

            Dim v As String
            ' The LastUpdate value held in UDCValues is ignored, and the file always gets the
            ' current date in the machine's short date format. Example: the default 12/30/09 is
            ' replaced by today's date on every save.
            If kvp.Key = "LastUpdate" Then
                v = FormatDateTime(Now(), DateFormat.ShortDate)
            Else
                v = kvp.Value
            End If

            ' Blank values are written too, so every key appears in the saved file even when it is
            ' empty.
            UDCr = WritePrivateProfileString(section, kvp.Key, v, f)
        Next

    End Sub

    ''' <summary>
    ''' Resets UDCValues to a fresh definition. Example: afterwards Mode is "CW*", Period is "2",
    ''' and QsoErrorString, which has no default, is "".
    ''' </summary>
    Private Sub LoadDefaults()

        ' Every UDCControls key is blanked first so that values from a closed file do not carry
        ' over into keys that UDCDefaults does not name.
        For Each c As KeyValuePair(Of String, String) In UDCControls
            UDCValues(c.Key) = ""
        Next

        ' The UDCDefaults entries then overwrite the keys they name, replacing the blanks written
        ' just above.
        For Each c As KeyValuePair(Of String, String) In UDCDefaults
            UDCValues(c.Key) = c.Value
        Next

    End Sub

    ''' <summary>
    ''' Returns the editor to the no-file state. Clearing the stored path makes the next Save show
    ''' the dialog again.
    ''' </summary>
    Private Sub CloseUDCToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CloseUDCToolStripMenuItem.Click
        Text = "UDC Editor"
        CurUDCFile = ""

        ' The defaults replace whatever the closed file held, including settings that UDCDefaults
        ' leaves blank.
        LoadDefaults()

        ' Refreshes the current node so it shows its default value instead of the closed file's
        ' value.
        EnableControls(TV1.SelectedNode)
    End Sub
End Class
End Namespace
