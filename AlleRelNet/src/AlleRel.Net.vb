' This partial EntryWindow form code keeps the entry screen in step with the contact being worked.
' HighlightNextButton reads NextButtonToSend and the run-mode check box to pick which of the
' twelve send buttons, and the LogIt button, to colour with the highlight colour.
' RestoreCurrentContact puts the held contact back as the radio's current contact, refills the
' fields through LoadFromContact, recolours the text boxes and raises any packet spot found at the
' radio's frequency. LoadRecentContests fills up to nine File menu entries from the stored
' "RecentContest n" settings.
Imports System.IO.Ports
Imports System.Runtime.Caching

Imports Microsoft.Win32

Imports AlleRel.Net.DxMemoDataSet
Imports AlleRel.Net.DxMemoDataSetTableAdapters

Imports AlleRel.SharedCode
Imports AlleRel.Net.ContestsDataSetTableAdapters
Imports AlleRel.Net.DxMemoDataSet1TableAdapters

Namespace AlleRel.Net
Partial Public Class EntryWindow
    Inherits CYRETECBaseForm


#Region "Globals"


    ''' <summary>
    ''' Set elsewhere in the form; HighlightNextButton reads it together with IsExchangeAlreadySent
    ''' to decide whether LogIt is highlighted in run mode once NextButtonToSend returns 13.
    ''' </summary>
    Public IsTUAlreadySent As Boolean


#End Region

#Region "Button Highlights"
    ''' <summary>
    ''' Recolours the twelve SendBtn buttons and LogIt to show what to press next, and gives each
    ''' button a fore colour that matches its new back colour through ForeColorFor.
    ''' </summary>
    Private Sub HighlightNextButton()

        Dim CurrentMode As String = ModeClass.ContactMode(RadioNr, -1)
        Dim IsCurrentModeESM = ESMbyMode(CurrentMode)
        SetDotColors(True)

        Dim bgc As Color
        Dim myNextButtonToSend As Short?

        bgc = AlleRelCommon.AppStyles.HighlightColor
        ' Outside an ESM mode, or while CalFrame shows "QuickEdit", the send buttons are reset to
        ' the plain colour and LogIt is not touched at all.
        If Not IsCurrentModeESM Or CalFrame.Text = "QuickEdit" Then
            ClearButtonHighlights()
            Exit Sub
        End If
        If FunctionKeyLayoutPanel.Visible Then

            ' The value is kept in a nullable so the LogIt block below can tell whether it was
            ' already fetched here. A null result makes every comparison below false, so every
            ' button gets the plain colour.
            myNextButtonToSend = NextButtonToSend()

            For i As Short = 0 To 11
                ' 13 is tested first because 13 Mod 12 = 1 would otherwise highlight button 1; 13
                ' means no send button is highlighted.
                If myNextButtonToSend = 13 Then
                    SendBtn(i).BackColor = AlleRelCommon.AppStyles.ButtonBackColor
                ElseIf (myNextButtonToSend Mod 12) = i Then
                    SendBtn(i).BackColor = bgc
                ElseIf (myNextButtonToSend \ 120) = i + 1 Then
                    SendBtn(i).BackColor = bgc
                Else
                    SendBtn(i).BackColor =
                    AlleRelCommon.AppStyles.ButtonBackColor
                End If


                SendBtn(i).ForeColor = ForeColorFor(SendBtn(i).BackColor)
            Next
        End If

        If LogIt.Visible Then
            ' When the function-key panel is hidden, the next button has not been fetched yet, so
            ' it is fetched here.
            If Not myNextButtonToSend.HasValue Then
                myNextButtonToSend = NextButtonToSend()
            End If
            ''if next button has been previously set then LogIt won't be highlighted so don't overwrite it.
            Select Case RunBox.CheckState
                ' Run mode is on: LogIt is highlighted when the next key is the TU or exchange
                ' button.
                Case CheckState.Checked
                    If myNextButtonToSend = TUButton Then
                        LogIt.BackColor = AppStyles.HighlightColor
                    ElseIf myNextButtonToSend = ExchangeButton Then
                        LogIt.BackColor = AppStyles.HighlightColor
                    ElseIf myNextButtonToSend = 13 Then

                        ' With 13 (no send button next), LogIt is highlighted only once both the
                        ' exchange and the TU have gone out.
                        If IsExchangeAlreadySent And IsTUAlreadySent Then
                            LogIt.BackColor = AppStyles.HighlightColor
                        Else
                            LogIt.BackColor = AppStyles.ButtonBackColor
                        End If
                    Else
                        LogIt.BackColor = AppStyles.ButtonBackColor

                    End If
                Case CheckState.Unchecked
                    ' Run mode is off: once the exchange has been sent, logging is the next step.
                    ' Invalidate forces LogIt to repaint with the new colour.
                    If IsExchangeAlreadySent Then
                        LogIt.BackColor = AppStyles.HighlightColor
                        LogIt.Invalidate()
                    Else
                        ' Before the exchange is sent, LogIt is highlighted only in a digital mode
                        ' whose next key is the exchange button.
                        If ((myNextButtonToSend = ExchangeButton _
                                 And IsCurrentModeESM) _
                            And IsDigital()) Then
                            LogIt.BackColor = AppStyles.HighlightColor
                        Else
                            LogIt.BackColor = AppStyles.ButtonBackColor
                        End If
                    End If

            End Select
            ' An indeterminate RunBox matches no case, so LogIt keeps its earlier back colour and
            ' only its fore colour is recomputed.
            LogIt.ForeColor = ForeColorFor(LogIt.BackColor)
        End If

    End Sub

    Private Sub ClearButtonHighlights()
        ' Returns early when the SendBtn collection is still empty, so indexing 0 to 11 cannot run
        ' past it.
        If SendBtn.Count = 0 Then
            Exit Sub
        End If

        For Button As Short = 0 To 11
            SendBtn(Button).BackColor = AppStyler.ButtonBackColor
            SendBtn(Button).ForeColor = ForeColorFor(AppStyler.ButtonBackColor)
        Next
    End Sub
#End Region

#Region "LoadFormControls"


    ''' <summary>
    ''' Copies a Contact's fields into the entry text boxes. Numeric fields that hold zero or less,
    ''' and some exchange fields, leave the box's earlier text as it was.
    ''' </summary>
    Private Sub LoadFromContact(ByRef c As Contact)

        CallSign.Text = c.CallSign

        ' A contact with no mode yet shows the base sent and received reports instead of the
        ' per-mode ones.
        If c.Mode = "" Then
            SNTText.Text = c.BaseSNT
            RCVText.Text = c.BaseRCV
        Else
            SNTText.Text = c.SNT
            RCVText.Text = c.RCV
        End If
        NameText.Text = c.Name
        CommentText.Text = c.Comment

        ' NR 0 blanks the box and a positive NR fills it; a negative NR leaves whatever text was
        ' there.
        If c.NR = 0 Then
            RcvNrText.Text = ""
        End If
        If c.NR > 0 Then
            RcvNrText.Text = c.NR
        End If
        ' The sent number is written only when SentNR converts to True (non-zero); otherwise the
        ' box keeps its earlier text, and the same holds for a zone of zero or less below.
        If c.SentNR Then
            SntNrText.Text = c.SentNR
        End If

        SectionText.Text = c.Sect

        If c.ZN > 0 Then
            CQZoneText.Text = c.ZN
        End If

        PowerText.Text = c.Power

        ' Exchange1Text is filled by contest. Only the IN, 7QP and NEWE QSO parties prefer a
        ' non-blank MiscText over Exchange1.
        Select Case AlleRelCommon.Station.CurrentContest.Name
            Case "QSOPARTY"
                Select Case AlleRelCommon.Station.CurrentContestInstance.SubType
                    Case "IN", "7QP", "NEWE"
                        If Trim(c.MiscText) <> "" Then
                            Exchange1Text.Text = c.MiscText
                        Else
                            Exchange1Text.Text = c.Exchange1
                        End If
                    Case Else

                        Exchange1Text.Text = c.Exchange1
                End Select
            Case Else
                ' For BARTGSRTTY and ANARTSRTTY, Exchange1Text is left untouched.
                If AlleRelCommon.Station.CurrentContest.Name <> "BARTGSRTTY" And
                   AlleRelCommon.Station.CurrentContest.Name <> "ANARTSRTTY" Then
                    Exchange1Text.Text = c.Exchange1
                End If
        End Select

        MiscText.Text = c.MiscText
        GridSquareText.Text = c.GridSquare


        ' For the ARRL SS and RR contests, the combined exchange box gets the trimmed Exchange1
        ' with one trailing space, or is emptied when Exchange1 is empty.
        If AlleRelCommon.Station.CurrentContest.IsARRLSS() Or AlleRelCommon.Station.CurrentContest.IsARRLRR() Then
            If Len(c.Exchange1) > 0 Then
                SSExchange.Text = Trim(c.Exchange1) + " "
            Else
                SSExchange.Text = ""
            End If

        End If



    End Sub


    ''' <summary>
    ''' Undoes an edit in progress by making HoldCurrentContact the current contact for this radio
    ''' again and redrawing the form from it.
    ''' </summary>
    Private Sub RestoreCurrentContact()
        AlleRelCommon.Station.SetCurrentContact(RadioNr, HoldCurrentContact)

        ' A non-zero ReEditRadioNr means a re-edit is open. The reader on ct.RS is closed before
        ' ct is replaced two lines below, because the old contact's reader cannot be reached after
        ' that.
        If AlleRelCommon.ReEditRadioNr Then
            DBSupport.CloseSQLiteDataReader(ct.RS)
        End If


        AlleRelCommon.ReEditRadioNr = 0
        ct = HoldCurrentContact
        LoadFromContact(HoldCurrentContact)

        ' LoadFromContact leaves the box unchanged for a negative NR, so a "-1" still showing
        ' there is blanked here.
        If Val(RcvNrText.Text) = -1 Then
            RcvNrText.Text = ""
        End If


        ' Every other visible text box takes CWSpeed's current back colour.
        SetTextBoxesBackColor((CWSpeed.BackColor))
        Dim tSpot As PacketSpot

        ' If a packet spot matches the radio's current frequency, it is raised again for this
        ' radio so the spot display follows the restored contact.
        tSpot = PacketManager.TryFindBestSpotAtFrequency(
        MyRadio.Frequency,
            False)

        If IsNotObject(tSpot) = False Then
            Station.RaiseSpotAtFrequency(tSpot, RadioNr, True)
        End If

    End Sub
#End Region

    ''' <summary>
    ''' Only the form's direct Controls are scanned, so text boxes inside panels or other containers
    ''' are not recoloured.
    ''' </summary>
    Private Sub SetTextBoxesBackColor(ByRef aColor As Color)
        For Each c As Control In Me.Controls
            ' TypeName must equal "TextBox" exactly, so controls of types derived from TextBox are
            ' skipped.
            If TypeName(c) = "TextBox" Then
                ' Hidden boxes, InfoTextBox and CWSpeed are skipped, and boxes that already have
                ' the colour are not reassigned.
                If c.Visible AndAlso c.BackColor <> aColor AndAlso c.Name <> "InfoTextBox" And c.Name <> "CWSpeed" Then
                    c.BackColor = aColor
                End If
            End If
        Next
    End Sub

#Region "Recent Contests"
    ''' <summary>
    ''' Builds the recent-contest items under File. Slot RC shows setting "RecentContest RC+1"; a
    ''' slot whose setting is "None" is left as it was, not hidden.
    ''' </summary>
    Public Sub LoadRecentContests()
        Dim RC As Short
        Dim Setting As String = ""

        Try
            ' Load the recent contest menu items
            mnuSetLogType.Text = Me("NEWLOGINDB") & strLogDBName
            mnu_FileOpenLog.Text = Me("OPNLOGINDB") & strLogDBName

            ' The nine Case branches differ only in which _mnu_FileContests_n item they fill, so a
            ' change to the caption format has to be made in all nine.
            For RC = 0 To 8
                Setting = GetCYRETECSetting("RecentContest " & RC + 1, "None")
                If Setting <> "None" Then
                    Select Case RC
                        Case 0
                            _mnu_FileContests_0.Visible = True
                            _mnu_FileContests_0.Enabled = True
                            _mnu_FileContests_0.Tag = Setting
                            ' The Tag keeps the raw setting for later use. In the caption, RC + 1
                            ' is added before concatenation, so RC = 0 gives "&1 ", and the "&"
                            ' makes 1 the item's access key. The contest name and a formatted date
                            ' follow.
                            _mnu_FileContests_0.Text = "&" & RC + 1 & " " & CTestName(Setting) & " (" & uTS(CTestDate(Setting)) & ")"
                            If CTestName(Setting) = "QSOPARTY" Then
                                Dim cs As String = CSubType(Setting)
                                If Len(cs) > 0 Then
                                    _mnu_FileContests_0.Text += " (" & cs & ")"
                                Else
                                    _mnu_FileContests_0.Text += " (" & QSOPartyNameFor(Setting) & ")"
                                End If
                            End If
                            ' The " in <database>" suffix is added only when the saved contest's
                            ' database differs from the default log folder joined with
                            ' strLogDBName.
                            If CTestDatabase(Setting) <> FilePathMgr.DxLogDb.DirectoryPath & "\" & strLogDBName Then
                                _mnu_FileContests_0.Text += " in " & CTestDatabase(Setting)
                            End If


                        Case 1
                            _mnu_FileContests_1.Visible = True
                            _mnu_FileContests_1.Enabled = True
                            _mnu_FileContests_1.Tag = Setting
                            _mnu_FileContests_1.Text = "&" & RC + 1 & " " & CTestName(Setting) & " (" & uTS(CTestDate(Setting)) & ")"
                            If CTestName(Setting) = "QSOPARTY" Then
                                Dim cs As String = CSubType(Setting)
                                If Len(cs) > 0 Then
                                    _mnu_FileContests_1.Text += " (" & cs & ")"
                                Else
                                    _mnu_FileContests_1.Text += " (" & QSOPartyNameFor(Setting) & ")"
                                End If
                            End If
                            If CTestDatabase(Setting) <> FilePathMgr.DxLogDb.DirectoryPath & "\" & strLogDBName Then
                                _mnu_FileContests_1.Text += " in " & CTestDatabase(Setting)
                            End If
                        Case 2
                            _mnu_FileContests_2.Visible = True
                            _mnu_FileContests_2.Enabled = True
                            _mnu_FileContests_2.Tag = Setting
                            _mnu_FileContests_2.Text = "&" & RC + 1 & " " & CTestName(Setting) & " (" & uTS(CTestDate(Setting)) & ")"
                            If CTestName(Setting) = "QSOPARTY" Then
                                Dim cs As String = CSubType(Setting)
                                If Len(cs) > 0 Then
                                    _mnu_FileContests_2.Text += " (" & cs & ")"
                                Else
                                    _mnu_FileContests_2.Text += " (" & QSOPartyNameFor(Setting) & ")"
                                End If
                            End If
                            If CTestDatabase(Setting) <> FilePathMgr.DxLogDb.DirectoryPath & "\" & strLogDBName Then
                                _mnu_FileContests_2.Text += " in " & CTestDatabase(Setting)
                            End If
                        Case 3
                            _mnu_FileContests_3.Visible = True
                            _mnu_FileContests_3.Enabled = True
                            _mnu_FileContests_3.Tag = Setting
                            _mnu_FileContests_3.Text = "&" & RC + 1 & " " & CTestName(Setting) & " (" & uTS(CTestDate(Setting)) & ")"
                            If CTestName(Setting) = "QSOPARTY" Then
                                Dim cs As String = CSubType(Setting)
                                If Len(cs) > 0 Then
                                    _mnu_FileContests_3.Text += " (" & cs & ")"
                                Else
                                    _mnu_FileContests_3.Text += " (" & QSOPartyNameFor(Setting) & ")"
                                End If
                            End If
                            If CTestDatabase(Setting) <> FilePathMgr.DxLogDb.DirectoryPath & "\" & strLogDBName Then
                                _mnu_FileContests_3.Text += " in " & CTestDatabase(Setting)
                            End If
                        Case 4
                            _mnu_FileContests_4.Visible = True
                            _mnu_FileContests_4.Enabled = True
                            _mnu_FileContests_4.Tag = Setting
                            _mnu_FileContests_4.Text = "&" & RC + 1 & " " & CTestName(Setting) & " (" & uTS(CTestDate(Setting)) & ")"
                            If CTestName(Setting) = "QSOPARTY" Then
                                Dim cs As String = CSubType(Setting)
                                If Len(cs) > 0 Then
                                    _mnu_FileContests_4.Text += " (" & cs & ")"
                                Else
                                    _mnu_FileContests_4.Text += " (" & QSOPartyNameFor(Setting) & ")"
                                End If
                            End If
                            If CTestDatabase(Setting) <> FilePathMgr.DxLogDb.DirectoryPath & "\" & strLogDBName Then
                                _mnu_FileContests_4.Text += " in " & CTestDatabase(Setting)
                            End If
                        Case 5
                            _mnu_FileContests_5.Visible = True
                            _mnu_FileContests_5.Enabled = True
                            _mnu_FileContests_5.Tag = Setting
                            _mnu_FileContests_5.Text = "&" & RC + 1 & " " & CTestName(Setting) & " (" & uTS(CTestDate(Setting)) & ")"
                            If CTestName(Setting) = "QSOPARTY" Then
                                Dim cs As String = CSubType(Setting)
                                If Len(cs) > 0 Then
                                    _mnu_FileContests_5.Text += " (" & cs & ")"
                                Else
                                    _mnu_FileContests_5.Text += " (" & QSOPartyNameFor(Setting) & ")"
                                End If
                            End If
                            If CTestDatabase(Setting) <> FilePathMgr.DxLogDb.DirectoryPath & "\" & strLogDBName Then
                                _mnu_FileContests_5.Text += " in " & CTestDatabase(Setting)
                            End If
                        Case 6
                            _mnu_FileContests_6.Visible = True
                            _mnu_FileContests_6.Enabled = True
                            _mnu_FileContests_6.Tag = Setting
                            _mnu_FileContests_6.Text = "&" & RC + 1 & " " & CTestName(Setting) & " (" & uTS(CTestDate(Setting)) & ")"
                            If CTestName(Setting) = "QSOPARTY" Then
                                Dim cs As String = CSubType(Setting)
                                If Len(cs) > 0 Then
                                    _mnu_FileContests_6.Text += " (" & cs & ")"
                                Else
                                    _mnu_FileContests_6.Text += " (" & QSOPartyNameFor(Setting) & ")"
                                End If
                            End If
                            If CTestDatabase(Setting) <> FilePathMgr.DxLogDb.DirectoryPath & "\" & strLogDBName Then
                                _mnu_FileContests_6.Text += " in " & CTestDatabase(Setting)
                            End If
                        Case 7
                            _mnu_FileContests_7.Visible = True
                            _mnu_FileContests_7.Enabled = True
                            _mnu_FileContests_7.Tag = Setting
                            _mnu_FileContests_7.Text = "&" & RC + 1 & " " & CTestName(Setting) & " (" & uTS(CTestDate(Setting)) & ")"
                            If CTestName(Setting) = "QSOPARTY" Then
                                Dim cs As String = CSubType(Setting)
                                If Len(cs) > 0 Then
                                    _mnu_FileContests_7.Text += " (" & cs & ")"
                                Else
                                    _mnu_FileContests_7.Text += " (" & QSOPartyNameFor(Setting) & ")"
                                End If
                            End If
                            If CTestDatabase(Setting) <> FilePathMgr.DxLogDb.DirectoryPath & "\" & strLogDBName Then
                                _mnu_FileContests_7.Text += " in " & CTestDatabase(Setting)
                            End If
                        Case 8
                            _mnu_FileContests_8.Visible = True
                            _mnu_FileContests_8.Enabled = True
                            _mnu_FileContests_8.Tag = Setting
                            _mnu_FileContests_8.Text = "&" & RC + 1 & " " & CTestName(Setting) & " (" & uTS(CTestDate(Setting)) & ")"
                            If CTestName(Setting) = "QSOPARTY" Then
                                Dim cs As String = CSubType(Setting)
                                If Len(cs) > 0 Then
                                    _mnu_FileContests_8.Text += " (" & cs & ")"
                                Else
                                    _mnu_FileContests_8.Text += " (" & QSOPartyNameFor(Setting) & ")"
                                End If
                            End If
                            If CTestDatabase(Setting) <> FilePathMgr.DxLogDb.DirectoryPath & "\" & strLogDBName Then
                                _mnu_FileContests_8.Text += " in " & CTestDatabase(Setting)
                            End If
                    End Select
                End If
            Next


        Catch ex As Exception
            ' Any exception stops the loop, so later slots are left as they were and the error
            ' goes to HandleError.
            HandleError(ex, "", "", "")

        End Try
    End Sub
#End Region


End Class
End Namespace
