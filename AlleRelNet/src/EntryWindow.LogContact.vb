' Logs contacts from the entry window and handles some keyboard and radio tasks around it.
' LogContact is the entry point for saving a contact. Outside the QSOPARTY contest it hands
' straight to LogContact2. In QSOPARTY it splits the exchange on slashes and, in rover mode, the
' county line on commas. It then logs one contact per piece through the Qp routines or
' Compute_LogQ, which work on the form's shared ct contact and restore it from a snapshot between
' pieces. Alongside this are helpers that step a selection through the parts of a callsign,
' rewrite the time of the newest logged contact, move focus between the two entry panes, and gate
' developer-only messages on a cached check.
Imports System.Data.SQLite
Imports NorveNix
Imports System.Runtime.InteropServices
Imports System
Imports System.Diagnostics
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.IO.Ports
Imports System.Data.Common
Imports System.Net.Sockets

Namespace AlleRel.Net
Partial Public Class EntryWindow
    Inherits CYRETECBaseForm

    ''' <summary>
    ''' Only radios flagged IsNoRadio are touched, and the active and inactive sides are checked
    ''' independently. Each such radio is given its own current Frequency again through
    ''' SetFrequency.
    ''' </summary>
    Private Sub UpdateNoRadio()
        If Station.ActiveRadio.IsNoRadio Then
            With Station.ActiveRadio
                .SetFrequency(Station.ActiveRadio.Frequency, False, False, False, True)
            End With
        End If
        If Station.InActiveRadio.IsNoRadio Then
            With Station.InActiveRadio
                .SetFrequency(Station.InActiveRadio.Frequency, False, False, False, True)
            End With
        End If
    End Sub

    ''' <summary>
    ''' Each call selects the next part of the callsign in CallSign, so repeated calls step through
    ''' it: step 1 is the prefix before a leading slash, step 2 the characters before the last digit
    ''' group, step 3 that digit group, step 4 the trailing letters, and step 5 the text after a
    ''' trailing slash. For W1ABC successive calls select W, then 1, then ABC, then W again, because
    ''' step 1 is skipped when there is no prefix and step 5 when there is no suffix.
    ''' </summary>
    Private Sub HighlightCallsignParts()
        ' Static, so the current step survives between calls.
        Static highlightStep As Integer = 1
        Dim pos As Integer = 0
        Dim pos2 As Integer = 0
        Dim call1 As String = ""
        Dim cty As String = ""
        Dim call2 As String = ""
        ' Splitting on slash gives one segment for a plain call, two for a prefix or suffix form,
        ' and three for prefix/call/suffix. Four or more segments match no case and leave call1
        ' empty.
        Dim cs As String() = CallSign.Text.Split("/"c)
        Dim offset As Integer = 0
        Try

            ' An empty box has nothing to select and leaves the step unchanged.
            If CallSign.TextLength = 0 Then Exit Sub

            Select Case cs.Count
                Case 1
                    call1 = cs(0)
                    ' There is no prefix, so step 1 would select nothing and is skipped.
                    If highlightStep = 1 Then
                        highlightStep = 2
                    End If
                Case 2
                    ' With two segments, the longer one is taken as the call. In DL/W1ABC the
                    ' shorter DL becomes cty, and offset 3 shifts later selections past "DL/". In
                    ' W1ABC/P the P becomes call2. Equal lengths are treated as the prefix form.
                    If cs(0).Length > cs(1).Length Then
                        call1 = cs(0)
                        call2 = cs(1)
                        If highlightStep = 1 Then
                            highlightStep = 2
                        End If
                    Else
                        cty = cs(0)
                        call1 = cs(1)
                        offset = cty.Length + 1
                    End If
                Case 3
                    cty = cs(0)
                    call1 = cs(1)
                    call2 = cs(2)
                    offset = cty.Length + 1
            End Select

            Select Case highlightStep
                Case 1
                    CallSign.Select(0, cty.Length)
                Case 2
                    ' Scans from the end for the last digit. The characters before it are
                    ' selected: for W1ABC the digit is at pos 1, so Select(0, 1) picks W.
                    pos = call1.Length - 1
                    Do While pos >= 0
                        If IsNumeric(call1.Substring(pos, 1)) Then
                            If pos >= 1 Then
                                CallSign.Select(offset, pos)
                            End If
                            pos2 = pos
                            Exit Do
                        End If
                        pos = pos - 1
                    Loop

                    ' Walks back over further digits before that last digit. If digits run to the
                    ' start, or the call has no digit at all, pos ends at -1 and the selection is
                    ' cleared instead.
                    pos = pos2 - 1
                    Do While pos >= 0
                        If Not IsNumeric(call1.Substring(pos, 1)) Then
                            Exit Do
                        Else
                            If pos - 1 >= 0 Then
                                CallSign.Select(offset, pos)
                            End If

                            If pos = call1.Length - 1 Then
                                CallSign.Select(offset, 0)
                            End If
                        End If
                        pos = pos - 1
                    Loop
                    If pos = -1 Then
                        CallSign.SelectionLength = 0
                        CallSign.SelectionStart = 0
                    End If
                Case 3
                    ' Finds the last digit again and keeps its index in pos2. A last digit at
                    ' index 0 is selected on its own.
                    pos = call1.Length - 1
                    Do While pos >= 0
                        If IsNumeric(call1.Substring(pos, 1)) Then
                            pos2 = pos
                            If pos2 = 0 Then
                                CallSign.Select(0, 1)
                            End If
                            Exit Do
                        End If
                        pos = pos - 1
                    Loop
                    pos = pos2 - 1
                    ' Walks back to the first non-digit and selects the digit run after it. For
                    ' W1ABC pos stops at 0 and Select(1, 1) picks 1; for 3D2AB it picks the 2 at
                    ' index 2. If the run reaches the start, the whole run is selected from index
                    ' 0.
                    Do While pos >= 0
                        If Not IsNumeric(call1.Substring(pos, 1)) Then
                            CallSign.Select(offset + pos + 1, pos2 - pos)
                            Exit Do
                        Else
                            If pos2 >= 1 And pos = 0 Then
                                CallSign.Select(0, pos2 + 1)
                            End If
                        End If
                        pos = pos - 1
                    Loop

                Case 4
                    ' Only a call ending in a letter has trailing letters to select. For W1ABC the
                    ' last digit is at 1, giving Select(2, 3), which is ABC.
                    If Not IsNumeric(call1.Substring(call1.Length - 1)) Then
                        pos = call1.Length - 1

                        Do While pos >= 0
                            If IsNumeric(call1.Substring(pos, 1)) Then
                                CallSign.Select(offset + pos + 1, call1.Length - pos - 1)
                                Exit Do
                            End If
                            pos = pos - 1
                        Loop
                    End If
                Case 5
                    ' pos is still 0 here, so the selection starts just after call1 and its slash.
                    ' In K/W1ABC/P that is 2 + 5 + 1 = 8, the P.
                    If call2.Length > 0 Then
                        CallSign.Select(offset + call1.Length + 1 + pos, 2000)
                    End If
            End Select
            ' Advances the step and wraps to 1 after 5. Step 5 is also turned back to 1 when there
            ' is no suffix, so a plain call cycles through steps 2 to 4 only.
            highlightStep = highlightStep + 1
            If highlightStep > 5 Then
                highlightStep = 1
            End If

            If highlightStep > 4 And call2.Length = 0 Then
                highlightStep = 1
            End If
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the time of the newest contact of the current contest (newest by TS) with hours and
    ''' minutes read from aTimeString. The first 11 characters of the contact's uTS form are kept.
    ''' </summary>
    Private Sub SetLastQSOTime(ByVal aTimeString As String)
        ' Validate the time string format
        Dim ct = New Contact()
        Try
            ' Mid is 1-based and the first character is not read, so characters 2-3 are hours and
            ' 4-5 are minutes; for x1430 the new time is 14:30:00. Non-numeric text makes CDbl
            ' throw and ends in the Catch, while out-of-range values show the INVALIDTIME message.
            If (CDbl(Mid(aTimeString, 2, 2)) > 23) Or (CDbl(Mid(aTimeString, 4, 2)) > 59) Then
                MsgBox(Me("INVALIDTIME") & aTimeString)
                Exit Sub
            End If
            Using dr As SQLiteDataReader = DXLogDb.ExecuteQuery($"Select * from dxlog where {Station.CurrentContest.SQLWhereString} order by TS Desc limit 1")
                ' With no contact logged for this contest there is nothing to change, and this
                ' exit happens before any transaction is opened.
                If dr.Read = False Then
                    Exit Sub
                End If
                DXLogDb.BeginTransaction()
                ct.FromRow(dr)
            End Using

            ' Seconds are always set to 00.
            Dim NewTimeStamp As String = Strings.Left(uTS(ct.Timestamp), 11) & Mid(aTimeString, 2, 2) & ":" & Mid(aTimeString, 4, 2) & ":00"
            ' The record is deleted and then written back with the new timestamp inside one
            ' transaction. A failure in between is rolled back by the Catch rather than leaving
            ' the contact removed.
            ct.Delete()
            ct.Timestamp = NewTimeStamp

            ct.ToRow(Nothing, True, False, True)
            DXLogDb.CommitTransaction()

            ' The grid is refreshed only after the commit, so it shows the rewritten contact.
            Station.RaiseRefreshLogGrid()
        Catch ex As Exception
            DXLogDb.RollbackTransaction()
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' RadioNr, or specify_radio_nr when it is not -1, decides which pane gets focus: radio 1 moves
    ''' focus to the right pane (window 2), and any other number moves it to the left pane (window
    ''' 1).
    ''' </summary>
    Sub SwapFocus(Optional ByVal allow_radio_command As Boolean = True, Optional ByVal specify_radio_nr As Integer = -1)
        'Swap focus between entry panes for SO2R mode using the inactive or specified radio

        Dim radio As Integer
        radio = RadioNr

        If specify_radio_nr <> -1 Then radio = specify_radio_nr

        If IsSO1V Then
            'Not used in SO1V mode
            Exit Sub
        End If

        If radio = 1 Then

            'focus on right pane. Do not change the active radio here, as this
            'is currently done via the space bar
            Station.FocusWindowNr = 2

            ForcedSO2RWindow.Activate()

            ' With two keyboards, the input source follows the newly focused pane.
            If Two_Keyboards Then
                Current_Keyboard = Keyboard_Source(2)
            End If
            ' On SO2V radios, a receiver is switched on or off depending on which radio is active.
            ' Passing allow_radio_command False moves only the focus and keyboard.
            If RadioCodes.IsSo2VRadio Then
                If allow_radio_command Then
                    If Station.ActiveRadio.RadioNr = 1 Then
                        ActiveRadio.RxRightOn()
                    Else
                        ActiveRadio.RxLeftOff()
                    End If
                End If
            End If

            ' Checks for a spot at the right radio's frequency, passing 2 for the right pane.
            Station.RaiseCheckForSpotAtFrequency(Station.rightRadio.Frequency, 2)
        Else
            'focus on left pane. Do not change the active radio here, as this
            'is currently done via the space bar
            Station.FocusWindowNr = 1

            ' From here to the end of the procedure, runtime errors are skipped and execution
            ' continues with the next statement, so a failing Activate does not stop the keyboard
            ' and radio updates.
            On Error Resume Next
            MainEntryWindow.Activate()

            If Two_Keyboards Then
                Current_Keyboard = Keyboard_Source(1)
            End If
            If RadioCodes.IsSo2VRadio Then
                If allow_radio_command Then
                    If Station.ActiveRadio.RadioNr = 1 Then
                        ActiveRadio.RxRightOff()
                    Else
                        ActiveRadio.RxLeftOn()
                    End If
                End If
            End If
            Station.RaiseCheckForSpotAtFrequency(Station.leftRadio.Frequency, 1)
        End If

    End Sub

    ''' <summary>
    ''' Scores the shared ct and logs it through LogContact2. It then sets Validated1stQso, so the
    ''' caller's loop restores ct from its snapshot before the next piece instead of taking a new
    ''' snapshot.
    ''' </summary>
    Private Sub Compute_LogQ(ByVal Force As Boolean, ByVal PerformClearRxCk As Boolean, ByVal Qth As String, ByRef Validated1stQso As Boolean)

        ct.ComputePoints()
        LogContact2(Force, PerformClearRxCk, Qth, Validated1stQso)
        Validated1stQso = True

    End Sub

    ''' <summary>
    ''' Loads one exchange piece into Exchange1Text and logs it unless ct.Sect reads ERR after the
    ''' assignment. On ERR the error is shown, the field is cleared, and Validated1stQso is left
    ''' unchanged. Blank pieces are ignored.
    ''' </summary>
    Private Sub QpLogQ(ByVal ExchStr As String, ByVal Force As Boolean, ByVal PerformClearRxCk As Boolean, ByVal Qth As String, ByRef Validated1stQso As Boolean)
        Dim SubType As String = Station.CurrentContestInstance.SubType

        If ExchStr.Trim.Length = 0 Then Exit Sub
        Exchange1Text.Text = ExchStr

        If ct.Sect = "ERR" Then
            AlleRelCommon.DisplayLogError(ExchStr)
            Exchange1Text.Text = ""
            Exit Sub
        End If
        Compute_LogQ(Force, PerformClearRxCk, Qth, Validated1stQso)

    End Sub

    ''' <summary>
    ''' Works like QpLogQ but adds shorthand. LastState is passed by reference across the pieces of
    ''' one exchange, and three-character pieces are prefixed with it: with LastState AB, the piece
    ''' CDE is logged as ABCDE.
    ''' </summary>
    Private Sub QpShrtHandAbbr_NV(ByVal ExchStr As String, ByVal Force As Boolean, ByVal PerformClearRxCk As Boolean, ByVal Qth As String, ByRef Validated1stQso As Boolean, ByRef LastState As String)
        Dim StateStr As String = ExchStr
        Dim SubType As String = Station.CurrentContestInstance.SubType
        Dim Test As String

        If StateStr.Trim.Length = 0 Then Exit Sub

        ' Only a five-character piece found in the QSOPARTY lookup can set LastState, and only
        ' while it is still empty. The first match in an exchange therefore fixes the prefix for
        ' the rest.
        If LastState.Length = 0 AndAlso StateStr.Length = 5 Then
            Test = ValidateInLookup("QSOPARTY", StateStr, SubType, False)
            If Test.Length > 0 Then
                LastState = Strings.Left(Test, 2)
            End If
        ElseIf LastState.Length > 0 AndAlso StateStr.Length = 3 Then
            StateStr = LastState & StateStr
        End If
        Exchange1Text.Text = StateStr

        If ct.Sect = "ERR" Then
            AlleRelCommon.DisplayLogError(StateStr)
            Exchange1Text.Text = ""
            Exit Sub
        End If
        Compute_LogQ(Force, PerformClearRxCk, Qth, Validated1stQso)

    End Sub


    ''' <summary>
    ''' force and PerformClearRxCk are passed on to LogContact2 or Compute_LogQ, while QpLogQ and
    ''' QpShrtHandAbbr_NV receive False for force. Logging here is refused, with a message, for a
    ''' radio whose WSJTRadio slot in DigitalMMTYIo is set.
    ''' </summary>
    Private Sub LogContact(Optional ByRef force As Boolean = False, Optional ByRef PerformClearRxCk As Boolean = True)
        Using t25 As PerformanceTraceHelper = NorveNix.PerformanceTraceHelper.LogStart("EW.LogContact - {0}", ct.CallSign)
            Select Case RadioNr
                Case 1
                    If DigitalMMTYIo.WSJTRadio1 IsNot Nothing Then
                        MsgBox("Note that all logging must be done in the WSJT-X or JTDX program; do not enter call sign or exchange data directly into CYRETEC+.")
                        Exit Sub
                    End If
                Case 2
                    If DigitalMMTYIo.WSJTRadio2 IsNot Nothing Then
                        MsgBox("Note that all logging must be done in the WSJT-X or JTDX program; do not enter call sign or exchange data directly into CYRETEC+.")
                        Exit Sub
                    End If
            End Select


            Dim exchstr As String = ""
            Dim validated1stQso As Boolean
            Dim exchange_array As String()
            Dim county_array As String()
            Dim i As Int16
            Dim j As Object
            Dim ct0 As Contact
            Dim max_i As Int16
            Dim LastState As String

            Select Case Station.CurrentContest.Name
                Case "QSOPARTY"
                    If Exchange1Text.Visible Then
                        exchstr = Exchange1Text.Text
                    End If

                    ' validated1stQso, LastState and the ct0 snapshot start fresh on each call, so
                    ' shorthand state never carries from one logged exchange to the next.
                    validated1stQso = False
                    LastState = ""
                    ct0 = New Contact
                    If Station.CurrentContestInstance.IsRoverMode Then
                        If Len(Trim(AlleRelCommon.CountyGridLineStr)) = 0 Then
                            ' Process Multiple EXCH or SECT entry
                            If Exchange1Text.Visible Then
                                If InStr(exchstr, "/") > 0 Then
                                    exchange_array = Split(exchstr, "/")
                                    For j = 0 To UBound(exchange_array)
                                        exchange_array(j) = Trim(exchange_array(j))
                                        ' Pieces of one character or less are skipped. The first
                                        ' kept piece adds the full exchange to ct.Comment if it is
                                        ' absent and snapshots ct into ct0. Every later piece
                                        ' restores ct from ct0, so each contact starts from the
                                        ' same data; for ABC/DEF two contacts are attempted.
                                        If Len(exchange_array(j)) > 1 Then
                                            If validated1stQso Then
                                                ct.CopyFrom(ct0)
                                            Else
                                                If InStr(ct.Comment, exchstr) = 0 Then ct.Comment = exchstr & ct.Comment
                                                ct0.CopyFrom(ct)
                                            End If
                                            Select Case Station.CurrentContestInstance.SubType
                                                Case "NV"
                                                    QpShrtHandAbbr_NV(exchange_array(j), False, PerformClearRxCk, Station.RoverQTH(), validated1stQso, LastState)
                                                Case "7QP", "NEWE", "IN", "IN7QPNE", "DE"
                                                    QpShrtHandNeqpAbr(exchange_array(j), PerformClearRxCk, Station.RoverQTH(), validated1stQso, LastState)
                                                Case Else
                                                    QpLogQ(exchange_array(j), False, PerformClearRxCk, Station.RoverQTH(), validated1stQso)
                                            End Select
                                        End If
                                    Next
                                Else
                                    ' Without a slash, the exchange is a single entry and is
                                    ' logged once with the rover QTH.
                                    LogContact2(force, PerformClearRxCk, Station.RoverQTH, False)
                                End If
                            Else
                                LogContact2(force, PerformClearRxCk, Station.RoverQTH, False)
                            End If
                        Else
                            ' With a county line, each comma-separated county of more than one
                            ' character is logged. When the exchange also has slashes, every piece
                            ' is logged for every county, so counties C1,C2 with exchange ABC/DEF
                            ' give up to four contacts. In this path, pieces are not
                            ' length-filtered and ct is restored from ct0 before each one.
                            county_array = Split(AlleRelCommon.CountyGridLineStr, ",")
                            max_i = CShort(UBound(county_array))
                            For i = 0 To max_i
                                county_array(i) = Trim(county_array(i))
                                If Len(county_array(i)) > 1 Then
                                    If validated1stQso Then
                                        ct.CopyFrom(ct0)
                                    Else
                                        If InStr(ct.Comment, exchstr) = 0 Then ct.Comment = exchstr & ct.Comment
                                        ct0.CopyFrom(ct)
                                    End If
                                    If Exchange1Text.Visible Then
                                        If InStr(exchstr, "/") > 0 Then
                                            exchange_array = Split(exchstr, "/")
                                            For j = 0 To UBound(exchange_array)
                                                exchange_array(j) = Trim(exchange_array(j))
                                                ct.CopyFrom(ct0)
                                                Select Case Station.CurrentContestInstance.SubType
                                                    Case "NV"
                                                        QpShrtHandAbbr_NV(exchange_array(j), False, PerformClearRxCk, county_array(i), validated1stQso, LastState)
                                                    Case "7QP", "NEWE", "IN", "IN7QPNE", "DE"
                                                        QpShrtHandNeqpAbr(exchange_array(j), PerformClearRxCk, county_array(i), validated1stQso, LastState)
                                                    Case Else
                                                        QpLogQ(exchange_array(j), False, PerformClearRxCk, county_array(i), validated1stQso)
                                                End Select
                                            Next
                                        Else
                                            Compute_LogQ(force, PerformClearRxCk, county_array(i), validated1stQso)
                                        End If
                                    Else
                                        Compute_LogQ(force, PerformClearRxCk, county_array(i), validated1stQso)
                                    End If
                                End If
                            Next

                        End If
                    Else
                        ' Outside rover mode, the same splitting and snapshot logic runs with an
                        ' empty Qth.
                        If Exchange1Text.Visible Then
                            If InStr(exchstr, "/") > 0 Then
                                exchange_array = Split(exchstr, "/")
                                For j = 0 To UBound(exchange_array)
                                    exchange_array(j) = Trim(exchange_array(j))
                                    If Len(exchange_array(j)) > 1 Then
                                        If validated1stQso Then
                                            ct.CopyFrom(ct0)
                                        Else
                                            If InStr(ct.Comment, exchstr) = 0 Then ct.Comment = exchstr & ct.Comment
                                            ct0.CopyFrom(ct)
                                        End If
                                        Select Case Station.CurrentContestInstance.SubType
                                            Case "NV"
                                                QpShrtHandAbbr_NV(exchange_array(j), False, PerformClearRxCk, "", validated1stQso, LastState)
                                            Case "7QP", "NEWE", "IN", "IN7QPNE", "DE"
                                                QpShrtHandNeqpAbr(exchange_array(j), PerformClearRxCk, "", validated1stQso, LastState)
                                            Case Else
                                                QpLogQ(exchange_array(j), False, PerformClearRxCk, "", validated1stQso)
                                        End Select
                                    End If
                                Next
                            Else
                                LogContact2(force, PerformClearRxCk, "", False)
                            End If
                        Else
                            LogContact2(force, PerformClearRxCk, "", False)
                        End If
                    End If

                Case Else
                    ' Every other contest logs once with the rover QTH.
                    LogContact2(force, PerformClearRxCk, Station.RoverQTH, False)
            End Select
        End Using
    End Sub

    ''' <summary>
    ''' The message is shown in red only when IsCYRETECDeveloperOrDeveloperMyCall returns True;
    ''' otherwise it is dropped.
    ''' </summary>
    Public Shared Sub ShowDeveloperMessage(ByVal message As String)
        If IsCYRETECDeveloperOrDeveloperMyCall() Then
            AlleRelCommon.ShowMessage(message, Color.Red)
        End If
    End Sub

    ''' <summary>
    ''' The answer is worked out on the first call and cached in Static variables for the rest of
    ''' the run, so later changes to Station.MyCall or CYRETECDeveloper are not seen. If Station is
    ''' Nothing on that first call, only CYRETECDeveloper decides the result.
    ''' </summary>
    Public Shared Function IsCYRETECDeveloperOrDeveloperMyCall() As Boolean
        Static cyretecDeveloperMyCalls As Boolean = False
        Static hasRetrievedDeviceCodes As Boolean = False

        If Not hasRetrievedDeviceCodes Then
            Dim isDeveloperMyCall As Boolean = False
            If Station IsNot Nothing Then
                Dim cyretecDeveloperMyCall As String = Station.MyCall
                Select Case cyretecDeveloperMyCall
                    Case "CYRETEC", "QQ1A", "QQ2B", "QQ3C", "QQ4D", "QQ5E", "QQ6F", "QQ7G", "QQ8H"
                        isDeveloperMyCall = True
                End Select
            End If
            cyretecDeveloperMyCalls = CYRETECDeveloper OrElse isDeveloperMyCall
            hasRetrievedDeviceCodes = True
        End If

        Return cyretecDeveloperMyCalls
    End Function
End Class
End Namespace
