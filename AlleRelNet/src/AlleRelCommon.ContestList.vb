' Shared helpers used across the program. They cover number formatting, re-owning forms under the
' first entry window, custom non-client message handling for forms that draw their own title bar,
' and choosing a tuning tolerance by mode. They also open help and lookup pages in the default
' browser, strip macro tokens from text and copy a wiped contact back into an entry window. Recent
' contests are kept as up to nine settings, "RecentContest 1" through "RecentContest 9", with slot
' 1 the most recent. The routines that change that list read and write it slot by slot, shift
' entries down or up, then ask the first entry window and the SO2R window, when present, to reload
' their lists.
Option Strict Off
Option Explicit On

Imports Microsoft.Win32
Imports System.Data.SQLite
Imports System.Runtime.InteropServices
Imports NAudio.Wave


Namespace AlleRel.Net
Partial Module AlleRelCommon

    ''' <summary>
    ''' Normalises the decimal separator before formatting to two decimals. If the text differs from
    ''' its own two-decimal formatting, a comma is turned into a point, or otherwise a point into a
    ''' comma. For example, "1,5" differs from its formatted form and contains a comma, so it
    ''' becomes "1.5" before the final Format.
    ''' </summary>
    Public Function LocalNumFormat(ByVal aNum As String) As String
        ' InStr returns a position, so any nonzero position counts as True. Commas are checked
        ' first, so text holding both separators only has its commas replaced.
        If Format(aNum, "0.00") <> aNum And InStr(1, aNum, ",", vbTextCompare) Then
            aNum = Replace(aNum, ",", ".")
        ElseIf Format(aNum, "0.00") <> aNum And InStr(1, aNum, ".", vbTextCompare) Then
            aNum = Replace(aNum, ".", ",")
        End If

        LocalNumFormat = Format(aNum, "0.00")
    End Function


    ''' <summary>
    ''' Makes entry window 1 the owner of the form through GWL_HWNDPARENT. It returns the form's
    ''' previous owner handle so the caller can later hand it to ResetChildWindow. When IsRuntime is
    ''' false nothing changes and 0 is returned.
    ''' </summary>
    Public Function SetAsChildWindow(aForm As Form) As Long
        SetAsChildWindow = 0

        If IsRuntime() Then
            SetAsChildWindow = SafeNativeMethods.GetWindow(aForm.Handle, GW_OWNER)
            Call SafeNativeMethods.SetWindowLong(aForm.Handle, GWL_HWNDPARENT, Station.EntryWindowFor(1).Handle)
        End If
    End Function
    ''' <summary>
    ''' Puts back the owner handle saved from SetAsChildWindow; passing 0 leaves the window without
    ''' an owner.
    ''' </summary>
    Public Sub ResetChildWindow(aForm As Form, ParentHandle As Long)
        Call SafeNativeMethods.SetWindowLong(aForm.Handle, GWL_HWNDPARENT, ParentHandle)
    End Sub
    ''' <summary>
    ''' Returns True only when it has fully handled the message and set m.Result, so the caller
    ''' should skip default processing. False means the message goes on to default handling. Without
    ''' a title-bar service nothing is handled.
    ''' </summary>
    Friend Function HelperUserDrawnWndProc(ByRef m As Message, form As Form, titleSvc As Services.TitleBarService) As Boolean
        If titleSvc Is Nothing Then Return False

        Select Case m.Msg
            Case &H83 ' WM_NCCALCSIZE
                ' A nonzero wParam with a zero result makes the client area cover the whole
                ' window, so no standard frame or caption is reserved. A zero wParam falls through
                ' to default handling. Mono makes the X window smaller than the form by the frame it
                ' leaves to the window manager, so there the client area keeps Mono's own size; a
                ' whole-window one would reach past the window's edges and cut off its bottom row.
                If m.WParam <> Nothing AndAlso Type.GetType("Mono.Runtime") Is Nothing Then
                    m.Result = System.IntPtr.Zero
                    Return True
                End If
            Case &H84 ' WM_NCHITTEST
                ' HitTest gives Nothing when the point is not one the service classifies, leaving
                ' the hit test to default processing.
                Dim result = titleSvc.HitTest(m.LParam, form)
                If result IsNot Nothing Then
                    m.Result = result.Value
                    Return True
                Else
                    Return False
                End If
            Case &H7B ' WM_CONTEXTMENU
                Dim pt = titleSvc.DecodeLParam(m.LParam)
                ' Windows sends (-1, -1) when the context menu is opened from the keyboard. In
                ' that case the menu is anchored in screen coordinates 8 pixels right and one
                ' title-bar height below the client origin.
                If pt.X = -1 AndAlso pt.Y = -1 Then
                    pt = form.PointToScreen(New Point(8, titleSvc.TitleBarHeight))
                End If
                ' Only points on the drawn title bar or icon open the system menu; elsewhere the
                ' message falls through to the final False so normal context menus still work.
                If titleSvc.IsInTitleBar(pt, form) OrElse titleSvc.IsInIcon(pt, form) Then
                    titleSvc.ShowSystemMenuAtPoint()
                    m.Result = System.IntPtr.Zero
                    Return True
                End If
            Case &H85 ' WM_NCPAINT
                ' Prevent default window paint. Mono draws no frame here, and a window whose
                ' WM_NCPAINT skips its default handling gets no WM_PAINT after its first there.
                If Type.GetType("Mono.Runtime") Is Nothing Then
                    m.Result = System.IntPtr.Zero
                    Return True
                End If
            Case &H86 ' WM_NCACTIVATE
                ' The active state lets the service draw the title bar as focused or not.
                ' Returning 1 lets the activation change go ahead, while handling the message
                ' keeps the default caption from being drawn.
                titleSvc.SetActive(m.WParam.ToInt32() <> 0)
                m.Result = New System.IntPtr(1)
                Return True
        End Select
        Return False
    End Function

    ' return tuning tolerance based on mode
    ' we don't know mode when deciding to display a spot
    '   in that case, look at band map settings
    ' we do know mode when clicking on a spot
    '   in that case, look at entry window mode


    Public Function TuningTolerance() As Double
        ' A contact mode set on the current contest takes priority. Without one, digital operation
        ' uses the focused window's digital mode and anything else uses the active radio's mode.
        Dim NewMode As String

        If Len(Station.CurrentContest.ContactMode) > 0 Then
            NewMode = Station.CurrentContest.ContactMode
        Else
            If IsDigital() Then
                NewMode = ModeClass.DigitalModeFor(Station.FocusWindowNr)
            Else : NewMode = Station.ActiveRadio.Mode
            End If
        End If


        ' Select Case True takes the first test that holds, so CW is checked before phone. Any
        ' other mode, including an empty one, gets the RTTY tolerance.
        Select Case True
            Case IsCWMode(NewMode)
                TuningTolerance = CWTuningTolerance
            Case IsPhoneMode(NewMode)
                TuningTolerance = SSBTuningTolerance
            Case Else
                TuningTolerance = RTTYTuningTolerance
        End Select
    End Function


    ''' <summary>
    ''' True when the argument is Nothing; used below to skip the SO2R window when it does not
    ''' exist.
    ''' </summary>
    Public Function IsNotObject(anObj As Object) As Boolean
        Return anObj Is Nothing
    End Function

    ''' <summary>
    ''' Maps a help topic number to a page under the help prefix. Ids 1 and 12 both open
    ''' entry-window pages, and 14, the default -1 and any unlisted id open the manual overview
    ''' page. Focus is handed back afterwards through SetFocusMainInvoker.
    ''' </summary>
    Public Sub ShowHelp(Optional ByVal id As Long = -1)

        Select Case id

            Case 1 : ShowPage(CYRETECHelpPrefix & "cyretec-manual/entry-window/")
            Case 2 : ShowPage(CYRETECHelpPrefix & "cyretec-manual/bandmap-window/")
            Case 3 : ShowPage(CYRETECHelpPrefix & "cyretec-manual/telnet-window/")
            Case 4 : ShowPage(CYRETECHelpPrefix & "cyretec-manual/Check-Window")
            Case 5 : ShowPage(CYRETECHelpPrefix & "cyretec-manual/Log-Window")
            Case 6 : ShowPage(CYRETECHelpPrefix & "cyretec-manual/available-mults-and-qs-window/")
            Case 7 : ShowPage(CYRETECHelpPrefix & "cyretec-manual/log-window/#editing-the-log")
            Case 8 : ShowPage(CYRETECHelpPrefix & "cyretec-manual/info-window/")
            Case 9 : ShowPage(CYRETECHelpPrefix & "cyretec-manual/multipliers-window/")
            Case 10 : ShowPage(CYRETECHelpPrefix & "cyretec-manual/score-window/")
            Case 11 : ShowPage(CYRETECHelpPrefix & "setup/contest-setup/")
            Case 12 : ShowPage(CYRETECHelpPrefix & "cyretec-manual/entry-window")
            Case 13 : ShowPage(CYRETECHelpPrefix & "cyretec-manual/the-configurer/")
            Case 15 : ShowPage(CYRETECHelpPrefix & "cyretec-manual/digital-modes/")
            Case 16 : ShowPage(CYRETECHelpPrefix & "cyretec-manual/keyboard-shortcuts/")
            Case 17 : ShowPage(CYRETECHelpPrefix & "cyretec-manual/visible-dupesheet-window/")
            Case 18 : ShowPage(CYRETECHelpPrefix & "cyretec-manual/network-status-window/")
            Case 19 : ShowPage(CYRETECHelpPrefix & "setup/skins-colors-and-fonts-window")
            Case 20 : ShowPage(CYRETECHelpPrefix & "cyretec-manual/contest-setup/")
            Case 21 : ShowPage(CYRETECHelpPrefix & "cyretec-manual/network-status-window/#recovering-from-a-broken-logging-computer")
            Case 22 : ShowPage(CYRETECHelpPrefix & "cyretec-manual/grayline-window/")
            Case 23 : ShowPage(CYRETECHelpPrefix & "setup/interfacing/#cyretec-rotator-control")
            Case 24 : ShowPage(CYRETECHelpPrefix & "cyretec-manual/network-status-window/#the-actions-tab")
            Case 25 : ShowPage(CYRETECHelpPrefix & "cyretec-manual/spectrum-display-window/")
            Case 26 : ShowPage(CYRETECHelpPrefix & "categories/programlatestupdate/")
            Case Else : ShowPage(CYRETECHelpPrefix & "cyretec-logger-documentation/manual-at-a-glance")
        End Select

        SetFocusMainInvoker()
    End Sub


    Public Sub ShowBuckInternet(aCall As String)

        ' An empty call sign opens nothing; otherwise the call sign is appended to the lookup
        ' address as given, without encoding.
        If Len(aCall) = 0 Then Exit Sub
        ShowPage(CallLookupURL & aCall)

    End Sub

    Public Sub ShowGoogle(aCall As String)
        If Len(aCall) = 0 Then Exit Sub
        ShowPage("http://www.google.com/search?sourceid=navclient&ie=UTF-8&oe=UTF-8&num=100&q=" & aCall)

    End Sub

    ''' <summary>
    ''' Process.Start hands the address to the system's default handler. Any failure is reported in
    ''' a critical message box instead of being raised to the caller.
    ''' </summary>
    Public Sub ShowPage(ByVal aURL As String)
        Try
            System.Diagnostics.Process.Start(aURL)
        Catch ex As Exception
            MsgBox("Your computer is blocking Logger+ from opening this URL: " & aURL, MsgBoxStyle.Critical)
        End Try
    End Sub


    ''' <summary>
    ''' Moves a contest to slot 1 of the recent list and shifts the entries above it down one place.
    ''' Entries are stored as name|start timestamp|database path|contest number, plus |subtype when
    ''' a subtype is given. A contest already in the list is moved; a new one is added and the slot
    ''' 9 entry is lost.
    ''' </summary>
    Public Sub SaveContestList(pContestName As String, pStartDate As Date, pDbPath As String, pContestNr As String, pSubType As String)

        Dim cntr, slot, i As Integer
        Dim recentcontest, newrecent As String


        recentcontest = ""

        Try
            If Len(pSubType) > 0 Then


                ' First pass: when a subtype is supplied, the first matching entry stored without
                ' a subtype gets it appended in place. That lets the second pass find the entry
                ' instead of adding a duplicate.
                For cntr = 1 To 9
                    recentcontest = GetCYRETECSetting("RecentContest " & cntr, "None")

                    ' Requiring the separator after the first character skips "None" and empty
                    ' slots.
                    If InStr(1, recentcontest, "|") > 1 Then
                        If CTestName(recentcontest) = pContestName Then
                            If CTestNumber(recentcontest) = pContestNr Then
                                If CTestDatabase(recentcontest) = pDbPath Then
                                    If CSubType(recentcontest) = "" Then
                                        SaveCYRETECSetting("RecentContest " & cntr, recentcontest & "|" & pSubType)
                                        Exit For
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next

            End If

            ' Second pass finds the slot to move. With a subtype, the subtype must match as well;
            ' without one, name, number and database path are enough.
            slot = 0
            For cntr = 1 To 9
                recentcontest = GetCYRETECSetting("RecentContest " & cntr, "None")
                If InStr(1, recentcontest, "|") > 1 Then
                    If Len(pSubType) > 0 Then
                        If CTestName(recentcontest) <> pContestName Then Continue For
                        If CTestNumber(recentcontest) <> pContestNr Then Continue For
                        If CTestDatabase(recentcontest) <> pDbPath Then Continue For
                        If CSubType(recentcontest) <> pSubType Then Continue For

                        slot = cntr
                        Exit For
                    Else
                        If CTestName(recentcontest) = pContestName Then
                            If CTestNumber(recentcontest) = pContestNr Then
                                If CTestDatabase(recentcontest) = pDbPath Then
                                    slot = cntr
                                    Exit For
                                End If
                            End If
                        End If

                    End If
                End If

            Next

            ' The contest is already most recent, so nothing is moved and no window reload is
            ' needed.
            If slot = 1 Then Exit Sub

            If slot > 0 Then
                ' The loop left on the match, so recentcontest still holds that entry. Only slots
                ' 1 to slot-1 shift; for example, a match in slot 4 copies slots 3, 2 and 1 into
                ' 4, 3 and 2.
                newrecent = recentcontest
                i = slot - 1
            Else
                newrecent = pContestName & "|" & uTS(pStartDate) & "|" & pDbPath & "|" & pContestNr
                If Len(pSubType) > 0 Then newrecent = newrecent & "|" + pSubType
                ' A new entry shifts slots 1 to 8 down into 2 to 9, overwriting whatever slot 9
                ' held.
                i = 8
            End If

            ' Walking downward copies each entry before its own slot is overwritten; walking
            ' upward would repeat slot 1 into every slot. Slots reading "None" are not copied.
            For cntr = i To 1 Step -1
                recentcontest = GetCYRETECSetting("RecentContest " & cntr, "None")
                If recentcontest <> "None" Then SaveCYRETECSetting("RecentContest " & (cntr + 1), recentcontest)
            Next

            SaveCYRETECSetting("RecentContest 1", newrecent)
            If Station.EntryWindowFor(1) IsNot Nothing Then Station.EntryWindowFor(1).LoadRecentContests()
            If Not IsNotObject(SO2RWindow) Then SO2RWindow.LoadRecentContests()

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    Friend Sub DeleteRecentContestList()

        ' "None" is the value every reader here treats as an empty slot.
        SaveCYRETECSetting("RecentContest 1", "None")
        SaveCYRETECSetting("RecentContest 2", "None")
        SaveCYRETECSetting("RecentContest 3", "None")
        SaveCYRETECSetting("RecentContest 4", "None")
        SaveCYRETECSetting("RecentContest 5", "None")
        SaveCYRETECSetting("RecentContest 6", "None")
        SaveCYRETECSetting("RecentContest 7", "None")
        SaveCYRETECSetting("RecentContest 8", "None")
        SaveCYRETECSetting("RecentContest 9", "None")


    End Sub

    ''' <summary>
    ''' Removes the first entry whose text contains the start timestamp, compared
    ''' case-insensitively; the contest name is not checked. Later entries move up one slot and slot
    ''' 9 becomes "None". For example, deleting slot 3 copies 4 to 3 through 9 to 8.
    ''' </summary>
    Public Sub DeleteContestListItem(pContestName As String, pStartDate As Date)

        Dim cntr, slot, i As Integer
        Dim recentcontest As String

        Try

            slot = 0
            For cntr = 1 To 9
                recentcontest = GetCYRETECSetting("RecentContest " & cntr, "None")

                If InStr(1, recentcontest, "|") > 1 Then
                    If InStr(1, recentcontest, uTS(pStartDate), vbTextCompare) > 0 Then
                        slot = cntr
                        Exit For
                    End If

                End If

            Next

            ' No entry matched, so the list and windows are left as they are.
            If slot < 1 Then Exit Sub

            If slot <> 9 Then
                For i = slot To 8
                    recentcontest = GetCYRETECSetting("RecentContest " & (i + 1), "None")
                    SaveCYRETECSetting("RecentContest " & i, recentcontest)
                Next
            End If
            SaveCYRETECSetting("RecentContest 9", "None")

            If Station.EntryWindowFor(1) IsNot Nothing Then Station.EntryWindowFor(1).LoadRecentContests()
            If Not IsNotObject(SO2RWindow) Then SO2RWindow.LoadRecentContests()

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    ''' <summary>
    ''' True if either of the two available-mults windows has QSY to top checked. A window that
    ''' WindowNamed does not return is skipped.
    ''' </summary>
    Public Function IsQSYToTopChecked() As Boolean
        Dim ams As AvailableMultsAndQs = Nothing

        ams = CType(WindowNamed("AvailableMultsAndQs 1"), AvailableMultsAndQs)
        If ams IsNot Nothing Then
            If ams.mnu_QSYToTop.Checked = True Then Return True
        End If

        ams = CType(WindowNamed("AvailableMultsAndQs 2"), AvailableMultsAndQs)
        If ams IsNot Nothing Then
            If ams.mnu_QSYToTop.Checked = True Then Return True
        End If

        Return False

    End Function

    Public Function StringSubstitutions(aStr As String) As Object
        ' The one-argument form passes empty strings for every text argument, plus False, -1 and 0
        ' for the rest.
        Return StringSubstitutions(aStr, "", "", "", "", "", "", "", "", "", "", "", "", False, -1, 0)
    End Function

    Public Function RemoveSelectedMacroStrings(aStr As String) As String
        ' Each action token is removed case-insensitively wherever it appears, since a count of -1
        ' means replace all.
        aStr = Replace(aStr, "{STACKANOTHER}", "", 1, -1, vbTextCompare)
        aStr = Replace(aStr, "{CLRSTACK}", "", 1, -1, vbTextCompare)
        aStr = Replace(aStr, "{SOCALLSTACK}", "", 1, -1, vbTextCompare)
        aStr = Replace(aStr, "{STOPTX}", "", 1, -1, vbTextCompare)
        aStr = Replace(aStr, "{SPACE}", "", 1, -1, vbTextCompare)
        aStr = Replace(aStr, "{WIPE}", "", 1, -1, vbTextCompare)
        aStr = Replace(aStr, "{SPOTME}", "", 1, -1, vbTextCompare)
        aStr = Replace(aStr, "{TOGGLE}", "", 1, -1, vbTextCompare)
        aStr = Replace(aStr, "{CLEARRIT}", "", 1, -1, vbTextCompare)
        aStr = Replace(aStr, "{STEREOON}", "", 1, -1, vbTextCompare)
        aStr = Replace(aStr, "{STEREOOFF}", "", 1, -1, vbTextCompare)
        aStr = Replace(aStr, "{STEREOTOGGLE}", "", 1, -1, vbTextCompare)
        aStr = Replace(aStr, "{ANTRX1TOGGLE}", "", 1, -1, vbTextCompare)
        aStr = Replace(aStr, "{ANTRX2TOGGLE}", "", 1, -1, vbTextCompare)
        aStr = Replace(aStr, "{ANTRX3TOGGLE}", "", 1, -1, vbTextCompare)
        aStr = Replace(aStr, "{ANTRX4TOGGLE}", "", 1, -1, vbTextCompare)
        aStr = Replace(aStr, "{TURNROTOR}", "", 1, -1, vbTextCompare)
        aStr = Replace(aStr, "{LONGPATH}", "", 1, -1, vbTextCompare)
        aStr = Replace(aStr, "{STOPROTOR}", "", 1, -1, vbTextCompare)
        aStr = Replace(aStr, "{ENABLEAFC}", "", 1, -1, vbTextCompare)
        aStr = Replace(aStr, "{DISABLEAFC}", "", 1, -1, vbTextCompare)
        aStr = Replace(aStr, "{ENABLENET}", "", 1, -1, vbTextCompare)
        aStr = Replace(aStr, "{DISABLENET}", "", 1, -1, vbTextCompare)

        Call ReplaceAll(aStr, " ", "")

        Return aStr

    End Function


    ''' <summary>
    ''' The call sign is always restored. The other fields go only into boxes that are visible, and
    ''' a number of 0 is not written, so that box keeps its current text.
    ''' </summary>
    Public Sub RestoreWipedContact(ew As EntryWindow, c As Contact)
        With ew
            .CallSign.Text = c.CallSign
            If .RcvNrText.Visible Then
                If c.NR <> 0 Then .RcvNrText.Text = CStr(c.NR)
            End If
            If .Exchange1Text.Visible Then .Exchange1Text.Text = c.Exchange1
            If .MiscText.Visible Then .MiscText.Text = c.MiscText
        End With

    End Sub

End Module
End Namespace
