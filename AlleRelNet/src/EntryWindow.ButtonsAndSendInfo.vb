' Fills send buttons 0 to 11 from macro rows in the admin database and turns a button press into
' sending. LoadButtons picks the CW, digital or SSB macro set from the radio's mode and shows rows
' 0–11 or 12–23, depending on a shift flag and the run checkbox. It stores each macro's key in the
' button's Tag, and SendInfo later reads that Tag to spot wipe-only macros and multi-op limits
' before passing the press to SendInfo2. SendInfo may instead stop sending that is going on, keep
' the request in Index_Wait and aStr_Wait, and exit. The other handlers start database files
' through Process.Start, open or toggle tool windows, and give focus back to the main window.
Imports System.Runtime.InteropServices
Imports System.Data.SQLite
Imports System.Windows.Forms.DataVisualization
Imports System.Windows.Forms.DataVisualization.Charting
Imports CompareMethod = Microsoft.VisualBasic.CompareMethod
Imports AlleRel.MorseLib
Imports AlleRel.FtdiInstance
Imports AlleRel.WindowsForms
Imports System.Math
Imports Microsoft.VisualBasic.FileIO
Imports AlleRel.Net.MorseLib
Namespace AlleRel.Net
Partial Public Class EntryWindow

    Inherits CYRETECBaseForm



    ''' <summary>
    ''' Static locals keep the last shift, offset and mode between calls, so a repeat call in the
    ''' same state returns early unless force is True; with UseLastShift True, the Shift kept from
    ''' the previous call drives the offset instead of this call's Shift.
    ''' </summary>
    Public Sub LoadButtons(ByVal Shift As Boolean, ByVal force As Boolean, Optional ByVal UseLastShift As Boolean = False) 'Sub

        Static LastRunnShift As Integer
        Static LastMode As String
        Static LastShift As Boolean

        Dim Reader As SQLiteDataReader = Nothing

        Dim RunnShift As Integer

        Try

            If UseLastShift = False Then
                LastShift = Shift
            End If

            ' RunnShift is 12 when the kept shift equals RunBox.Checked and 0 when they differ:
            ' Shift True with RunBox checked gives 12, and Shift False with RunBox checked gives
            ' 0.
            If LastShift And RunBox.Checked Then
                RunnShift = 12
            End If
            If LastShift And RunBox.Checked = False Then
                RunnShift = 0
            End If
            If LastShift = False And RunBox.Checked Then
                RunnShift = 0
            End If
            If LastShift = False And RunBox.Checked = False Then
                RunnShift = 12
            End If

            Dim buttonsMode As String = AlleRelCommon.ModeClass.ContactMode(RadioNr)

            'This check will save time if we have tried to re-draw buttons in the same mode over and over
            If RunnShift = LastRunnShift And force = False And LastMode = buttonsMode Then
                ' Exit Sub inside Try still runs Finally, but it skips the LastShift update at the
                ' end of the method.
                Exit Sub
            Else
                LastRunnShift = RunnShift
                LastMode = buttonsMode
            End If
            ' CW and CW-R use the CW macro set, the listed digital modes share the RTTY set, and
            ' every other mode falls back to the SSB set.
            Select Case buttonsMode

                Case "CW", "CW-R"
                    Reader = AlleRelCommon.AdminDb.LookupTable.GetReaderByMacroButtonName("CWBUTTON")

                Case "RTTY", "PSK31", "PSK63", "PSK125", "PSK250", "QPSK31", "QPSK63", "QPSK125", "QPSK250", "FSK", "GMSK", "DOMINO", "HELL", "FMHELL", "HELL80", "MT63", "THOR", "THRB", "THRBX", "OLIVIA", "MFSK8", "MFSK16", "FT8", "FT4", "FT2", "JTTY"
                    Reader = AlleRelCommon.AdminDb.LookupTable.GetReaderByMacroButtonName("RTTYBTN")
                Case Else
                    Reader = AlleRelCommon.AdminDb.LookupTable.GetReaderByMacroButtonName("SSBBUTTON")
            End Select

            Dim i As Integer = 0

            ' Rows 0–11 always fill buttons 0–11, and rows 12–23 overwrite the same buttons only
            ' when RunnShift is 12. With 18 rows and an offset of 12, buttons 0–5 show rows 12–17
            ' while buttons 6–11 keep rows 6–11.
            Do While Reader.Read()
                Dim cap As String

                If i < 12 Then
                    cap = AlleRelCommon.CaptionSubstitution(AlleRelCommon.NullsOk(Reader!abbreviation))
                    SendBtn(i).Text = AlleRelCommon.CaptionSubstitution(AlleRelCommon.NullsOk(Reader!abbreviation))
                    ' Text is the display abbreviation after caption substitution, while Tag keeps
                    ' the raw key that SendInfo inspects.
                    SendBtn(i).Tag = AlleRelCommon.NullsOk(Reader!key)
                    ToolTip1.SetToolTip(SendBtn(i), Me("SEND") & AlleRelCommon.NullsOk(Reader!key) & vbCrLf & Me("RTCLICKEDIT"))
                Else

                    If RunnShift = 12 Then

                        SendBtn(i - RunnShift).Text = AlleRelCommon.CaptionSubstitution(AlleRelCommon.NullsOk(Reader!abbreviation))

                        SendBtn(i - RunnShift).Tag = AlleRelCommon.NullsOk(Reader!key)
                        ToolTip1.SetToolTip(SendBtn(i - RunnShift), Me("SEND") & AlleRelCommon.NullsOk(Reader!key) & vbCrLf & Me("RTCLICKEDIT"))
                    End If
                End If
                i = i + 1

                ' No more than 24 rows are read, which matches two pages of twelve buttons.
                If i > 23 Then Exit Do
            Loop

            ' i holds the number of rows read, so this loop only runs when fewer than twelve rows
            ' came back. With 24 rows, i is 24 and the body is skipped.
            For i = i To 11
                SendBtn(i).Text = ""
                SendBtn(i).Tag = ""

            Next

            ' Reached only after a full redraw. With UseLastShift True, this still replaces the
            ' kept shift with the Shift argument for the next call.
            LastShift = Shift

        Catch ex As Exception
            HandleError(ex, "", "", "")
        Finally
            CloseSQLiteDataReader(Reader)
        End Try
        Exit Sub


    End Sub

    ''' <summary>
    ''' The path is wrapped in quotes so a path that contains spaces is still passed as one file
    ''' name.
    ''' </summary>
    Private Sub DXLogDBToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DXLogDBToolStripMenuItem.Click

        Dim psi As New ProcessStartInfo

        Try
            psi.WorkingDirectory = AppPath & "\"

            psi.FileName = ControlChars.Quote & FilePathMgr.DxLogDb.FilePath & ControlChars.Quote

            Process.Start(psi)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

        Exit Sub
    End Sub

    Private Sub AdminDBToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AdminDBToolStripMenuItem.Click

        Dim psi As New ProcessStartInfo

        Try
            psi.WorkingDirectory = AppPath & "\"

            psi.FileName = ControlChars.Quote & FilePathMgr.AdminDb.FilePath & ControlChars.Quote

            Process.Start(psi)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

    End Sub

    Private Sub PacketDBToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PacketDBToolStripMenuItem.Click

        Dim psi As New ProcessStartInfo

        Try
            psi.WorkingDirectory = AppPath & "\"

            psi.FileName = ControlChars.Quote & FilePathMgr.PacketSpotsDb.FilePath & ControlChars.Quote

            Process.Start(psi)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try

        Exit Sub
    End Sub

    ''' <summary>
    ''' TimeFrag runs before Pause on each click, and an exception from either one goes to
    ''' HandleError.
    ''' </summary>
    Private Sub PauseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PauseToolStripMenuItem.Click

        Try
            TimeFrag()
            Pause()
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub mnu_WindowGrayLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_WindowGrayLine.Click
        ShowAWindow(Of Grayline)(Nothing, True)
    End Sub

    ''' <summary>
    ''' Acts as a toggle: a Log window that is open and not minimized gets minimized, and otherwise
    ''' the window is shown. Focus goes back to the main window in both cases.
    ''' </summary>
    Private Sub mnu_WindowLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_WindowLog.Click
        Dim Logg As Log
        Logg = WindowNamed("Log")

        If Logg IsNot Nothing AndAlso Logg.WindowState <> Windows.Forms.FormWindowState.Minimized Then
            Logg.WindowState = Windows.Forms.FormWindowState.Minimized
            SetFocusMain(True)
        Else
            ShowAWindow(Of Log)(Nothing, True)
            SetFocusMain(True)
        End If
    End Sub

    Private Sub mnu_WindowTelnet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_WindowTelnet.Click
        ShowAWindow(Of TelnetClient)(Nothing, True)
        SetFocusMain(True)
    End Sub

    Private Sub mnu_ReloadCTYDAT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_ReloadCTYDAT.Click
        LoadCtyData(False)
    End Sub


    Private Sub SerialPortMonitor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SerialPortMonitor.Click
        ShowAWindow(Of Global.AlleRel.Net.SerialPortMonitor)(Nothing, True)
        SetFocusMain(True)

    End Sub

    ''' <summary>
    ''' Applies the menu's check state to the radio that this window serves.
    ''' </summary>
    Private Sub mnu_RadioCommandLogging_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_RadioCommandLogging.Click
        Station.RadioFor(RadioNr).IsRadioCommandLogging = mnu_RadioCommandLogging.Checked

    End Sub

    ''' <summary>
    ''' Window names carry the radio number. Radio 1 opens a window only when "AvailableMultsAndQs
    ''' 1" is not loaded, radio 2 only when "AvailableMultsAndQs 2" is not loaded, and any other
    ''' radio number always opens one.
    ''' </summary>
    Private Sub mnu_WindowAvailableMultsAndQs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_WindowAvailableMultsAndQs.Click
        AMQWinNamed = Nothing

        If Not IsLoaded("AvailableMultsAndQs 1") OrElse RadioNr <> 1 Then
            If Not IsLoaded("AvailableMultsAndQs 2") OrElse
               RadioNr <> 2 Then
                ShowAWindow(Of AvailableMultsAndQs)(CStr(RadioNr), True)
                SetFocusMain(True)
            End If
        End If
    End Sub

    Private Sub MoveMultipliers_Click(ByVal sender As System.Object,
                                      ByVal e As System.EventArgs) Handles mnu_MoveMultipliers.Click

        ShowAWindow(Of MoveMultipliers)(Nothing, True)
    End Sub
    ''' <summary>
    ''' Ignored on radio 2. The toggled state is saved under the EntryWindow1 section and controls
    ''' whether the time box is visible.
    ''' </summary>
    Private Sub ShowGMTtime_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ShowGMTTime.Click
        If RadioNr = 2 Then
            Exit Sub
        End If
        ShowGMTTime.Checked = Not ShowGMTTime.Checked
        WriteSetting("EntryWindow1", "ShowGMTTime", CStr(ShowGMTTime.Checked))
        TimeBox.Visible = ShowGMTTime.Checked
        SetTimeBox()
        SetFocusMain(True)
    End Sub


    ''' <summary>
    ''' Index is a button number, possibly offset by multiples of 120. Every path ends by sending
    ''' through SendInfo2, by deferring behind a stop, or by exiting early after a wipe or a
    ''' multi-op block.
    ''' </summary>
    Public Sub SendInfo(ByRef Index As Short, Optional ByRef aStr As String = "") ' This handles all the sending of text.

        Try

            If Index < 0 Then Exit Sub
            ' The serial number is updated before any early exit below, so a press that ends as a
            ' wipe or a block has already been counted here.
            UpdateSerialnumberIfNecessary(Index)

            IsWaitingForStop = False
            So2VStopRepeat()


            Dim savedQTC1 As Boolean

            ' When the TU button is pressed in CW with a QTC window open, the QTC save is
            ' triggered first. BtnSavedHandled is cleared afterwards on every call.
            savedQTC1 = (Index = TUButton) And (QTCWindow1 IsNot Nothing)

            If savedQTC1 = True And ModeClass.IsCW(RadioNr) = True And BtnSavedHandled = False Then
                BtnSavedHandled = False
                QTCWindow1.BtnSaveQTC_Click(Me, New EventArgs)

            End If
            BtnSavedHandled = False

            'Handle a wipe message
            If Index < 12 AndAlso
               InStr(1, SendBtn(Index).Tag, "{WIPE}", CompareMethod.Text) > 0 AndAlso
               Len(Replace(Replace(SendBtn(Index).Tag, " ", "", 1, -1, vbTextCompare), "{WIPE}", "", 1, -1, vbTextCompare)) = 0 Then
                Wipe_Click(Wipe, New EventArgs())

                RestoreCurrentContact()
                Station.RaiseClearSelectedContacts()

                ' Resets the quick-edit timestamp to a fixed early date after a wipe.
                LastQuickEditTS = #1/1/1900#

                Exit Sub
            End If

            Jump_Switch = False
            LastMsg = Index

            ' Folds offset indexes back onto button numbers, so 125 becomes 5. Anything that still
            ' exceeds 12 is ignored.
            Dim CurrentIndex As Short = Index Mod 120

            If CurrentIndex > 12 Then
                Exit Sub
            End If

            ' In multi-user mode, the CQ, exchange, TU, his-call and my-call buttons always check
            ' the prohibition, while other buttons check it only when their Tag still holds text
            ' after selected macro strings are removed.
            If IsMultiUser AndAlso MultiOpMgr IsNot Nothing Then
                If (CurrentIndex <> CQButton AndAlso CurrentIndex <> ExchangeButton AndAlso CurrentIndex <> TUButton AndAlso CurrentIndex <> HisCallButton AndAlso CurrentIndex <> MyCallButton) Then

                    If RemoveSelectedMacroStrings(SendBtn(CurrentIndex).Tag) <> "" Then
                        If MultiOpMgr.IsSendingProhibited() Then
                            ShowStatus(Me("ANOTHERSTASEND"), True, True, RadioNr, False)
                            Exit Sub
                        End If
                    End If
                Else
                    If MultiOpMgr.IsSendingProhibited() Then
                        ShowStatus(Me("ANOTHERSTASEND"), True, True, RadioNr, False)
                        Exit Sub
                    End If
                End If
            End If

            ' Applies when the active radio is not this window's radio (with dueling CQs, only
            ' after a CQ message), something is sending, and the button is neither CQ nor
            ' NoButton; CTRL-Fx sending skips this check.
            If Not IsSendingCTRLFx AndAlso
               ((Station.ActiveRadio.RadioNr <> RadioNr And Not IsDuelingCQs) Or
                (Station.ActiveRadio.RadioNr <> RadioNr And IsDuelingCQs And LastMessageNumber = CQButton)) AndAlso
               (IsSending Or IsSSBSending Or RTTYIsSending) AndAlso
               CurrentIndex <> CQButton AndAlso CurrentIndex <> NoButton Then

                IsWaitingForStop = True
                Index_Wait = Index
                aStr_Wait = aStr
                ' Non-digital modes stop the current sending and exit, leaving the request in
                ' Index_Wait and aStr_Wait. Digital modes fall through to SendInfo2 with
                ' IsWaitingForStop still True.
                If IsDigital() = False Then
                    ' In Morse Runner mode with its window open, Escape is sent to it before
                    ' StopSending.
                    If IsMorseRunnerMode Then
                        If IsMorseRunnerOpen() Then
                            MRInstance(RadioNr).SendKeyDown(Keys.Escape)
                            StopSending(False, True)
                        Else
                            StopSending(False, True)
                        End If

                    Else
                        StopSending(False, True)

                    End If
                    Exit Sub
                End If
            End If
            SendInfo2(Index, aStr)
        Catch ex As Exception
            HandleError(ex, "", "Index = " & CStr(Index), "")

        End Try


    End Sub

End Class
End Namespace
