' Sets up a newly chosen contest once the dialog's OK is pressed. It fills the shared contest
' instance ci from the selection and start date, then gives it a fresh contest number and writes
' it as a new row. It then announces the change and saves the settings and the contest list entry.
' For QSO parties it decides from the station's state, section or country prefix which kind of
' participant the operator is, and says so in a message box. Finally it updates the station's
' current contest, reconnects lost QSOs if needed and closes the form.
Imports AlleRel.Net
Namespace AlleRel.Net
Partial Friend Class LogTypeSelectionDialog
    Inherits System.Windows.Forms.Form

    Private Sub NewContestPressOK()
        Try
            LogType = SelectedContest
            ci.ContestName = LogType
            ' Only DX contests turn a "?" sent exchange into "N/A"; every other type keeps
            ' whatever was set.
            If LogType = "DX" And ci.SentExchange = "?" Then ci.SentExchange = "N/A"
            ci.StartDate = StartDateText.Text
            UpdateContestInstance()
            ' ContestID is reset to 0 and the next contest number is drawn before ToRow(True), so
            ' the row written carries a new number.
            ci.ContestID = 0
            ci.ContestNR = DBSupport.NextContestNR("")
            ci.ToRow(True)
            ' Raised after ToRow, so handlers receive the number just assigned and written.
            Station.RaiseContestChanged(ci.ContestName, ci.ContestNR)
            SaveCYRETECSetting("Contest Type", LogType)
            SaveCYRETECSetting("Contest NR", ci.ContestNR)
            ' The list entry stores the log database path built from the DxLogDb directory and
            ' strLogDBName, with SubType trimmed.
            SaveContestList(ci.ContestName, ci.StartDate, FilePathMgr.DxLogDb.DirectoryPath & "\" & strLogDBName, ci.ContestNR, Trim(ci.SubType))

            If LogType = "QSOPARTY" Then
                ' SectionString is appended to the message later; an empty section is shown as
                ' 'Blank'.
                If AlleRelCommon.Station.ARRLSection = "" Then SectionString = "  and your ARRL Section is 'Blank'." Else SectionString = "  and your ARRL Section is  '" & AlleRelCommon.Station.ARRLSection & "'."
                MyState = AlleRelCommon.Station.MyState
                ' SubType picks the rule. For example, "NEWE" with MyState "MA" gives IN-STATE,
                ' while "TX" gives OUT-OF-STATE.
                Select Case ci.SubType
                    Case "7QP" 'states
                        Select Case MyState
                            Case "WA", "OR", "MT", "ID", "NV", "UT", "WY", "AZ"
                                FlagString = "an IN-STATE"
                            Case Else
                                FlagString = "an OUT-OF-STATE"
                        End Select
                    Case "AC", "CP", "ON", "BC" 'canada
                        If AlleRelCommon.Station.CurrentContest.IsMyQPContest = True Then
                            FlagString = "an IN-PROVINCE"
                        Else
                            FlagString = "an OUT-OF-PROVINCE"
                        End If
                    Case "MAQP" 'states
                        Select Case MyState
                            Case "DE", "NJ", "MD", "DC", "NY", "PA", "VA", "WV"
                                FlagString = "an IN-STATE"
                            Case Else
                                FlagString = "an OUT-OF-STATE"
                        End Select
                    Case "MARAC" 'DC and States of K, KL, & KH6
                        If AlleRelCommon.Station.MyCountry.CountryPrefix = "K" Or AlleRelCommon.Station.MyCountry.CountryPrefix = "KL" Or AlleRelCommon.Station.MyCountry.CountryPrefix = "KH6" Then
                            FlagString = "an IN-STATE"
                        Else
                            FlagString = "an OUT-OF-STATE"
                        End If
                    Case "MCC" 'canada and Maritimes
                        Select Case AlleRelCommon.Station.ARRLSection
                            Case "MAR"
                                FlagString = "an IN-PROVINCE"
                            Case Else
                                FlagString = "an OUT-OF-PROVINCE"
                        End Select
                        ' This second test runs after the section test and can override it: prefix
                        ' CY0 or CY9 forces IN-PROVINCE and clears the section text, even when the
                        ' section is not MAR.
                        Select Case Station.MyCountry.CountryPrefix
                            Case "CY0", "CY9"
                                FlagString = "an IN-PROVINCE"
                                SectionString = ""
                        End Select
                    Case "NEWE"
                        Select Case MyState
                            Case "CT", "MA", "RI", "VT", "NH", "ME"
                                FlagString = "an IN-STATE"
                            Case Else
                                FlagString = "an OUT-OF-STATE"
                        End Select
                    Case "IN7QPNE"
                        Select Case MyState
                            Case "WA", "OR", "MT", "ID", "NV", "UT", "WY", "AZ", "DE", "CT", "MA", "RI", "VT", "NH", "ME", "IN"
                                ' This case is inverted: a listed state yields "an INCORRECT", and
                                ' any other state yields "a correct".
                                FlagString = "an INCORRECT"
                            Case Else
                                FlagString = "a correct"
                        End Select
                    Case Else
                        ' By default SubType is compared directly with the state code, so SubType
                        ' "OH" with MyState "OH" gives IN-STATE.
                        If MyState = ci.SubType Then
                            FlagString = "an IN-STATE"
                        Else
                            FlagString = "an OUT-OF-STATE"
                        End If
                End Select

                ' The box is OK-only, so the saved contest stays the same whatever the message
                ' says.
                MsgBox("You are entering this QSO Party as " & FlagString & " participant because" & vbCrLf & " your station callsign (" & AlleRelCommon.Station.MyCall & ") country prefix is " & " '" & AlleRelCommon.Station.MyCountry.CountryPrefix & "'" + SectionString & vbCrLf & vbCrLf & "If this is not correct, change your Callsign and/or ARRL Section with Config, Change Your Station Data. ", MsgBoxStyle.OkOnly, Title:="Current QSO Party Configuration")
            End If

            Refresh()
            ' The station's current contest is updated from ci only after the contest has been
            ' saved.
            AlleRelCommon.Station.CurrentContest.Name = LogType
            AlleRelCommon.Station.CurrentContestInstance.ContestNR = ci.ContestNR
            ConnectLostQSOsIfNecessary()

            ' Close is reached only on success; after an exception HandleError runs and the form
            ' stays open.
            Close()

        Catch ex As Exception

            HandleError(ex, "", "", "")
        End Try

    End Sub

End Class
End Namespace
