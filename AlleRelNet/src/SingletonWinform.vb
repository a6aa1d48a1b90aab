Namespace AlleRel.Net
''' <summary>
''' Base of the windows the logger keeps one instance of (Audio, InfoWindow, Log, NetworkStatus,
''' TelnetClient). The one open instance is found through TryGetFormIfOpen / ShowAWindow.
''' </summary>
Public Class SingletonWinform
    Inherits CYRETECBaseForm

End Class
End Namespace
