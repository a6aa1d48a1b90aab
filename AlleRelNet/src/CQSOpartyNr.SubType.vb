Namespace AlleRel.Net
Partial Friend Class CQSOpartyNr

    ''' <summary>
    ''' Set once the invalid-exchange warning of the Cabrillo export has been shown, so later
    ''' contacts do not repeat it.
    ''' </summary>
    Private ok As Boolean

    ''' <summary>
    ''' The QSO party's subtype (the state or province that holds it).
    ''' </summary>
    Private Function SubType() As String
        Return api.SubType()
    End Function

End Class
End Namespace
