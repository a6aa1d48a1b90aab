' Holds the outcome of one check-partial search: the matched calls in no set order and how many
' calls were examined, or a cancelled marker made by Cancelled(). Its fields are set only when an
' instance is made, so results from separate searches are merged into a new object rather than
' changed.
Imports AlleRel.Net.NorveNix

Namespace AlleRel.Net
    Public Class SuperCheckPartialSearchResult
        'it has to be immutable because it must be thread-safe!
        Private _cancelled As Boolean = False
        Private _callResults As CallResult()
        Private _numberOfAnalyzedCalls As UInteger
        Public ReadOnly Property UnsortedResults() As CallResult()
            Get
                Return _callResults
            End Get
        End Property

        Public ReadOnly Property NumberOfAnalyzedCalls() As UInteger
            Get
                Return _numberOfAnalyzedCalls
            End Get
        End Property

        Public ReadOnly Property IsCancelled() As Boolean
            Get
                Return _cancelled
            End Get
        End Property


        Public Sub New(callResults As CallResult(), numberOfAnalyzedCalls As UInteger)
            _callResults = callResults
            _numberOfAnalyzedCalls = numberOfAnalyzedCalls
        End Sub

        Private Sub New()
            'used by Cancelled()
        End Sub

        Public Shared Function Cancelled() As SuperCheckPartialSearchResult
            Return New SuperCheckPartialSearchResult With {._cancelled = True}
        End Function

        ''' <summary>
        ''' Copies this result's calls and then the other's into a new array and sums the analysed
        ''' counts; e.g. 3 calls plus 2 gives 5, the other's starting at index 3. The merged result
        ''' is not cancelled, and both inputs need arrays, which a Cancelled() result lacks.
        ''' </summary>
        Public Function Combine(otherResult As SuperCheckPartialSearchResult) As SuperCheckPartialSearchResult
            Dim combinedArray(UnsortedResults.Length + otherResult.UnsortedResults.Length - 1) As CallResult
            UnsortedResults.CopyTo(combinedArray, 0)
            otherResult.UnsortedResults.CopyTo(combinedArray, UnsortedResults.Length)

            Return New SuperCheckPartialSearchResult(combinedArray, NumberOfAnalyzedCalls + otherResult.NumberOfAnalyzedCalls)
        End Function
    End Class

End Namespace
