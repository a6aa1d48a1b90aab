Namespace AlleRel.Net
''' <summary>
''' What one SuperCheckPartialManager run searches: the typed call, the list it searches in, and
''' the thresholds of its three passes (0 switches a pass off; argPass5 is the kind of scoring).
''' </summary>
Public Class CallSearchWorkerArgs

    Public Property UniqueSearchName As String = ""
    Public Property workId As Guid = Guid.NewGuid()
    Public Property typedCall As String = ""
    Public Property listToSearchFor As String() = {}
    Public Property argPass1 As Byte
    Public Property argPass2 As Byte
    Public Property argPass3 As Byte
    Public Property argPass4 As Byte
    Public Property argPass5 As Byte
    Public Property IsWinKey As Boolean
    Public Property Mode As String = ""

End Class
End Namespace
