' Maps check-partial results onto the lines of a rich text box so they can be stepped through and
' highlighted one at a time. The line map is built on first use and then reused, and each
' highlight starts again from the saved RTF, so only one call is shaded at once.
Imports AlleRel.Net.NorveNix
Namespace AlleRel.Net
Friend Class TextBoxYankState
    Private _tb As RichTextBox = Nothing
    Private _rtf As String = Nothing
    Private _calls As CallResult() = Nothing
    Private _callsPerLineDictionary As Dictionary(Of Integer, List(Of CallResult)) = Nothing
    Private _dictionaryInitialized As Boolean = False
    Private _textboxMaxLineNumber As Integer = -1

    ''' <summary>
    ''' One more than the stored line, so 0 when no call was found in the text.
    ''' </summary>
    Friend ReadOnly Property TextboxMaxLineNumber As Integer
        Get
            EnsureInitialization()
            Return _textboxMaxLineNumber + 1
        End Get
    End Property


    ''' <summary>
    ''' Each call is placed on the line of its first whole-word match, and calls not found are left
    ''' out. _textboxMaxLineNumber ends as the line of the last call found, not necessarily the
    ''' highest.
    ''' </summary>
    Private Sub EnsureInitialization()

        If _dictionaryInitialized = False Then
            _callsPerLineDictionary = New Dictionary(Of Integer, List(Of CallResult))()
            For Each call1 As CallResult In _calls
                Dim fnd As Integer = _tb.Find(call1.CallSign, RichTextBoxFinds.WholeWord Or RichTextBoxFinds.NoHighlight)
                If fnd <> -1 Then
                    _textboxMaxLineNumber = _tb.GetLineFromCharIndex(fnd)
                    Dim lst As List(Of CallResult) = Nothing
                    If _callsPerLineDictionary.ContainsKey(_textboxMaxLineNumber) Then
                        lst = _callsPerLineDictionary(_textboxMaxLineNumber)
                    Else
                        lst = New List(Of CallResult)
                        _callsPerLineDictionary.Add(_textboxMaxLineNumber, lst)
                    End If
                    lst.Add(call1)

                End If
            Next
            _dictionaryInitialized = True
        End If


    End Sub
    Friend Sub New(ByVal tb As RichTextBox, ByVal calls As CallResult(), ByVal rtf As String)
        _tb = tb
        _calls = calls
        _rtf = rtf

    End Sub

    ''' <summary>
    ''' Returns Nothing, not an empty list, for a line holding no calls.
    ''' </summary>
    Friend Function GetCallsForLine(lineNumber As Integer) As List(Of CallResult)
        EnsureInitialization()
        If _callsPerLineDictionary.ContainsKey(lineNumber) Then
            Return _callsPerLineDictionary(lineNumber)
        End If

        Return Nothing
    End Function

    Private Sub New()
        'disable for compilation
    End Sub

    Friend Sub RefreshRtfWithoutHightlighting()
        _tb.Rtf = _rtf
    End Sub


    Friend Sub HighlightCall(ByVal callSign As String)
        ' Restoring the saved RTF first clears any earlier shading; the match is then selected and
        ' given a grey background.
        _tb.Rtf = _rtf
        'a-la "highlight"
        Dim fnd As Integer = _tb.Find(callSign, RichTextBoxFinds.WholeWord Or RichTextBoxFinds.NoHighlight)
        If fnd <> -1 Then
            _tb.Select(fnd, callSign.Length)
            _tb.SelectionBackColor = System.Drawing.Color.FromArgb(184, 184, 184)

        End If

    End Sub

End Class
End Namespace
