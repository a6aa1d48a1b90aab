Namespace AlleRel.Net
''' <summary>
''' The result of one pass of a check-partial search, as SuperCheckPartialManager reports it
''' through ProgressChanged, with the arguments of the search it belongs to.
''' </summary>
Public Class CallResultUserState

    Public ReadOnly Property Args As CallSearchWorkerArgs
    Public ReadOnly Property Result As SuperCheckPartialSearchResult

    Public Sub New(ByVal args As CallSearchWorkerArgs, ByVal result As SuperCheckPartialSearchResult)
        Me.Args = args
        Me.Result = result
    End Sub

End Class
End Namespace
