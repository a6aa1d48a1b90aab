' Stand-in for the sound card: NAudio's Windows audio output and input (winmm) do not run here.
' StandInWaveOut consumes what it plays at the wave's real rate and StandInWaveIn delivers
' silence at the real rate, so playback and recording take as long as on a sound card and end
' the same way (PlaybackStopped, RecordingStopped).
Imports System.Threading
Imports NAudio.Wave

Namespace AudioOut

    Public Class StandInWaveOut
        Implements IWavePlayer

        Private source As IWaveProvider
        Private worker As Thread
        Private isStopping As Boolean
        Private _state As PlaybackState = PlaybackState.Stopped

        Public Event PlaybackStopped As EventHandler(Of StoppedEventArgs) Implements IWavePlayer.PlaybackStopped

        Public Property Volume As Single = 1.0! Implements IWavePlayer.Volume

        Public ReadOnly Property PlaybackState As PlaybackState Implements IWavePlayer.PlaybackState
            Get
                Return _state
            End Get
        End Property

        Public Sub Init(ByVal waveProvider As IWaveProvider) Implements IWavePlayer.Init
            source = waveProvider
        End Sub

        Public Sub Play() Implements IWavePlayer.Play
            If source Is Nothing OrElse _state = PlaybackState.Playing Then Return
            isStopping = False
            _state = PlaybackState.Playing
            worker = New Thread(AddressOf Consume) With {.IsBackground = True, .Name = "Stand-in audio out"}
            worker.Start()
        End Sub

        ''' <summary>Reads 50 ms of the wave every 50 ms until it ends or Stop is called.</summary>
        Private Sub Consume()
            Dim chunk As Integer = Math.Max(source.WaveFormat.AverageBytesPerSecond \ 20, source.WaveFormat.BlockAlign)
            chunk -= chunk Mod source.WaveFormat.BlockAlign
            Dim buffer(chunk - 1) As Byte
            Dim started As Date = Date.UtcNow
            Dim bytesDone As Long = 0
            Dim failure As Exception = Nothing
            Try
                Do While Not isStopping
                    Dim n As Integer = source.Read(buffer, 0, buffer.Length)
                    If n <= 0 Then Exit Do
                    bytesDone += n
                    Dim due As Date = started.AddSeconds(bytesDone / source.WaveFormat.AverageBytesPerSecond)
                    Dim wait As TimeSpan = due - Date.UtcNow
                    If wait > TimeSpan.Zero Then Thread.Sleep(wait)
                Loop
            Catch ex As Exception
                failure = ex
            End Try
            _state = PlaybackState.Stopped
            RaiseEvent PlaybackStopped(Me, New StoppedEventArgs(failure))
        End Sub

        Public Sub Pause() Implements IWavePlayer.Pause
            [Stop]()
        End Sub

        Public Sub [Stop]() Implements IWavePlayer.Stop
            isStopping = True
            If worker IsNot Nothing AndAlso worker IsNot Thread.CurrentThread Then worker.Join(1000)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            [Stop]()
        End Sub
    End Class

    Public Class StandInWaveIn
        Implements IWaveIn

        Private worker As Thread
        Private isStopping As Boolean

        Public Event DataAvailable As EventHandler(Of WaveInEventArgs) Implements IWaveIn.DataAvailable
        Public Event RecordingStopped As EventHandler(Of StoppedEventArgs) Implements IWaveIn.RecordingStopped

        Public Property WaveFormat As WaveFormat = New WaveFormat(44100, 16, 1) Implements IWaveIn.WaveFormat

        Public Sub StartRecording() Implements IWaveIn.StartRecording
            isStopping = False
            worker = New Thread(AddressOf Produce) With {.IsBackground = True, .Name = "Stand-in audio in"}
            worker.Start()
        End Sub

        ''' <summary>Every 100 ms, the silence of the time gone by since the last, as a sound card gives it.</summary>
        Private Sub Produce()
            Dim started As Date = Date.UtcNow
            Dim bytesDone As Long = 0
            Do While Not isStopping
                Thread.Sleep(100)
                Dim size As Integer = CInt((Date.UtcNow - started).TotalSeconds * WaveFormat.AverageBytesPerSecond - bytesDone)
                size -= size Mod WaveFormat.BlockAlign
                bytesDone += size
                If size > 0 Then RaiseEvent DataAvailable(Me, New WaveInEventArgs(New Byte(size - 1) {}, size))
            Loop
            RaiseEvent RecordingStopped(Me, New StoppedEventArgs(Nothing))
        End Sub

        Public Sub StopRecording() Implements IWaveIn.StopRecording
            isStopping = True
            If worker IsNot Nothing AndAlso worker IsNot Thread.CurrentThread Then worker.Join(1000)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            StopRecording()
        End Sub
    End Class

End Namespace
