' Turns one comma-separated Airspy sweep into spectrum levels and keeps a SpyServer client tuned.
' PreProcessSpectrum may drop a frame while transmitting locally, converts the scope edges to kHz,
' recenters them on the tuned frequency when an IF is set, and rejects a bad span or a count
' mismatch. It then subtracts a noise floor from each value, stores the results in RawLevel and
' hands off to PostProcessSpectrum. SetFreq keeps a client's display and channel centers equal.
Imports AlleRel.Net.SDRSharp.FrontEnds.SpyServer
Namespace AlleRel.Net
Class AirspySpectrumProcessing
    Inherits AbstractSpectrumProcessing

    Friend Overrides Sub PreProcessSpectrum(ByVal name As String,
                                        ByVal dataString As String,
                                        Optional ByVal LowscopeFreq As Double = 0,
                                        Optional ByVal HighScopeFreq As Double = 0,
                                        Optional ByVal scalefactor As Double = 0,
                                        Optional ByVal datacount As Integer = -1)
        Try
            Dim StringArray() As String = Split(dataString, ",")
            Static j As Integer = 0
            Dim avgval As Integer
            Dim maxval As Integer

            ScopeName = name
            If ScopeName = "Airspy" Then
                If IsLocalDestination(AirspyServerAddress) Then
                    ' Pixel of the tuned frequency, from the incoming low edge divided by 1000,
                    ' clamped into 0..datacount-1.
                    Dim txOffset As Integer = CInt(Min(datacount - 1, Max(0, CInt(((Radio.Frequency - (LowscopeFreq / 1000)) / khzPerPixel)))))
                    If TxSuppressed(StringArray(txOffset), LowScopeFrequency, datacount, 240) Then
                        Return
                    End If
                End If

                LowScopeFrequency = LowscopeFreq / 1000 + Radio.TrvrOffset
                HighScopeFrequency = HighScopeFreq / 1000 + Radio.TrvrOffset

                If IFFrequency > 0 Then  ' for VHF+ band this calculates in fact a dynamic IF frequency
                    ' to move out of the "hole".

                    Dim spread As Double = HighScopeFrequency - LowScopeFrequency
                    ' The span is kept and moved so it centers on Radio.Frequency - OffsetByMode;
                    ' e.g. span 100, frequency 14050 and offset 0.6 give 13999.4..14099.4.
                    LowScopeFrequency = Radio.Frequency - OffsetByMode - (spread / 2)
                    HighScopeFrequency = Radio.Frequency - OffsetByMode + (spread / 2)
                End If

                ScalingFactor = scalefactor

                If HighScopeFrequency - LowScopeFrequency < 1 Then
                    ShowStatus("Err: Hi " & CStr(HighScopeFrequency) & " Lo " & CStr(LowScopeFrequency), False, False, 1, False)
                    Return
                End If

                ' Later loops index StringArray up to datacount-1, so a frame with any other count
                ' is dropped here.
                If datacount <> StringArray.Count Then
                    ShowStatus("Overrun/Underrun: " & ScopeName & " cnt =" & CStr(StringArray.Count), False, False, 1, False)
                    Return
                End If
                If Not SpectrumLevels.Count = datacount Then
                    SpectrumPixels = datacount
                    RedimArrays()
                End If

                j = j + 1

                ' maxval becomes the sum of all levels begun at 255, then divided by datacount:
                ' levels 10, 20, 30, 40 give (255+100)/4 = 88.75, stored as 89.
                maxval = 255
                avgval = 0
                For i = 0 To datacount - 1
                    maxval += CDbl(StringArray(i))
                    If CDbl(StringArray(i)) > avgval Then avgval = StringArray(i)
                Next

                maxval = maxval / datacount
                ' The computed floor is always published; a user AirspyRefLevel below 128 replaces
                ' it for the subtraction.
                AvgAirspyRefLevel = maxval
                If AirspyRefLevel < 128 Then
                    maxval = AirspyRefLevel
                End If
                ' Each level loses the floor and stops at 0: 100 with floor 89 becomes 11, and 50
                ' becomes 0.
                For i = 0 To datacount - 1
                    StringArray(i) = Math.Max(CDbl(StringArray(i)) - maxval, 0)
                Next

                ' Called while LastLowScopeFrequency and LastHighScopeFrequency still hold the
                ' previous frame's edges.
                AdjustSpectrumLevels()

                LastLowScopeFrequency = LowScopeFrequency
                LastHighScopeFrequency = HighScopeFrequency

                For pixel As Integer = 0 To Ubound()
                    Dim value As UShort = 0
                    Dim sValue = StringArray(pixel).Trim()
                    ' A value that fails to parse is logged and its pixel keeps its previous
                    ' RawLevel.
                    If UShort.TryParse(sValue, value) Then
                        RawLevel(pixel) = value
                    Else
                        LogError(
                            String.Format(
                                "There was an error in the stringData coming from the source. Value '{0}' could not be parsed as a ushort",
                                sValue) & NorveNix.SharedLib.CallStackString(), "", False)
                    End If
                Next

                PostProcessSpectrum()
            End If
        Catch ex As Exception
            ShowMessage(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Does nothing without a client; otherwise the channel center follows the display center to
    ''' aFreq.
    ''' </summary>
    Friend Overrides Sub SetFreq(ByVal aFreq As Long, Optional Spy As SpyClient = Nothing)
        If Spy IsNot Nothing Then
            Spy.DisplayCenterFrequency = aFreq
            Spy.ChannelCenterFrequency = Spy.DisplayCenterFrequency
        End If
    End Sub

End Class
End Namespace
