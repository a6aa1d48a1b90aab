' Assembles Icom scope data that arrives as hex-character frames split into numbered segments. A
' frame whose command field is 1E is decoded as fixed scope edges and raised as an event. Other
' frames are filtered by receiver and radio model. Segment 1 then sets the scope edges from either
' fixed or center mode, and later segments each fill 50 levels into RawLevel. PostProcessSpectrum
' runs once the segment number reaches the last one, so a sweep is published only after its final
' segment.
Namespace AlleRel.Net
Public Class Icom7300SpectrumProcessing
    Inherits AbstractSpectrumProcessing


    Friend Overrides Sub PreProcessSpectrum(ByVal name As String,
                                        ByVal dataString As String,
                                        Optional ByVal LowscopeFreq As Double = 0,
                                        Optional ByVal HighScopeFreq As Double = 0,
                                        Optional ByVal scalefactor As Double = 0,
                                        Optional ByVal datacount As Integer = -1)

        Dim by As Boolean = True
        Dim Start As Integer = 0
        Dim p As String = ""

        Dim sw As Stopwatch
        sw = Stopwatch.StartNew()
        ' Start time in TimeSpan
        Try
            If Not IsEntryWindowLoadComplete Then
                Return
            End If

            Dim Command As String = dataString.Substring(10, 2)
            If Command = "1E" Then
                ProcessScopeFixedEdges(dataString)
                Return
            End If

            ' Only calls that leave datacount at its default, or pass zero, are handled here.
            If datacount > 0 Then
                Return
            End If

            If Radio Is Nothing Then
                Return
            End If

            Dim receiver As Int32 = Val(dataString.Substring(12, 2))

            ' In SO1V and SO2V modes receiver 0 belongs to radio 1 and receiver 1 to radio 2; in
            ' SO2R only receiver 0 is kept; other modes accept every receiver.
            Select Case True
                Case AlleRelCommon.IsSO1V
                    If receiver + 1 <> AssociatedRadioNr Then
                        Return
                    End If
                Case AlleRelCommon.IsSO2V
                    If receiver + 1 <> AssociatedRadioNr Then
                        Return
                    End If
                Case AlleRelCommon.IsSO2R
                    If receiver <> 0 Then
                        Return
                    End If
            End Select

            ' Model codes not listed keep the previous pixel count and scaling factor.
            Select Case Radio.RadioType
                Case 311, 335, 336, 351, 460
                    SpectrumPixels = 475
                    ScalingFactor = 0.3125
                Case 399, 400
                    SpectrumPixels = 689
                    ScalingFactor = 0.25
                Case 410
                    SpectrumPixels = 689
                    ScalingFactor = 0.36764705882352944
            End Select

            ScopeName = name
            If RawLevel.Count <> SpectrumPixels Then
                RedimArrays()
            End If

            ' Characters 14-15 give this segment's number and 16-17 the last segment's number.
            Start = CInt(dataString.Substring(14, 2))

            Dim endpos As Integer = dataString.Substring(16, 2)

            ' The outer Case True always matches, so only the segment number chooses the branch.
            Select Case True
                Case True
                    Select Case Start
                        Case 1
                            ' "00" is center mode
                            IsFixedModeSpectrumDisplay = dataString.Substring(18, 2) <> "00"

                            ' Fixed mode: characters 20-29 and 30-39 are the low and high edges,
                            ' each shifted by the transverter offset.
                            If IsFixedModeSpectrumDisplay Then
                                If IsFixedModeSpectrumDisplay = by Then
                                    LowScopeFrequency = CDbl(Station.leftRadio.DecodeIcomFrequency(dataString.Substring(20, 10))) + Radio.TrvrOffset
                                    HighScopeFrequency = CDbl(Station.leftRadio.DecodeIcomFrequency(dataString.Substring(30, 10))) + Radio.TrvrOffset
                                End If
                            Else
                                ' Center mode: the second field is a half-span around the center,
                                ' e.g. center 14100 and span 50 give 14050..14150 before the
                                ' offset.
                                Dim center As Double = CDbl(Station.leftRadio.DecodeIcomFrequency(dataString.Substring(20, 10)))
                                Dim scopespan As Double = CDbl(Station.leftRadio.DecodeIcomFrequency(dataString.Substring(30, 10)))
                                LowScopeFrequency = center - scopespan + Radio.TrvrOffset
                                HighScopeFrequency = center + scopespan + Radio.TrvrOffset
                            End If

                            ' Called while LastLowScopeFrequency and LastHighScopeFrequency still
                            ' hold the previous sweep's edges.
                            AdjustSpectrumLevels()

                            LastLowScopeFrequency = LowScopeFrequency
                            LastHighScopeFrequency = HighScopeFrequency
                        Case Else
                            If Start >= 2 Then
                                If Start <= endpos Then
                                    ' Level segments that arrive before any segment 1 has set the
                                    ' edges are dropped.
                                    If LowScopeFrequency = 0 Then Return
                                    ' Each two hex characters from position 18 are one level; the
                                    ' loop stops before the final two characters.
                                    For i2 As Integer = 18 To dataString.Length - 4 Step 2
                                        ' Segment 2 fills from index 0 and each later one starts
                                        ' 50 further on: segment 3 with i2 = 22 writes index 50 +
                                        ' 2 = 52.
                                        Dim SpectrumIndex As Integer = ((Start - 2) * 50) + ((i2 - 18) / 2)
                                        p = dataString.Substring(i2, 2)
                                        If p = "00" Then
                                            RawLevel(SpectrumIndex) = 0
                                        Else
                                            RawLevel(SpectrumIndex) = HexToDec(p)
                                        End If
                                    Next
                                End If
                            End If
                    End Select
            End Select

            ' Also reached for segment 1, so a one-segment sweep, with start and end both 1, is
            ' published at once.
            If Start = endpos Then PostProcessSpectrum()

        Catch ex As Exception
            ShowMessage(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Characters 12-13 and 14-15 go to the event unchanged; the two five-character fields starting
    ''' at 16 and 21 are decoded as the low and high edges.
    ''' </summary>
    Friend Sub ProcessScopeFixedEdges(ByVal datastring As String)
        Dim Center1 As String = datastring.Substring(12, 2)
        Dim Center2 As String = datastring.Substring(14, 2)
        Dim LoEdge As Double = Station.leftRadio.DecodeIcomFrequency(datastring.Substring(16, 5))
        Dim HiEdge As Double = Station.leftRadio.DecodeIcomFrequency(datastring.Substring(21, 5))
        RaiseIcomFixedEdgeEvent(Center1, Center2, LoEdge, HiEdge)
    End Sub


End Class
End Namespace
