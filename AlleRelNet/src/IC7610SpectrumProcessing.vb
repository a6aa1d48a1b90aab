' Streams IQ samples from an Icom USB (FTDI) interface into the spectrum pipeline inherited from
' ExtIOSpectrumProcessing. InitializeExtIO picks or shares an IcomFTDIInterface, opens the device
' and starts IQ for this receiver. Each SamplesAvailable event is filtered by receiver number and
' fed to AccumulateSamplesCompleted. Once FrequencyBins samples are gathered, a copy goes to
' RunFFTThread. SamplingSuspended(False) asks for the next read on a background task, so capture
' keeps going while the instance stays open.
Imports System.Linq
Imports System.Numerics
Imports NorveNix

Namespace AlleRel.Net
    Friend Class IC7610SpectrumProcessing
        Inherits ExtIOSpectrumProcessing

        ''' <summary>
        ''' Assigned from Radio.anFTDIIF in InitializeExtIO, so in SO2V both receivers' processors
        ''' can hold the same object and receive each other's events.
        ''' </summary>
        Private WithEvents anFTDIIF As IcomFTDIInterface = Nothing

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Starts with one element so the first accumulation call resizes it to FrequencyBins and
        ''' discards that chunk.
        ''' </summary>
        Private SampleBuffer(0) As Complex
        ''' <summary>
        ''' -1 means no chunk stored yet; it is incremented before use, so the first chunk lands at
        ''' offset 0.
        ''' </summary>
        Private BufferCount As Integer = -1
        Private LastRadioNr As Integer = 1
        ''' <summary>
        ''' Passing False requests another read. The request is skipped when closed, or for receiver
        ''' 2 on a radio without dual receive.
        ''' </summary>
        Friend Overrides Sub SamplingSuspended(abool As Boolean)

            If Not IsOpen Then Exit Sub
            If Not Radio.IsDualReceive And AssociatedRadioNr = 2 Then Exit Sub
            If abool = False Then
                Call RunReadBufferThread()
            End If

        End Sub

        Friend Overridable Sub RunReadBufferThread()

            ' Runs the read on a pool thread so the calling event handler returns at once.
            Task.Run(Sub() ReadBuffer())

        End Sub

        Friend Sub ReadBuffer()
            anFTDIIF.ReadBuffer(FrequencyBins, AssociatedRadioNr)
        End Sub
        Friend Overrides Property IsShutdownInProgress As Boolean
            Get
                Return _IsShutdownInProgress
            End Get
            Set(value As Boolean)
                ' Forwarded so a shared interface also sees the shutdown.
                _IsShutdownInProgress = value
                If anFTDIIF IsNot Nothing Then
                    anFTDIIF.IsShutdownInProgress = value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Shared across all instances so two receivers initialising together cannot both create or
        ''' swap Radio.anFTDIIF.
        ''' </summary>
        Private Shared aSyncLock As New Object
        Friend Overrides Sub InitializeExtIO(bins As Integer, dbins As Integer, DLLName As String)
            ' Just initialises the variables used in the process DLL

            Try
                SyncLock aSyncLock
                    IsOpen = False
                    ' The first true case wins. In SO2R each radio always gets its own interface.
                    ' Otherwise an existing interface from the other receiver is reused, so both
                    ' share one USB link. If Radio.anFTDIIF is already set outside SO2R, no case
                    ' matches and it is kept.
                    Select Case True
                        Case AssociatedRadioNr = 1 And IsSO2R
                            Radio.anFTDIIF = New IcomFTDIInterface
                        Case AssociatedRadioNr = 2 And IsSO2R
                            Radio.anFTDIIF = New IcomFTDIInterface
                        Case AssociatedRadioNr = 1 And Radio.anFTDIIF Is Nothing
                            ' SO2V Case
                            If Station.RadioFor(2).anFTDIIF Is Nothing Then
                                Radio.anFTDIIF = New IcomFTDIInterface
                            Else
                                Radio.anFTDIIF = Station.RadioFor(2).anFTDIIF
                            End If
                        Case AssociatedRadioNr = 2 And Radio.anFTDIIF Is Nothing
                            ' SO2V Case
                            If Station.RadioFor(1).anFTDIIF Is Nothing Then
                                Radio.anFTDIIF = New IcomFTDIInterface
                            Else
                                Radio.anFTDIIF = Station.RadioFor(1).anFTDIIF
                            End If
                    End Select
                    anFTDIIF = Radio.anFTDIIF
                    aDSPLibFFT = New DSPLib.FFT
                    aDSPLibDSP = New DSPLib.DSP
                    DLLFileName = ""
                    ' The argument is ignored; ImaginaryFirst is always set True.
                    SetImaginaryFirst("")
                    FrequencyBins = bins
                    NewDisplayBins = dbins
                    Dim ftdi As FTD3XX_NET.FTDI.FT_DEVICE_INFO = Nothing
                    Select Case True
                        Case IsSO1V
                            ftdi = anFTDIIF.OpenConnection(1)
                        Case IsSO2V
                            ftdi = anFTDIIF.OpenConnection(1)
                        Case IsSO2R
                            ' Device index 2 is used only in SO2R when both radios are IC7610 or
                            ' IC7760 and this is radio 2; Exit Select skips the fallback to index
                            ' 1.
                            If Station.leftRadio.RadioType = Radios.RadioType.IC7610 OrElse Station.leftRadio.RadioType = Radios.RadioType.IC7760 Then
                                If Station.rightRadio.RadioType = Radios.RadioType.IC7610 OrElse Station.rightRadio.RadioType = Radios.RadioType.IC7760 Then
                                    If Radio.RadioNr = 2 Then
                                        ftdi = anFTDIIF.OpenConnection(2)
                                        Exit Select
                                    End If
                                End If
                            End If
                            ftdi = anFTDIIF.OpenConnection(1)
                    End Select
                    ' On failure IsOpen stays False, so AccumulateSamplesCompleted rejects all
                    ' incoming data.
                    If ftdi Is Nothing Then
                        Dim msg = "Error opening IC-7610/IC-7760 USB connection."
                        MsgBox(msg, MsgBoxStyle.Exclamation, "Open Error")
                    Else
                        ' IQ is started for this receiver before IsOpen is set, so early events
                        ' are ignored.
                        anFTDIIF.Open(anFTDIIF.GetSerialNumber(ftdi), AssociatedRadioNr)
                        anFTDIIF.StartStopIQ(AssociatedRadioNr)
                        IsOpen = True
                    End If
                End SyncLock
            Catch ex As Exception
                HandleError(ex)
            End Try

        End Sub
        Friend Overrides Sub SetSampleFrequency()
            SampleFrequency = 1920000.0
        End Sub

        Friend Overrides Function ProcessSpectrumName() As Object
            Return "IC7610 FTDI"
        End Function

        Friend Sub anFTDIIF_SamplesAvailable(sender As Object, ByRef data As Complex(), len As Integer, RadioNr As Integer) Handles anFTDIIF.SamplesAvailable
            Static BufferIndex As Integer = 0

            ' Applied before the receiver filter, so a pending display size takes effect on any
            ' event.
            DisplayBins = NewDisplayBins

            ' The shared interface raises events for both receivers; only this receiver's are
            ' kept.
            If RadioNr <> AssociatedRadioNr Then Exit Sub

            ' Copy to buffers so the receive thread can let go immediately

            If data.Count > 1 Then
                ' Single-sample events leave the last reported count unchanged.
                SamplesReturned = data.Count
            End If

            If AccumulateSamplesCompleted(data) Then
                ' SampleBuffer is reused by the next accumulation, so the FFT thread gets its own
                ' copy.
                Dim Samples(SampleBuffer.Count - 1) As Complex
                System.Array.Copy(SampleBuffer, Samples, SampleBuffer.Count)

                RunFFTThread(Samples)
            End If

        End Sub

        Private Sub SetImaginaryFirst(DLLName As String)

            ImaginaryFirst = True

        End Sub
        Friend Overrides Function IsNonClosableDLL()
            Return False
        End Function
        Private Function IsDontProcessWhileMinimized()
            Return False
        End Function


        Friend Overrides Sub SetHWLO(freq As Integer)
        End Sub

        Friend Overrides Sub SetFreq(aFreq As Long, Optional Spy As Net.SDRSharp.FrontEnds.SpyServer.SpyClient = Nothing)

        End Sub


        ''' <summary>
        ''' Returns True only when the buffer is full. Each reject path clears the partial buffer
        ''' and requests another read. A retune or a switch away from receive discards the partial
        ''' buffer, so one FFT never mixes samples from two states.
        ''' </summary>
        Friend Overrides Function AccumulateSamplesCompleted(ByRef data As System.Numerics.Complex()) As Boolean
            Static LastRxFrequency As Double = -1
            Static LastZeroTime As Int32 = -1

            Try

                If IsOpen = False Then
                    Return False
                End If


                ' Chunks under 4 samples are dropped, but reading continues.
                If data.Count < 4 Then
                    SamplingSuspended(False)
                    Return False
                End If

                If SampleBuffer.Count <> FrequencyBins Then
                    ReDim SampleBuffer(FrequencyBins - 1)
                    BufferCount = -1
                    LastZeroTime = 0
                    SamplingSuspended(False)
                    Return False

                End If

                If LastRxFrequency <> Radio.Frequency() Then
                    LastRxFrequency = Radio.Frequency()
                    BufferCount = -1
                    LastZeroTime = 0
                    SamplingSuspended(False)
                    Return False
                End If
                If Not Station.RadioFor(AssociatedRadioNr).isRX Then
                    BufferCount = -1
                    LastZeroTime = 0
                    SamplingSuspended(False)
                    Return False
                End If
                LastZeroTime = TimeGetTime()

                BufferCount += 1
                Dim SBIndex As Integer = 0
                Dim DataLen As Integer = data.Count

                For i As Integer = 0 To DataLen - 1
                    ' Example: FrequencyBins 4096 with 1024-sample chunks gives offsets 0, 1024,
                    ' 2048 and 3072. On the fourth chunk SBIndex reaches 4095 and True is
                    ' returned. With 1000-sample chunks, the fifth chunk fills 4000–4095 and its
                    ' remaining samples are dropped.
                    SBIndex = i + (BufferCount * DataLen)
                    If SBIndex < FrequencyBins Then
                        ' Real and imaginary are swapped when exactly one of ImaginaryFirst and
                        ' IsIQReversed is set. Since ImaginaryFirst is always True here, the swap
                        ' happens unless IsIQReversed is set.
                        If ImaginaryFirst And Not IsIQReversed Then
                            Dim aComplex As New Complex(data(i).Imaginary, data(i).Real)
                            SampleBuffer(SBIndex) = aComplex
                        ElseIf Not ImaginaryFirst And IsIQReversed Then
                            Dim aComplex As New Complex(data(i).Imaginary, data(i).Real)
                            SampleBuffer(SBIndex) = aComplex
                        Else
                            SampleBuffer(SBIndex) = data(i)
                        End If
                    End If
                    ' Resetting to -1 makes the next chunk start a fresh buffer at offset 0.
                    If SBIndex >= FrequencyBins - 1 Then
                        BufferCount = -1
                        Return True
                    End If
                Next


            Catch ex As Exception
                HandleError(ex)
            End Try

            ' Reached when a chunk is used up without filling the buffer, or after an exception.
            Return False

        End Function

        Friend Overrides Sub ShowHideGUI()

        End Sub


        Friend Overrides Sub Close()

            Try
                If anFTDIIF Is Nothing Then Exit Sub
                IsOpen = False
                With anFTDIIF
                    ' Both handlers are detached first, then messages are pumped for about 400 ms
                    ' so in-flight events can finish before this receiver's channel is closed.
                    RemoveHandler .SamplesAvailable, AddressOf anExtIO_SamplesAvailable
                    RemoveHandler .SamplesAvailable, AddressOf anFTDIIF_SamplesAvailable
                    For i As Integer = 1 To 4
                        Application.DoEvents()
                        sSleep(100)
                    Next
                    .Close(AssociatedRadioNr)
                End With

                aDSPLibFFT = Nothing
                aDSPLibDSP = Nothing

            Catch ex As Exception
                HandleError(ex)
            End Try

        End Sub


    End Class
End Namespace
