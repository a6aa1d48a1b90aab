Imports System.ComponentModel
Imports System.Threading.Tasks
Imports System.Collections.Concurrent

Namespace AlleRel.Net
''' <summary>
''' Background search over one call list. Up to three passes run in order, and each completed pass
''' is sent separately through ReportProgress with percent 0, so one request can deliver several
''' result sets. Cancellation is checked between passes and inside every loop.
''' </summary>
Public Class SuperCheckPartialManager
  Inherits BackgroundWorker

  ''' <summary>
  ''' All distances share one scale. A full character insert, delete or substitution costs 10, a
  ''' question mark against a character 5, and an adjacent swap 11. Each extra character around a
  ''' contained match costs 1 at one end or 2 on both sides. A result is kept only below the pass
  ''' threshold: with 25, two edits (20) pass and three (30) do not.
  ''' </summary>
  Const substitutionCostCharToChar As Byte = 10 '2 would be faster
  Const substitutionCostQuestionMarkToChar As Byte = 5
  Const substitutionCostContainsMatchAdditionalCharacterBeginOrEnd As Byte = 1
  Const substitutionCostContainsMatchAdditionalCharacterMiddle As Byte = 2
  Const substitutionCostFullMatchAfterSwappedChars As Byte = 11

  ''' <summary>
  ''' Keyed by the two compared characters joined, list character first. It is read only by
  ''' GetSimilarCallCWDistance.
  ''' </summary>
  Private Shared cwCharacterDifference As Dictionary(Of String, Byte) = New Dictionary(Of String, Byte)

  Private Sub InitializeData()

  End Sub

  Protected Overrides Sub OnDoWork(e As DoWorkEventArgs)
    ' Zero is both the threshold that switches a pass off and the progress percent reported.
    Const os As Byte = 0

    Dim arg As CallSearchWorkerArgs = (CType(e.Argument, CallSearchWorkerArgs))
    Using NorveNix.PerformanceTraceHelper.LogStart("SCP: search for: {0}", {arg.UniqueSearchName})

      Dim searchString As String = arg.typedCall
      Dim uniqueWorkId As Guid = arg.workId
      Dim terms As String() = arg.listToSearchFor

      ' argPass1 to argPass3 are the thresholds for passes 1 to 3. argPass5 goes to every scoring
      ' call as searchtype.
      Dim argPass1 As Byte = arg.argPass1
      Dim argPass2 As Byte = arg.argPass2
      Dim argPass3 As Byte = arg.argPass3
      Dim argPass4 As Byte = arg.argPass4
      Dim argPass5 As Byte = arg.argPass5

      ' Stored on the instance for MayBeTimeCritical and ReleaseControl, and overwritten on each
      ' run.
      UsingWinKey = arg.IsWinKey
      ActiveMode = arg.Mode
      If Me.CancellationPending Then
        e.Cancel = True
        Return
      End If

      If argPass1 > os Then
        Dim pass1 As String = String.Format("{0}-{1}", arg.UniqueSearchName, "1")

        ' Pass 1 takes only entries containing the typed text and scores each against it.
        Dim pass1Result As SuperCheckPartialSearchResult = GetPartialMatchCalls(terms, searchString, True, argPass1, argPass5)
        If pass1Result.IsCancelled Then
          e.Cancel = True
          Return
        Else
          ReportProgress(percentProgress:=os, userState:=New CallResultUserState(arg, pass1Result))
        End If
      End If

      If Me.CancellationPending Then
        e.Cancel = True
        Return
      End If

      If argPass2 > os Then
        Dim pass2 As String = String.Format("{0}-{1}", arg.UniqueSearchName, "2")
        Const shorterSearchString As Integer = 2
        ' Pass 2 needs more than two typed characters. For "DL1ABC" it collects entries containing
        ' "DL" or "BC", then scores those candidates against the whole entry.
        If searchString.Length > shorterSearchString Then
          Dim beginningOfsearchString As String = searchString.Substring(0, shorterSearchString)
          Dim endOfsearchString As String = searchString.Substring(searchString.Length - shorterSearchString, shorterSearchString)
          ' False skips scoring, so every containing entry is kept with distance Byte.MaxValue
          ' until the similarity step below.
          Dim beginSearchResult As SuperCheckPartialSearchResult = GetPartialMatchCalls(terms, beginningOfsearchString, False, argPass2, argPass5)
          If beginSearchResult.IsCancelled Then
            e.Cancel = True
            Return
          End If
          Dim endSearchResult As SuperCheckPartialSearchResult = GetPartialMatchCalls(terms, endOfsearchString, False, argPass2, argPass5)
          If endSearchResult.IsCancelled Then
            e.Cancel = True
            Return
          End If

          Dim result_pass2_part1 As SuperCheckPartialSearchResult = beginSearchResult.Combine(endSearchResult)

          Dim result_pass2_part2 As SuperCheckPartialSearchResult = GetSimilarMatchCalls(result_pass2_part1.UnsortedResults, searchString, argPass2, argPass5)
          If result_pass2_part2.IsCancelled Then
            e.Cancel = True
            Return
          Else
            ReportProgress(percentProgress:=os, userState:=New CallResultUserState(arg, result_pass2_part2))
          End If
        End If
      End If

      If Me.CancellationPending Then
        e.Cancel = True
        Return
      End If

      If argPass3 > os Then
        Dim pass3 As String = String.Format("{0}-{1}", arg.UniqueSearchName, "3")
        ' Pass 3 compares against the full list, so it also finds entries sharing neither the
        ' first nor the last two characters.
        Dim result_pass3 As SuperCheckPartialSearchResult = GetSimilarMatchCalls(terms, searchString, argPass3, argPass5)
        If result_pass3.IsCancelled Then
          e.Cancel = True
          Return
        Else
          ReportProgress(percentProgress:=os, userState:=New CallResultUserState(arg, result_pass3))
        End If
      End If
      ' Raises DoWork for any attached handlers after the passes, still inside the trace scope.
      MyBase.OnDoWork(e)
    End Using
  End Sub

  ''' <summary>
  ''' Unscored contains test that keeps input order.
  ''' </summary>
  Public Shared Function GetPartialMatchCalls(ByVal arr As String(), ByVal callSign As String) As String()
    Dim listOfCalls As List(Of String) = New List(Of String)
    For index As Integer = 0 To arr.Length - 1 Step 1
      Dim currentCall As String = arr(index)
      If SharedCode.FastIndexOf(currentCall, callSign) <> -1 Then
        listOfCalls.Add(currentCall)
      End If
    Next
    Return listOfCalls.ToArray()
  End Function

  ''' <summary>
  ''' Keeps only entries where FastIndexOf returns 0, i.e. entries starting with callSign.
  ''' </summary>
  Public Shared Function GetStartsWithPartialMatchCalls(ByVal arr As String(), ByVal callSign As String) As String()
    Dim listOfCalls As List(Of String) = New List(Of String)
    For index As Integer = 0 To arr.Length - 1 Step 1
      Dim currentCall As String = arr(index)
      If SharedCode.FastIndexOf(currentCall, callSign) = 0 Then
        listOfCalls.Add(currentCall)
      End If
    Next
    Return listOfCalls.ToArray()
  End Function

  ''' <summary>
  ''' This function will find potential starting points(call signs in the master dta file with the place of the difference in the command entry and the master dta calls), and then call GetSimilarCallTextDistance with a portion of the string.
  ''' </summary>
  ''' <param name="arr"></param>
  ''' <param name="callSign"></param>
  ''' <returns></returns>
  Public Function GetPartialMatchCalls(ByVal arr As String(), ByVal callSign As String, ByVal ReturnCallsWithAnalysis As Boolean, ByVal matchThreshold As Byte, searchtype As Byte) As SuperCheckPartialSearchResult
    Dim listOfCallResults(arr.Length - 1) As CallResult
    Dim pcCalls As UInt32 = 0

    For index As Integer = 0 To arr.Length - 1 Step 1
      If CancellationPending Then
        Return SuperCheckPartialSearchResult.Cancelled
      End If

      Dim currentCall As String = arr(index)
      Dim containsIndex As Integer = SharedCode.FastIndexOf(currentCall, callSign)
      If containsIndex <> -1 Then

        Dim result As CallResult = Nothing
        If ReturnCallsWithAnalysis Then
          result = GetSimilarCallTextDistance(currentCall, callSign, True, matchThreshold, searchtype)
          pcCalls = 1
        Else
          result = New CallResult(currentCall, Byte.MaxValue)
        End If

        ' Unscored mode keeps every containing entry. Scored mode keeps only distances below the
        ' threshold.
        If ReturnCallsWithAnalysis = False OrElse CUInt(result.DistanceValue) < CUInt(matchThreshold) Then
          listOfCallResults(index) = result
        End If
      End If
    Next index
    Return New SuperCheckPartialSearchResult(listOfCallResults.Where(Function(x) x IsNot Nothing).ToArray(), pcCalls)
  End Function

  Private UsingWinKey As Boolean = False
  Private ActiveMode As String = ""
  ''' <summary>
  ''' True only with a single processor, the active radio in CW and no WinKey. In that case the
  ''' sequential path is used.
  ''' </summary>
  Private ReadOnly Property MayBeTimeCritical As Boolean
    Get
      Dim tnumProcessors As UShort = AlleRelCommon.NumberOfProcessorsAvailable
      'If it is CW and no WinKey it is time critical
      Dim retvalue As Boolean = ((tnumProcessors = 1) AndAlso (AlleRelCommon.Station.ActiveRadio.Mode = "CW") AndAlso (UsingWinKey = False))
      NorveNix.CYRETECTracer.Information("SCPManager.MayBeTimeCritical = {0} - Number of procs: {1}, ActiveMode: {2}, UsingWinKey: {3}",
                        retvalue, tnumProcessors, ActiveMode, UsingWinKey)
      Return retvalue
    End Get
  End Property

  Private t As Stopwatch = Nothing
  ''' <summary>
  ''' Determining similarity between callsign entry ("string2") and all calls in operator's SCP file - i.e. where ("string2") can potentially be an incorrect entry of a correct call in the SCP file ("string1")
  ''' Calls the "GetSimilarCallTextDistance" for the call entry against every call within the master.dta file
  ''' </summary>
  ''' <param name="arr"></param>
  ''' <param name="callSign"></param>
  ''' <returns></returns>
  Public Function GetSimilarMatchCalls(ByVal arr As String(), ByVal callSign As String, ByVal matchThreshold As Byte, searchtype As Byte) As SuperCheckPartialSearchResult

    ' Parallel path: stops once more than 30 matches are collected. Iterations already running
    ' still finish and add, so the result can exceed 31 and is not the first matches in list
    ' order.
    If Not MayBeTimeCritical Then
      Dim listOfCallResults As ConcurrentBag(Of CallResult) = New ConcurrentBag(Of CallResult)
      Parallel.For(0, arr.Length, _
       Sub(index, loopState)
         If Me.CancellationPending Then
           loopState.Stop()
           Return
         End If

         'Now works out distance between call entry and the call in master.dta file
         Dim currentCall As String = arr(index)
         If Not String.IsNullOrEmpty(currentCall) Then
           Dim result As CallResult = GetSimilarCallTextDistance(currentCall, callSign, True, matchThreshold, searchtype)
           'only add the result if it is close enough of a match
           If CUInt(result.DistanceValue) < CUInt(matchThreshold) Then
             listOfCallResults.Add(result)
             'all the results get sorted by distance, if there are more than this, most likely not helpful close matches 
             If listOfCallResults.Count > 30 Then
               loopState.Stop()
             End If
           End If
         End If
       End Sub)
      If Me.CancellationPending Then
        Return SuperCheckPartialSearchResult.Cancelled
      End If
      ' The count passed is the list length, not the number of entries actually compared.
      Return New SuperCheckPartialSearchResult(listOfCallResults.Where(Function(x) x IsNot Nothing).ToArray(), CUInt(arr.Length))
    End If

    'else set up a time critical execution path and bypass the expensive Parallel.For
    Dim listOfMatches As List(Of CallResult) = New List(Of CallResult)

    ' Sequential path: calls ReleaseControl every 1000 entries, starting with the first. It stops
    ' at the 31st match, so it keeps the first matches in list order.
    For i0 As Integer = 0 To arr.Length - 1 Step 1
      If Me.CancellationPending Then
        Return SuperCheckPartialSearchResult.Cancelled
      End If

      If i0 Mod 1000 = 0 Then
        Call AlleRelCommon.ReleaseControl(ActiveMode, UsingWinKey)
      End If

      Dim currentCall As String = arr(i0)
      ' Empty entries are skipped on both paths.
      If Not String.IsNullOrEmpty(currentCall) Then
        Dim result As CallResult = GetSimilarCallTextDistance(currentCall, callSign, True, matchThreshold, searchtype)
        'only add the result if it is close enough of a match
        If CUInt(result.DistanceValue) < CUInt(matchThreshold) Then
          listOfMatches.Add(result)
          'all the results get sorted by distance, if there are more than this, most likely not helpful close matches 
          If listOfMatches.Count > 30 Then
            Exit For
          End If
        End If
      End If
    Next i0
    Return New SuperCheckPartialSearchResult(listOfMatches.Where(Function(x) x IsNot Nothing).ToArray(), CUInt(arr.Length))
  End Function

  ''' <summary>
  ''' Determining similarity between "GetPartialMatchCalls" entry, which can possibly be an incorrect entry of a correct call in the SCP file
  ''' Calls the "GetSimilarCallTextDistance" for the call entry against every call in the given results
  ''' </summary>
  ''' <param name="arr"></param>
  ''' <param name="callSign"></param>
  ''' <returns></returns>
  Public Function GetSimilarMatchCalls(ByVal arr As CallResult(), ByVal callSign As String, ByVal matchThreshold As Byte, searchtype As Byte) As SuperCheckPartialSearchResult
    ' Always parallel, with no 30-match cap. Each result is stored at its input index, so order
    ' follows arr.
    Dim listOfCallResults(arr.Length - 1) As CallResult


    Dim loopResult As ParallelLoopResult = Parallel.For(0, arr.Length, _
     Sub(index, loopState)

       If Me.CancellationPending Then
         loopState.Stop()
         Return
       End If

       Dim result As CallResult = GetSimilarCallTextDistance(arr(index).CallSign, callSign, True, matchThreshold, searchtype)
       'only add the result if it is close enough of a match
       If CUInt(result.DistanceValue) < CUInt(matchThreshold) Then
         listOfCallResults(index) = result
       End If
     End Sub)

    ' The loop is stopped only on cancellation, so an incomplete loop is reported as cancelled.
    If Not loopResult.IsCompleted Then
      Return SuperCheckPartialSearchResult.Cancelled
    End If

    Return New SuperCheckPartialSearchResult(listOfCallResults.Where(Function(x) x IsNot Nothing).ToArray(), CUInt(arr.Length))
  End Function

  ''' <summary>
  ''' finds any case where a character was added,removed, or changed in a call, then returns the index with with the partial calls
  ''' </summary>
  ''' <param name="searchString">The string to check. For the results of this function to be valid, this should be a short string (limited to one entry from the master call array), or the call sign that was entered (limited length of the call sign that wasentered)  </param>
  ''' <param name="adjustedSearchString">Returns the searchString arg without leading or trailing quesion marks. Any search to see if that string is contained within other strings (such as the call sign from the master array) can then be run using this value instead of the searchString arg value.</param>
  ''' <param name="containsIndexAdjustedSearchString">Search results can be used to verify the search was a success then gets the index where the adjustedSearchString value was in the searchString arg value. This is short hand that can be used to indicate there are additional characters in the searchstring arg value.</param>
  ''' <returns>A boolean to, that if TRUE indicates  a) the search did not match at all, or b) the searchString arg value contained additional character(s) at the beginning and/or end of the substring(less the leading or trailing question marks); if True the results from the other out parameters can be read.</returns>
  Friend Shared Function IsNormalStringOrWithLeadingOrTrailingQMark(ByVal searchString As String, ByRef adjustedSearchString As String, ByRef containsIndexAdjustedSearchString As Integer, ByRef adjustedSearchString_length As Integer) As Boolean

    ' Removes every question mark, not only leading and trailing ones. Returns True when there is
    ' none, or when the rest sits in one piece between them: "?K1AB?" gives "K1AB" at index 1, but
    ' "K1?AB" gives "K1AB", which is not found, so False.
    adjustedSearchString = searchString.Replace("?", "")
    adjustedSearchString_length = adjustedSearchString.Length
    containsIndexAdjustedSearchString = 0
    If searchString.Length <> adjustedSearchString_length Then
      containsIndexAdjustedSearchString = SharedCode.FastIndexOf(searchString, adjustedSearchString)
    End If
    Return (containsIndexAdjustedSearchString <> - 1)

  End Function

  ''' <summary>
  ''' Returns a similar call 
  ''' </summary>
  ''' <param name="string1">Source - To be transformed</param>
  ''' <param name="string2">Target - what should string1 become?</param>
  ''' <param name="earlyStopOnBadMatch">Stop processing if you reach an undesireable threshold</param>
  ''' <param name="matchThreshold">This is the value that is considered an undesirable threshold</param>
  ''' <returns>Returns a CallResult that contains the best match for the entered string to all the calls in the Master DTA file</returns>
  ''' <remarks>Using Dynamic programming, see
  '''  https:''www.codeproject.com/articles/13525/fast-memory-efficient-levenshtein-algorithm
  ''' </remarks>
  Public Shared Function GetSimilarCallTextDistance(ByVal string1 As String, ByVal string2 As String, ByVal earlyStopOnBadMatch As Boolean, ByVal matchThreshold As Byte, searchtype As Byte) As CallResult
    ' string1 is the list entry and string2 the typed text.
    Dim string1_length As Integer = string1.Length
    Dim string2_length As Integer = string2.Length

    Dim adjustedString2 As String = Nothing
    Dim containsIndexAdjustedString As Integer = -1
    Dim adjustedString2_length As Integer = 0
    'if Call entry string has leading or trailing question marks, then the string without question marks will be assigned to "adjustedString2"
    If IsNormalStringOrWithLeadingOrTrailingQMark(string2, adjustedString2, containsIndexAdjustedString, adjustedString2_length) Then
      ' With two typed characters (question marks not counted) and searchtype 0, every entry
      ' longer than three characters gets a flat 20, whether or not it contains them.
      If adjustedString2_length = 2 Then
        If string1_length > 3 Then
          If searchtype = 0 Then
            'return a distance that sets the found call aside from more accurate match
            Return New CallResult(string1, 20)
          End If
        End If
      End If

      'if Call entry string length is greater than searched master.dta call + 1, check for a portable indicator
      If (string1_length + 1) < adjustedString2_length AndAlso adjustedString2.Contains("/") AndAlso searchtype = 0 Then
        'Cases where partial match calls entry has "/Portable" call indicator
        Dim call_string2_portable As String() = adjustedString2.Split("/".ToCharArray())
        If call_string2_portable(0) = string1 OrElse call_string2_portable(1) = string1 Then
          Return New CallResult(string1, CByte((adjustedString2_length - string1_length) * 1), Nothing) 'this sets the found call aside from bias given to less accurate(longer) match
        End If
      End If

      'Get index of adjustedString2 within "string1(searched master.dta call)"
      Dim call_string2_containsIndex = SharedCode.FastIndexOf(string1, adjustedString2)

      ' The typed question marks must land on real characters of the entry. "?1AB" against "K1ABC"
      ' finds "1AB" at 1, giving start 0 and end 3, which fit.
      Dim endMatchInCall_string1 As Integer = call_string2_containsIndex + (string2_length - containsIndexAdjustedString) - 1
      Dim startMatchInCall_string1 As Integer = call_string2_containsIndex - containsIndexAdjustedString
      If call_string2_containsIndex > -1 AndAlso endMatchInCall_string1 < string1_length AndAlso startMatchInCall_string1 >= 0 Then
        'mark each leading and trailing character as a "1" unless it is included in the adjustedString2 portion of this call
        Dim similarityMatrix(string1_length - 1) As Byte
        For i As Integer = 0 To call_string2_containsIndex - 1 Step 1
          similarityMatrix(i) = 1
        Next
        For i As Integer = call_string2_containsIndex To adjustedString2_length - 1 Step 1
          similarityMatrix(i) = 0
        Next
        For i As Integer = call_string2_containsIndex + adjustedString2_length To string1_length - 1 Step 1
          similarityMatrix(i) = 1
        Next

        'call entry string is contained within SCP entry so make value positive
        Dim result As Integer = Math.Abs(string1_length - adjustedString2_length)

        If call_string2_containsIndex = 0 Then
          'additional characters at the end of string1
          Return New CallResult(string1, CByte(result * substitutionCostContainsMatchAdditionalCharacterBeginOrEnd), similarityMatrix)
        ElseIf call_string2_containsIndex = string1_length - adjustedString2_length Then
          'additional characters at the beginning of string1
          Return New CallResult(string1, CByte(result * substitutionCostContainsMatchAdditionalCharacterBeginOrEnd), similarityMatrix)
        Else
          'additional characters at both ends of string1
          Return New CallResult(string1, CByte(result * substitutionCostContainsMatchAdditionalCharacterMiddle), similarityMatrix)
        End If
      End If
    End If

    ' Reached when the typed text is not contained, has an inner question mark, or its question
    ' marks do not fit.
    Dim tmpString1 As Char() = New Char(string1_length - 1) {}
    Dim tmpString1_chars As Char() = string1.ToCharArray()
    Dim tmpString2_chars As Char() = string2.ToCharArray()
    Dim absoluteLengthDifferenceCalls As Integer = Math.Abs(string1_length - string2_length)

    'if the two strings have the same length, check whether swapping two adjacent characters (typing mistake) gives a full match
    If absoluteLengthDifferenceCalls = 0 Then
      For i As Integer = 0 To string1_length - 2
        tmpString1_chars.CopyTo(tmpString1, 0)

        'try swapping the characters
        tmpString1(i) = tmpString1_chars(i + 1)
        tmpString1(i + 1) = tmpString1_chars(i)
        Dim similarity As String = New String(tmpString1)
        Dim searchstring As String = New String(tmpString2_chars)

        If similarity = searchstring Then
          Dim tmpSimilarityMatrix_callEntry(string1_length - 1) As Byte
          For j As Integer = 0 To string1_length - 1
            tmpSimilarityMatrix_callEntry(j) = 0
          Next
          tmpSimilarityMatrix_callEntry(i) = 3
          tmpSimilarityMatrix_callEntry(i + 1) = 3
          Return New CallResult(string1, substitutionCostFullMatchAfterSwappedChars, tmpSimilarityMatrix_callEntry)
        End If
      Next
    End If

    'the length difference alone already costs this much
    Dim smallDeltaCall As Integer = absoluteLengthDifferenceCalls * substitutionCostCharToChar
    If smallDeltaCall >= matchThreshold Then
      Return New CallResult(string1, CByte(smallDeltaCall))
    End If

    'It determines the minimum cost of characters that must be substituted, deleted or inserted when transforming the entry string into a SCP call
    Dim GrandMatrix As Byte(,) = New Byte(string1_length, string2_length) {}
    GrandMatrix(0, 0) = 0 '0,0 of the matrix
    For m As Integer = 1 To string1_length
      GrandMatrix(m, 0) = CByte(m * substitutionCostCharToChar)
    Next
    For q As Integer = 1 To string2_length
      GrandMatrix(0, q) = CByte(q * substitutionCostCharToChar)
    Next

    Dim valueOfDifference As Byte = 0 ' to hold each co-ordinate difference
    Dim rowCost As Byte ' lowest cost in the row

    'Fill in the GrandMatrix:
    For i As Integer = 1 To string1_length
      ' rowCost starts at the threshold and falls only when a cell is below it. With no negative
      ' costs, no later row can go below this row's minimum. So a row with every cell at or above
      ' the threshold ends the search, and the value returned is that row minimum, not the full
      ' distance.
      rowCost = matchThreshold
      For j As Integer = 1 To string2_length
        'if there is no difference, then the cost of substitution is 0
        If tmpString1_chars(i - 1) = tmpString2_chars(j - 1) Then
          valueOfDifference = CByte(0)
        ElseIf (tmpString1_chars(i - 1) = "?"c OrElse tmpString2_chars(j - 1) = "?"c) Then
          'changing a question mark to a character is less costly
          valueOfDifference = substitutionCostQuestionMarkToChar
        Else
          'substitution cost to change one character with the other
          valueOfDifference = substitutionCostCharToChar
        End If

        Dim PvalDistTopRow As Byte '  top value of cost
        ' This 10 is the insert and delete cost and equals substitutionCostCharToChar, so change
        ' them together.
        PvalDistTopRow = CByte(GrandMatrix(i - 1, j) + CByte(10))

        Dim PvalDistLeftCol As Byte 'left value of cost
        PvalDistLeftCol = GrandMatrix(i, j - 1) + CByte(10)

        'diagonal value of cost
        Dim PvalDistDiagonal As Byte = GrandMatrix(i - 1, j - 1) + valueOfDifference

        'find min of 3
        Dim PvalQspec As Byte = 0

        If PvalDistTopRow < PvalDistLeftCol Then
          PvalQspec = PvalDistTopRow
        Else
          PvalQspec = PvalDistLeftCol
        End If

        If PvalQspec > PvalDistDiagonal Then
          PvalQspec = PvalDistDiagonal
        End If

        GrandMatrix(i, j) = PvalQspec
        If PvalQspec < rowCost Then
          rowCost = PvalQspec
        End If
      Next

      If earlyStopOnBadMatch And rowCost >= matchThreshold Then
        'no match, stop comparing
        Return New CallResult(string1, rowCost)
      End If
    Next

    ' A cost of 10 or less means one edit or up to two question-mark matches. The first differing
    ' position is marked 2. If the strings differ only past the shorter one's end, nothing is
    ' marked and no matrix is returned.
    Dim getCost As Byte = GrandMatrix(string1_length, string2_length)
    If getCost <= substitutionCostCharToChar Then
      'find the first character that differs
      Dim GreenCell As Integer = -1
      For k As Integer = 0 To System.Math.Min(string1_length, string2_length) - 1 Step 1
        If tmpString1_chars(k) <> tmpString2_chars(k) Then
          GreenCell = k
          Exit For
        End If
      Next

      If GreenCell <> -1 Then
        Dim SubstitutionArray As Byte() = New Byte(string1_length - 1) {}
        For k As Integer = 0 To string1_length - 1 Step 1 : SubstitutionArray(k) = 0 : Next

        'mark the substituted character
        SubstitutionArray(GreenCell) = 2
        Return New CallResult(string1, getCost, SubstitutionArray)
      End If
    End If

    Return New CallResult(string1, GrandMatrix(string1_length, string2_length))
  End Function

  ''' <summary>
  ''' Same dynamic program, but insert and delete cost 4 and substitutions come from
  ''' cwCharacterDifference. Returns only the distance, with the same early stop.
  ''' </summary>
  Private Shared Function GetSimilarCallCWDistance(ByVal string1 As String, ByVal string2 As String, ByVal earlyStopOnBadMatch As Boolean, ByVal matchThreshold As Byte) As Byte

    Const distanceScoreSwappedCharacters As Byte = 4

    Dim GrandMatrix As Byte(,) = New Byte(string1.Length, string2.Length) {}
    GrandMatrix(0, 0) = 0 '0,0 of the matrix
    ' Assign row 0 and column 0 by distance(CW)
    For m As Integer = 1 To string1.Length
      GrandMatrix(m, 0) = CByte(m * distanceScoreSwappedCharacters)
    Next
    For q As Integer = 1 To string2.Length
      GrandMatrix(0, q) = CByte(q * distanceScoreSwappedCharacters)
    Next
    Dim substitutionCharCW As Byte = 0

    For i As Integer = 1 To string1.Length
      Dim tentativeBestValueCW As Byte = matchThreshold
      For j As Integer = 1 To string2.Length


        If string1(i - 1) = string2(j - 1) Then
          substitutionCharCW = 0
        ElseIf (string1(i - 1) = "?"c OrElse string2(j - 1) = "?"c) Then
          substitutionCharCW = substitutionCostQuestionMarkToChar
        Else
          substitutionCharCW = cwCharacterDifference(string1(i - 1) & string2(j - 1))
        End If

        '1. Insertion = grandMatrix[row - 1][col] + CWdistanceFactor;
        '2. Deletion = grandMatrix[row][col - 1] + CWdistanceFactor;
        '3. Substitution = grandMatrix[row - 1][col - 1] + substitutionCharCW;

        Dim inDistance As Byte = GrandMatrix(i - 1, j) + distanceScoreSwappedCharacters
        Dim delDistance As Byte = GrandMatrix(i, j - 1) + distanceScoreSwappedCharacters
        Dim substitutionCoordDiffDistance As Byte = GrandMatrix(i - 1, j - 1) + substitutionCharCW
        Dim bestval As Byte = 0

        If inDistance < delDistance Then
          bestval = inDistance
        Else
          bestval = delDistance
        End If

        If bestval > substitutionCoordDiffDistance Then
          bestval = substitutionCoordDiffDistance
        End If

        GrandMatrix(i, j) = bestval
        If bestval < tentativeBestValueCW Then tentativeBestValueCW = bestval

      Next

      If earlyStopOnBadMatch And tentativeBestValueCW >= matchThreshold Then
        Return tentativeBestValueCW
      End If
    Next

    'return the overall value
    Return GrandMatrix(string1.Length, string2.Length)
  End Function

End Class
End Namespace
