' Reacts to each radio poll for one entry window. It rebuilds the window title from the radio
' description, rover or county-line text and operator, and swaps in a warning when the radio mode
' does not suit the contest's mode category. Frequencies seen on earlier polls, kept in fields and
' static locals, let it detect band changes, QSYs and split changes. On a move it can post the
' typed callsign as a local spot through UpdateSpotTable and then wipe the entry. SkedCheck
' separately reads due schedules from the database and opens one notification window per schedule
' not already shown.
Option Strict Off
Option Explicit On
Imports AlleRel
Imports System.Data.SQLite
Imports System.IO.Ports
Imports AlleRel.ClassicEntryWindowBaseForm

Namespace AlleRel.Net
Partial Public Class EntryWindow : Inherits CYRETECBaseForm

    ''' <summary>
    ''' The order of steps matters here. LastRadioFreq, LastRxFreq and the per-radio frequencies are
    ''' compared throughout and are overwritten only at the end, so every check sees the values from
    ''' the previous call. Any exception is passed to HandleError instead of leaving the method.
    ''' </summary>
    Public Sub RadioInterrupt()
        Try
            ' Static locals keep their values between calls. LastBand starts at 0, so the band
            ' label is rebuilt on the first poll.
            Static LastBand As Single
            Static LastMode As String = ""
            If LastBand <> Station.FocusRadio.Band Then
                CurrentBandModeLabelVar = CurrentBandModeLabel()
                TlpBandLabels?.Refresh
            End If

            LastBand = ActiveRadio.Band
            Dim r As RadioInterface = MyRadio

            Dim mainTitle As String
            ' The first poll uses the current TX frequency as the baseline for the digital
            ' grab-window clearing below.
            If LastClearWindowFreq = 0 Then LastClearWindowFreq = r.TXFreq
            'Used when contacts have numbers by band.
            If Station.CurrentContest.IsQsoNumbersByBand AndAlso BandFor(LastRadioFreq) <> BandFor(r.Frequency) Then
                ' With numbering per band, moving to another band resets the serial numbers. In
                ' multi-user mode the shared manager's numbers are reset first.
                If IsMultiUser AndAlso Not IsNothing(MultiOpMgr) Then MultiOpMgr.ResetQSONrs
                ClearSerialNumbers(True)
            End If

            If Station.CurrentContestInstance.IsRoverMode() Then
                If Len(CountyGridLineStr) > 0 Then
                    mainTitle = r.FullDescription & "   County Line: " & CountyGridLineStr
                Else
                    mainTitle = r.FullDescription & "   Rover QTH: " & Station.RoverQTH
                End If
            Else
                mainTitle = r.FullDescription()
            End If


            ' The operator is appended only on radio 1, and only when it differs from the station
            ' call or when several users share the log.
            If RadioNr = 1 AndAlso (Station.MyCall <> CurrentOperator OrElse IsMultiUser) Then

                mainTitle &= "    Op: " & CurrentOperator
            End If

            Dim cMode As String = ModeClass.ContactMode(RadioNr)
            If LastMode <> cMode Then
                HighlightNextButton
            End If

            LastMode = cMode

            ' On a mismatch the whole title is replaced, so the radio description disappears until
            ' the modes agree. For example, mode "CW" with category "SSB" gives "Contact Mode (CW)
            ' <> Contest mode (SSB) !". AM passes only in DX contests with an SSB or mixed
            ' category.
            Select Case cMode
                Case "AM"
                    If Station.CurrentContest.IsDX Then
                        Select Case Station.CurrentContestInstance.ModeCategory
                            Case "SSB", "MIXED", "MIXED+DIG" 'Ok 
                            Case Else
                                mainTitle = "Contact Mode (" & cMode & ") <> Contest mode (" & Station.CurrentContestInstance.ModeCategory & ") !"
                        End Select
                    Else
                        mainTitle = "Contact Mode (" & cMode & ") <> Contest mode (" & Station.CurrentContestInstance.ModeCategory & ") !"
                    End If
                Case "CW", "CW-R"
                    Select Case Station.CurrentContestInstance.ModeCategory
                        Case "CW", "MIXED", "MIXED+DIG" 'Ok
                        Case Else
                            mainTitle = "Contact Mode (" & cMode & ") <> Contest mode (" & Station.CurrentContestInstance.ModeCategory & ") !"
                    End Select
                Case "LSB", "USB", "FM"
                    Select Case Station.CurrentContestInstance.ModeCategory
                        Case "SSB", "MIXED", "MIXED+DIG", "DIGITAL" 'Ok
                        Case Else
                            ' A phone mode still passes when the category string equals the mode
                            ' exactly, for example "FM" with category "FM".
                            If cMode = Station.CurrentContestInstance.ModeCategory Then
                            Else
                                mainTitle = "Contact Mode (" & cMode & ") <> Contest mode (" & Station.CurrentContestInstance.ModeCategory & ") !"
                            End If
                    End Select
                Case "PSK", "PSK-R", "PSK31", "PSK63", "PSK125", "PSK250", "QPSK31", "QPSK63", "QPSK125", "QPSK250", "FSK", "GMSK", "DOMINO", "HELL", "FMHELL", "HELLB0", "HT63", "THOR", "THRB", "THRBX", "OLIVIA", "MFSK8", "MFSK16", "FT8", "FT4", "FT2", "JTTY"
                    Select Case Station.CurrentContestInstance.ModeCategory
                        Case "DIGITAL", "PSK", "MIXED+DIG" 'Ok
                        Case Else
                            mainTitle = "Contact Mode (" & cMode & ") <> Contest mode (" & Station.CurrentContestInstance.ModeCategory & ") !"
                    End Select
                ' Any mode not listed above, RTTY for example, needs a DIGITAL, RTTY or MIXED+DIG
                ' category.
                Case Else
                    Select Case Station.CurrentContestInstance.ModeCategory
                        Case "DIGITAL", "RTTY", "MIXED+DIG"
                        Case Else
                            mainTitle = "Contact Mode (" & cMode & ") <> Contest mode (" & Station.CurrentContestInstance.ModeCategory & ") !"
                    End Select
            End Select
            ' The title is assigned only when it changes, so the title bar is not invalidated on
            ' every poll.
            If Text <> mainTitle Then
                Text = mainTitle
                If titleSvc IsNot Nothing Then titleSvc.InvalidateTitleBar
            End If
            ' IsVFOBWarn makes the status line clear only once when the radio returns to VFO A, so
            ' other messages are not erased on each poll.
            If IsSO2R And Not r.IsVFOA Then
                ShowStatus(Me("RCVVFOBNOTREC"), True, False, RadioNr, False)
                IsVFOBWarn = True
            ElseIf IsVFOBWarn Then
                ShowStatus("", False, False, RadioNr, False)
                IsVFOBWarn = False
            End If

            ' WasInSplit holds CInt of the previous split state (True becomes -1). The transmit
            ' frequency and label change only when the current reading matches the previous one,
            ' so a split change shows after two polls in a row. Without a port object the label
            ' follows the radio directly.
            Static WasInSplit As Short
            If Not IsNotObject(r.Port) Then
                If WasInSplit = CInt(r.IsSplit()) Then
                    If r.IsSplit() Then Station.ContactFor(RadioNr).XmitFrequency = r.SplitFrequency()
                    lbl_Split.Visible = r.IsSplit()
                End If
                WasInSplit = CInt(r.IsSplit)
            Else
                lbl_Split.Visible = r.IsSplit
            End If


            BuildDupeSplitQTCLabel

            ' Using a prefix test also covers "CW-R".
            CWSpeed.Visible = Strings.Left(r.Mode(), 2) = "CW"
            CWSpeed.Value = r.CWSpeed


            SetRunBox()

            ' In digital mode, an optional setting clears the grab window and receive pane for
            ' this radio and records the frequency where that happened.
            If IsDigital() And IsExactTuningTolerance(LastRadioFreq, r.TXFreq) Then
                LastChangedRadioFreq = LastRadioFreq
                If ClearGrabWindowonQSYAlways Then
                    DigitalLoggerIf.DIO_ClearGrabWindow(RadioNr)
                    DigitalLoggerIf.DIO_ClearRX(RadioNr)
                    LastClearWindowFreq = r.TXFreq
                End If
            End If

            ' If the difference is more than x hz then a QSY has occured.
            If Math.Abs(LastRadioFreq - r.TXFreq) > 2 Then LastChangedRadioFreq = LastRadioFreq

            If LastRadioFreq <> r.TXFreq Then
                HighlightNextButton
            End If
            ' QSY wipe: the radio moved at least 0.1 within the same band, the window is not
            ' running, the callsign box differs from the call frame, and this radio is not being
            ' re-edited. Only a visible dupe label triggers the spot, and the wipe is skipped
            ' while split is shown.
            If Math.Abs(LastRadioFreq - r.TXFreq) >= 0.1 AndAlso RunBox.CheckState = CheckState.Unchecked AndAlso CallFrameCall() <> CallSign.Text AndAlso BandFor(LastRadioFreq) = BandFor(r.TXFreq) AndAlso ReEditRadioNr <> RadioNr Then
                ' Ok we did move to another frequency, time for an QSY Wipe.
                WipedContact = New Contact
                If lbl_Dupe.Visible = True Then
                    UpdateSpotTable(Me.CallSign.Text, ct.Freq, ct.XmitFrequency, ct, False)
                    If Not lbl_Split.Visible Then
                        mnu_EditWipe_Click(mnu_EditWipe, New System.EventArgs)
                    End If
                End If
            End If

            ' Second local-spot path, for a typed non-numeric callsign longer than two characters.
            ' When no radio is near SpotLocalCallFreq and the contact is not workable on the same
            ' band as the last QSY, the call is spotted and the entry is wiped.
            If Len(CallSign.Text) > 2 AndAlso CallFrameCall() <> CallSign.Text AndAlso RunBox.CheckState = CheckState.Unchecked AndAlso Not IsNumeric(CallSign.Text) Then
                ' Now check for Local Spots.
                If Not IsNear(ActiveRadio.Frequency, SpotLocalCallFreq, 1) AndAlso Not IsNear(SecondRadio.Frequency, SpotLocalCallFreq, 1) AndAlso Not IsNear(ActiveRadio.TXFreq, SpotLocalCallFreq, 1) AndAlso Not ct.IsWorkable And BandFor(LastChangedRadioFreq) = BandFor(r.TXFreq) And Not ReEditRadioNr = RadioNr Then
                    UpdateSpotTable(Me.CallSign.Text, ct.Freq, ct.XmitFrequency, ct, False)
                    mnu_EditWipe_Click(mnu_EditWipe, New System.EventArgs)
                    WipedContact = New Contact
                End If
            End If
            ' Seeds the QSY baseline on the first poll so the band comparison above has a value.
            If LastChangedRadioFreq = 0 Then LastChangedRadioFreq = r.TXFreq

            ' With spot-all enabled, a receiving radio away from the local spot frequency triggers
            ' QSYWipe. In SO1V only the active radio's frequencies are tested.
            If IsSpotAllCallsLocally And Len(CallSign.Text) > 2 AndAlso CallFrameCall <> CallSign.Text AndAlso RunBox.CheckState = CheckState.Unchecked AndAlso Not ReEditRadioNr = RadioNr AndAlso Not IsNumeric(CallSign.Text) AndAlso r.isRX Then
                ' Now check for Local Spots.
                ' New code to handle SO2V

                If IsSO1V Then
                    If Not IsNear(ActiveRadio.Frequency, SpotLocalCallFreq, 1) And Not IsNear(ActiveRadio.TXFreq, SpotLocalCallFreq, 1) Then QSYWipe()
                Else
                    If Not IsNear(ActiveRadio.Frequency, SpotLocalCallFreq, 1) And Not IsNear(SecondRadio.Frequency, SpotLocalCallFreq, 1) And Not IsNear(ActiveRadio.TXFreq, SpotLocalCallFreq, 1) Then QSYWipe()
                End If
                WipedContact = New Contact
            End If

            ' Only the active radio's window sends, and LastSentFreq stops the same frequency from
            ' being sent again.
            If IsMultiUser AndAlso Station.ActiveRadio.RadioNr = RadioNr AndAlso LastSentFreq <> ActiveRadio.Frequency Then
                If Not IsNotObject(MultiOpMgr) Then
                    LastSentFreq = ActiveRadio.Frequency
                    With MultiOpMgr
                        If Not IsNotObject(.MyStation) Then .MyStation.Freq = ActiveRadio.Frequency
                        .SendFreq(ActiveRadio.Frequency)
                    End With
                End If
            End If

            ' Focus is taken only after a move of more than 0.02, and only when neither entry
            ' window is in the foreground.
            If IsGrabFocus AndAlso Math.Abs(LastRadioFreq - r.TXFreq) > 0.02 Then
                Dim foregroundHandle As IntPtr = SafeNativeMethods.GetForegroundWindow()
                If Not IsDisposed AndAlso foregroundHandle <> Handle AndAlso foregroundHandle <> Station.OtherEntryWindow(RadioNr).Handle Then
                    GrabFocus(True)
                    Station.FocusWindow().Focus()
                    Station.FocusWindow().Activate()
                End If
            End If
            ' The last-seen values are stored only after every comparison above has run.
            If LastRadioFreq <> r.TXFreq OrElse LastRxFreq <> r.Frequency Then HighlightThisEntryWindowForQSY()
            LastRadioFreq = r.TXFreq
            LastRxFreq = r.Frequency
            LoadButtons(False, False, True)

            LastRadio1Freq = Station.RadioFor(1).Frequency
            LastRadio2Freq = Station.RadioFor(2).Frequency

        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub
    ''' <summary>
    ''' While this radio is being re-edited nothing is cleared. Otherwise a typed call that differs
    ''' from the call frame, away from the local spot frequency, is spotted and then wiped.
    ''' </summary>
    Private Sub ClearCallsign()
        If ReEditRadioNr = RadioNr Then Exit Sub
        If Len(CallSign.Text) > 0 AndAlso CallFrameCall() <> CallSign.Text AndAlso Not IsNear(ActiveRadio.Frequency, SpotLocalCallFreq, 1) Then
            UpdateSpotTable(Me.CallSign.Text, ct.Freq, ct.XmitFrequency, ct, False)
            mnu_EditWipe_Click(mnu_EditWipe, New System.EventArgs)
            WipedContact = New Contact
        End If
    End Sub

    ''' <summary>
    ''' A Freq of 0 means "use the radio". Because the parameters are ByRef, the caller's variables
    ''' receive the radio's receive and split frequencies.
    ''' </summary>
    Public Sub UpdateSpotTable(ByRef CallSn As String, Optional ByRef Freq As Double = 0, Optional ByRef SplitFreq As Double = 0, Optional ByRef ct As Contact = Nothing, Optional callStackCall As Boolean = False)
        Try
            If Freq = 0 Then
                Freq = MyRadio.Frequency
                SplitFreq = MyRadio.SplitFrequency
            End If

            ' The station's own call is the spotter, and the comment is the contest's spot info
            ' followed by the operator.
            Packet.AddRowForImmediateProcessing(CallSn, CDate(uTS(GMTNow)), Freq, Station.CurrentContest.contestobj.SpotInfo(ct) & " Local spot by " & CurrentOperator, SplitFreq, Station.MyCall, False, True, ct, callStackCall)

            ' After posting, a check for spots at the radio's current frequency is raised for this
            ' radio.
            Station.RaiseCheckForSpotAtFrequency(MyRadio.Frequency, RadioNr, False, True)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Private Sub CPULoadTimer_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CPULoadTimer.Tick

    End Sub

    Public Sub SkedCheck()

        Dim dr As SQLiteDataReader
        Dim flagMyBand As Boolean = False
        Dim flagOtherBand As Boolean = False
        Dim flagAlreadyPosted As Boolean = False

        Dim timebuffer As Date = GMTNow
        ' Moves the time to second 59 of the current minute, for example 12:34:17 becomes
        ' 12:34:59, so every schedule due within this minute is included.
        timebuffer = DateAdd(DateInterval.Second, -timebuffer.Second + 59, timebuffer)

        ' Only schedules not marked deleted are read, compared by their stored time text.
        dr = DXLogDb.ExecuteQuery("SELECT rowid,* FROM Skeds WHERE Deleted=0 and TIME <= '" & uTS(timebuffer) & "'")
        Try
        While dr.Read

            ' A schedule counts as on my band when it matches the left radio, or the right radio
            ' in SO2R or SO2V.
            If BandFor(Station.leftRadio.Frequency()) = BandFor(dr("Frequency")) Then flagMyBand = True
            If IsSO2R Or IsSO2V Then
                If BandFor(Station.rightRadio.Frequency()) = BandFor(dr("Frequency")) Then flagMyBand = True
            End If

            If Not IsNotObject(MultiOpMgr) Then
                For Each ms As MultiStation In MultiOpMgr.StationsAsArray()
                    If ms.ComputerName <> Environment.MachineName AndAlso ms.Band = BandFor(dr("Frequency")) Then flagOtherBand = True
                Next
            End If
            flagOtherBand = False

            If flagMyBand Or Not flagOtherBand Then
                ' Open SkedNotify windows are scanned by rowid, so repeated checks do not show the
                ' same schedule twice.
                For Each frm In My.Application.OpenForms
                    If frm.GetType().ToString = "AlleRel.Net.SkedNotify" Then
                        If CType(frm, SkedNotify).Rowid = dr("rowid") Then flagAlreadyPosted = True
                    End If
                Next

                If Not flagAlreadyPosted Then
                    Dim sk As New SkedNotify
                    sk.Callsign = dr("Call")
                    sk.Comment = dr("Comment")
                    sk.Frequency = dr("Frequency")
                    sk.Mode = dr("Mode")
                    sk.Rowid = dr("rowid")
                    sk.Display()
                Else

                    ' The flag is reset so the next row is tested on its own.
                    flagAlreadyPosted = False
                End If
            End If

        End While
        Finally
            ' The reader is closed even if building a notification throws.
            dr.Close()
        End Try

    End Sub


End Class
End Namespace
