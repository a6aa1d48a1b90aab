Namespace AlleRel.Net
''' <summary>
''' Typed wrapper over ArrayList for CYRETECPort. Remove and RemoveAt never remove anything; they
''' only report an error through SharedCode.HandleError.
''' </summary>
Class PortCollection
    Inherits ArrayList


    Function Add(ByVal port As CYRETECPort) As Object
        MyBase.Add(port)
        Return port
    End Function
    Function Count() As Integer
        Dim ctr As Integer = MyBase.Count
        ctr -= 1
        Return ctr
    End Function

    Function Item(ByVal val As Integer) As CYRETECPort
        Return CType(MyBase.Item(val), CYRETECPort)
    End Function
    Sub Remove(ByVal port As CYRETECPort)
        SharedCode.HandleError(New Exception("Attempt to remove CYRETECPort from PortCollection !"), "", "", "")
    End Sub
    Sub RemoveAt(ByVal index As Integer)
        SharedCode.HandleError(New Exception("Attempt to remove CYRETECPort from PortCollection !"), "", "", "")
    End Sub


End Class
End Namespace
