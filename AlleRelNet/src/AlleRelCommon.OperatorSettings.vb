Namespace AlleRel.Net
Partial Module AlleRelCommon

    ''' <summary>
    ''' Reads back what SaveOperatorSettings wrote for this operator (the settings file in the skins
    ''' and layouts folder), then the operator's key maps. A setting missing from the file keeps its
    ''' present value; without a file only the key maps are loaded. The tolerances are stored at 1000
    ''' times their value, as SaveOperatorSettings writes them.
    ''' </summary>
    Public Sub LoadOperatorSettings(ByVal Oper As String)
        Try
            If String.IsNullOrEmpty(Oper) Then Exit Sub
            If Not Oper.All(Function(ch As Char) Char.IsLetterOrDigit(ch)) Then Exit Sub
            Dim settingsFile As String = FilePathMgr.FolderPathUserSkinsAndLayouts & "\" & Oper & ".settings"
            If IO.File.Exists(settingsFile) Then
                userfname = settingsFile
                IsCQRepeat = CBool(OperatorSetting("CQ Repeat", IsCQRepeat))
                RepeatTime = CInt(Val(OperatorSetting("Repeat Time", RepeatTime)))
                RepeatTimeCW = CInt(Val(OperatorSetting("Repeat Time CW", RepeatTimeCW)))
                RepeatTimeSSB = CInt(Val(OperatorSetting("Repeat Time SSB", RepeatTimeSSB)))
                RepeatTimeDigi = CInt(Val(OperatorSetting("Repeat Time Digi", RepeatTimeDigi)))
                IsRandomizeSpots = CBool(OperatorSetting("IsRandomizeSpots", IsRandomizeSpots))
                SSBTuningTolerance = CDbl(CvtToLocalNumberString(OperatorSetting("SSB Tuning Tolerance", SSBTuningTolerance * 1000))) / 1000
                CWTuningTolerance = CDbl(CvtToLocalNumberString(OperatorSetting("CW Tuning Tolerance", CWTuningTolerance * 1000))) / 1000
                RTTYTuningTolerance = CDbl(CvtToLocalNumberString(OperatorSetting("RTTY Tuning Tolerance", RTTYTuningTolerance * 1000))) / 1000
                CWUpDownIncrement = CDbl(CvtToLocalNumberString(OperatorSetting("CW Up Down Increment", CWUpDownIncrement)))
                SSBUpDownIncrement = CDbl(CvtToLocalNumberString(OperatorSetting("SSB Up Down Increment", SSBUpDownIncrement)))
                PgUpPgDnIncrement = CDbl(CvtToLocalNumberString(OperatorSetting("PageUp PageDn Increment", PgUpPgDnIncrement)))
                CwSpeedKeyIncr = CInt(Val(OperatorSetting("CW PgUpDn Keybd Incr", CwSpeedKeyIncr)))
                CwSpeedKeyIncr2 = CInt(Val(OperatorSetting("CW PgUpDn Keybd Incr2", CwSpeedKeyIncr2)))
                IsSendCorrectedCall = CBool(OperatorSetting("Send Corrected Call", IsSendCorrectedCall))
                IsSendPartialCalls = CBool(OperatorSetting("Send Partial Calls", IsSendPartialCalls))
                IsESMModeCW = CBool(OperatorSetting("ESMModeCW", IsESMModeCW))
                IsESMModeSSB = CBool(OperatorSetting("ESMModeSSB", IsESMModeSSB))
                IsESMModeRTTY = CBool(OperatorSetting("ESMModeRTTY", IsESMModeRTTY))
                IsShowQuestionMark = CBool(OperatorSetting("Show Question Mark", IsShowQuestionMark))
                AutoSendChars = CInt(Val(OperatorSetting("AutoSend Threshold", AutoSendChars)))
                IsDualRx = CBool(OperatorSetting("Dual Rx", IsDualRx))
                If IsReverseCw IsNot Nothing AndAlso UBound(IsReverseCw) >= 2 Then IsReverseCw(1) = CBool(OperatorSetting("ReverseCWModeRadio1", IsReverseCw(1)))
                If IsReverseCw IsNot Nothing AndAlso UBound(IsReverseCw) >= 2 Then IsReverseCw(2) = CBool(OperatorSetting("ReverseCWModeRadio2", IsReverseCw(2)))
                IsDisableStereoKey = CBool(OperatorSetting("DisableSO1VStereoKey", IsDisableStereoKey))
                EWFreqTuningIndicator = CBool(OperatorSetting("EWFreqTuningIndicator", EWFreqTuningIndicator))
                IsLeadingZeroFilled = CBool(OperatorSetting("Leading Zero Filled", IsLeadingZeroFilled))
                IsStopSendingCQ = CBool(OperatorSetting("Stop Sending CQ", IsStopSendingCQ))
                IsFillExchange = CBool(OperatorSetting("Fill Exchange", IsFillExchange))
                IsWorkDupes = CBool(OperatorSetting("Work Dupes", IsWorkDupes))
                IsContestWordSpacing = CBool(OperatorSetting("Contest Word Spacing", IsContestWordSpacing))
                IsCutNumbers = CBool(OperatorSetting("Cut Numbers", IsCutNumbers))
                CutNumbersStyle = CInt(Val(OperatorSetting("Cut Number Style", CutNumbersStyle)))
                KeyingMode = CInt(Val(OperatorSetting("Winkey Keying Mode", KeyingMode)))
                IsWinkeySidetone = CBool(OperatorSetting("Winkey SideTone", IsWinkeySidetone))
                IsWinkeyPaddleOnlySidetone = CBool(OperatorSetting("Winkey PaddleOnlySideTone", IsWinkeyPaddleOnlySidetone))
                WinkeyToneFreq = CInt(Val(OperatorSetting("Winkey Tone Frequency", WinkeyToneFreq)))
                IsReversePaddles = CBool(OperatorSetting("ReversePaddles", IsReversePaddles))
                IgnoreWinkeyPot = CBool(OperatorSetting("Winkey IgnorePot", IgnoreWinkeyPot))
                UseWinkeyPot = CBool(OperatorSetting("Winkey UsePot", UseWinkeyPot))
                UseIndependentPot = CBool(OperatorSetting("Winkey Independent Pot", UseIndependentPot))
                IsWinkeyAutospace = CBool(OperatorSetting("Winkey Autospace", IsWinkeyAutospace))
                IsSCPShowLog = CBool(OperatorSetting("IsSCPShowLog", IsSCPShowLog))
                IsSCPShowMaster = CBool(OperatorSetting("IsSCPShowMaster", IsSCPShowMaster))
                IsSCPShowTelnet = CBool(OperatorSetting("IsSCPShowTelnet", IsSCPShowTelnet))
                IsSCPShowCallHistory = CBool(OperatorSetting("IsSCPShowCallHistory", IsSCPShowCallHistory))
                IsSCPShowReverseLookup = CBool(OperatorSetting("IsSCPShowReverseLookup", IsSCPShowReverseLookup))
                IsSCPShowExch = CBool(OperatorSetting("IsSCPShowExch", IsSCPShowExch))
                IsSCPSortingFavorEndCharDifferences = CBool(OperatorSetting("IsSCPSortingFavorEndCharDifferences", IsSCPSortingFavorEndCharDifferences))
                IsSCPAllowYankOfDupes = CBool(OperatorSetting("IsSCPAllowYankOfDupes", IsSCPAllowYankOfDupes))
                SCPReverseLookupThreshold = CByte(Val(OperatorSetting("SCPReverseLookupThreshold", SCPReverseLookupThreshold)))
                ScpTelnetCallThreshold = CByte(Val(OperatorSetting("ScpTelnetCallThreshold", ScpTelnetCallThreshold)))
                YankConfigString = OperatorSetting("YankConfigString", YankConfigString)
                IsMuteMic = CBool(OperatorSetting("IsMuteMic", IsMuteMic))
                IsClearPopulatedExch = CBool(OperatorSetting("ClearPopulatedExch", IsClearPopulatedExch))
                IsShowFontSizers = CBool(OperatorSetting("IsShowFontSizers", IsShowFontSizers))
                ToolTipStyle = OperatorSetting("ToolTipStyle", ToolTipStyle)
                EntryTextBoxColorStyle = OperatorSetting("EntryTextBoxColorStyle", EntryTextBoxColorStyle)
                IsSnapWindows = CBool(OperatorSetting("IsSnapWindows", IsSnapWindows))
                IsCallHistoryLookup = CBool(OperatorSetting("Call History Lookup", IsCallHistoryLookup))
                IsShowNonWorkableSpots = CBool(OperatorSetting("Show NonWorkable Spots", IsShowNonWorkableSpots))
                IsSpotAllNonRunQSOs = CBool(OperatorSetting("Spot All S&P QSOs", IsSpotAllNonRunQSOs))
                IsSpotAllCallsLocally = CBool(OperatorSetting("Spot all calls locally", IsSpotAllCallsLocally))
                If MultBandDisplay IsNot Nothing AndAlso UBound(MultBandDisplay) >= 2 Then MultBandDisplay(1) = CInt(Val(OperatorSetting("Show Bands Option 1", MultBandDisplay(1))))
                If MultBandDisplay IsNot Nothing AndAlso UBound(MultBandDisplay) >= 2 Then MultBandDisplay(2) = CInt(Val(OperatorSetting("Show Bands Option 2", MultBandDisplay(2))))
                If ShowModeOption IsNot Nothing AndAlso UBound(ShowModeOption) >= 2 Then ShowModeOption(1) = CInt(Val(OperatorSetting("Show Mode Option 1", ShowModeOption(1))))
                If ShowModeOption IsNot Nothing AndAlso UBound(ShowModeOption) >= 2 Then ShowModeOption(2) = CInt(Val(OperatorSetting("Show Mode Option 2", ShowModeOption(2))))
                IsStereoToggleMode = CBool(OperatorSetting("StereoMode Toggle", IsStereoToggleMode))
                CQButton = CInt(Val(OperatorSetting("CQButton", CQButton)))
                ExchangeButton = CInt(Val(OperatorSetting("ExchangeButton", ExchangeButton)))
                TUButton = CInt(Val(OperatorSetting("TUButton", TUButton)))
                HisCallButton = CInt(Val(OperatorSetting("HisCallButton", HisCallButton)))
                MyCallButton = CInt(Val(OperatorSetting("MyCallButton", MyCallButton)))
                AgainButton = CInt(Val(OperatorSetting("AgainButton", AgainButton)))
                DupeButton = CInt(Val(OperatorSetting("DupeButton", DupeButton)))
                NextCallButton = CInt(Val(OperatorSetting("NextCallButton", NextCallButton)))
                CallExchSeparator = OperatorSetting("CallExchSeparator", CallExchSeparator)
                InsKeycode = CInt(Val(OperatorSetting("InsKeycode", InsKeycode)))
                TULogKeycode = CInt(Val(OperatorSetting("TULogKeycode", TULogKeycode)))
                IsPlayDupeEnabled = CBool(OperatorSetting("Play Dupe Sound", IsPlayDupeEnabled))
                IsPlayQSOErrorEnabled = CBool(OperatorSetting("Play QSOError Sound", IsPlayQSOErrorEnabled))
                IsPlayMultEnabled = CBool(OperatorSetting("Play Mult Sound", IsPlayMultEnabled))
                IsPlayMultiMultEnabled = CBool(OperatorSetting("Play MultiMult Sound", IsPlayMultiMultEnabled))
                IsPlayIsSplitEnabled = CBool(OperatorSetting("Play IsSplit Sound", IsPlayIsSplitEnabled))
                AHK_File_Name = OperatorSetting("AHKFile", AHK_File_Name)
                If CWSound IsNot Nothing Then CWSound.IsEchoCW = CBool(OperatorSetting("Echo CW", CWSound.IsEchoCW))
                If CWSound IsNot Nothing Then CWSound.Frequency = CInt(Val(OperatorSetting("CW Sound Freq", CWSound.Frequency)))
            End If
            LoadOperatorKeyMaps(Oper)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Function OperatorSetting(ByVal key As String, ByVal current As Object) As String
        Return GetPrivateProfileString("Settings", key, CStr(current), userfname)
    End Function

End Module
End Namespace
