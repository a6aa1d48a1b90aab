' Finds every .udc file in the user's UDC folder, reads each file's Contest settings into the
' public C-prefixed module fields, and passes a new CUserChoice for each file that passes the name
' checks to AddNewContest. LoadUserChoiceContest drives the flow: CountFiles lists the files,
' ReplaceBadEol normalizes line ends, and GetContest fills the fields through GetContestSetting.
' CONFileName and the fields are shared state that each file overwrites in turn. CONFileName must
' therefore be set before GetContest runs, and each contest object is created while the fields
' still hold that file's values. Line-end checks go through FirstLineEndsWithCrLf and
' GetTerminator.
Imports System.IO

Namespace AlleRel.Net
Module UserDefContest
    ''' <summary>
    ''' Full path of the .udc file being read. It is set in the loop of LoadUserChoiceContest and
    ''' used as the file argument by GetContestSetting and GetPrivateCONSetting.
    ''' </summary>
    Public CONFileName As String
    ''' <summary>
    ''' Holds what CountFiles returns: the upper index of FileNames, one less than the file count,
    ''' or -1 when nothing matched. For example, two files give 1, so the loop visits indices 0 and
    ''' 1.
    ''' </summary>
    Public NumOfUDCFiles As Int16
    ''' <summary>
    ''' Bare file names as Dir returns them, without the folder; not assigned when no file matches.
    ''' </summary>
    Public FileNames() As String

    ''' <summary>
    ''' These initial values apply only until GetContest runs. After that, each field it reads holds
    ''' the file value or the default passed in GetContest. For some keys, such as
    ''' CQZoneMultContest, UsesWAECountries and the PointsMult keys, that default differs from the
    ''' initializer here.
    ''' </summary>
    Public CName As String = "Default"
    Public CDisplayName As String = "Default"
    Public CCabrilloName As String = "Default"
    Public CMode As String = "CW"
    ''' <summary>
    ''' Int16 fields take the string from GetContestSetting by implicit conversion. A value outside
    ''' -32768..32767 therefore throws, and the Catch in LoadUserChoiceContest handles it.
    ''' </summary>
    Public CDupeType As Int16 = 2
    Public CMultiplier1Name As String = "N/A"
    Public CMultiplier2Name As String = "N/A"
    Public CMultiplier3Name As String = "N/A"
    Public CPeriod As Int16 = 2
    Public CPointsPerContact As String = "1"
    Public CShowMyCountryStations As Boolean = True
    Public CShowWarcBands As Boolean = False
    Public CZoneType As String = "CQ"
    Public CSetSentExch As String = ""
    Public CMultWindowType As String = "OFF"
    Public CCQZoneMultContest As Boolean = True
    Public CNumMults As Int16 = 1
    Public CBonusPoints As String = ""
    Public CBonusPoints2 As String = ""
    Public CMultSqlString As String = "N/A"
    Public CMultSqlString2 As String = "N/A"
    Public CMultSqlString3 As String = "N/A"
    Public CQsoErrorString As String = ""
    Public CLogInfo As String = "SentReport, 500, SentNR, 500,ReceiveReport, 500, NR, 500"
    Public CFrameText As String = "SentReport   SentNR  ReceiveReport   NR"
    Public CEntryWindowInfo As String = "SentReport, 500, SentNR, 500,ReceiveReport, 500, NR, 500"
    Public CCabrilloFormat As Int16 = 1
    Public CDefaultcontestexchange As String = "001"
    Public CIsWorkable As String = "Any"
    Public CSpecialInstructions As String = ""
    Public CDupeSqlString As Int16 = 0
    Public CStartOfContest As String = "1, 0"
    Public CEndOfContest As String = "2, 24"
    Public CIsMultPer As Int16 = 0
    Public CIsMult1Per As Int16 = 0
    Public CIsMult2Per As Int16 = 0
    Public CIsMult3Per As Int16 = 0
    ''' <summary>
    ''' Set from the key ResetMultsEverySession; see the parse rule at that read in GetContest.
    ''' </summary>
    Public CIsMultPerSession As Boolean = False
    ''' <summary>
    ''' Set from the key ResetSNEverySession, with the same numeric-to-Boolean parse as the flag
    ''' above.
    ''' </summary>
    Public CIsSNPerSession As Boolean = False
    Public CMinimumOffTime As Int16 = 30
    Public CUsesWAECountries As Boolean = True
    Public CSetSentTimeForContact As Boolean = False
    Public CScoreSummaryMultNames As String = "Mult"
    Public CCabrilloString As String = "SNT, 4,SentNR, 4, CallSign, 13, RCV, 4, RcvNr, 4, Comment, 40"
    Public CGenericPrintString As String = "SNT, 4, SentNR, 0, CallSign, 15, RCV, 4, RcvNr, 0, Comment, 12"
    Public CWebAddress As String = ""
    Public CGenericPrintStringHeader As String = "Date     Time        Freq   Mode MyCall       RST  Snt  Call            RST  Rcvd    Comment"
    Public CMultiplierBands As String = "1"
    Public CDigitalModeSqlString As Boolean = False
    Public CMultipleSessions As String = " "
    Public CCabrilloVersion As String = "2.0"
    Public CDoNotCountMeAsMult As Boolean = False
    Public CDoNotCountMeAsMult2 As Boolean = False
    Public CDoNotCountMeAsMult3 As Boolean = False
    Public CCountMultOnlyFor As String = ""
    Public CCountMultOnlyFor2 As String = ""
    Public CCountMultOnlyFor3 As String = ""
    Public CDoNotCountMultOnlyFor As String = ""
    Public CDoNotCountMultOnlyFor2 As String = ""
    Public CDoNotCountMultOnlyFor3 As String = ""
    Public CCountMultOnlyForSec As String = ""
    Public CCountMultOnlyForSec2 As String = ""
    Public CCountMultOnlyForSec3 As String = ""
    Public CQsoNumbersByBand As String = "0"
    Public CMultMult As Int16 = 1
    Public CMultMult2 As Int16 = 1
    Public CMultMult3 As Int16 = 1
    Public CIsSingleOpCountBandChange As Boolean = False
    Public CIsMultiOpCountBandChange As Boolean = False
    Public CIsCountBandOrModeChange As Boolean = False
    Public CSOBandChangeCountMax As Int16 = 0
    Public CMOBandChangeCountMax As Int16 = 0
    Public CCountBandChangesPerContest As Boolean = False
    Public CCountBandChangesPerPeriod As Boolean = False
    Public CSOBandChangeTimerDuration As Int16 = 0
    Public CMOBandChangeTimerDuration As Int16 = 0
    Public CPointsMultAtTimeLocal As String = "0000, 2400, 2"
    Public CPointsMultAtTimeGMT As String = "0000, 2400, 2"
    Public CPointsMultByMode As String = "CW, 2"
    Public CPointsMultByBand As String = "1.8, 2"
    Public CPointsMultByContinent As String = "NA, 1"
    Public CPointsMultByCountry As String = "K, 1"
    Public CPointsMultByCategory As String = "QRP, 2"
    Public CUsesLASTEXCHmacro As Boolean = False
    Public CDupeQSOMinutesAgo As String = ""
    ''' <summary>
    ''' GetContest does not assign this field, so loading a file leaves it unchanged.
    ''' </summary>
    Public CForceComputePoints As Boolean = False
    Public CPowerMult As String = ""
    Public COverlayCategory As String = ""
    Public CSelfSpotAllowed As Boolean = False

    ''' <summary>
    ''' Appended to the full path to name the temporary file that ReplaceBadEol writes before it
    ''' replaces the original.
    ''' </summary>
    Private Const fileNamePostFix As String = "_Temp.txt"

    ''' <summary>
    ''' Any exception from any file goes to HandleError. Because the Catch sits outside the loop,
    ''' files after the failing one are not loaded.
    ''' </summary>
    Public Sub LoadUserChoiceContest()

        Try


            ' CountFiles must finish its Dir enumeration before the loop starts, because the Dir
            ' call below restarts Dir's shared search state.
            NumOfUDCFiles = CountFiles(FilePathMgr.FolderPathUserUdc & "\*.udc", FileNames)

            ' -1 means no .udc file matched, and FileNames was then not assigned.
            If NumOfUDCFiles = -1 Then Exit Sub

            ' The bound is inclusive because NumOfUDCFiles is the last index, not a count.
            For ff As Int16 = 0 To NumOfUDCFiles
                CONFileName = FilePathMgr.FolderPathUserUdc & "\" & FileNames(ff)

                ' Skips a listed name that no longer resolves, for example a file removed after
                ' the listing.
                If Len(Dir(CONFileName)) > 0 Then
                    ' Line ends are normalized before any setting is read from the file.
                    ReplaceBadEol(CONFileName)

                    ' Overwrites the module fields with this file's settings. Missing keys fall
                    ' back to GetContest's defaults, so values from an earlier file do not carry
                    ' into any field GetContest reads.
                    GetContest()
                    ' CName is already upper-cased, so this check and the Select below match
                    ' regardless of letter case in the file. A name of 11 or more characters skips
                    ' the file.
                    If (Len(CName) > 10) Then
                        MsgBox("The User Defined Contest name " & CName & " is longer than " & 10.ToString() & " characters, it cannot be loaded. Be sure to correct parameter NAME in " & CONFileName & " file.", MsgBoxStyle.Critical, "Warning!")
                        Continue For
                    End If
                    ' Files with these names are skipped with a message on every load until the
                    ' file is removed from the folder.
                    Select Case CName
                        Case "YUDXDX", "ARRL-222", "RUSSIAN160", "YUDXYU", "RY_OPSWWDX", "JARTS", "222UP_VHF"
                            MsgBox("The User Defined Contest file " & CName & ".udc is detected in UserDefinedContests folder. This contest is already supported and it was recently updated per new rules. Please use it instead of UDC version to avoid confusion. This message will stop poping up when you remove " & CName & ".udc file from UserDefinedContests folder.", MsgBoxStyle.Critical, "Warning!")
                            Continue For
                        Case "WFDA2RTTY"
                            MsgBox("The User Defined Contest file " & CName & ".udc is detected in UserDefinedContests folder. This contest is already supported and it was recently updated per new rules (see WFD contest). Please use WFD instead of UDC version to avoid confusion. This message will stop poping up when you remove WFDA2RTTY.udc file from UserDefinedContests folder.", MsgBoxStyle.Critical, "Warning!")
                            Continue For
                        Case "EU_DXC"
                            MsgBox("The User Defined Contest file " & CName & ".udc is detected in UserDefinedContests folder. This contest is now fully supported and it was recently updated per new rules. Please use contest EUDXC instead of UDC version to avoid confusion. This message will stop poping up when you remove " & CName & ".udc file from UserDefinedContests folder.", MsgBoxStyle.Critical, "Warning!")
                            Continue For
                    End Select
                    ' Created only after every check passes, while the module fields still hold
                    ' this file's values.
                    Dim NewContest As IContest = New CUserChoice
                    AddNewContest(NewContest)
                End If
            Next ff
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the setting as text. An empty lookup gives CStr of the default. When the default is
    ''' numeric, Val keeps only the leading number: "12 abc" returns "12" and "abc" returns "0".
    ''' Otherwise the value is trimmed. Callers assign the result to String, Int16 or Boolean fields
    ''' by implicit conversion.
    ''' </summary>
    Public Function GetContestSetting(ByRef item As String, ByRef Default_Renamed As Object) As String

        Dim ContestSetting As String

        ' Looks item up in the Contest section of CONFileName, passing the default as text.
        ContestSetting = GetPrivateProfileString("Contest", item, CStr(Default_Renamed), CONFileName)

        If ContestSetting.Length = 0 Then
            GetContestSetting = CStr(Default_Renamed)
        Else
            ' TypeName of a boxed Integer default such as 2 is Integer, so numeric keys take the
            ' Val branch. Boolean keys in GetContest pass "True" or "False" as strings, so they
            ' are trimmed instead.
            If TypeName(Default_Renamed) <> "String" And TypeName(Default_Renamed) <> "Boolean" Then
                GetContestSetting = Val(ContestSetting)
            Else
                GetContestSetting = Trim(ContestSetting)
            End If
        End If

    End Function
    ''' <summary>
    ''' Reads from any section. setname is appended to CONFileName, so setname "_x" reads from
    ''' CONFileName &amp; "_x".
    ''' </summary>
    Private Function GetPrivateCONSetting(ByRef Section As String, ByRef item As String, ByRef Default_Renamed As String, Optional ByRef setname As String = "") As String
        GetPrivateCONSetting = GetPrivateProfileString(Section, item, Default_Renamed, CONFileName & setname)
    End Function

    ''' <summary>
    ''' Each read uses the item and default set just above it. Default_Renamed is an Object so that
    ''' its runtime type picks the parse path in GetContestSetting. CONFileName must already name
    ''' the file.
    ''' </summary>
    Public Sub GetContest()

        Dim item As String
        Dim Default_Renamed As Object
        Dim tempstr As String

        item = "Name"
        Default_Renamed = "Default"
        tempstr = GetContestSetting(item, Default_Renamed)
        ' Upper-cased so that the length and built-in-name checks in LoadUserChoiceContest match
        ' any letter case.
        CName = UCase(tempstr)

        item = "DisplayName"
        Default_Renamed = "Default"
        ' Truncated to at most 50 characters.
        CDisplayName = Left(GetContestSetting(item, Default_Renamed), 50)

        item = "CabrilloName"
        Default_Renamed = "Default"
        CCabrilloName = GetContestSetting(item, Default_Renamed)

        item = "Mode"
        Default_Renamed = "CW"
        tempstr = GetContestSetting(item, Default_Renamed)
        CMode = UCase(tempstr)
        item = "DupeType"
        ' An Integer default sends the value through Val before it is converted to Int16; for
        ' example, "3" becomes 3.
        Default_Renamed = 2
        CDupeType = GetContestSetting(item, Default_Renamed)

        item = "Multiplier1Name"
        Default_Renamed = "N/A"
        CMultiplier1Name = GetContestSetting(item, Default_Renamed)

        item = "Multiplier2Name"
        Default_Renamed = "N/A"
        CMultiplier2Name = GetContestSetting(item, Default_Renamed)

        item = "Multiplier3Name"
        Default_Renamed = "N/A"
        CMultiplier3Name = GetContestSetting(item, Default_Renamed)

        item = "Period"
        Default_Renamed = 2
        CPeriod = GetContestSetting(item, Default_Renamed)

        item = "PointsPerContact"
        Default_Renamed = "1"
        CPointsPerContact = GetContestSetting(item, Default_Renamed)

        item = "ShowMyCountryStations"
        Default_Renamed = "True"
        tempstr = GetContestSetting(item, Default_Renamed)
        ' Only TRUE, in any letter case, gives True. Other values, including 1 or yes, give False.
        CShowMyCountryStations = UCase(tempstr) = "TRUE"

        item = "ShowWarcBands"
        Default_Renamed = "False"
        tempstr = GetContestSetting(item, Default_Renamed)
        CShowWarcBands = UCase(tempstr) = "TRUE"

        item = "ZoneType"
        Default_Renamed = "CQ"
        CZoneType = GetContestSetting(item, Default_Renamed)

        item = "SetSentExch"
        Default_Renamed = ""
        CSetSentExch = GetContestSetting(item, Default_Renamed)
        item = "MultWindowType"
        Default_Renamed = "OFF"
        tempstr = GetContestSetting(item, Default_Renamed)
        CMultWindowType = UCase(tempstr)

        item = "CQZoneMultContest"
        Default_Renamed = "False"
        tempstr = GetContestSetting(item, Default_Renamed)
        CCQZoneMultContest = UCase(tempstr) = "TRUE"

        item = "NumMults"
        Default_Renamed = 1
        CNumMults = GetContestSetting(item, Default_Renamed)

        item = "BonusPoints"
        Default_Renamed = ""
        CBonusPoints = GetContestSetting(item, Default_Renamed)

        item = "MultSqlString"
        Default_Renamed = "N/A"
        tempstr = GetContestSetting(item, Default_Renamed)
        CMultSqlString = UCase(tempstr)

        item = "MultSqlString2"
        Default_Renamed = "N/A"
        tempstr = GetContestSetting(item, Default_Renamed)
        CMultSqlString2 = UCase(tempstr)

        item = "MultSqlString3"
        Default_Renamed = "N/A"
        tempstr = GetContestSetting(item, Default_Renamed)
        CMultSqlString3 = UCase(tempstr)

        item = "QsoErrorString"
        Default_Renamed = ""
        CQsoErrorString = GetContestSetting(item, Default_Renamed)

        item = "LogInfo"
        Default_Renamed = "SentReport, 500, SentNR, 500,ReceiveReport, 500, NR, 500"
        CLogInfo = GetContestSetting(item, Default_Renamed)

        item = "FrameText"
        Default_Renamed = "SentReport   SentNR  ReceiveReport   NR"
        CFrameText = GetContestSetting(item, Default_Renamed)

        item = "EntryWindowInfo"
        Default_Renamed = "SentReport, 500, SentNR, 500,ReceiveReport, 500, NR, 500"
        CEntryWindowInfo = GetContestSetting(item, Default_Renamed)

        item = "CabrilloFormat"
        Default_Renamed = 1
        CCabrilloFormat = GetContestSetting(item, Default_Renamed)

        item = "DefaultContestExchange"
        Default_Renamed = "001"
        CDefaultcontestexchange = GetContestSetting(item, Default_Renamed)
        item = "IsWorkable"
        Default_Renamed = "Any"
        tempstr = GetContestSetting(item, Default_Renamed)
        CIsWorkable = UCase(tempstr)

        item = "SpecialInstructions"
        Default_Renamed = ""
        CSpecialInstructions = GetContestSetting(item, Default_Renamed)

        item = "DupeSqlString"
        Default_Renamed = 0
        CDupeSqlString = GetContestSetting(item, Default_Renamed)

        item = "StartOfContest"
        Default_Renamed = "1, 0"
        CStartOfContest = GetContestSetting(item, Default_Renamed)

        item = "EndOfContest"
        Default_Renamed = "2, 24"
        CEndOfContest = GetContestSetting(item, Default_Renamed)

        item = "IsMultPer"
        Default_Renamed = 0
        CIsMultPer = GetContestSetting(item, Default_Renamed)

        item = "IsMult1Per"
        Default_Renamed = 0
        CIsMult1Per = GetContestSetting(item, Default_Renamed)

        item = "IsMult2Per"
        Default_Renamed = 0
        CIsMult2Per = GetContestSetting(item, Default_Renamed)

        item = "IsMult3Per"
        Default_Renamed = 0
        CIsMult3Per = GetContestSetting(item, Default_Renamed)

        item = "MinimumOffTime"
        Default_Renamed = 30
        CMinimumOffTime = GetContestSetting(item, Default_Renamed)

        item = "UsesWAECountries"
        Default_Renamed = "False"
        tempstr = GetContestSetting(item, Default_Renamed)
        CUsesWAECountries = UCase(tempstr) = "TRUE"

        item = "SetSentTimeForContact"
        Default_Renamed = "False"
        tempstr = GetContestSetting(item, Default_Renamed)
        CSetSentTimeForContact = UCase(tempstr) = "TRUE"


        item = "ScoreSummaryMultNames"
        Default_Renamed = "Mult"
        CScoreSummaryMultNames = GetContestSetting(item, Default_Renamed)

        item = "CabrilloString"
        Default_Renamed = "SNT, 4,SentNR, 4, CallSign, 13, RCV, 4, RcvNr, 4, Comment, 40"
        CCabrilloString = GetContestSetting(item, Default_Renamed)

        item = "WebAddress"
        Default_Renamed = ""
        CWebAddress = GetContestSetting(item, Default_Renamed)

        item = "GenericPrintString"
        Default_Renamed = "SNT, 4, SentNR, 0, CallSign, 15, RCV, 4, RcvNr, 0, Comment, 12"
        CGenericPrintString = GetContestSetting(item, Default_Renamed)

        item = "GenericPrintStringHeader"
        Default_Renamed = "Date     Time   Freq   Mode MyCall       RST  Snt  Call            RST  Rcvd    Comment"
        CGenericPrintStringHeader = GetContestSetting(item, Default_Renamed)

        item = "MultiplierBands"
        ' The numeric default makes Val apply, so this String field keeps only the leading number
        ' of the value; for example, "3;x" becomes "3".
        Default_Renamed = 1
        CMultiplierBands = GetContestSetting(item, Default_Renamed)

        item = "DigitalModeSqlString"
        Default_Renamed = "False"
        tempstr = GetContestSetting(item, Default_Renamed)
        CDigitalModeSqlString = UCase(tempstr) = "TRUE"


        item = "MultipleSessions"
        Default_Renamed = " "
        CMultipleSessions = GetContestSetting(item, Default_Renamed)

        item = "ResetMultsEverySession"
        Default_Renamed = 0
        ' The numeric default 0 sends the value through Val and then to Boolean. Nonzero gives
        ' True, while text such as True parses as 0 and gives False.
        CIsMultPerSession = GetContestSetting(item, Default_Renamed)

        item = "ResetSNEverySession"
        Default_Renamed = 0
        CIsSNPerSession = GetContestSetting(item, Default_Renamed)

        item = "CabrilloVersion"
        Default_Renamed = "2.0"
        CCabrilloVersion = GetContestSetting(item, Default_Renamed)

        item = "BonusPoints2"
        Default_Renamed = ""
        CBonusPoints2 = GetContestSetting(item, Default_Renamed)
        item = "DoNotCountMeAsMult"
        Default_Renamed = "False"
        tempstr = GetContestSetting(item, Default_Renamed)
        CDoNotCountMeAsMult = UCase(tempstr) = "TRUE"

        item = "DoNotCountMeAsMult2"
        Default_Renamed = "False"
        tempstr = GetContestSetting(item, Default_Renamed)
        CDoNotCountMeAsMult2 = UCase(tempstr) = "TRUE"

        item = "DoNotCountMeAsMult3"
        Default_Renamed = "False"
        tempstr = GetContestSetting(item, Default_Renamed)
        CDoNotCountMeAsMult3 = UCase(tempstr) = "TRUE"

        item = "CountMultOnlyFor"
        Default_Renamed = ""
        CCountMultOnlyFor = GetContestSetting(item, Default_Renamed)

        item = "CountMultOnlyFor2"
        Default_Renamed = ""
        CCountMultOnlyFor2 = GetContestSetting(item, Default_Renamed)

        item = "CountMultOnlyFor3"
        Default_Renamed = ""
        CCountMultOnlyFor3 = GetContestSetting(item, Default_Renamed)

        item = "DoNotCountMultOnlyFor"
        Default_Renamed = ""
        CDoNotCountMultOnlyFor = GetContestSetting(item, Default_Renamed)

        item = "DoNotCountMultOnlyFor2"
        Default_Renamed = ""
        CDoNotCountMultOnlyFor2 = GetContestSetting(item, Default_Renamed)

        item = "DoNotCountMultOnlyFor3"
        Default_Renamed = ""
        CDoNotCountMultOnlyFor3 = GetContestSetting(item, Default_Renamed)
        item = "CountMultOnlyForSec"
        Default_Renamed = ""
        CCountMultOnlyForSec = GetContestSetting(item, Default_Renamed)

        item = "CountMultOnlyForSec2"
        Default_Renamed = ""
        CCountMultOnlyForSec2 = GetContestSetting(item, Default_Renamed)

        item = "CountMultOnlyForSec3"
        Default_Renamed = ""
        CCountMultOnlyForSec3 = GetContestSetting(item, Default_Renamed)

        item = "QsoNumbersByBand"
        ' The numeric default means the stored string is the Val result, for example "1".
        Default_Renamed = 0
        CQsoNumbersByBand = GetContestSetting(item, Default_Renamed)

        item = "MultMult"
        Default_Renamed = 1
        CMultMult = GetContestSetting(item, Default_Renamed)

        item = "MultMult2"
        Default_Renamed = 1
        CMultMult2 = GetContestSetting(item, Default_Renamed)

        item = "MultMult3"
        Default_Renamed = 1
        CMultMult3 = GetContestSetting(item, Default_Renamed)

        item = "SingleOpCountableBandChange"
        Default_Renamed = "False"
        tempstr = GetContestSetting(item, Default_Renamed)
        CIsSingleOpCountBandChange = UCase(tempstr) = "TRUE"

        item = "MultiOpCountableBandChange"
        Default_Renamed = "False"
        tempstr = GetContestSetting(item, Default_Renamed)
        CIsMultiOpCountBandChange = UCase(tempstr) = "TRUE"


        item = "CountBandOrModeChange"
        Default_Renamed = "False"
        tempstr = GetContestSetting(item, Default_Renamed)
        CIsCountBandOrModeChange = UCase(tempstr) = "TRUE"

        item = "SOBandChangeCountMax"
        Default_Renamed = 0
        CSOBandChangeCountMax = GetContestSetting(item, Default_Renamed)

        item = "MOBandChangeCountMax"
        Default_Renamed = 0
        CMOBandChangeCountMax = GetContestSetting(item, Default_Renamed)


        item = "CountBandChangesPerContest"
        Default_Renamed = "False"
        tempstr = GetContestSetting(item, Default_Renamed)
        CCountBandChangesPerContest = UCase(tempstr) = "TRUE"

        item = "CountBandChangesPerPeriod"
        Default_Renamed = "False"
        tempstr = GetContestSetting(item, Default_Renamed)
        CCountBandChangesPerPeriod = UCase(tempstr) = "TRUE"

        item = "SOBandChangeTimerDuration"
        Default_Renamed = 0
        CSOBandChangeTimerDuration = GetContestSetting(item, Default_Renamed)

        item = "MOBandChangeTimerDuration"
        Default_Renamed = 0
        CMOBandChangeTimerDuration = GetContestSetting(item, Default_Renamed)

        item = "PointsMultAtTimeLocal"
        ' A missing key gives a blank default here, not the example list used in the field
        ' initializer; the same holds for the PointsMult keys below.
        Default_Renamed = " "
        CPointsMultAtTimeLocal = GetContestSetting(item, Default_Renamed)

        item = "PointsMultAtTimeGMT"
        Default_Renamed = " "
        CPointsMultAtTimeGMT = GetContestSetting(item, Default_Renamed)

        item = "PointsMultByMode"
        Default_Renamed = " "
        CPointsMultByMode = GetContestSetting(item, Default_Renamed)

        item = "PointsMultByBand"
        Default_Renamed = " "
        CPointsMultByBand = GetContestSetting(item, Default_Renamed)

        item = "PointsMultByContinent"
        Default_Renamed = " "
        CPointsMultByContinent = GetContestSetting(item, Default_Renamed)

        item = "PointsMultByCountry"
        Default_Renamed = " "
        CPointsMultByCountry = GetContestSetting(item, Default_Renamed)

        item = "PointsMultByCategory"
        Default_Renamed = " "
        CPointsMultByCategory = GetContestSetting(item, Default_Renamed)

        item = "UsesLASTEXCHmacro"
        Default_Renamed = "False"
        tempstr = GetContestSetting(item, Default_Renamed)
        CUsesLASTEXCHmacro = UCase(tempstr) = "TRUE"

        item = "DupeQSOMinutesAgo"
        Default_Renamed = ""
        tempstr = GetContestSetting(item, Default_Renamed)
        CDupeQSOMinutesAgo = UCase(tempstr)

        item = "PowerMult"
        Default_Renamed = ""
        tempstr = GetContestSetting(item, Default_Renamed)
        CPowerMult = UCase(tempstr)

        item = "OverlayCategory"
        Default_Renamed = ""
        tempstr = GetContestSetting(item, Default_Renamed)
        COverlayCategory = UCase(tempstr)

        item = "SelfSpotAllowed"
        Default_Renamed = "False"
        tempstr = GetContestSetting(item, Default_Renamed)
        CSelfSpotAllowed = UCase(tempstr) = "TRUE"


    End Sub

    ''' <summary>
    ''' Fills Names and returns the upper index of the matched names, which is the count minus one.
    ''' When nothing matches, it returns -1 and leaves Names untouched. For example, a.udc, b.udc
    ''' and c.udc give a three-entry array and a return of 2.
    ''' </summary>
    Public Function CountFiles(DirPath As String, ByRef Names As String()) As Integer
        Dim Cnt As Integer
        Dim FileOrDir As String
        Dim tNames(0) As String
        Dim n As Integer

        Cnt = 0

        ' The attribute flags add read-only, hidden, system and archive files to the normal ones.
        ' Directories are not requested.
        FileOrDir = Dir(DirPath, FileAttribute.ReadOnly Or FileAttribute.Hidden Or FileAttribute.System Or FileAttribute.Archive)

        If FileOrDir <> "" Then
            tNames(0) = FileOrDir

            Do
                ' Dir with no arguments continues the previous search, so no other Dir call may
                ' run inside this loop.
                FileOrDir = Dir()
                If FileOrDir = "" Then Exit Do

                ' tNames(0) is already filled at this point, so n is always UBound + 1 and the
                ' array grows by one slot per name.
                n = IIf(tNames(0) = "", 0, UBound(tNames) + 1)
                ReDim Preserve tNames(n)
                tNames(n) = FileOrDir
            Loop
        Else
            Cnt = -1
            ' Jumps past the assignment, so Names keeps whatever the caller passed in.
            GoTo CountFiles_Err
        End If

        Cnt = UBound(tNames)

        Names = tNames

CountFiles_Err:

        Return Cnt

    End Function

    ''' <summary>
    ''' The file is rewritten only when its first line does not end in CR LF. ReadAllLines splits on
    ''' CR, LF or CR LF, and each line is written back ending in CR LF, whatever the platform's newline.
    ''' </summary>
    Private Sub ReplaceBadEol(ByVal fullName As String)
        ' Only the first line is examined, so a file whose first line ends in CR LF is left as is.
        ' When a rewrite is needed, the temp file is written in full before the original is
        ' deleted and replaced, so a failure while writing leaves the original in place.
        If Not FirstLineEndsWithCrLf(fullName) Then
            MsgBox("UDC file " & fullName & " has incorrect line terminator (CR or LF). It will be fixed automatically.")
            Dim data() As String = GetFileContent(fullName)
            Dim tmpFile As String = fullName & fileNamePostFix
            ' Every line, the last one included, gets a trailing CR LF.
            File.WriteAllText(tmpFile, String.Concat(data.Select(Function(l) l & vbCrLf)))
            File.Delete(fullName)
            File.Move(tmpFile, fullName)
        End If
    End Sub

    ''' <summary>
    ''' None means the end of the file was reached with no CR or LF after the offset.
    ''' </summary>
    Private Enum Terminators
        None
        CrLf
        Lf
        Cr
    End Enum

    ''' <summary>
    ''' Scans from byte offset length to the first CR or LF, skipping every other character. length
    ''' is a character count used as a byte offset, so an offset that falls short, as with a
    ''' byte-order mark or multi-byte characters, still reaches the terminator. Example: for
    ''' "Name=X" CR LF, the scan seeks 6, reads 13 then 10, and returns CrLf.
    ''' </summary>
    Private Function GetTerminator(ByVal fileName As String, ByVal length As Integer) As Terminators
        Using sr As New StreamReader(fileName)
            sr.BaseStream.Seek(length, SeekOrigin.Begin)
            Dim ch As Integer = sr.Read()
            While ch <> -1
                ' A CR followed by anything other than LF, or a CR at the end of the file, counts
                ' as a lone CR.
                If ch = 13 Then
                    ch = sr.Read()

                    If ch = 10 Then
                        Return Terminators.CrLf
                    End If

                    Return Terminators.Cr
                End If

                If ch = 10 Then
                    Return Terminators.Lf
                End If

                ch = sr.Read()
            End While
        End Using

        Return Terminators.None
    End Function

    ''' <summary>
    ''' Reads the first line only to learn its length. A missing or whitespace-only first line
    ''' counts as correct, so it never triggers a rewrite. A one-line file with no terminator gives
    ''' None, and so False.
    ''' </summary>
    Private Function FirstLineEndsWithCrLf(ByVal fileName As String) As Boolean
        Using sr As New StreamReader(fileName)
            Dim str As String = sr.ReadLine()
            Dim len As Integer = If(str Is Nothing, 0, str.Length)

            If String.IsNullOrWhiteSpace(str) Then
                Return True
            End If

            If GetTerminator(fileName, len) <> Terminators.CrLf Then
                Return False
            End If

            Return True
        End Using
    End Function

    ''' <summary>
    ''' Returns the file's lines with their terminators removed. ReplaceBadEol adds CR LF back to
    ''' each one.
    ''' </summary>
    Private Function GetFileContent(ByVal fileName As String) As String()
        Return File.ReadAllLines(fileName)
    End Function
End Module
End Namespace
