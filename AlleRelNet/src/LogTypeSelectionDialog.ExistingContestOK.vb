' Finishes the log-type dialog when an existing contest log is chosen, and keeps the selected
' contest instance `ci` in step with the form. `ExistingContestPressOK` first copies the category
' controls into `ci` through `UpdateContestInstance`. It then makes `ci` the station's current
' instance, raises the contest-changed event, stores the choice in settings and the contest list,
' and closes the form. `IsQSOPartyStateCorrect` matches a QSO-party subtype against the station's
' ARRL section, and `ConnectLostQSOsIfNecessary` moves lost rows to the current contest number
' inside a transaction. The section combo handlers copy the chosen item into `ci.SubType` and use
' `lastSectionIndex` to detect a real change.
Namespace AlleRel.Net
Partial Friend Class LogTypeSelectionDialog
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Being a Short, this starts at 0, so in new-contest mode a first selection of index 0 does
    ''' not count as a change and leaves the exchange alone.
    ''' </summary>
    Dim lastSectionIndex As Short

    ''' <summary>
    ''' Returns True when the subtype already fits the station's section group, or when it is not
    ''' one of the five QSO-party subtypes. Otherwise it rewrites `ci.SubType` to the fitting group
    ''' and returns False. For example, subtype "7QP" with section "CT" becomes "NEWE" and returns
    ''' False; a second call then returns True. With "7QP" and a section in no listed group, such as
    ''' "STX", the subtype becomes "IN7QPNE".
    ''' </summary>
    Private Function IsQSOPartyStateCorrect() As Boolean
        Dim RetVal As Boolean

        RetVal = False
        Select Case ci.SubType
            Case "7QP"
                Select Case AlleRelCommon.Station.ARRLSection
                    Case "EWA", "WWA", "MT", "ID", "NV", "UT", "WY", "AZ", "OR"
                        RetVal = True
                    Case "CT", "EMA", "WMA", "RI", "NH", "ME", "VT"
                        ci.SubType = "NEWE"
                    Case "IN"
                        ci.SubType = "IN"
                    Case "DE"
                        ci.SubType = "DE"
                    Case Else
                        ci.SubType = "IN7QPNE"
                End Select

            Case "NEWE"
                Select Case AlleRelCommon.Station.ARRLSection
                    Case "EWA", "WWA", "MT", "ID", "NV", "UT", "WY", "AZ", "OR"
                        ci.SubType = "7QP"
                    Case "CT", "EMA", "WMA", "RI", "NH", "ME", "VT"
                        RetVal = True
                    Case "IN"
                        ci.SubType = "IN"
                    Case "DE"
                        ci.SubType = "DE"
                    Case Else
                        ci.SubType = "IN7QPNE"
                End Select

            Case "IN"
                Select Case AlleRelCommon.Station.ARRLSection
                    Case "EWA", "WWA", "MT", "ID", "NV", "UT", "WY", "AZ", "OR"
                        ci.SubType = "7QP"
                    Case "CT", "EMA", "WMA", "RI", "NH", "ME", "VT"
                        ci.SubType = "NEWE"
                    Case "IN"
                        RetVal = True
                    Case "DE"
                        ci.SubType = "DE"
                    Case Else
                        ci.SubType = "IN7QPNE"
                End Select


            Case "DE"
                Select Case AlleRelCommon.Station.ARRLSection
                    Case "EWA", "WWA", "MT", "ID", "NV", "UT", "WY", "AZ", "OR"
                        ci.SubType = "7QP"
                    Case "CT", "EMA", "WMA", "RI", "NH", "ME", "VT"
                        ci.SubType = "NEWE"
                    Case "IN"
                        ci.SubType = "IN"
                    Case "DE"
                        RetVal = True
                    Case Else
                        ci.SubType = "IN7QPNE"
                End Select

            Case "IN7QPNE"
                Select Case AlleRelCommon.Station.ARRLSection
                    Case "EWA", "WWA", "MT", "ID", "NV", "UT", "WY", "AZ", "OR"
                        ci.SubType = "7QP"
                    Case "CT", "EMA", "WMA", "RI", "NH", "ME", "VT"
                        ci.SubType = "NEWE"
                    Case "IN"
                        ci.SubType = "IN"
                    Case "DE"
                        ci.SubType = "DE"
                    Case Else
                        RetVal = True
                End Select

            ' Any subtype outside the five QSO-party groups is accepted unchanged.
            Case Else
                RetVal = True
        End Select

        Return RetVal

    End Function

    Private Sub ConnectLostQSOsIfNecessary()
        Dim strSQL As New System.Text.StringBuilder

        Try
            ' This exit comes before `BeginTransaction`, so no transaction is opened when the box
            ' is unchecked.
            If Not LostQSOsCheckBox.Checked Then Exit Sub

            AlleRelCommon.DXLogDb.BeginTransaction()

            With strSQL
                ' The statement is built by concatenating both contest numbers, so
                ' `LostContestNr()` is evaluated here, inside the open transaction.
                .Append("Update DXLog set ContestNr = ")
                .Append(AlleRelCommon.Station.CurrentContestInstance.ContestNR)
                .Append(" Where  ContestNr = ")
                .Append(LostContestNr())
            End With

            AlleRelCommon.DXLogDb.ExecuteNonQuery(strSQL.ToString)

            AlleRelCommon.DXLogDb.CommitTransaction()
        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
            ' The error is reported first and the transaction rolled back afterwards, so the
            ' update does not stay half applied.
            AlleRelCommon.DXLogDb.RollbackTransaction()
        End Try

    End Sub

    Private Sub ExistingContestPressOK()
        Try
            ' Copying the form values into `ci` must happen before `ToRow` and before `ci` becomes
            ' the current instance.
            UpdateContestInstance()
            ' The log chosen in the list is of its own contest.
            AlleRelCommon.LogType = ci.ContestName

            ci.ToRow(False)
            AlleRelCommon.Station.CurrentContestInstance = ci

            ' The bypass flag is True only while this first event is raised. The second raise
            ' below runs with it False.
            AlleRelCommon.BypassRun1Run2Prompt = True
            AlleRelCommon.Station.RaiseContestChanged(ci.ContestName, ci.ContestNR)
            AlleRelCommon.BypassRun1Run2Prompt = False

            CommonWithPost.SaveCYRETECSetting("Contest Type", AlleRelCommon.LogType)
            CommonWithPost.SaveCYRETECSetting("Contest NR", ci.ContestNR)

            ' The contest number is passed as integer text, built with `CStr(CInt(...))`, and the
            ' subtype is trimmed before it is stored in the contest list.
            AlleRelCommon.SaveContestList(ci.ContestName, ci.StartDate, SharedCode.FilePathMgr.DxLogDb.DirectoryPath & "\" & DBSupport.strLogDBName, CStr(CInt(ci.ContestNR)), Trim(ci.SubType))

            Refresh()

            ' The current contest's name and number are set again from `LogType` and `ci` after
            ' saving, before the event is raised a second time.
            AlleRelCommon.Station.CurrentContest.Name = AlleRelCommon.LogType
            AlleRelCommon.Station.CurrentContestInstance.ContestNR = ci.ContestNR

            AlleRelCommon.BypassRun1Run2Prompt = False
            AlleRelCommon.Station.RaiseContestChanged(AlleRelCommon.Station.CurrentContest.Name, AlleRelCommon.Station.CurrentContestInstance.ContestNR)

            Me.Close()
        Catch ex As Exception
            SharedCode.HandleError(ex, "", "", "")
        End Try
    End Sub


    ''' <summary>
    ''' True shows the new-contest panel and resets its fields: the DX default exchange, the
    ''' station's own call as operator, and blank soapbox, score and contact count. It then re-runs
    ''' the log-type combo handler to refresh the dependent fields. False shows the grid of previous
    ''' contests.
    ''' </summary>
    Public Sub NewContestFlagChanged(flag As Boolean)
        If flag Then
            NewContest.Visible = True
            ContestGrid.Visible = False
            PreviousContest.Visible = False
            NewContestFlag = True
            SentExchange.Text = DefaultContestExchange("DX")
            Operators.Text = AlleRelCommon.Station.MyCall
            Soapbox.Text = ""
            ClaimedScore.Text = ""
            lblContacts.Text = ""
            SetModeCategory()
            LogTypeCombo_SelectedIndexChanged(LogTypeCombo, New EventArgs)
        Else
            NewContest.Visible = False
            ContestGrid.Visible = True
            PreviousContest.Visible = True
            NewContestFlag = False
        End If

    End Sub

    Private Sub UpdateContestInstance()
        Dim b As String
        With ci
            Try
                .OperatorCategory = OperatorCategory.Text
                .BandCategory = BandCategory.Text
                .PowerCategory = PowerCategory.Text


                ' Two combined mode labels are mapped to stored names: "SSB+CW" to "MIXED" and
                ' "SSB+CW+DIGITAL" to "MIXED+DIG". Any other label is kept as shown.
                If ModeCategory.Text = "SSB+CW" Then
                    .ModeCategory = "MIXED"
                ElseIf ModeCategory.Text = "SSB+CW+DIGITAL" Then
                    .ModeCategory = "MIXED+DIG"
                Else
                    .ModeCategory = ModeCategory.Text
                End If

                .OverlayCategory = OverlayCategory.Text
                ' For Cabrillo version "2.0", the assisted and transmitter fields are overwritten
                ' from the operator category before they are copied. For example, "MULTI-TWO"
                ' gives "TWO", and any category not listed gives "ONE".
                If DBSupport.CabrilloVersionFor(WorkingContestName, WorkingSubTypeName) = "2.0" Then
                    If OperatorCategory.Text = "SINGLE-OP" Then AssistedCategory.Text = "NON-ASSISTED"
                    If OperatorCategory.Text = "SINGLE-OP-ASSISTED" Then AssistedCategory.Text = "ASSISTED"
                    Select Case OperatorCategory.Text
                        Case "MULTI-ONE"
                            TransmitterCategory.Text = "ONE"
                        Case "MULTI-TWO"
                            TransmitterCategory.Text = "TWO"
                        Case "MULTI-MULTI"
                            TransmitterCategory.Text = "UNLIMITED"
                        Case Else
                            TransmitterCategory.Text = "ONE"
                    End Select
                End If
                .TransmitterCategory = TransmitterCategory.Text
                .AssistedCategory = AssistedCategory.Text
                .StationCategory = StationCategory.Text
                .TimeCategory = TimeCategory.Text
                ' `Val` reads leading digits and yields 0 for text that is not a number. For
                ' example, "123abc" gives 123 and "" gives 0.
                .ClaimedScore = Val(ClaimedScore.Text)
                .SentExchange = SentExchange.Text
                .Operators = Operators.Text
                .Soapbox = Soapbox.Text
                ' Single quotes are doubled for use inside an SQL string literal, so "it's" is
                ' stored as "it''s". This runs on the fresh control text, so quotes are not
                ' doubled twice.
                b = Replace(.Soapbox, "'", "''", , , CompareMethod.Text)
                .Soapbox = b

            Catch ex As Exception
                ' Fields after the failing step keep their earlier values in `ci`.
                SharedCode.HandleError(ex, "", "", "")
            End Try
        End With

    End Sub

    ''' <summary>
    ''' Without a Handles clause, this runs only if wired elsewhere. It reads the item at
    ''' `SelectedIndex`, which throws when nothing is selected (-1).
    ''' </summary>
    Private Sub SectionCombo_TextChanged(eventSender As Object, eventArgs As EventArgs)
        ci.SubType = CStr(SectionCombo.Items(SectionCombo.SelectedIndex))
    End Sub

    Private Sub SectionCombo_SelectedIndexChanged(eventSender As Object, eventArgs As EventArgs) Handles SectionCombo.SelectedIndexChanged
        Dim strTrim As String

        ' While `formload` is False, a selection change does nothing.
        If formload Then
            ci.SubType = CStr(SectionCombo.Items(SectionCombo.SelectedIndex))

            ' lastSectionIndex holds the last applied index. The exchange and the current instance's
            ' subtype are reset only when the choice really changes in new-contest mode.
            If NewContestFlag And lastSectionIndex <> SectionCombo.SelectedIndex Then
                AlleRelCommon.Station.CurrentContestInstance.SubType = CStr(SectionCombo.Items(SectionCombo.SelectedIndex))
                SentExchange.Text = DefaultContestExchange(SelectedContest)
                lastSectionIndex = SectionCombo.SelectedIndex

            End If

            ' The Cabrillo version values and the start date are recomputed on every handled
            ' selection, not only when the index really changes.
            strTrim = DBSupport.CabrilloVersionFor(WorkingContestName(), WorkingSubTypeName())
            SetCabrilloVersionValues(strTrim)
            StartDateText.Text = AlleRelCommon.uTS(GetStartOfContest(WorkingContestName(), WorkingSubTypeName()))
        End If
    End Sub


End Class
End Namespace
