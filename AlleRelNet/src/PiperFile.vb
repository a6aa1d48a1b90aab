' Holds one file's speech settings (speed, model, trim, noise values), a message, the last-use
' time and an optional running process.
Namespace AlleRel.Net
Public Class PiperFile
    Public Property Filename As String
    Public Property Speed As Single
    Public Property Model As String
    Public Property Trim As Integer
    Public Property Message As String
    Public Property LastUsed As Date
    Public Property noise_w As Single = 0.37
    Public Property noise_scale As Single = 0.3
    Public proc As Process = Nothing

End Class
End Namespace
