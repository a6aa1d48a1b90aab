' Supports the contest entry window with several tasks. It looks up the DX contest number in an
' SQLite database and picks the repeat time for the current radio's mode. It handles tool and
' window menu items, including the key remapper, the version list and web searches. When the
' exchange 1 or section field changes, it copies the text into the current contact `ct` and lets
' the active contest react. It then refreshes mult colours and contact info, raises a super check
' partial request, shows needed mults and clears the bearing text.
Imports System.Threading
Imports NAudio
Imports NAudio.Wave
Imports System.Timers
Imports System.Data.SQLite
Imports System.Management
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.DataVisualization.Charting
Imports AxXMMTLib
Imports System.Drawing.Printing
Imports System.Security.Cryptography
Imports System.Runtime.Caching

Namespace AlleRel.Net
Partial Public Class EntryWindow
    Inherits CYRETECBaseForm

    ''' <summary>
    ''' Returns -1 when no DX row exists or the query fails; a failure is shown in a message box
    ''' rather than thrown, so callers must test for -1.
    ''' </summary>
    Private Function GetDXContestNr(ByVal dbname As String) As Integer

        GetDXContestNr = -1
        Try
            Using cnSQLite1 As New SQLiteConnection("Data Source=" & dbname, True)
            cnSQLite1.Open()
            Dim cm As New SQLiteCommand("SELECT ContestNR FROM ContestInstance " _
                                        & "WHERE ContestName='DX';", cnSQLite1)

            Using dr As SQLiteDataReader = cm.ExecuteReader()
            ' Read is called before HasRows is checked, so on an empty result the Item read is
            ' skipped and -1 stays; with several DX rows only the first is used.
            dr.Read()
            If dr.HasRows Then
                GetDXContestNr = dr.Item("ContestNR")
            End If
            dr.Close()
            End Using
            cnSQLite1.Close()
            End Using
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
        Return GetDXContestNr

    End Function
    Private Sub UDCEditorToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UDCEditorToolStripMenuItem.Click

        UDCEditor.Show()

    End Sub

    ''' <summary>
    ''' Sets RepeatTime from the mode of radio RadioNr and caches the per-mode value the first time
    ''' its field is 0. For example, mode "LSB" with RepeatTimeSSB 0 reads "Repeat Time SSB"
    ''' (default 1800) once, and later calls reuse it. A mode of Nothing leaves RepeatTime
    ''' unchanged.
    ''' </summary>
    Sub SetRepeatTime()

        If Not IsNothing(ModeClass.ContactMode(RadioNr, -1)) Then
            Select Case ModeClass.ContactMode(RadioNr, -1)
                Case "CW", "CW-R"
                    If RepeatTimeCW = 0 Then
                        RepeatTimeCW = CType(GetCYRETECSetting("Repeat Time CW", 1800), Short)
                    End If
                    RepeatTime = RepeatTimeCW


                Case "USB", "LSB", "FM", "AM"
                    If RepeatTimeSSB = 0 Then
                        RepeatTimeSSB = CType(GetCYRETECSetting("Repeat Time SSB", 1800), Short)
                    End If
                    RepeatTime = RepeatTimeSSB

                ' Every mode not named above falls here and uses the Digi setting.
                Case Else
                    If RepeatTimeDigi = 0 Then
                        RepeatTimeDigi = CType(GetCYRETECSetting("Repeat Time Digi", 1800), Short)
                    End If
                    RepeatTime = RepeatTimeDigi
            End Select
        End If
    End Sub


    Private Sub mnu_ToolsKeyStrokeRemapper_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_ToolsKeyStrokeRemapper.Click
        Dim Mapper As New KeyMapper
        Mapper.ShowDialog()
        ' Saving runs after the modal dialog returns, so the maps changed there are stored for
        ' CurrentOperator before the remap below.
        SaveOperatorKeyMaps(CurrentOperator)
        ' Need to redo the key maps
        RemapKeyCode(0, False, False, False, True)

        Mapper.Dispose()

    End Sub

    Private Sub mnu_Window_DropDownOpening(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Window.DropDownOpening
        ' With IsSO1V set the label carries no radio number; otherwise radio 1 shows "1" and any
        ' other RadioNr shows "2".
        If IsSO1V Then
            mnu_WindowAvailableMultsAndQs.Text = "Available Mult's & Q's"
            Exit Sub
        End If

        If RadioNr = 1 Then
            mnu_WindowAvailableMultsAndQs.Text = "Available Mult's & Q's 1"
        Else
            mnu_WindowAvailableMultsAndQs.Text = "Available Mult's & Q's 2"
        End If


    End Sub

    Private Sub mnu_ToolsInstallSpecificVersion_DropDownOpening(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_ToolsInstallSpecificVersion.DropDownOpening

        Try
            Dim updateurl As String = ""
            Dim latestversion As String = ""
            ' The two output strings are not used afterwards; the menu items are filled from
            ' Utility.CYRETECVers, checked after this call.
            Utility.LatestVersion(updateurl, latestversion)

            If Utility.CYRETECVers Is Nothing Then Exit Sub
            ' Only entry 0 is checked for Nothing; entries 1 to 9 are read directly. Any error
            ' there goes to the Catch, leaving the items set before it with their new text.
            If Utility.CYRETECVers.Vers(0) Is Nothing Then Exit Sub

            mnu_SpecificVersion1.Text = Utility.CYRETECVers.Vers(0).Version & " - " & Utility.CYRETECVers.Vers(0).TimeStamp
            mnu_SpecificVersion2.Text = Utility.CYRETECVers.Vers(1).Version & " - " & Utility.CYRETECVers.Vers(1).TimeStamp
            mnu_SpecificVersion3.Text = Utility.CYRETECVers.Vers(2).Version & " - " & Utility.CYRETECVers.Vers(2).TimeStamp
            mnu_SpecificVersion4.Text = Utility.CYRETECVers.Vers(3).Version & " - " & Utility.CYRETECVers.Vers(3).TimeStamp
            mnu_SpecificVersion5.Text = Utility.CYRETECVers.Vers(4).Version & " - " & Utility.CYRETECVers.Vers(4).TimeStamp
            mnu_SpecificVersion6.Text = Utility.CYRETECVers.Vers(5).Version & " - " & Utility.CYRETECVers.Vers(5).TimeStamp
            mnu_SpecificVersion7.Text = Utility.CYRETECVers.Vers(6).Version & " - " & Utility.CYRETECVers.Vers(6).TimeStamp
            mnu_SpecificVersion8.Text = Utility.CYRETECVers.Vers(7).Version & " - " & Utility.CYRETECVers.Vers(7).TimeStamp
            mnu_SpecificVersion9.Text = Utility.CYRETECVers.Vers(8).Version & " - " & Utility.CYRETECVers.Vers(8).TimeStamp
            mnu_SpecificVersion10.Text = Utility.CYRETECVers.Vers(9).Version & " - " & Utility.CYRETECVers.Vers(9).TimeStamp

        Catch ex As Exception
            ShowMessage("Error with New Version table: " & ex.ToString)
        End Try

    End Sub

    Private Sub mnu_GoogleSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_GoogleSearch.Click
        Dim search As String
        ' A cancelled InputBox returns an empty string, so the query then holds only the site
        ' filter.
        search = InputBox("Enter search terms", "Search using Google AI Overview")
        ' The filter is appended before encoding, so spaces and "OR" end up inside one encoded q
        ' parameter.
        search = URLEncode(search & " site:loggerdocs.example OR forum.example/logger")
        ShowPage("https://www.google.com/search?q=" & search)
    End Sub

    Private Sub mnu_PerplexitySearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_PerplexitySearch.Click
        Dim search As String
        search = InputBox("Enter search terms", "Search Perplexity.AI")
        search = URLEncode(search & " site:loggerdocs.example OR forum.example/logger")
        ShowPage("https://www.Perplexity.ai/search?q=" & search)

    End Sub

    Private Sub RefreshDupeSplitQTCLabel()
        BuildDupeSplitQTCLabel()
    End Sub

    ''' <summary>
    ''' Runs on each exchange 1 edit: stores the trimmed text in ct.Exchange1, applies the numeric
    ''' length limit, then calls the contest's own handler before the shared refreshes.
    ''' </summary>
    Private Sub ProcessExchange1Change()
        With ct
            .Exchange1 = Trim(Exchange1Text.Text)
            If IsNumeric(.Exchange1) Then
                Select Case Station.CurrentContest.Name
                    Case "JADOMESTIC", "RFCHAMPCW", "CME", "DRUZHBA", "SRR-JR", "SAMOVAR"
                    Case Else
                        ' Applies only when no user-defined contest name is set. For example,
                        ' "40000" exceeds 32767 and has 5 characters, so the box becomes "4000"
                        ' while ct.Exchange1 still holds "40000" when Exchange1Changed runs.
                        If UserDefContest.CName = "" AndAlso Val(.Exchange1) > 32767 AndAlso Len(.Exchange1) > 4 Then
                            Exchange1Text.Text = Strings.Left(.Exchange1, 4)
                        End If
                End Select
            End If
            If Station.CurrentContest.SCPTextBoxName() = "EXCHANGE1" Then
                OKExch.Visible = False
            End If
            ' The contest-specific handler runs after ct.Exchange1 is set, so it sees the new
            ' value together with the text box.
            Station.CurrentContest.Exchange1Changed(ct, Exchange1Text)
        End With
        SetMultColor(False)
        UpdateContactInfo(False, True)
        ' IgnoreScpCalls suppresses the lookup entirely, while IsDontUpdateCheckWindow skips only
        ' one; it is cleared here even when the field is empty, so the next change raises the
        ' request again.
        If Not IgnoreScpCalls Then
            If Not IsDontUpdateCheckWindow And Len(Exchange1Text.Text) > 0 Then
                stn.RaiseReadyForSuperCheckPartial(New SuperCheckPartialEventArgs(CallSign.Text, Exchange1Text.Text, GridSquareText.Text, SectionText.Text, MiscText.Text, NameText.Text, "Exchange1", CallSign.ForeColor), RadioNr)
            End If
            IsDontUpdateCheckWindow = False
        End If
        ' Needed mults are shown only once the call has at least 3 characters.
        If Len(CallSign.Text) > 2 Then
            ShowNeededMultsForContest()
        End If
        SetBearingText("", False)
    End Sub

    Private Sub AskForRepeatTime()
        PromptForRepeatTime()
    End Sub

    ''' <summary>
    ''' Unlike exchange 1, the work runs only when the trimmed section differs from ct.Sect, so
    ''' repeated events with the same text only hide OKExch.
    ''' </summary>
    Private Sub ProcessSectionChange()
        Dim sect As String = Trim(SectionText.Text)
        If Station.CurrentContest.SCPTextBoxName() = "SECT" Then
            OKExch.Visible = False
        End If
        If sect <> ct.Sect Then
            ct.Sect = sect
            ' Mult colour and contact info are refreshed only when the call or section box has
            ' text; clearing both leaves them as they were.
            If CallSign.Text <> "" OrElse SectionText.Text <> "" Then
                SetMultColor(False)
                UpdateContactInfo(False, True)
            End If
            If Not IgnoreScpCalls Then
                If Not IsDontUpdateCheckWindow And Len(SectionText.Text) > 0 Then
                    stn.RaiseReadyForSuperCheckPartial(New SuperCheckPartialEventArgs(CallSign.Text, Exchange1Text.Text, GridSquareText.Text, SectionText.Text, MiscText.Text, NameText.Text, "Sect", CallSign.ForeColor), RadioNr)
                End If
                IsDontUpdateCheckWindow = False
            End If
            If Len(CallSign.Text) > 2 Then
                ShowNeededMultsForContest()
            End If
            ' For CQWW RTTY contests a section change also runs the contest's SpacePressed
            ' handling, passing whether the dupe label is visible.
            If Station.CurrentContest.IsCQWWRTTY() Then
                Station.CurrentContest.SpacePressed(ct, lbl_Dupe.Visible, Exchange1Text, SectionText, CQZoneText, GridSquareText)
            End If
            SetBearingText("", False)
        End If
    End Sub

End Class
End Namespace
