Imports NAudio.Wave

Namespace AlleRel.Net
''' <summary>
''' The CW sound (the global CWSound): the Morse of the CW being sent as a tone on the
''' announcement sound card when IsEchoCW is set, and short CW announcements (dupe, mult, split)
''' whatever IsEchoCW says. The speed is the active radio's CW speed.
''' </summary>
Public Class CWSoundGenerator

    Public Property Frequency As Single = 550
    Public Property IsEchoCW As Boolean

    Private _cwToSend As String = ""

    ''' <summary>The CW being sent; "" stops its sound.</summary>
    Public Property CWToSend As String
        Get
            Return _cwToSend
        End Get
        Set(value As String)
            _cwToSend = If(value, "")
            If _cwToSend.Length = 0 Then
                NAudioPlayer.StopAnnouncement()
            ElseIf IsEchoCW Then
                Play(_cwToSend)
            End If
        End Set
    End Property

    Private _announcement As String = ""

    Public Property Announcement As String
        Get
            Return _announcement
        End Get
        Set(value As String)
            _announcement = If(value, "")
            If _announcement.Length > 0 Then Play(_announcement)
        End Set
    End Property

    Private Sub Play(ByVal text As String)
        Dim wpm As Integer = 25
        If Station IsNot Nothing AndAlso Station.ActiveRadio IsNot Nothing AndAlso Station.ActiveRadio.CWSpeed > 0 Then wpm = Station.ActiveRadio.CWSpeed
        Try
            NAudioPlayer.PlayAnnouncement(New MorseTone(text, wpm, Frequency))
        Catch ex As Exception
            HandleError(ex, "", "CW sound", "")
        End Try
    End Sub

    ''' <summary>
    ''' The Morse of a text as a sine tone (mono, 8 kHz), with 5 ms rise and fall so the keying
    ''' does not click. Macro characters the keyer replaces (! # *) are not sounded.
    ''' </summary>
    Friend Class MorseTone
        Implements ISampleProvider

        Private Const Rate As Integer = 8000
        Private ReadOnly keyDown As New List(Of Boolean)
        Private ReadOnly samplesPerDit As Integer
        Private ReadOnly hz As Double
        Private position As Long

        Public Sub New(ByVal text As String, ByVal wpm As Integer, ByVal toneHz As Single)
            hz = Math.Max(100, Math.Min(2000, toneHz))
            samplesPerDit = CInt(Rate * 1.2 / Math.Max(5, wpm))
            For Each c As Char In text.ToUpperInvariant()
                If c = " "c Then
                    AddUnits(False, 4)
                    Continue For
                End If
                Dim code As String = MorseCode.CodeFor(c)
                If code.Length = 0 Then Continue For
                For Each element As Char In code
                    AddUnits(True, If(element = "-"c, 3, 1))
                    AddUnits(False, 1)
                Next
                AddUnits(False, 2)
            Next
        End Sub

        Private Sub AddUnits(ByVal isDown As Boolean, ByVal units As Integer)
            For i As Integer = 1 To units
                keyDown.Add(isDown)
            Next
        End Sub

        Public ReadOnly Property WaveFormat As WaveFormat = Global.NAudio.Wave.WaveFormat.CreateIeeeFloatWaveFormat(Rate, 1) Implements ISampleProvider.WaveFormat

        Public Function Read(ByVal buffer() As Single, ByVal offset As Integer, ByVal count As Integer) As Integer Implements ISampleProvider.Read
            Dim total As Long = CLng(keyDown.Count) * samplesPerDit
            Dim n As Integer = CInt(Math.Min(count, total - position))
            Dim ramp As Integer = Rate \ 200
            For i As Integer = 0 To n - 1
                Dim unit As Integer = CInt((position + i) \ samplesPerDit)
                Dim inUnit As Integer = CInt((position + i) Mod samplesPerDit)
                Dim level As Double = 0
                If keyDown(unit) Then
                    level = 0.5
                    If inUnit < ramp AndAlso (unit = 0 OrElse Not keyDown(unit - 1)) Then level *= inUnit / ramp
                    If samplesPerDit - inUnit < ramp AndAlso (unit = keyDown.Count - 1 OrElse Not keyDown(unit + 1)) Then level *= (samplesPerDit - inUnit) / ramp
                End If
                buffer(offset + i) = CSng(level * Math.Sin(2 * Math.PI * hz * (position + i) / Rate))
            Next
            position += Math.Max(0, n)
            Return Math.Max(0, n)
        End Function
    End Class

End Class
End Namespace
