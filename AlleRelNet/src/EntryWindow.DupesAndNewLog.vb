' Tracks contest-session timing, toggles dual receive for two radios on one transceiver, converts
' cut-number keys, validates QSO-party county exchanges, fills exchange fields, converts an .mdb
' log into a new database, and handles several menu items. ResetDupes parses a start/duration
' string into the shared ResetDupesTime and TourDurationMin. InitNewTour later reads those two
' values to roll the session forward and reset per-session data. CtrlAltD and So2vStereo both flip
' IsDualRx, copy the menu check into the other entry window and persist it. TryCreateNewDxLogDb
' opens a new database, migrates tables into it, and either reloads everything or reopens the
' previous database on failure.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports AlleRel.Net.SharedCode

Namespace AlleRel.Net
Partial Public Class EntryWindow
    Inherits CYRETECBaseForm

#Region "Component Declarations"

#End Region


    ''' <summary>
    ''' Digital modes use the stacked-call lookup and other modes the best-spot search, both at the
    ''' radio's current frequency. Any returned object makes the result True.
    ''' </summary>
    Private Function IsSpotAtFreq() As Boolean

        Dim sr As PacketSpot
        IsSpotAtFreq = False

        If IsDigital() Then
            sr = PacketManager.GetNextStackedCallAtFrequency(MyRadio().Frequency(), True)
        Else
            sr = PacketManager.TryFindBestSpotAtFrequency(MyRadio().Frequency(), True)
        End If

        If Not IsNotObject(sr) Then
            IsSpotAtFreq = True
        End If
    End Function

    ''' <summary>
    ''' TourSettings is "start/duration", each part in M, MM, HMM or HHMM digit form. For example
    ''' "1230/240" gives a start of 12:30 UTC today and a duration of 2*60+40 = 160 minutes. The
    ''' start is then shifted into the session window that contains the present time.
    ''' </summary>
    Sub ResetDupes(Optional ByVal TourSettings As String = "")

        Try

            ' With no argument the method only reports the current session, or that none is set,
            ' and changes nothing. A value of 1900-01-01 marks "not set" throughout.
            If Len(TourSettings) = 0 Then
                If ResetDupesTime <> New DateTime(1900, 1, 1, 0, 0, 0) Then
                    MsgBox(Me("CURSESSBEGANATP1") & Format(ResetDupesTime, "h mm  ss tt") & Me("SESSDURATION") & CStr(TourDurationMin) & Me("MINUTES"))
                    Exit Sub
                Else
                    MsgBox(Me("SESSPARAMSNOTSET"))
                    Exit Sub
                End If
            End If

            ' The slash separates start from duration, so input without one is rejected before
            ' splitting.
            If InStr(TourSettings, "/") = 0 Then
                ShowStatus(Me("WRONGPARAM") & TourSettings, True, False, 1, False)
                Exit Sub
            End If
            Dim arrSessionParameters() As String
            arrSessionParameters = Split(TourSettings, "/")

            ' A start part of one character or none means "start now"; this is handled in the Else
            ' branch.
            If Len(arrSessionParameters(0)) > 1 Then
                If IsNumeric(arrSessionParameters(0)) Then
                    ' HHMM values of 2400 or more are rejected before any time is computed.
                    If CShort(arrSessionParameters(0)) >= 2400 Then
                        ShowStatus(Me("VALUETOOHIGH") & arrSessionParameters(0), True, False, 1, False)
                        Exit Sub
                    End If
                    ' DateValue truncates the UTC now to midnight, and the parsed minutes are
                    ' added onto that.
                    ResetDupesTime = DateValue(CStr(GMTNow))
                    ' Two digits are minutes past midnight, e.g. "45" gives 00:45.
                    If Len(arrSessionParameters(0)) = 2 Then
                        ResetDupesTime = DateAdd(DateInterval.Minute, CShort(arrSessionParameters(0)), ResetDupesTime)
                    End If

                    ' Three digits split into a one-digit hour and two-digit minutes, e.g. "930"
                    ' is 9*60+30 = 570 minutes, i.e. 09:30.
                    If Len(arrSessionParameters(0)) = 3 Then

                        ResetDupesTime = DateAdd(DateInterval.Minute,
                                                 ((CShort(Strings.Left(arrSessionParameters(0), 1)) * 60) + CShort(Strings.Right(arrSessionParameters(0), 2))), ResetDupesTime)
                    End If

                    ' Four digits split two and two, e.g. "1230" is 12*60+30 = 750 minutes, i.e.
                    ' 12:30.
                    If Len(arrSessionParameters(0)) = 4 Then

                        ResetDupesTime = DateAdd(DateInterval.Minute,
                                                 ((CShort(Strings.Left(arrSessionParameters(0), 2)) * 60) + CShort(Strings.Right(arrSessionParameters(0), 2))), ResetDupesTime)
                    End If
                Else
                    ' A non-numeric start clears the session back to the not-set marker.
                    ShowStatus(Me("WRONGPARAMCONTESTSTART") & arrSessionParameters(0), True, False, 1, False)
                    ResetDupesTime = New DateTime(1900, 1, 1, 0, 0, 0)
                    Exit Sub
                End If
            Else
                ' Rounds the start up to the next whole minute using the seconds of Now, e.g. at
                ' 14:05:20 it adds 40 seconds to give 14:06:00.
                ResetDupesTime = GMTNow()

                ResetDupesTime = DateAdd(DateInterval.Second, 60 - DatePart(DateInterval.Second, Now), ResetDupesTime)
            End If
            ' A duration part of one character or none skips parsing, window alignment and the
            ' wipe, leaving TourDurationMin as it was.
            If Len(arrSessionParameters(1)) > 1 Then
                If IsNumeric(arrSessionParameters(1)) Then
                    ' Durations below 5 minutes or of 2400 and up are rejected. ResetDupesTime
                    ' keeps the start already computed above.
                    If CShort(arrSessionParameters(1)) >= 2400 Or CShort(arrSessionParameters(1)) < 5 Then
                        ShowStatus(Me("VALUETOOHIGH2") & arrSessionParameters(1), True, False, 1, False)
                        Exit Sub
                    End If
                    ' Same digit forms as the start: "30" is 30 minutes, "130" is 90 and "1200" is
                    ' 720.
                    If Len(arrSessionParameters(1)) = 2 Then
                        TourDurationMin = CInt(arrSessionParameters(1))
                    End If

                    If Len(arrSessionParameters(1)) = 3 Then
                        TourDurationMin = (CInt(Strings.Left(arrSessionParameters(1), 1)) * 60) + CInt(Strings.Right(arrSessionParameters(1), 2))
                    End If

                    If Len(arrSessionParameters(1)) = 4 Then
                        TourDurationMin = (CInt(Strings.Left(arrSessionParameters(1), 2)) * 60) + CInt(Strings.Right(arrSessionParameters(1), 2))
                    End If

                    ' If at least one full duration has passed, the start steps forward. For
                    ' example, start 00:00, duration 240 and now 09:10 step to 04:00 and then
                    ' 08:00, stopping once the difference is no longer below -240. Otherwise a
                    ' future start steps backward until it is at or before now. For example, 12:30
                    ' with duration 60 and now 09:10 ends at 08:30.
                    If DateDiff(DateInterval.Minute, ResetDupesTime, GMTNow()) >= TourDurationMin Then
                        While DateDiff(DateInterval.Minute, GMTNow(), ResetDupesTime) < 0 - TourDurationMin
                            ResetDupesTime = DateAdd(DateInterval.Minute, TourDurationMin, ResetDupesTime)
                        End While
                    Else
                        While DateDiff(DateInterval.Minute, GMTNow(), ResetDupesTime) >= 0
                            ResetDupesTime = DateAdd(DateInterval.Minute, 0 - TourDurationMin, ResetDupesTime)
                        End While
                    End If
                    ' When ct is set, the entry is cleared by running the same handler as the Wipe
                    ' button.
                    If Not IsNothing(ct) Then
                        Wipe_Click(Wipe, New EventArgs())
                    End If

                Else
                    ShowStatus(Me("WRONGPARAMSESSDUR") & arrSessionParameters(1), True, False, 1, False)
                    ResetDupesTime = New DateTime(1900, 1, 1, 0, 0, 0)
                    Exit Sub
                End If
            End If


            ShowStatus(Me("SESSIONBEGAN") & Format(ResetDupesTime, "h: mm : ss tt") & Me("SESSIONDUR") &
                       CStr(TourDurationMin) & Me("MINUTES"), True, False, 1, False)
        Catch ex As Exception

            HandleError(ex, "", "", "")

        End Try
    End Sub

    ''' <summary>
    ''' When at least one full duration in seconds has passed since ResetDupesTime (e.g. 60 minutes
    ''' is 3600 s), the start advances by exactly one duration. All spots are re-spotted, and the
    ''' contest flags decide whether per-band mults are refreshed and whether serial numbers are
    ''' cleared with the last contact's sent number reset to 0. A single call advances only one
    ''' step, so a gap of several durations needs several calls to catch up.
    ''' </summary>
    Private Sub InitNewTour()

        Dim ResetTime As Double
        ResetTime = 60 * TourDurationMin

        If DateDiff(DateInterval.Second, ResetDupesTime, GMTNow()) >= ResetTime Then
            ResetDupesTime = DateAdd(DateInterval.Minute, TourDurationMin, ResetDupesTime)
            ShowStatus("Session begins now at  " & Format(ResetDupesTime, "h: mm : ss tt") & ". Duration = " & CStr(TourDurationMin) & Me(ChrW(&H9D) & "MINUTES"), True, False, 1, False)
            PacketManager.ReSpotAll()
            If CIsMultPerSession Then
                Station.RaiseRefreshMultsByBand()
            End If
            If CIsSNPerSession Then
                ClearSerialNumbers(False)
                LastContactLogged(RadioNr).SentNR = 0
            End If
        End If

    End Sub

#Region "Key Handlers"

    ''' <summary>
    ''' SO1V does nothing, and a non-SO2V window opens the dual-receive configuration instead. In
    ''' diversity, only the radio's dual receive is toggled and IsDualRx is left alone. Otherwise
    ''' the "always on" flag is flipped. When it is turned on and the radio isn't already in dual
    ''' receive, the current frequency is sent again through SetFrequency.
    ''' </summary>
    Private Sub CtrlAltD()

        If IsSO1V Then Return
        If Not IsSo2VRadio Then
            mnu_ConfigDualRx_Click(mnu_ConfigDualRx, New System.EventArgs())
            Exit Sub
        End If

        'we are in the two radio SO2V entry window

        If MyRadio.IsDiversity Then
            MyRadio.ToggleDualReceive()
            Exit Sub
        End If

        Select Case IsDualRx
            Case True
                'Was ON turn it off.
                mnu_ConfigDualRx.Checked = False
                IsDualRx = False
                ShowStatusBoth("Dual Rx Always On disabled", False, False)
            Case False
                'Was off turn it on.
                mnu_ConfigDualRx.Checked = True
                IsDualRx = True
                ShowStatusBoth("Dual Rx Always On enabled", False, False)
                If Not MyRadio.IsDualReceive Then
                    MyRadio.SetFrequency(MyRadio.Frequency(), True, False, False, True)
                End If
        End Select
        ' Both entry windows show one shared menu state, and the setting is saved so it persists.
        Station.OtherEntryWindow(RadioNr).mnu_ConfigDualRx.Checked = IsDualRx
        SaveCYRETECSetting("Dual Rx", IsDualRx)
    End Sub


    ''' <summary>
    ''' In SO2R the other window is always made visible. In SO2V only radio 1 acts: the second
    ''' window is hidden in diversity and shown otherwise, and focus then returns to the radio 1
    ''' window.
    ''' </summary>
    Private Sub ShowHideInDiversity()


        Select Case True
            Case IsSO2R
                'if not visible, turn it on
                If Not OtherEntryWindow.Visible Then
                    OtherEntryWindow.Visible = True
                End If
            Case IsSO2V
                If MyRadio.RadioNr = 2 Then Exit Sub
                ' Exiting early when visibility already matches avoids moving focus needlessly.
                If OtherEntryWindow.Visible = Not MyRadio().IsDiversity Then Exit Sub
                OtherEntryWindow.Visible = Not MyRadio().IsDiversity
                Station.EntryWindowFor(1).Focus()
        End Select


    End Sub

    ''' <summary>
    ''' Unlike CtrlAltD, the flag here follows the radio's actual IsDualReceive, and the radio is
    ''' always toggled afterwards. The flag therefore ends up matching the radio's new state. Only
    ''' radio 1 runs this.
    ''' </summary>
    Private Sub So2vStereo()
        ' ========================================================
        'Description: Toggle Dual receive on SO2V
        'Parameters: none
        ' ========================================================

        If Not IsSo2VRadio Or RadioNr = 2 Then
            Exit Sub
        End If

        If MyRadio.IsDiversity Then
            MyRadio.ToggleDualReceive()
            Exit Sub
        End If

        Select Case MyRadio.IsDualReceive
            Case True
                'Was ON turn it off.
                mnu_ConfigDualRx.Checked = False
                IsDualRx = False
                ShowStatusBoth("Dual Rx Always On disabled", False, False)
            Case False
                'Was off turn it on.
                mnu_ConfigDualRx.Checked = True
                IsDualRx = True
                ShowStatusBoth("Dual Rx Always On enabled", False, False)
        End Select
        MyRadio.ToggleDualReceive()

        Station.OtherEntryWindow(RadioNr).mnu_ConfigDualRx.Checked = IsDualRx
        SaveCYRETECSetting("Dual Rx", IsDualRx)



    End Sub

#End Region

#Region "Other"
    ''' <summary>
    ''' Maps cut-number letters to digits: A to 1, N to 9, T and O to 0, E and S to 5, U to 2, D to
    ''' 8. Digits, B, C, P, Q, R and any other code, including lowercase letters, are returned
    ''' unchanged. KeyAscii itself is never modified.
    ''' </summary>
    Private Function CutNumberConv(ByRef KeyAscii As Short) As Short

        CutNumberConv = KeyAscii

        Select Case KeyAscii
            Case Asc("0") To Asc("9")
                'ok
            Case Asc("B"), Asc("C"), Asc("P"), Asc("Q"), Asc("R")
                'ok
            Case Asc("A")
                CutNumberConv = Asc("1")
            Case Asc("N")
                CutNumberConv = Asc("9")
            Case Asc("T"), Asc("O")
                CutNumberConv = Asc("0")
            Case Asc("E"), Asc("S")
                CutNumberConv = Asc("5")
            Case Asc("U")
                CutNumberConv = Asc("2")
            Case Asc("D")
                CutNumberConv = Asc("8")
        End Select

    End Function


#End Region

    Public Sub GetMyNetworkedNumber()

    End Sub

    ''' <summary>
    ''' The static counter survives between ticks. The timer stops, and QSO-number updates are
    ''' allowed again, on the tenth tick (x reaches 9 after nine increments) or earlier on any tick
    ''' where the UTC minute from GetSystemTime is 0. x is reset to 0 for the next time the timer is
    ''' enabled.
    ''' </summary>
    Private Sub WipelogTimer_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles WipelogTimer.Tick

        Static x As Short

        If x >= 9 Then

            WipelogTimer.Enabled = False
            AllowQsonrUpdates = True
            x = 0
            Exit Sub
        End If

        Dim st1 As SYSTEMTIME

        SafeNativeMethods.GetSystemTime(st1)
        If st1.wMinute = 0 Then
            WipelogTimer.Enabled = False
            AllowQsonrUpdates = True
            x = 0
            Exit Sub
        End If

        x += CShort(1)

    End Sub

    ''' <summary>
    ''' Checks the QSOPARTY lookup under four subtypes in turn; the first match returns True.
    ''' </summary>
    Private Function IsValidCountyExchange(ByVal Abbrev As String) As Boolean

        If ValidateInLookup("QSOPARTY", Abbrev, "7QP", False).Length > 0 Then Return True
        If ValidateInLookup("QSOPARTY", Abbrev, "NEWE", False).Length > 0 Then Return True
        If ValidateInLookup("QSOPARTY", Abbrev, "IN", False).Length > 0 Then Return True
        If ValidateInLookup("QSOPARTY", Abbrev, "DE", False).Length > 0 Then Return True

        Return False
    End Function

    ''' <summary>
    ''' A three-letter abbreviation valid under the DE subtype is logged at once. After a validated
    ''' first QSO with a known LastState, a three-letter entry is retried as LastState+entry and
    ''' then entry+LastState. If neither is valid, the field is cleared and an error is shown.
    ''' Otherwise the entry must be valid alone, and LastState is then taken from ct.Sect for the
    ''' caller through ByRef.
    ''' </summary>
    Private Sub QpShrtHandNeqpAbr(ByVal aStr As String, ByVal PerformClearRxCk As Boolean, ByVal Qth As String, ByRef Validated1stQso As Boolean, ByRef LastState As String)

        If aStr.Length = 3 AndAlso ValidateInLookup("QSOPARTY", aStr, "DE", False).Length > 0 Then
            Exchange1Text.Text = aStr
            ct.MiscText = aStr
            Compute_LogQ(False, PerformClearRxCk, Qth, Validated1stQso)
            Exit Sub
        End If

        If Validated1stQso AndAlso LastState.Length > 0 AndAlso
                aStr.Length = 3 Then

            'Doesn't match 1st QSO. Add last 1st qso state and try again
            'Ex: IN MO aren't valid individually but INMO is a valid exchange
            Dim sAlt As String = LastState + aStr

            If IsValidCountyExchange(sAlt) Then
                aStr = sAlt
                Exchange1Text.Text = aStr
            Else
                sAlt = aStr + LastState
                If IsValidCountyExchange(sAlt) Then
                    aStr = sAlt
                    Exchange1Text.Text = aStr
                Else
                    Exchange1Text.Text = ""
                    DisplayLogError(aStr)
                    Exit Sub
                End If
            End If
        Else
            If IsValidCountyExchange(aStr) Then
                Exchange1Text.Text = aStr
                LastState = ct.Sect
            Else
                DisplayLogError(aStr)
                Exit Sub
            End If
        End If

        ct.MiscText = aStr
        Compute_LogQ(False, PerformClearRxCk, Qth, Validated1stQso)
    End Sub

    ''' <summary>
    ''' Empty input leaves the current text in place, and longer input is cut to 20 characters. The
    ''' sibling methods below follow the same rule with limits of 6, 8, 20 and 20.
    ''' </summary>
    Public Sub PopulateExchangeBox(ByRef aStr As String)
        If Len(aStr) = 0 Then Exit Sub
        Exchange1Text.Text = Strings.Left(aStr, 20)
    End Sub

    Public Sub PopulateGridSqBox(ByRef aStr As String)
        If Len(aStr) = 0 Then Exit Sub
        GridSquareText.Text = Strings.Left(aStr, 6)
    End Sub

    Public Sub PopulateSectBox(ByRef aStr As String)
        If Len(aStr) = 0 Then Exit Sub
        SectionText.Text = Strings.Left(aStr, 8)
    End Sub

    Public Sub PopulateMiscBox(ByRef aStr As String)

        If Len(aStr) = 0 Then Exit Sub

        MiscText.Text = Strings.Left(aStr, 20)

    End Sub

    Public Sub PopulateNameBox(ByRef aStr As String)
        If Len(aStr) = 0 Then Exit Sub
        NameText.Text = Strings.Left(aStr, 20)
    End Sub

    ''' <summary>
    ''' A forced call only saves the current database file name. Otherwise the user picks a source
    ''' file and names a new database, which gets a ".s3db" suffix. The new database is opened,
    ''' tables are migrated, and settings, database state, station info and contest choice are
    ''' reloaded in that order. The cursor is restored in Finally on every exit path.
    ''' </summary>
    Public Function TryCreateNewDxLogDb(ByVal forced As Boolean) As Boolean
        ' ========================================================
        'Description: Opens the DXLOG using a File Dialog
        'and closes the previously open database.
        ' ========================================================

        Dim NewName As String = ""
        Dim IsMigrateNeeded As Boolean = True
        Dim UserOptIn As Boolean = True
        Dim OFD As New OpenFileDialog

        Using OFD
            Try
                If forced Then
                    SaveCYRETECSetting("DXLog Name", FilePathMgr.DxLogDb.FileName)
                    Return True
                End If

                If UserOptIn Then
                    OFD.Title = "Open Files"
                    OFD.Filter = "Access Database Files (*.mdb)|*.mdb|All files (*.*)|*.*"

                    OFD.FileName = ""

                    If OFD.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                        If Len(OFD.FileName) = 0 Then
                            Return False
                        Else
                            NewName = OFD.FileName
                        End If
                    Else
                        Return False
                    End If

                    If Not CheckForRequiredFile(NewName) Then
                        MsgBox(String.Format("File {0} not found", NewName))
                        Return False
                    End If

                    Dim NewDbFileName As String = InputBoxWSrc.InputBoxW(Me("ENTERNEWDBNAME").ToString(), "New database name", "", 0, 0, True, True)
                    If NewDbFileName Is String.Empty Then Return False 'use cancelled dialog

                    NewDbFileName += ".s3db"
                    Cursor.Current = Cursors.WaitCursor
                    'in the case we load the orig db, we need to make sure it isn't open
                    If FilePathMgr.DxLogDb.FileName.Equals(NewDbFileName, StringComparison.InvariantCultureIgnoreCase) Then
                        RenameFileToUniqueName(FilePathMgr.DxLogDb.FilePath)
                    End If

                    ' Saved before the switch so the failure branch can reopen this database.
                    Dim PreviousDxDbFilename As String = FilePathMgr.DxLogDb.FileName

                    'we're messing around with the db here
                    DXLogDatabase.CloseOldAndOpenOrCreateNewDb(NewDbFileName)

                    ' Without an admin database file, the migration flag passed below is cleared
                    ' and the admin singleton is created here.
                    If Not FilePathMgr.AdminDb.Exists Then
                        IsMigrateNeeded = False
                        AdminDb = AdminDatabase.GetSingletonInstance
                    End If

                    ' These fields are fetched again after the database switch.
                    PacketDb = PacketDatabase.GetSingletonInstance
                    DXLogDb = DXLogDatabase.GetSingletonInstance

                    If MSAccessConversion.TryMigrateAllTablesFromMdbFile(NewName, IsMigrateNeeded) Then

                        ImportSettings()
                        Database_Initialize()
                        Station.LoadStationInfo()
                        ChooseAContest()

                        ShowStatus("Database Conversion Complete", False, False, 1, False)
                        Dim msg As String = "Database Conversion Complete"
                        ' DoEvents lets the status bar repaint before the modal message box
                        ' blocks.
                        Application.DoEvents()
                        MsgBox(msg)
                    Else
                        Dim msg As String = String.Format("The database Conversion failed. " +
                                                      "Steps to fix: {2}1) delete the file '{0}', {2}2) inspect the end of the error log at '{1}' " +
                                                      "for detailed errors, {2}3) fix these errors in either the latest " +
                                                      "version of CYRETEC Logger Classic or Microsoft Access, and {2}4) retry the conversion.",
                                                      FilePathMgr.DxLogDb.FilePath, FilePathMgr.LogErrorTxt.FilePath, Environment.NewLine)

                        ShowStatus(Me("DBCONVERTFAILED").ToString(), True, False, 1, False)
                        Application.DoEvents()
                        MsgBox(msg)

                        LogError(msg, "", False)

                        'close the new db master connection and reopen the previous db
                        DXLogDatabase.CloseOldAndOpenOrCreateNewDb(PreviousDxDbFilename)

                        ' After reopening the previous database, the saved setting is left
                        ' unchanged.
                        Return False
                    End If

                Else
                    LoadCtyData(True)
                End If

                ' The name is saved only after a successful path, so a failed conversion keeps the
                ' previous setting.
                SaveCYRETECSetting("DXLog Name", FilePathMgr.DxLogDb.FileName)
                Return True
            Catch ex As Exception
                HandleError(ex, "", "", "")
                Return False
            Finally
                'Reset the mouse pointer to default values
                Cursor.Current = Cursors.Default
            End Try
        End Using

    End Function

    ''' <summary>
    ''' With an empty call sign, the multi-mult colour is replaced by the plain mult colour. In
    ''' every other case the call sign's current fore colour is returned and the argument is
    ''' ignored.
    ''' </summary>
    Private Function SetThisColor(ByRef ForeColor1 As Color) As Color

        If Len(CallSign.Text) = 0 Then
            If ForeColor1 = AppStyles.MultiMultColor Then
                SetThisColor = AppStyles.MultColor
            Else
                SetThisColor = CallSign.ForeColor
            End If
        Else
            SetThisColor = CallSign.ForeColor
        End If
    End Function

#Region "Button Events"
    Private Sub mnu_EditStationIPAddresses_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_EditStationIPAddresses.Click
        Try
            ' Multi-user cycling runs only when the edit reports True.
            If EditALookUpTable("Edit Networked Computer Names for " & Utility.LocalIP, "STATIONIP", "Computer (NetBios) Name", "IP Address (WAN only)", "", False) Then
                CycleMultiUserIfNecessary()
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub mnu_ToolsChangeSection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_ToolsChangeSection.Click
        ' AddCallAreas runs whether or not the table was changed, since the return value is not
        ' checked.
        EditALookUpTable("Change ARRL Section Abbreviations", "SECTION", "Abbreviation", "Section", "", False)
        AddCallAreas()
    End Sub

    Private Sub mnu_ToolsChangeQSOParty_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_ToolsChangeQSOParty.Click
        ' The current contest's name is used as the lookup table key, and its SubType appears both
        ' in the title and as the filter.
        With Station.CurrentContestInstance
            EditALookUpTable("Edit " & .SubType & " QSO Party List", .ContestName, "Abbreviation", "Section", .SubType, False)
        End With
    End Sub

    Private Sub mnu_ViewScoreSummary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_ViewScoreSummary.Click
        ShowAWindow(Of ScoreSummary)(Nothing, True)

        SetFocusMain(True)

    End Sub

    Public Sub mnu_ToolsChangeStation_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_ToolsChangeStation.Click
        ' IsResetRadios is set before the dialog whatever its outcome; the contest-changed event
        ' is raised only on OK.
        IsResetRadios = True

        If My.Forms.StationDialog.ShowDialog() = DialogResult.OK Then
            Station.RaiseContestChanged(LogType, Station.CurrentContestInstance.ContestNR)
        End If
    End Sub

    Private Sub mnu_WindowCWReader_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnu_WindowCWReader.Click

        ' Each radio gets its own CW reader, opened only when that radio's mode starts with "CW".
        ' An existing reader is not created again, and its names are set after it is shown.
        Select Case RadioNr
            Case 1
                If Strings.Left(ModeClass.ContactMode(CShort(1), -1), 2) <> "CW" Then
                    MsgBox(Me("CWREADERONLYCWMODE"), MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly)
                Else
                    If CWReader1 Is Nothing Then
                        CWReader1 = CreateCWReader(1)
                        CWReader1.show()
                        If CWReader1 IsNot Nothing Then
                            CWReader1.myName = "CWReader1"
                            CWReader1.Name = "CWReader1"
                        End If
                    End If
                End If
            Case 2
                If Strings.Left(ModeClass.ContactMode(CShort(2), -1), 2) <> "CW" Then
                    MsgBox(Me("CWREADERONLYCWMODE"), MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly)
                Else
                    If CWReader2 Is Nothing Then
                        CWReader2 = CreateCWReader(2)
                        CWReader2.show()
                        If CWReader2 IsNot Nothing Then
                            CWReader2.myName = "CWReader2"
                            CWReader2.Name = "CWReader2"
                        End If
                    End If
                End If
        End Select

    End Sub


#End Region


End Class

End Namespace
