' Saves the current operator's preferences to a per-operator file named after the operator. The
' name is checked first, and the method exits without a message if it is missing, empty or not
' purely letters and digits, or if the skins-and-layouts folder is missing. Each value is then
' written as its own key in the "Settings" section, and the key maps are saved for the same
' operator. userfname is not declared in this method, so the path built here stays in it after the
' call returns.
Namespace AlleRel.Net
Partial Module AlleRelCommon

  ''' <summary>
  ''' Oper is used as the file name, so it decides which file is overwritten. The caller gets no
  ''' result and no exception, so it cannot tell whether anything was written.
  ''' </summary>
  Public Sub SaveOperatorSettings(ByVal Oper As String)
    Try
      ' The Nothing test has to come before the Length test, because reading Length on Nothing
      ' would throw. This way a missing name exits quietly instead of reaching HandleError.
      If IsNothing(Oper) Then Exit Sub
      If Oper.Length = 0 Then Exit Sub
      ' The folder is never created here. If it is missing, no settings and no key maps are saved.
      If Not IO.Directory.Exists(FilePathMgr.FolderPathUserSkinsAndLayouts) Then Exit Sub
      ' Only letters and digits pass, so the name cannot carry separators, dots or spaces out of
      ' the folder. For example, "K1ABC" passes, but "K1/P" and "..\x" exit. Char.IsLetterOrDigit
      ' also accepts non-ASCII letters and digits.
      If (Not Oper.All(Function(ch As Char) Char.IsLetterOrDigit(ch))) Then Exit Sub

      ' For Oper "K1ABC" this gives the folder path followed by "\K1ABC.settings". One file is
      ' used per operator name.
      userfname = FilePathMgr.FolderPathUserSkinsAndLayouts & "\" & Oper & ".settings"
      ' The file is made to exist before the first write, so every following call targets an
      ' existing file.
      NorveNix.IniFileAccessor.EnsureFileExists(userfname)

      ' Each call sets one key in the "Settings" section. Keys already in the file that are not
      ' written below are left alone. The order of the writes does not matter, because no write
      ' depends on another.
      WritePrivateProfileString("Settings", "CQ Repeat", IsCQRepeat, userfname)
      WritePrivateProfileString("Settings", "Repeat Time", RepeatTime, userfname)
      WritePrivateProfileString("Settings", "Repeat Time CW", RepeatTimeCW, userfname)
      WritePrivateProfileString("Settings", "Repeat Time SSB", RepeatTimeSSB, userfname)
      WritePrivateProfileString("Settings", "Repeat Time Digi", RepeatTimeDigi, userfname)

      WritePrivateProfileString("Settings", "IsRandomizeSpots", IsRandomizeSpots, userfname)
      ' The three tolerances are scaled by 1000 before storing, so code that reads them must
      ' divide by 1000 again. For example, a tolerance of 0.05 is stored as 50.
      WritePrivateProfileString("Settings", "SSB Tuning Tolerance", SSBTuningTolerance * 1000, userfname)
      WritePrivateProfileString("Settings", "CW Tuning Tolerance", CWTuningTolerance * 1000, userfname)
      WritePrivateProfileString("Settings", "RTTY Tuning Tolerance", RTTYTuningTolerance * 1000, userfname)
      WritePrivateProfileString("Settings", "CW Up Down Increment", CWUpDownIncrement, userfname)
      WritePrivateProfileString("Settings", "SSB Up Down Increment", SSBUpDownIncrement, userfname)
      WritePrivateProfileString("Settings", "PageUp PageDn Increment", PgUpPgDnIncrement, userfname)
      WritePrivateProfileString("Settings", "CW PgUpDn Keybd Incr", CwSpeedKeyIncr, userfname)
      WritePrivateProfileString("Settings", "CW PgUpDn Keybd Incr2", CwSpeedKeyIncr2, userfname)
      WritePrivateProfileString("Settings", "Send Corrected Call", IsSendCorrectedCall, userfname)
      WritePrivateProfileString("Settings", "Send Partial Calls", IsSendPartialCalls, userfname)
      WritePrivateProfileString("Settings", "ESMModeCW", IsESMModeCW, userfname)
      WritePrivateProfileString("Settings", "ESMModeSSB", IsESMModeSSB, userfname)
      WritePrivateProfileString("Settings", "ESMModeRTTY", IsESMModeRTTY, userfname)
      WritePrivateProfileString("Settings", "Show Question Mark", IsShowQuestionMark, userfname)
      WritePrivateProfileString("Settings", "AutoSend Threshold", AutoSendChars, userfname)
      WritePrivateProfileString("Settings", "Dual Rx", IsDualRx, userfname)
      ' Per-radio values use indexes 1 and 2, one key for each radio. Index 0 of the array is not
      ' saved.
      WritePrivateProfileString("Settings", "ReverseCWModeRadio1", IsReverseCw(1), userfname)
      WritePrivateProfileString("Settings", "ReverseCWModeRadio2", IsReverseCw(2), userfname)
      WritePrivateProfileString("Settings", "DisableSO1VStereoKey", IsDisableStereoKey, userfname)
      WritePrivateProfileString("Settings", "EWFreqTuningIndicator", EWFreqTuningIndicator, userfname)
      WritePrivateProfileString("Settings", "Leading Zero Filled", IsLeadingZeroFilled, userfname)
      WritePrivateProfileString("Settings", "Stop Sending CQ", IsStopSendingCQ, userfname)
      WritePrivateProfileString("Settings", "Fill Exchange", IsFillExchange, userfname)
      WritePrivateProfileString("Settings", "Work Dupes", IsWorkDupes, userfname)
      WritePrivateProfileString("Settings", "Contest Word Spacing", IsContestWordSpacing, userfname)
      WritePrivateProfileString("Settings", "Cut Numbers", IsCutNumbers, userfname)
      WritePrivateProfileString("Settings", "Cut Number Style", CutNumbersStyle, userfname)
      WritePrivateProfileString("Settings", "Winkey Keying Mode", KeyingMode, userfname)
      WritePrivateProfileString("Settings", "Winkey SideTone", IsWinkeySidetone, userfname)
      WritePrivateProfileString("Settings", "Winkey PaddleOnlySideTone", IsWinkeyPaddleOnlySidetone, userfname)
      WritePrivateProfileString("Settings", "Winkey Tone Frequency", WinkeyToneFreq, userfname)
      WritePrivateProfileString("Settings", "ReversePaddles", IsReversePaddles, userfname)
      WritePrivateProfileString("Settings", "Winkey IgnorePot", IgnoreWinkeyPot, userfname)
      WritePrivateProfileString("Settings", "Winkey UsePot", UseWinkeyPot, userfname)
      WritePrivateProfileString("Settings", "Winkey Independent Pot", UseIndependentPot, userfname)
      WritePrivateProfileString("Settings", "Winkey Autospace", IsWinkeyAutospace, userfname)
      WritePrivateProfileString("Settings", "IsSCPShowLog", IsSCPShowLog, userfname)
      WritePrivateProfileString("Settings", "IsSCPShowMaster", IsSCPShowMaster, userfname)
      WritePrivateProfileString("Settings", "IsSCPShowTelnet", IsSCPShowTelnet, userfname)
      WritePrivateProfileString("Settings", "IsSCPShowCallHistory", IsSCPShowCallHistory, userfname)
      WritePrivateProfileString("Settings", "IsSCPShowReverseLookup", IsSCPShowReverseLookup, userfname)
      WritePrivateProfileString("Settings", "IsSCPShowExch", IsSCPShowExch, userfname)
      WritePrivateProfileString("Settings", "IsSCPSortingFavorEndCharDifferences", IsSCPSortingFavorEndCharDifferences, userfname)
      WritePrivateProfileString("Settings", "IsSCPAllowYankOfDupes", IsSCPAllowYankOfDupes, userfname)
      WritePrivateProfileString("Settings", "SCPReverseLookupThreshold", SCPReverseLookupThreshold, userfname)
      WritePrivateProfileString("Settings", "ScpTelnetCallThreshold", ScpTelnetCallThreshold, userfname)
      ' YankConfigString is stored as given. The text is not escaped, so it must fit on one line
      ' of the file to read back whole.
      WritePrivateProfileString("Settings", "YankConfigString", YankConfigString, userfname)
      WritePrivateProfileString("Settings", "IsMuteMic", IsMuteMic, userfname)
      WritePrivateProfileString("Settings", "ClearPopulatedExch", IsClearPopulatedExch, userfname)
      WritePrivateProfileString("Settings", "IsShowFontSizers", IsShowFontSizers, userfname)
      WritePrivateProfileString("Settings", "ToolTipStyle", ToolTipStyle, userfname)
      WritePrivateProfileString("Settings", "EntryTextBoxColorStyle", EntryTextBoxColorStyle, userfname)
      WritePrivateProfileString("Settings", "IsSnapWindows", IsSnapWindows, userfname)
      WritePrivateProfileString("Settings", "Call History Lookup", IsCallHistoryLookup, userfname)
      WritePrivateProfileString("Settings", "Show NonWorkable Spots", IsShowNonWorkableSpots, userfname)
      WritePrivateProfileString("Settings", "Spot All S&P QSOs", IsSpotAllNonRunQSOs, userfname)
      WritePrivateProfileString("Settings", "Spot all calls locally", IsSpotAllCallsLocally, userfname)
      ' As with reverse CW above, the band and mode display options are saved for indexes 1 and 2
      ' only. Each index gets its own numbered key.
      WritePrivateProfileString("Settings", "Show Bands Option 1", MultBandDisplay(1), userfname)
      WritePrivateProfileString("Settings", "Show Bands Option 2", MultBandDisplay(2), userfname)
      WritePrivateProfileString("Settings", "Show Mode Option 1", ShowModeOption(1), userfname)
      WritePrivateProfileString("Settings", "Show Mode Option 2", ShowModeOption(2), userfname)
      WritePrivateProfileString("Settings", "StereoMode Toggle", IsStereoToggleMode, userfname)
      WritePrivateProfileString("Settings", "CQButton", CQButton, userfname)
      WritePrivateProfileString("Settings", "ExchangeButton", ExchangeButton, userfname)
      WritePrivateProfileString("Settings", "TUButton", TUButton, userfname)
      WritePrivateProfileString("Settings", "HisCallButton", HisCallButton, userfname)
      WritePrivateProfileString("Settings", "MyCallButton", MyCallButton, userfname)
      WritePrivateProfileString("Settings", "AgainButton", AgainButton, userfname)
      WritePrivateProfileString("Settings", "DupeButton", DupeButton, userfname)
      WritePrivateProfileString("Settings", "NextCallButton", NextCallButton, userfname)
      WritePrivateProfileString("Settings", "CallExchSeparator", CallExchSeparator, userfname)
      WritePrivateProfileString("Settings", "InsKeycode", InsKeycode, userfname)
      WritePrivateProfileString("Settings", "TULogKeycode", TULogKeycode, userfname)
      WritePrivateProfileString("Settings", "Play Dupe Sound", IsPlayDupeEnabled, userfname)
      WritePrivateProfileString("Settings", "Play QSOError Sound", IsPlayQSOErrorEnabled, userfname)
      WritePrivateProfileString("Settings", "Play Mult Sound", IsPlayMultEnabled, userfname)
      WritePrivateProfileString("Settings", "Play MultiMult Sound", IsPlayMultiMultEnabled, userfname)
      WritePrivateProfileString("Settings", "Play IsSplit Sound", IsPlayIsSplitEnabled, userfname)
      ' Only the AHK file's name is recorded here, not its contents.
      WritePrivateProfileString("Settings", "AHKFile", AHK_File_Name, userfname)
      ' The CW echo flag and tone frequency are taken from the CWSound object rather than from
      ' fields of this module.
      WritePrivateProfileString("Settings", "Echo CW", CWSound.IsEchoCW, userfname)
      WritePrivateProfileString("Settings", "CW Sound Freq", CWSound.Frequency, userfname)

      ' Key maps are saved only after every settings write has succeeded. An exception in any
      ' write above skips this call, and the keys already written remain in the file.
      SaveOperatorKeyMaps(Oper)

    Catch ex As Exception
      ' Any failure, including one raised inside SaveOperatorKeyMaps, is passed to HandleError
      ' with empty context strings. It is not rethrown, so the caller carries on as if the save
      ' had finished.
      HandleError(ex, "", "", "")
    End Try

  End Sub

  End Module
End Namespace
