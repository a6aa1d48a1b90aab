' Tunes a radio to a packet cluster spot through a holder class whose fields carry the spot, the
' target radio and whether the active radio is used. QsyToSpot sets the mode either before or
' after the frequency, depending on what the radio reports. It chooses how frequency and split are
' set from the interface type and the SO2R and SO2V settings, then records the spot as selected
' and raises the selection for that radio. Whenever a spot was given, even after an error, it
' pushes the radio's next update time forward. The enclosing class also declares delegate
' signatures for radio events.
Imports AlleRel.AlleRelCommon
Imports System.IO.Ports
Imports System.Numerics
Imports FTD3XX_NET.FTD3XX
Imports Ini
Imports System.Windows.Forms

Namespace AlleRel.Net
Partial Public Class RadioInterface

    Partial Friend NotInheritable Class SpotQsyClosure
        Public Spot As PacketSpot
        ''' <summary>
        ''' When True, this flag goes straight to SetFrequency in the default path and lets split
        ''' handling run even in SO2V; in SO2V without it, a split spot only produces a status
        ''' message.
        ''' </summary>
        Public UseActiveRadio As Boolean
        Public Radio As RadioInterface

        Friend Sub QsyToSpot()
            Try
                ' A null spot returns at once; Finally still runs but skips the update-time change
                ' because Spot is Nothing.
                If AlleRelCommon.IsNotObject(Spot) Then
                    Return
                End If
                Dim spotMode As String = Spot.Mode()
                With Spot
                    ' In a DXPEDITION contest with the run box checked and the don't-set-run-box
                    ' option on, only the frequency is set; mode, split, spot selection and the
                    ' entry window highlight are all skipped.
                    If AlleRelCommon.IsDontSetRunBox And AlleRelCommon.Station.EntryWindowFor(Radio.RadioNr).RunBox.Checked AndAlso AlleRelCommon.Station.CurrentContest.Name = "DXPEDITION" Then
                        Radio.SetFrequency(.Freq, True, True, False, True)
                        Return
                    End If

                    ' Mode is set before the frequency only for radios that report needing it; the
                    ' matching block after the frequency step handles the other radios with
                    ' identical logic.
                    If Radio.IsModeB4FrequencyRadio() Then
                        ' With packet-spot preference, the mode comes from the spot only when it
                        ' fits the contest; otherwise the contest picks the mode from the
                        ' frequency.
                        If AlleRelCommon.IsGivePreferenceToPacketSpotMode Then
                            If Spot.ModeMatchesContest() Then
                                Radio.OpenCloseDigi(spotMode, .Freq)
                                Radio.SetMode(AlleRelCommon.ModeClass.RadioModeFor(spotMode, Radio.RadioNr, .Freq), True, True)
                            End If
                        Else
                            AlleRelCommon.Station.CurrentContest.SetMode(.Freq, Radio.RadioNr)
                        End If
                    End If

                    If Radio.RadioInterfaceType = RadioCodes.kNoRadio Then
                        Radio.SetFrequency(.Freq, False, False, False, True)
                        If .QSXFreq > 0 AndAlso .Freq <> .QSXFreq Then
                            Radio.SetSplitFrequency(.QSXFreq)
                            Radio.IsSplit = True
                        ElseIf Radio.IsSplit Then
                            Radio.SetSplit(False)
                        End If
                    ElseIf AlleRelCommon.IsSO2R Then
                        ' In SO2R a split spot passes True as the third SetFrequency argument, a
                        ' simplex spot passes False.
                        If .QSXFreq > 0 AndAlso .Freq <> .QSXFreq Then
                            Radio.SetFrequency(.Freq, False, True, False, True)
                        Else
                            Radio.SetFrequency(.Freq, False, False, False, True)
                        End If
                    ElseIf .QSXFreq > 0 AndAlso .Freq <> .QSXFreq AndAlso Radio.RadioNr = AlleRelCommon.Station.ActiveRadio.RadioNr Then
                        Radio.SetFrequency(.Freq, True, True, False, True)
                    Else
                        Radio.SetFrequency(.Freq, UseActiveRadio, False, False, True)
                    End If

                    If Not Radio.IsModeB4FrequencyRadio() Then
                        If AlleRelCommon.IsGivePreferenceToPacketSpotMode Then
                            If Spot.ModeMatchesContest() Then
                                Radio.OpenCloseDigi(spotMode, .Freq)
                                Radio.SetMode(AlleRelCommon.ModeClass.RadioModeFor(spotMode, Radio.RadioNr, .Freq), True, True)
                            End If
                        Else
                            AlleRelCommon.Station.CurrentContest.SetMode(.Freq, Radio.RadioNr)
                        End If
                    End If

                    ' Split is set only when the active radio is used or SO2V is off; e.g. Freq
                    ' 14025 with QSXFreq 14027 sets split to 14027, while QSXFreq 0 or equal to
                    ' Freq turns an existing split off.
                    If UseActiveRadio OrElse Not AlleRelCommon.IsSO2V Then
                        If .QSXFreq > 0 AndAlso .Freq <> .QSXFreq Then
                            Radio.SetSplitFrequency(.QSXFreq)
                            Radio.IsSplit = True
                        ElseIf Radio.IsSplit Then
                            Radio.SetSplit(False)
                        End If
                    End If

                    Dim bandModeFreq As BandModeFrequency = New BandModeFrequency()
                    bandModeFreq.Frequency = Spot.Freq
                    ' The mode is normalised: PSK63, PSK125 and PSK250 become PSK31, any unlisted
                    ' mode becomes RTTY, and with packet-spot preference a mode that doesn't fit
                    ' the contest leaves Mode unset.
                    If Not AlleRelCommon.IsGivePreferenceToPacketSpotMode OrElse Spot.ModeMatchesContest() Then
                        Select Case Spot.Mode()
                            Case "CW", "USB", "LSB", "RTTY", "PSK31"
                                bandModeFreq.Mode = Spot.Mode()
                            Case "PSK63", "PSK125", "PSK250"
                                bandModeFreq.Mode = "PSK31"
                            Case Else
                                bandModeFreq.Mode = "RTTY"
                        End Select
                    End If

                    AlleRelCommon.Station.SelectedSpot = Spot
                    AlleRelCommon.Station.RaiseSelectSpot(Radio.RadioNr, False)
                    ' On the inactive SO2V receiver split was never applied above, so the operator
                    ' is told instead.
                    If Not UseActiveRadio AndAlso AlleRelCommon.IsSO2V AndAlso .QSXFreq > 0 AndAlso .Freq <> .QSXFreq Then
                        AlleRelCommon.ShowStatus("Split required to work " & .CallSign, True, False, AlleRelCommon.Station.ActiveRadio.RadioNr, False)
                    End If
                End With
                AlleRelCommon.Station.EntryWindowFor(Radio.RadioNr).HighlightThisEntryWindowForQSY()
            Catch ex As Exception
                SharedCode.HandleError(ex, "", "", "")
            Finally
                If Spot IsNot Nothing Then
                    ' Sets the next update time to now plus IgnoreRadioInterruptTimeValue, on
                    ' every exit with a spot, including early returns and errors.
                    Radio.nextPSQSYUpdate = AlleRelCommon.TimeGetTime() + Radio.IgnoreRadioInterruptTimeValue()
                End If
            End Try
        End Sub
    End Class

    Public Delegate Sub DigitalXmitStoppedEventHandler()
    Public Delegate Sub InitializationCompleteEventHandler()
    Public Delegate Sub ModeChangeEventHandler()
    Public Delegate Sub ProcessSpectrumEventHandler(ByVal SpectrumString As String)
    Public Delegate Sub RadioDiedEventHandler()
    Public Delegate Sub RadioInterruptEventHandler()
    Public Delegate Sub StaticCrashEventHandler()
    ''' <summary>
    ''' UnknownResponseEventHandler takes its response ByRef, so a handler can assign a new string
    ''' that the caller then sees.
    ''' </summary>
    Public Delegate Sub UnknownResponseEventHandler(ByRef Response As String)
End Class
End Namespace
