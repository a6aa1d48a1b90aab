' Handles the OK, section-import and contest-selection events of the log type dialog. Picking a
' contest in the combo fills the mode category, sent exchange, support file names, Cabrillo values
' and start date from the contest table, the database helpers and the contest plug-in. Clicking OK
' checks the dialog's fields one after another and saves through the new- or existing-contest path
' only when every check passes, then raises the contest start. Each plug-in is created by name and
' initialized with a new ContestPlugInAPI before it is used. Several helpers write to the shared
' ci object or to Station's current contest, so the order of calls matters.
#Region "Imports"
Imports System.Data.SQLite
Imports System.IO
Imports System.ComponentModel
Imports AlleRel.FTAnalyzer
#End Region

Namespace AlleRel.Net
Partial Friend Class LogTypeSelectionDialog
    Inherits System.Windows.Forms.Form


#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    ''' <summary>
    ''' Returns the start time reported by the plug-in. If the contest's end time reported for the
    ''' current time is already past, it returns that start plus 10080 minutes, which is 7 days.
    ''' </summary>
    Private Function GetStartOfContest(ContestName As String, ContestSubType As String) As Date
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
        ' The current name and subtype are saved so that Finally can put them back, even if a
        ' plug-in call throws.
        Dim SaveSubType As String = Station.CurrentContestInstance.SubType
        Dim SaveContest As String = Station.CurrentContest.Name

        Try
            Dim oContest As IContest = SetupContests.CObj_Renamed(SelectedContest, True)
            Dim oAPI As New ContestPlugInAPI
            oContest.Initialize(oAPI)
            ' Station holds the requested name and subtype only while the plug-in's end and start
            ' times are read.
            Station.CurrentContest.Name = ContestName
            Station.CurrentContestInstance.SubType = ContestSubType
            oContest.EndOfContest(GMTNow)
            ' DateDiff from now to the end is negative when the end is earlier than now. For
            ' example, an end 60 seconds ago gives -60.
            If DateDiff(DateInterval.Second, GMTNow, oContest.EndOfContest(GMTNow)) < 0 Then    'See if this contest is over yet
                Return DateAdd(DateInterval.Minute, 10080, oContest.StartOfContest(GMTNow))
            End If
            Return oContest.StartOfContest(GMTNow)
        Finally
            Station.CurrentContest.Name = SaveContest
            Station.CurrentContestInstance.SubType = SaveSubType
        End Try
    End Function


#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    ''' <summary>
    ''' Creates and initializes the named plug-in and returns its default exchange. As a side effect
    ''' it sets ci.ContestName to the name, so later code that reads ci.ContestName sees this
    ''' contest.
    ''' </summary>
    Private Function DefaultContestExchange(ByRef NameStr As String) As String
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
        Dim oContest As IContest
        oContest = SetupContests.CObj_Renamed(NameStr, True)
        Dim oAPI As New ContestPlugInAPI
        oContest.Initialize(oAPI)
        ci.ContestName = NameStr
        Return oContest.DefaultContestExchange(ci)
    End Function

    ''' <summary>
    ''' Sets ModeCategory from the Mode column of the contest's row. An unknown contest leaves the
    ''' field empty, and the OK checks then reject it.
    ''' </summary>
    Private Sub SetModeCategory()
        Dim rs As SQLiteDataReader = Nothing
        ' Single quotes in the name are doubled so that the name stays inside the SQL string
        ' literal.
        Dim sqltext = "select mode from Contest where name = '" & Replace(SelectedContest, "'", "''") & "'"
        Dim mode As String
        Try
            rs = DXLogDb.ExecuteQuery(sqltext)
            rs.Read()
            ' HasRows is tested after Read, so an empty result clears the field. Finally still
            ' closes the reader after Exit Sub.
            If Not rs.HasRows Then
                ModeCategory.Text = ""
                Exit Sub
            End If

            ' UCase makes the match case-insensitive, so "both" maps to SSB+CW as well. Values
            ' other than the two combined ones are copied in upper case.
            mode = UCase(CStr(rs("Mode")))
            If mode = "BOTH" Then
                ModeCategory.Text = "SSB+CW"
            ElseIf mode = "BOTH+DIG" Then
                ModeCategory.Text = "SSB+CW+DIGITAL"
            Else
                ModeCategory.Text = mode
            End If

        Finally
            CloseSQLiteDataReader(rs)
        End Try
    End Sub

    ''' <summary>
    ''' Checks the fields in a fixed order. The first failure shows a message, usually moves focus
    ''' to the bad field and exits without saving. The save, contest start and respot happen only
    ''' after every check passes.
    ''' </summary>
    Private Sub OKButton_Click(eventSender As Object, eventArgs As EventArgs) Handles OKButton.Click
        Try

            If NewContestFlag Then
                If Not IsDate(StartDateText.Text) Then
                    MsgBox("Invalid date: " & StartDateText.Text, MsgBoxStyle.Critical, "Please reenter")
                    StartDateText.Focus()
                    Exit Sub
                End If
                ' SubType is read from ci before any correction, so the message names the QSO
                ' party the user chose.
                Dim SubType As String = ci.SubType
                If SelectedContest = "QSOPARTY" Then
                    If Not IsQSOPartyStateCorrect() Then
                        MsgBox("The State selection for the " + SubType + " QSO party will be corrected when OK is clicked.", MsgBoxStyle.Critical, "Invalid State Selection")
                        ' The section is set back to ci.SubType, so the saved state matches the
                        ' chosen QSO party.
                        SectionCombo.Text = ci.SubType
                    End If
                End If

                ' Field Day always saves as multi-operator with unlimited transmitters, whatever
                ' the user picked.
                If SelectedContest = "FD" Then
                    OperatorCategory.Text = "MULTI-OP"
                    TransmitterCategory.Text = "UNLIMITED"
                End If
            End If

            ' The plug-in returns an empty string when the sent exchange is acceptable. Any other
            ' text blocks the save and is shown with the explanation below.
            Dim msg = SetupContests.CObj_Renamed(WorkingContestName(), True).ExchangeErrorString(ci.ContestName, SentExchange.Text)
            If msg <> "" Then
                msg += vbCrLf + vbCrLf + "The Sent Exchange in this window must be set up correctly.  It has two purposes: " + vbCrLf + vbCrLf + "1. To set the Cabrillo sent exchange properly for log submission." + vbCrLf + "2. To set the {EXCH} macro correctly to allow default cw/ssb/digi messages to work correctly for this contest." + vbCrLf + vbCrLf + "Correct Sent Exchange and click Ok again."
                MsgBox(msg, MsgBoxStyle.Critical, "Sent Exchange Error")
                Exit Sub
            End If

            If OperatorCategory.Text = "" Then
                MsgBox("Invalid Operator Category: " & OperatorCategory.Text, MsgBoxStyle.Critical, _
                       "Please reenter")
                OperatorCategory.Focus()
                Exit Sub
            End If

            If BandCategory.Text = "" Then
                MsgBox("Invalid Band Category: " & BandCategory.Text, MsgBoxStyle.Critical, _
                       "Please reenter")
                BandCategory.Focus()
                Exit Sub
            End If

            If PowerCategory.Text = "" Then
                MsgBox("Invalid Power Category: " & PowerCategory.Text, MsgBoxStyle.Critical, _
                       "Please reenter")
                PowerCategory.Focus()
                Exit Sub
            End If

            If ModeCategory.Text = "" Then
                MsgBox("Invalid Mode Category: " & ModeCategory.Text, MsgBoxStyle.Critical, _
                       "Please reenter")
                ModeCategory.Focus()
                Exit Sub
            End If
            If OverlayCategory.Text = "" Then
                MsgBox("Invalid Overlay Category: " & OverlayCategory.Text, MsgBoxStyle.Critical, _
                    "Please reenter")
                OverlayCategory.Focus()
                Exit Sub
            End If

            ' These four categories are required only when the contest's Cabrillo version is above
            ' "2.0". For example, version "3.0" requires them and "2.0" does not.
            If TransmitterCategory.Text = "" And DBSupport.CabrilloVersionFor(WorkingContestName(), WorkingSubTypeName()) > "2.0" Then
                MsgBox("Invalid transmitter Category: " & TransmitterCategory.Text, MsgBoxStyle.Critical, _
                       "Please reenter")
                TransmitterCategory.Focus()
                Exit Sub
            End If

            If StationCategory.Text = "" And DBSupport.CabrilloVersionFor(WorkingContestName(), WorkingSubTypeName()) > "2.0" Then
                MsgBox("Invalid Station Category: " & StationCategory.Text, MsgBoxStyle.Critical, _
                       "Please reenter")
                StationCategory.Focus()
                Exit Sub
            End If

            If AssistedCategory.Text = "" And DBSupport.CabrilloVersionFor(WorkingContestName(), WorkingSubTypeName()) > "2.0" Then
                MsgBox("Invalid Assisted Category: " & AssistedCategory.Text, MsgBoxStyle.Critical, _
                       "Please reenter")
                AssistedCategory.Focus()
                Exit Sub
            End If

            If TimeCategory.Text = "" And DBSupport.CabrilloVersionFor(WorkingContestName(), WorkingSubTypeName()) > "2.0" Then
                MsgBox("Invalid Time Category: " & TimeCategory.Text, MsgBoxStyle.Critical, _
                       "Please reenter")
                TimeCategory.Focus()
                Exit Sub
            End If

            ' For EUHFC the exchange must be numeric, for example "98". The check covers only
            ' numeric form, not length.
            If ci.ContestName = "EUHFC" Then
                If Not IsNumeric(SentExchange.Text) Then
                    MsgBox("Sent Exchange exchange must be a valid 2 digit year.", MsgBoxStyle.Exclamation)
                    Exit Sub
                End If
            End If
            ' A new contest whose name does not start with "DX" needs a sent exchange only if its
            ' plug-in supplies a non-empty default exchange.
            If NewContestFlag Then
                If Microsoft.VisualBasic.Left(SelectedContest, 2) <> "DX" Then
                    Dim DefExch As String = DefaultContestExchange(ci.ContestName)

                    If Len(DefExch) > 0 Then
                        If SentExchange.Text = "" Then
                            MsgBox("Invalid SentExchange: " & SentExchange.Text, MsgBoxStyle.Critical, _
                                   "Please reenter")
                            SentExchange.Focus()
                            Exit Sub
                        End If
                    End If
                End If
            End If

            ' For an existing contest, every name not starting with "DX" needs a sent exchange,
            ' whatever the plug-in default is.
            If Not NewContestFlag And Microsoft.VisualBasic.Left(ci.ContestName, 2) <> "DX" _
                                   And SentExchange.Text = "" Then

                MsgBox("Invalid SentExchange: " & SentExchange.Text, MsgBoxStyle.Critical, _
                       "Please reenter")
                SentExchange.Focus()
                Exit Sub
            End If
            If Operators.Text = "" Then
                MsgBox("Invalid Operators: " & Operators.Text, MsgBoxStyle.Critical, _
                       "Please reenter")
                Operators.Focus()
                Exit Sub
            End If

            ' Contests without subtypes are saved with an empty subtype, so a leftover value is
            ' not stored.
            If Not IsSubtypeContest(ci.ContestName) Then
                ci.SubType = ""
            End If
            If NewContestFlag Then
                NewContestPressOK()
            Else
                ExistingContestPressOK()
            End If

            ' The contest start is raised only after the save path has run. Spots are then resent
            ' if a packet manager exists.
            Station.RaiseContestStart()

            If Not (PacketManager Is Nothing) Then
                PacketManager.ReSpotAll()
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    ''' <summary>
    ''' Imports lookup data for the working contest and then updates the contact count and section
    ''' controls.
    ''' </summary>
    Private Sub ImportSectionList_Click(eventSender As Object, eventArgs As EventArgs) Handles ImportSectionList.Click
        Dim oContest As IContest = SetupContests.CObj_Renamed(WorkingContestName(), True)
        Dim oAPI As New ContestPlugInAPI
        oContest.Initialize(oAPI)

        Select Case ci.ContestName
            Case "QSOPARTY"
                ' DefaultButton2 makes No the default answer. Yes loads the standard state,
                ' province and county files, and No lets the user choose a single section file.
                Dim x = MsgBox("Do you want To import the Section And County files (recommended)?", MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.YesNo, "Import Standard Files")
                If x = vbYes Then
                    UpgradeStatesAndProvinces(True)
                    UpgradeCounties(True)
                Else
                    LogCommonDialogOpen.Title = "Import Section List"
                    Dim filename As String = ChooseSecFile(False)
                    ' An empty filename means the file chooser was cancelled. Nothing is deleted
                    ' in that case.
                    If Len(filename) = 0 Then Exit Sub
                    If Dir(filename) = "" Then
                        MsgBox("File Not found.", MsgBoxStyle.Critical, "Try again")
                        Exit Sub
                    End If
                    ' Existing QSOPARTY lookup rows are removed only after the chosen file is
                    ' found, so they are replaced rather than merged.
                    AdminDb.LookupTable.DeleteByType("QSOPARTY")
                    ImportLookup(filename, "QSOPARTY", True, False, True, True)
                End If
            Case Else
                ' The file name comes from the plug-in's MultWindowType, which is also passed as
                ' the lookup type: "<user support folder>\<MultWindowType>.sec".
                ImportLookup(FilePathMgr.FolderPathUserSupportFiles & "\" & oContest.MultWindowType & ".sec", oContest.MultWindowType, False, True, True, True)
                MsgBox("Imported " & FilePathMgr.FolderPathUserSupportFiles & "\" & oContest.MultWindowType & ".sec", MsgBoxStyle.Information, "Import Complete")
                Select Case ci.ContestName
                    ' These three RTTY contests also load exchange point values from
                    ' Exchpoints.sec under the type "ExchPoint".
                    Case "ANARTSRTTY", "VoltaRTTY", "DRCGWWRTTY"
                        ImportLookup(FilePathMgr.FolderPathUserSupportFiles + "\Exchpoints.sec", "ExchPoint", False, True, True, True)
                End Select
        End Select
        lblContacts.Text = ci.NumContacts & " Contacts"
        ' The state list is filled again, so a state just imported can be chosen.
        SetVisibilityOfSectionControls(WorkingContestName())
    End Sub


    Private Sub LogTypeCombo_SelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles LogTypeCombo.SelectedIndexChanged
        Try
            ' Selection changes are ignored until formload is set, since the contest table may not
            ' yet be filled, and while no contest is selected.
            If Not formload OrElse LogTypeCombo.SelectedIndex < 0 Then Exit Sub

            ' The combo index is used directly as a row index, so the combo items must be in the
            ' same order as the rows of dtContests.
            SelectedContestRow = dtContests.Rows(LogTypeCombo.SelectedIndex)
            SelectedContest = SelectedContestRow("Contest")

            ' The mode category and section controls are refreshed before the exchange, so they
            ' follow the new selection.
            SetModeCategory()
            SetVisibilityOfSectionControls(SelectedContest)

            If NewContestFlag Then
                ' Only new contests get the plug-in's default exchange. This call also sets
                ' ci.ContestName to the selected contest.
                SentExchange.Text = DefaultContestExchange(SelectedContest)
            End If

            If Len(WorkingContestName()) > 0 Then
                MasterFileName.Text = DBSupport.MasterDTAFor(WorkingContestName(), WorkingSubTypeName())
                ' The second argument chooses the function key file kind, matching the boxes they
                ' fill: 0 for SSB, 1 for CW and 2 for digital.
                SSBFile.Text = DBSupport.FunctionKeyFileFor(WorkingContestName(), 0, SectionCombo.Text)
                CWFile.Text = DBSupport.FunctionKeyFileFor(WorkingContestName(), 1, SectionCombo.Text)
                DigiFile.Text = DBSupport.FunctionKeyFileFor(WorkingContestName(), 2, SectionCombo.Text)
                CallHistFile.Text = DBSupport.CallHistFor(WorkingContestName(), WorkingSubTypeName())
                GoalFile.Text = DBSupport.GoalsFor(WorkingContestName, WorkingSubTypeName)

                SetCabrilloVersionValues(DBSupport.CabrilloVersionFor(WorkingContestName(), WorkingSubTypeName()))
            End If

            If LogTypeCombo.SelectedIndex > -1 Then ToolTip2.SetToolTip(LogTypeCombo, DispName(LogTypeCombo.SelectedIndex))

            ' The start date is refilled on each selection change. OK accepts it only if IsDate
            ' parses it.
            StartDateText.Text = uTS(GetStartOfContest(WorkingContestName(), WorkingSubTypeName()))
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

End Class
End Namespace
