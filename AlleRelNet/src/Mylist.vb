Namespace AlleRel.Net
''' <summary>An entry of a list box or combo box: the text shown and the value it stands for.</summary>
Public Class Mylist

    Public ReadOnly Property Name As String
    Public ReadOnly Property Value As String

    Public Sub New(ByVal aName As String, ByVal aValue As String)
        Name = aName
        Value = aValue
    End Sub

    Public Overrides Function ToString() As String
        Return Name
    End Function

End Class
End Namespace
