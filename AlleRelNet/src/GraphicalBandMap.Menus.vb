' Menu handlers for the graphical bandmap form. They search spots for a callsign, delete spots,
' set transceiver filter codes, offsets and timeouts, tune to band edges, turn a rotor, send DX
' cluster commands through the telnet window, blacklist spots or spotters, and zoom the display.
' The handlers share form state: ClickIndex, SelectedPacketSpot, BandmapRadio, RadioNR and
' CenterFreq. Many of them end by calling SetFocusMain, and several set IsResetRadios before they
' open a prompt.
Imports System.Runtime.InteropServices
Imports System.Math
Imports System.Threading
Imports NorveNix


Namespace AlleRel.Net
Partial Public Class GraphicalBandmap
    Inherits CYRETECBaseForm

    ''' <summary>
    ''' Holds the upper-cased call last searched for; it also becomes the title of aNIMB after each
    ''' search.
    ''' </summary>
    Private SearchCall As String

    ''' <summary>
    ''' Band-edge jumps use this frequency to pick their band row, and a search copies it into the
    ''' entry window first.
    ''' </summary>
    Private Property CenterFreq As Double

    ''' <summary>
    ''' JumpToNextPacketSpot does the search for the bandmap radio; any non-empty text it returns is
    ''' added to aNIMB. Exceptions go to HandleError, and the Finally block restores focus on every
    ''' path, including the early Exit Sub.
    ''' </summary>
    Public Sub mnu_FindCallsign_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_FindCallsign.Click
        Dim s As String

        Try


            ' A non-negative ClickIndex means a label was clicked, and its first space-separated
            ' token is searched. Otherwise the user is prompted, and the box is pre-filled with
            ' the last search because SearchCall persists between calls.
            If ClickIndex >= 0 Then
                SearchCall = FirstToken(Callsign(ClickIndex).Text, " ")
            Else
                IsResetRadios = True
                ' A cancelled InputBox returns an empty string, so the Len check below ends the
                ' search without touching the entry window.
                SearchCall = UCase(InputBox("Enter call to search for", "Search for spot", SearchCall))
                If Len(SearchCall) = 0 Then Exit Sub
            End If

            ' This runs before JumpToNextPacketSpot, so the entry window for RadioNR records the
            ' centre frequency from before the jump.
            Station.EntryWindowFor(RadioNR).LastChangedRadioFreq = Me.CenterFreq


            s = JumpToNextPacketSpot(SearchCall, Me.BandmapRadio)
            aNIMB.Title.Text = SearchCall
            If s.Length > 0 Then
                aNIMB.AppendText(s, ForeColorFor(AppStyles.GridAlternateColor), True)
            End If

        Catch ex As Exception
            HandleError(ex)
        Finally
            SetFocusMain()
        End Try

    End Sub

    Public Sub mnu_Help_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_Help.Click
        ShowHelp(2)
    End Sub

    ''' <summary>
    ''' There is no Handles clause, so this runs only when it is attached as a handler at runtime.
    ''' </summary>
    Public Sub mnu_PacketFilterDescription_Click(eventSender As Object, eventArgs As EventArgs)
        IsResetRadios = True
        ShowSpottingFilterDescription()
    End Sub


    ''' <summary>
    ''' This is the same call as mnu_RemoveAllSpots_Click, except the second argument is True.
    ''' </summary>
    Public Sub mnu_RemoveNonSelfSpots_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_RemoveNonSelfSpots.Click
        PacketManager.DeleteOldSpots(0, True)
    End Sub

    ''' <summary>
    ''' The current frequency of BandmapRadio picks the band whose spectrum spots are removed.
    ''' </summary>
    Public Sub mnu_RemoveSingleBandSpectrumSpots_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_RemoveSingleBandSpectrumSpots.Click
        PacketManager.DeleteSpectrumBandSpots(BandmapRadio.Frequency)
    End Sub

    ''' <summary>
    ''' This differs from mnu_RemoveSingleBandSpots_Click only in passing True as the second
    ''' argument.
    ''' </summary>
    Public Sub mnu_RemoveSingleBandSpotsNotSelf_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_RemoveSingleBandSpotsNotSelf.Click
        PacketManager.DeleteBandSpots(BandmapRadio.Frequency, True)
    End Sub

    Public Sub mnu_RemoveSingleBandSpots_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_RemoveSingleBandSpots.Click
        PacketManager.DeleteBandSpots(BandmapRadio.Frequency, False)
    End Sub

    Public Sub mnu_ResetRadios_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_ResetRadios.Click
        My.Forms.EntryWindow.SetUpRadiosAndBandmaps()
    End Sub

    ''' <summary>
    ''' This runs on a click of the parent item, so the six width items are enabled or disabled to
    ''' match whether BandmapRadio has a radio before one is picked.
    ''' </summary>
    Public Sub mnu_SetTransceiverFilterCodes_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_SetTransceiverFilterCodes.Click
        If BandmapRadio.IsNoRadio Then
            Me.mnu_CWNarrow.Enabled = False
            Me.mnu_CWWide.Enabled = False
            Me.mnu_DigiNarrow.Enabled = False
            Me.mnu_DigiWide.Enabled = False
            Me.mnu_SSBNarrow.Enabled = False
            Me.mnu_SSBWide.Enabled = False
            Exit Sub
        End If
        Me.mnu_CWNarrow.Enabled = True
        Me.mnu_CWWide.Enabled = True
        Me.mnu_DigiNarrow.Enabled = True
        Me.mnu_DigiWide.Enabled = True
        Me.mnu_SSBNarrow.Enabled = True
        Me.mnu_SSBWide.Enabled = True

    End Sub

    ''' <summary>
    ''' The width codes go to radio RadioNR, not to BandmapRadio.RadioNr.
    ''' </summary>
    Public Sub mnu_SSBNarrow_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_SSBNarrow.Click
        RadioCodes.SetSSBNarrow(RadioNR)
    End Sub

    Public Sub mnu_SSBWide_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_SSBWide.Click
        RadioCodes.SetSSBWide(RadioNR)
    End Sub

    Public Sub mnu_RemoveAllSpots_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_RemoveAllSpots.Click
        PacketManager.DeleteOldSpots(0, False)
    End Sub

    ''' <summary>
    ''' After the OFFSETS table is edited, both radios re-apply offsets at their current
    ''' frequencies, whichever radio this bandmap shows, so new entries take effect without
    ''' retuning.
    ''' </summary>
    Public Sub mnu_SetTransceiverOffsetFrequency_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_SetTransceiverOffsetFrequency.Click
        EditALookUpTable("Change Transceiver Offset Frequencies", "OFFSETS", "Band (KHz) (Transverter RF Frequency, example: 1296000)", "IF Freq (KHz) (Radio Frequency, example: 28000)")
        Station.leftRadio.SetTransceiverOffset(Station.leftRadio.Frequency)
        Station.rightRadio.SetTransceiverOffset(Station.rightRadio.Frequency)
    End Sub

    ''' <summary>
    ''' Blank or cancelled input exits before SetFocusMain. Val reads only the leading number, so
    ''' "12x" gives 12 and "abc" gives 0, and RadioTimeoutValidate receives that value.
    ''' </summary>
    Public Sub mnu_SetTransceiverTimeout_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_SetTransceiverTimeout.Click
        On Error Resume Next
        Dim s As String
        Dim d As Double

        IsResetRadios = True

        ' Radio number 1 writes Transceiver1Timeout; any other number writes Transceiver2Timeout.
        If BandmapRadio.RadioNr = 1 Then
            s = InputBox("Enter transceiver communication timeout time in seconds." & ControlChars.Cr _
                                                   & ControlChars.Cr & "(5 to 200,000 maximum,  0 disables timeout)", _
                                                           "Transceiver 1 Timeout", CStr(Transceiver1Timeout))
            If s = "" Then
                Exit Sub
            End If
            d = Val(s)
            Transceiver1Timeout = BandmapRadio.RadioTimeoutValidate(d)
        Else
            s = InputBox("Enter transceiver communication timeout time in seconds." & ControlChars.Cr _
                                     & ControlChars.Cr & "(5 to 200,000 maximum,  0 disables timeout)", _
                                             "Transceiver 2 Timeout", CStr(Transceiver2Timeout))
            If s = "" Then
                Exit Sub
            End If
            d = Val(s)
            Transceiver2Timeout = BandmapRadio.RadioTimeoutValidate(d)
        End If
        SetFocusMain()
    End Sub


    Public Sub mnu_TurnRotor_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_TurnRotor.Click
        Try

            ' The bearing is formatted to three digits, so 45 gives "GA:045". The rotor interface
            ' comes from the entry window of BandmapRadio.RadioNr, while RadioNR is passed
            ' separately.
            RotorCommand(Station.EntryWindowFor(BandmapRadio.RadioNr).RotorInterface, SelectedPacketSpot.CountryPrefix, "GA:" + Format(SelectedPacketSpot.Bearing, "000"), RadioNR)
            SetFocusMain()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Column 0 of the band table for the current mode, in the row that holds CenterFreq, gives the
    ''' band bottom. Digital modes fall back to the CW table when their entry is 0, and unlisted
    ''' modes use CW. The second argument is Not BandmapRadio.IsActive.
    ''' </summary>
    Public Sub mnu_ViewBottomOfBand_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_ViewBottomOfBand.Click
        Select Case ModeClass.ContactMode(RadioNR)
            Case "USB", "LSB"
                BandmapRadio.SetFrequency(SSBBands(BandIndexFor(Me.CenterFreq), 0), Not BandmapRadio.IsActive)
            Case "CW", "CW-R"
                BandmapRadio.SetFrequency(CWBands(BandIndexFor(Me.CenterFreq), 0), Not BandmapRadio.IsActive)
            Case "PSK31", "PSK63", "PSK125", "PSK250", "QPSK31", "QPSK63", "QPSK125", "QPSK250", "FSK", "GMSK", "DOMINO", "HELL", "FMHELL", "HELL80", "MT63", "THOR", "THRB", "THRBX", "OLIVIA", "MFSK8", "MFSK16", "CW-D", "RTTY", "JTTY"
                If DigiBands(BandIndexFor(Me.CenterFreq), 0) = 0 Then
                    BandmapRadio.SetFrequency(CWBands(BandIndexFor(Me.CenterFreq), 0), Not BandmapRadio.IsActive)
                Else
                    BandmapRadio.SetFrequency(DigiBands(BandIndexFor(Me.CenterFreq), 0), Not BandmapRadio.IsActive)
                End If
            Case Else
                BandmapRadio.SetFrequency(CWBands(BandIndexFor(Me.CenterFreq), 0), Not BandmapRadio.IsActive)
        End Select
        SetFocusMain()
    End Sub

    ''' <summary>
    ''' The spot is matched on call, frequency and mode. The focus radio's frequency is then
    ''' re-checked, because the removed spot may have been the one there.
    ''' </summary>
    Public Sub mnu_ViewRemove_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_ViewRemove.Click

        If Not SelectedPacketSpot Is Nothing Then
            PacketManager.DeleteSpotWithMode(SelectedPacketSpot.CallSign, SelectedPacketSpot.Freq, SelectedPacketSpot.Mode)
            Station.RaiseCheckForSpotAtFrequency(Station.FocusRadio.Frequency, Station.FocusWindowNr, False, True)
            SchedulePaintBandMap()
            SetFocusMain()
        End If
    End Sub

    Public Sub mnu_ViewShowBuckPacket_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_ViewShowBuckPacket.Click
        ' This opens the selected spot's callsign page on the QRZ web database.
        ShowPage("http://www.qrz.com/db/" & SelectedPacketSpot.CallSign)
        SetFocusMain()
    End Sub

    ''' <summary>
    ''' The command is sent only if the telnet window is already open; focus is restored either way.
    ''' sh/dx/10 asks the cluster for the last ten spots of the call.
    ''' </summary>
    Public Sub mnu_ViewShowLast10_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_ViewShowLast10.Click
        Dim f As TelnetClient = Nothing
        If TryGetFormIfOpen(f) Then
            f.Output("sh/dx/10 " & SelectedPacketSpot.CallSign)
        End If
        SetFocusMain()
    End Sub

    Public Sub mnu_ViewShowStation_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_ViewShowStation.Click
        Dim f As TelnetClient = Nothing
        If TryGetFormIfOpen(f) Then
            f.Output("sh/sta " & SelectedPacketSpot.CallSign)
        End If
        SetFocusMain()
    End Sub

    ''' <summary>
    ''' Unlike its neighbours, this handler restores focus before sending, and it queries by country
    ''' prefix rather than callsign.
    ''' </summary>
    Public Sub mnu_ViewShowSunriseSunset_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_ViewShowSunriseSunset.Click
        Dim f As TelnetClient = Nothing

        SetFocusMain()
        If TryGetFormIfOpen(f) Then
            f.Output("sh/sun " & SelectedPacketSpot.CountryPrefix)
        End If
    End Sub

    ''' <summary>
    ''' This mirrors the bottom-of-band handler but uses column 1, and it falls back to the SSB
    ''' table for zero digital entries and unlisted modes. So for an unlisted mode the bottom comes
    ''' from CW but the top comes from SSB.
    ''' </summary>
    Public Sub mnu_ViewTopOfBand_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_ViewTopOfBand.Click
        Select Case ModeClass.ContactMode(RadioNR)
            Case "LSB", "USB"
                BandmapRadio.SetFrequency(SSBBands(BandIndexFor(Me.CenterFreq), 1), Not BandmapRadio.IsActive)
            Case "CW", "CW-R"
                BandmapRadio.SetFrequency(CWBands(BandIndexFor(Me.CenterFreq), 1), Not BandmapRadio.IsActive)
            Case "PSK31", "PSK63", "PSK125", "PSK250", "QPSK31", "QPSK63", "QPSK125", "QPSK250", "FSK", "GMSK", "DOMINO", "HELL", "FMHELL", "HELL80", "MT63", "THOR", "THRB", "THRBX", "OLIVIA", "MFSK8", "MFSK16", "CW-D", "RTTY", "JTTY"
                If DigiBands(BandIndexFor(Me.CenterFreq), 1) = 0 Then
                    BandmapRadio.SetFrequency(SSBBands(BandIndexFor(Me.CenterFreq), 1), Not BandmapRadio.IsActive)
                Else
                    BandmapRadio.SetFrequency(DigiBands(BandIndexFor(Me.CenterFreq), 1), Not BandmapRadio.IsActive)
                End If
            Case Else
                BandmapRadio.SetFrequency(SSBBands(BandIndexFor(Me.CenterFreq), 1), Not BandmapRadio.IsActive)
        End Select
        SetFocusMain()
    End Sub

    ''' <summary>
    ''' Deleting before inserting means a repeated blacklist replaces the BADSPOTS row rather than
    ''' adding a second one. The stored value is the operator plus the current time, and the
    ''' multi-op manager is told only when one exists.
    ''' </summary>
    Public Sub mnu_BlacklistSpot_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_BlacklistSpot.Click
        Try
            Dim s As String = SelectedPacketSpot.CallSign
            AdminDb.LookupTable.DeleteByTypeAndAbbreviation("BADSPOTS", s)
            AdminDb.LookupTable.InsertInto("BADSPOTS", s, CurrentOperator & " " & Now)
            If Not IsNotObject(MultiOpMgr) Then
                MultiOpMgr.SendBlacklist(s)
            End If
            ' Here only call and frequency are matched, unlike mnu_ViewRemove_Click, which also
            ' matches mode.
            PacketManager.DeleteExactSpot(SelectedPacketSpot.CallSign, SelectedPacketSpot.Freq)
            Station.RaiseStoreCallsignForSCP(SelectedPacketSpot.CallSign, Space(27) & ") B ")
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Public Sub mnu_BlacklistSpotter_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_BlacklistSpotter.Click
        ' "Unknown" is the value that stops the handler, so no placeholder spotter gets
        ' blacklisted.
        If CurrentSpotter() = "Unknown" Then Exit Sub
        BlackListSpotter(CurrentSpotter)
        SetFocusMain()
    End Sub

    ''' <summary>
    ''' If the telnet window comes back from ShowAWindow, the tab is shown at once. In a single-line
    ''' If, both the call and Exit Sub after the colon depend on the condition. Otherwise a
    ''' DelayedFormExecutor is stored that waits until the form is open and IsLoadCompleted is true,
    ''' then shows the tab.
    ''' </summary>
    Public Sub mnu_ToolsPacketWindow_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_ToolsPacketWindow.Click
        Dim Sender As TelnetClient = ShowAWindow(Of TelnetClient)()
        If Sender IsNot Nothing Then Sender.ShowTelnetBandsModesTab() : Exit Sub
        ShowTelnetBandsModesTabDelayedExecutor = New DelayedFormExecutor(Of TelnetClient)(Function()
                                                                                                 Dim f As TelnetClient = Nothing
                                                                                                 Return TryGetFormIfOpen(f) AndAlso f.IsLoadCompleted
                                                                                             End Function,
            Sub(form As TelnetClient) form.ShowTelnetBandsModesTab())
    End Sub

    ''' <summary>
    ''' This is the same deferred pattern as the bands/modes tab, but it targets the filters tab and
    ''' has its own executor field.
    ''' </summary>
    Public Sub mnu_ToolsPacketWindow2_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_ToolsPacketWindow2.Click
        Dim Sender As TelnetClient = ShowAWindow(Of TelnetClient)()
        If Sender IsNot Nothing Then Sender.ShowTelnetFiltersTab() : Exit Sub
        ShowTelnetFiltersTabDelayedExecutor = New DelayedFormExecutor(Of TelnetClient)(Function()
                                                                                              Dim f As TelnetClient = Nothing
                                                                                              Return TryGetFormIfOpen(f) AndAlso f.IsLoadCompleted
                                                                                          End Function,
            Sub(form As TelnetClient) form.ShowTelnetFiltersTab())
    End Sub

    Public Sub mnu_ZoomIn_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_Zoomin.Click
        ZoomIn()
        SetFocusMain()
    End Sub

    ''' <summary>
    ''' The step grows by a quarter of itself, clamped to 2 through 30. For example, 4 grows by 2 to
    ''' 6, 40 grows by 10 to 50, and 200 grows by 30 to 230.
    ''' </summary>
    Private Sub ZoomIn()
        IsResetRadios = True
        SetStepSize(StepSize + Math.Min(Math.Max(StepSize / 4, 2), 30))
        lastfreq = lastfreq + 0.0001
        Panel1.Invalidate()
        Invalidate()
    End Sub

    Public Sub mnu_ZoomOut_Click(eventSender As Object, eventArgs As EventArgs) Handles mnu_ZoomOut.Click
        ZoomOut()
    End Sub

    ''' <summary>
    ''' The step shrinks by CInt(StepSize / 4), at least 1. CInt rounds halves to even, so 10 loses
    ''' 2 and becomes 8, and 3 loses 1 and becomes 2. Zooming is not symmetric: in from 40 gives 50,
    ''' but out from 50 gives 38. Neither this method nor its menu handler calls SetFocusMain.
    ''' </summary>
    Public Sub ZoomOut()
        IsResetRadios = True
        SetStepSize(StepSize - AlleRelCommon.Max(CInt(StepSize / 4), 1))
        lastfreq = lastfreq + 0.0001
        Panel1.Invalidate()
        Invalidate()
    End Sub

End Class
End Namespace
