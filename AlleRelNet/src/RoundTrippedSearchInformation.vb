' An immutable record of one search that pairs its unique name, the call sign searched, a work id
' and the total count of items searched. All of these are set once by the constructor and exposed
' only through read-only properties.
Namespace AlleRel.Net
Friend Class RoundTrippedSearchInformation
  Private _uniqueSearchName As String = Nothing
  Private _callSign As String = Nothing
  ''' <summary>
  ''' Assigning Nothing to a Guid gives Guid.Empty until the constructor stores the real id.
  ''' </summary>
  Private _workId As Guid = Nothing
  Private _countOfAllSearchItems As UInteger = 0

  Public ReadOnly Property UniqueSearchName As String
    Get
      Return _uniqueSearchName
    End Get
  End Property

  Public ReadOnly Property CallSign As String
    Get
      Return _callSign
    End Get
  End Property

  Public ReadOnly Property UniqueWorkId As Guid
    Get
      Return _workId
    End Get
  End Property

  Public ReadOnly Property CountOfAllSearchItems As UInteger
    Get
      Return _countOfAllSearchItems
    End Get
  End Property

  Public Sub New(ByVal uniqueSearchName As String, ByVal callSign As String, ByVal workId As Guid, ByVal countOfAllSearchItems As UInteger)
    _uniqueSearchName = uniqueSearchName
    _callSign = callSign
    _workId = workId
    _countOfAllSearchItems = countOfAllSearchItems
  End Sub
End Class
End Namespace
