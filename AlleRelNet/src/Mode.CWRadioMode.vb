Namespace AlleRel.Net
Partial Friend Class Mode

    Private ReadOnly mvarCWRadioMode(0 To 2) As String

    ''' <summary>The radio mode (CW or CW-R) radio Index keys CW in; read from the settings when first asked.</summary>
    Public Property CWRadioMode(ByVal Index As Short) As String
        Get
            If mvarCWRadioMode(Index) Is Nothing Then mvarCWRadioMode(Index) = GetCYRETECSetting("CW Radio Mode" & Index, "CW")
            Return mvarCWRadioMode(Index)
        End Get
        Set(ByVal Value As String)
            mvarCWRadioMode(Index) = Value
        End Set
    End Property

End Class
End Namespace
