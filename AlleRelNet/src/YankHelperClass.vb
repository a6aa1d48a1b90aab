Imports AlleRel.Net.NorveNix

Namespace AlleRel.Net
''' <summary>
''' Steps through calls shown in several textboxes, line by line. Call sources use the keys M, L, C,
''' T and R. The exchange box uses E in its own dictionary and its own list.
''' </summary>
Class YankHelperClass
    Private yankStateDictionary As Dictionary(Of Char, TextBoxYankState) = Nothing

    Private yankStateExchDictionary As Dictionary(Of Char, TextBoxYankState) = Nothing
    Private _yankDupes As Boolean = False
    Private allCalls As List(Of Tuple(Of CallResult, TextBoxYankState)) = Nothing
    Private allExchs As List(Of Tuple(Of CallResult, TextBoxYankState)) = Nothing
    Private _currentIndex As Integer = -1
    Private _currentExchIndex As Integer = -1
    Private yankConfigString As String = Nothing

    Friend Sub New(ByVal yankDupes As Boolean, ByVal yankConfigString As String)
        _yankDupes = yankDupes
        allCalls = New List(Of Tuple(Of CallResult, TextBoxYankState))
        allExchs = New List(Of Tuple(Of CallResult, TextBoxYankState))
        yankStateDictionary = New Dictionary(Of Char, TextBoxYankState)
        yankStateExchDictionary = New Dictionary(Of Char, TextBoxYankState)
        Me.yankConfigString = yankConfigString



    End Sub

    Private Sub New()
        'disable for compilation
    End Sub

    ''' <summary>
    ''' Replacing a state does not rebuild allCalls. It is rebuilt only once empty, so call
    ''' ClearState after setting new states.
    ''' </summary>
    Friend Sub SetNewMasterState(tb As RichTextBox, ByVal cachedResults As CachedSearchResults)
        'the user will have a chance to yank the results from 1 source only
        yankStateDictionary("M"c) = CreateNewYankState(tb, cachedResults.SearchResults, tb.Rtf, _yankDupes)
    End Sub

    Friend Sub SetNewExchState(tb As RichTextBox, ByVal cachedResults As CachedSearchResults)
        'the user will have a chance to yank the results from 1 source only
        yankStateExchDictionary("E"c) = CreateNewYankState(tb, cachedResults.SearchResults, tb.Rtf, _yankDupes)
    End Sub

    Friend Sub SetNewLogState(tb As RichTextBox, ByVal cachedResults As CachedSearchResults)
        'the user will have a chance to yank the results from 1 source only
        yankStateDictionary("L"c) = CreateNewYankState(tb, cachedResults.SearchResults, tb.Rtf, _yankDupes)
    End Sub

    Friend Sub SetNewCallHistoryState(tb As RichTextBox, ByVal cachedResults As CachedSearchResults)
        'the user will have a chance to yank the results from 1 source only
        yankStateDictionary("C"c) = CreateNewYankState(tb, cachedResults.SearchResults, tb.Rtf, _yankDupes)
    End Sub

    Friend Sub SetNewTelnetState(tb As RichTextBox, ByVal cachedResults As CachedSearchResults)
        'the user will have a chance to yank the results from 1 source only
        yankStateDictionary("T"c) = CreateNewYankState(tb, cachedResults.SearchResults, tb.Rtf, _yankDupes)
    End Sub

    Friend Sub SetNewReverseCallLookupState(tb As RichTextBox, ByVal cachedResults As CachedSearchResults)
        'the user will have a chance to yank the results from 1 source only
        yankStateDictionary("R"c) = CreateNewYankState(tb, cachedResults.SearchResults, tb.Rtf, _yankDupes)
    End Sub

    Private Function CreateNewYankState(tb As RichTextBox, ByVal calls() As CallResult, ByVal rtf As String, ByVal yankDupes As Boolean) As TextBoxYankState

        ' When yankDupes is False, calls with DisplayAsDupe set are left out.
        Dim callSource() As CallResult = Nothing
        If yankDupes = True Then
            callSource = calls
        Else
            'leave out all dupes for all entities
            callSource = calls.Where(Function(x) x.DisplayAsDupe = False).ToArray()

        End If
        Return New TextBoxYankState(tb, callSource, rtf)
    End Function

    ''' <summary>
    ''' Both cursors are reset here and in ClearExchState, so clearing either list restarts stepping
    ''' in both.
    ''' </summary>
    Friend Sub ClearState()
        allCalls.Clear()
        yankStateDictionary.Clear()
        _currentIndex = -1
        _currentExchIndex = -1
    End Sub

    Friend Sub ClearExchState()
        allExchs.Clear()
        yankStateExchDictionary.Clear()
        _currentIndex = -1
        _currentExchIndex = -1
    End Sub

    ''' <summary>
    ''' The last highlight may be in any box, so every box is restored.
    ''' </summary>
    Private Sub ResetTextAndIndexesAll()
        'since all data is intermingled, we must restore the original (highlight-agnostic) text to the textbox
        For Each item As TextBoxYankState In GetYankStatesEnumerator()
            item.RefreshRtfWithoutHightlighting()
        Next

        For Each item As TextBoxYankState In GetExchYankStatesEnumerator()
            item.RefreshRtfWithoutHightlighting()
        Next

    End Sub

    ''' <summary>
    ''' Follows the letter order of yankConfigString, which decides which box's calls come first
    ''' within a line. "E", unknown letters and unset keys are skipped. A repeated letter adds the
    ''' same state twice.
    ''' </summary>
    Private Function GetYankStatesEnumerator() As List(Of TextBoxYankState)

        Dim retVal As New List(Of TextBoxYankState)
        For Each key1 As Char In yankConfigString
            If CType(key1, String) <> "E" Then
                If yankStateDictionary.ContainsKey(key1) Then
                    Dim state = yankStateDictionary(key1)
                    If state IsNot Nothing Then
                        retVal.Add(state)
                    End If
                End If
            End If
        Next
        Return retVal
    End Function

    Private Function GetExchYankStatesEnumerator() As List(Of TextBoxYankState)

        Dim retVal As New List(Of TextBoxYankState)
        Dim exchKey As Char = "E"c

        If yankStateExchDictionary.ContainsKey(exchKey) Then
            Dim state = yankStateExchDictionary(exchKey)
            If state IsNot Nothing Then
                retVal.Add(state)
            End If
        End If

        Return retVal
    End Function


    ''' <summary>
    ''' Returns False with callSign Nothing when there is nothing to step through. The list is built
    ''' only while it is empty.
    ''' </summary>
    Friend Function TryYankNextExch(ByVal reverse As Boolean, ByRef callSign As String) As Boolean
        callSign = Nothing
        If allExchs Is Nothing OrElse allExchs.Count = 0 Then

            'create the full list of calls to maintain the position state

            'the order must be the same as the index will go from "first box to last box"
            Dim maxLine As Integer = -1


            For Each item As TextBoxYankState In GetExchYankStatesEnumerator()
                If item IsNot Nothing Then
                    Dim itemLine As Integer = item.TextboxMaxLineNumber
                    If itemLine > maxLine Then
                        maxLine = itemLine
                    End If
                End If
            Next

            ' Only reached when no exchange state exists. A state with no found calls gives
            ' maxLine 0 and an empty list, and TryGetNextIndexWithRollOver then returns False.
            If maxLine = -1 Then

                Return False
            End If

            For iii As Integer = 0 To maxLine
                For Each item As TextBoxYankState In GetExchYankStatesEnumerator()
                    If item IsNot Nothing Then
                        Dim calls = item.GetCallsForLine(iii)
                        If calls IsNot Nothing Then
                            For Each c In calls
                                allExchs.Add(New Tuple(Of CallResult, TextBoxYankState)(c, item))
                            Next
                        End If

                    End If
                Next
            Next
        End If
        ' Runs even when nothing is found, clearing any previous highlight.
        ResetTextAndIndexesAll()

        Dim newIndex As Integer = -1
        If TryGetNextIndexWithRollOver(reverse, _currentExchIndex, allExchs.Count, newIndex) = True Then

            Dim newCall = allExchs(newIndex)
            callSign = newCall.Item1.CallSign
            newCall.Item2.HighlightCall(callSign)
            _currentExchIndex = newIndex

            Return True

        End If


        Return False

    End Function
    ''' <summary>
    ''' Same as TryYankNextExch, but over the call-source boxes and _currentIndex.
    ''' </summary>
    Friend Function TryYankNextCall(ByVal reverse As Boolean, ByRef callSign As String) As Boolean
        callSign = Nothing
        If allCalls Is Nothing OrElse allCalls.Count = 0 Then

            'create the full list of calls to maintain the position state

            'the order must be the same as the index will go from "first box to last box"
            Dim maxLine As Integer = -1


            For Each item As TextBoxYankState In GetYankStatesEnumerator()
                If item IsNot Nothing Then
                    Dim itemLine As Integer = item.TextboxMaxLineNumber
                    If itemLine > maxLine Then
                        maxLine = itemLine
                    End If
                End If
            Next

            If maxLine = -1 Then
                Return False
            End If

            For iii As Integer = 0 To maxLine
                For Each item As TextBoxYankState In GetYankStatesEnumerator()
                    If item IsNot Nothing Then
                        Dim calls = item.GetCallsForLine(iii)
                        If calls IsNot Nothing Then
                            For Each c In calls
                                allCalls.Add(New Tuple(Of CallResult, TextBoxYankState)(c, item))
                            Next
                        End If

                    End If
                Next
            Next
        End If
        ' Runs even when nothing is found, clearing any previous highlight.
        ResetTextAndIndexesAll()

        Dim newIndex As Integer = -1
        If TryGetNextIndexWithRollOver(reverse, _currentIndex, allCalls.Count, newIndex) = True Then

            Dim newCall = allCalls(newIndex)
            callSign = newCall.Item1.CallSign
            newCall.Item2.HighlightCall(callSign)
            _currentIndex = newIndex

            Return True

        End If


        Return False

    End Function

    ''' <summary>
    ''' For a count of 3: forward from -1 gives 0, and forward from 2 wraps to 0. Reverse from 0
    ''' wraps to 2. Reverse from -1 returns False, so the first step must go forward. A count of 0
    ''' gives -1 and False.
    ''' </summary>
    Private Shared Function TryGetNextIndexWithRollOver(ByVal reverse As Boolean, ByVal currentIndex As Integer, itemCount As Integer, ByRef newPossibleIndex As Integer) As Boolean

        Dim newIndex As Integer = currentIndex
        If itemCount > 0 Then

            If reverse = False Then
                'upwards
                If newIndex = itemCount - 1 Then
                    newIndex = 0
                Else
                    newIndex += 1
                End If
            Else
                If newIndex = -1 Then
                    'strange things, we will not go here, I guess
                    'this would happen if the _currentIndex was set before
                    'the allcalls.clear() list clear was called
                    'so, we are no longer synced up
                    Return False
                ElseIf newIndex = 0 Then
                    newIndex = itemCount - 1
                Else
                    newIndex -= 1
                End If

            End If

            newPossibleIndex = newIndex

            Return True
        End If
        newPossibleIndex = -1
        Return False
    End Function

End Class
End Namespace
