' Joins a string array into one space-separated string, as a private helper of the form class.
Namespace AlleRel.Net
Partial Friend Class Configurer
    Inherits System.Windows.Forms.Form

    Private Function ArrayAsSpaceDelimitedString(ByVal aStr() As String) As String
        Dim temp As New Text.StringBuilder
        For Each element In aStr
            temp.Append(element)
            temp.Append(" ")
        Next element
        ' Trim drops the space added after the last element, so {"a","b"} gives "a b"; an empty
        ' array gives an empty string.
        Return Trim(temp.ToString)
    End Function

End Class
End Namespace
