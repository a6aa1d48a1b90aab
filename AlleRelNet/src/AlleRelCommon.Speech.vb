Imports System.IO

Namespace AlleRel.Net
Partial Module AlleRelCommon

    ''' <summary>
    ''' The {SplitNr} macro: the serial number spoken in pairs of digits from the right, so a
    ''' speech engine reads each pair as a number (1234 gives "12 34", 123 gives "1 23").
    ''' </summary>
    Public Function SplitNr() As String
        Dim nr As String = CStr(TTSSerialNumber())
        Dim parts As New List(Of String)
        Do While nr.Length > 2
            parts.Insert(0, Right(nr, 2))
            nr = Left(nr, nr.Length - 2)
        Loop
        parts.Insert(0, nr)
        Return String.Join(" ", parts)
    End Function

    ''' <summary>
    ''' The {SpaceNr} macro: the serial number digit by digit (123 gives "1 2 3").
    ''' </summary>
    Public Function SpaceNr() As String
        Return String.Join(" ", CStr(TTSSerialNumber()).ToCharArray())
    End Function

    ''' <summary>
    ''' The {SpaceCall} macro: the call being worked, each character as the letter table says it
    ''' (type ALTLETTER of the lookup table; by default the character itself), "/" as STROKE.
    ''' </summary>
    Public Function SpaceCall() As String
        Dim words As New List(Of String)
        For Each c As Char In UCase(Station.ActiveContact.CallSign)
            Dim key As String = c.ToString()
            If LetterPHONETICS IsNot Nothing AndAlso LetterPHONETICS.ContainsKey(key) Then
                words.Add(LetterPHONETICS(key))
            ElseIf PHONETICS IsNot Nothing AndAlso PHONETICS.ContainsKey(key) AndAlso Not Char.IsLetterOrDigit(c) Then
                words.Add(PHONETICS(key))
            Else
                words.Add(key)
            End If
        Next
        Return String.Join(" ", words)
    End Function

    ''' <summary>
    ''' The serial number a message sends: the one reserved for the focus radio's QSO, reserved
    ''' now if none is held, as the "#" substitution does it.
    ''' </summary>
    Private Function TTSSerialNumber() As Integer
        If ReservedQSONumber(Station.FocusRadio.RadioNr) = 0 Then
            Station.FocusWindow.SetSerialNumber()
        End If
        Return ReservedQSONumber(Station.FocusRadio.RadioNr)
    End Function

    ''' <summary>
    ''' Text in the standard phonetics, character by character ("W1AW" gives WHISKEY ONE ALFA
    ''' WHISKEY).
    ''' </summary>
    Private Function PhoneticText(ByVal aText As String) As String
        Dim words As New List(Of String)
        For Each c As Char In UCase(Trim(aText))
            If c = " "c Then Continue For
            Dim key As String = c.ToString()
            words.Add(If(PHONETICS IsNot Nothing AndAlso PHONETICS.ContainsKey(key), PHONETICS(key), key))
        Next
        Return String.Join(" ", words)
    End Function

    ''' <summary>
    ''' The words a {TTS} message speaks: {ICAO x} spells x phonetically, "!" stands for the call
    ''' being worked (spelled phonetically) and "#" for the serial number (digit by digit); the
    ''' {TTS} and {TTS1} marks and the braces are dropped.
    ''' </summary>
    Friend Function TTSText(ByVal aStr As String) As String
        Dim s As String = aStr
        Dim pos As Integer = InStr(1, s, "{ICAO", CompareMethod.Text)
        Do While pos > 0
            Dim closing As Integer = InStr(pos, s, "}")
            If closing = 0 Then Exit Do
            s = Left(s, pos - 1) & PhoneticText(Mid(s, pos + 5, closing - pos - 5)) & Mid(s, closing + 1)
            pos = InStr(1, s, "{ICAO", CompareMethod.Text)
        Loop
        If s.Contains("!") Then s = s.Replace("!", PhoneticText(Station.ActiveContact.CallSign))
        If s.Contains("#") Then s = s.Replace("#", SpaceNr())
        s = Replace(s, "{TTS1", " ", 1, -1, CompareMethod.Text)
        s = Replace(s, "{TTS", " ", 1, -1, CompareMethod.Text)
        s = s.Replace("{", " ").Replace("}", " ")
        Return Trim(System.Text.RegularExpressions.Regex.Replace(s, "\s+", " "))
    End Function

    ''' <summary>
    ''' Speaks a {TTS} message: the text is made into a wave file by the speech program (TTS) and
    ''' played on the radio of the focus entry window, as function key Index plays its message.
    ''' Runs on a worker task, one message after the other.
    ''' </summary>
    Public Sub StartTTS(ByVal aStr As String, ByVal Index As Short)
        Try
            ' The voice runs at its normal speed; the noise values are those a new record has.
            If TTSVoiceSpeed <= 0 Then TTSVoiceSpeed = 1
            If TTS_noise_w = 0 AndAlso TTS_noise_scale = 0 Then
                Dim defaults As New PiperFile
                TTS_noise_w = defaults.noise_w
                TTS_noise_scale = defaults.noise_scale
            End If
            Dim words As String = TTSText(aStr)
            If words = "" Then Exit Sub
            Dim wav As String = TTS(words)
            If String.IsNullOrEmpty(wav) OrElse Not File.Exists(wav) Then Exit Sub
            Dim w As EntryWindow = Station.FocusWindow()
            If w Is Nothing Then Exit Sub
            NorveNix.SharedCode.InvokeIfRequired(w, Sub() w.PlayPiper(wav, Index))
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

End Module
End Namespace
