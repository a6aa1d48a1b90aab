' Shared helpers for state-code checks, in-place sorting, elapsed-time reads, text cleanup,
' rules-page addresses and reporting a rejected county exchange. StringQuickSort leaves equal
' strings next to each other, which is the order CountUniqueString needs to count distinct values.
' Each timer function keeps its own static stopwatch, started on its first call, so the two timers
' do not share a zero point.
Namespace AlleRel.Net
Partial Module AlleRelCommon

    Function IsUs48State(ByVal State As String) As Boolean

        ' Input is trimmed and upper-cased first, so " ny " matches "NY". The list holds 48 codes,
        ' and AK and HI are not among them.
        Select Case UCase(Trim(State))
            Case "AL" _
                , "AR" _
                , "AZ" _
                , "CT" _
                , "CO" _
                , "DE" _
                , "GA" _
                , "IA" _
                , "ID" _
                , "IL" _
                , "IN" _
                , "KS" _
                , "KY" _
                , "LA" _
                , "MD" _
                , "ME" _
                , "MI" _
                , "MN" _
                , "MO" _
                , "MS" _
                , "MT" _
                , "NC" _
                , "ND" _
                , "NE" _
                , "NH" _
                , "NM" _
                , "NV" _
                , "OH" _
                , "OK" _
                , "OR" _
                , "RI" _
                , "SC" _
                , "SD" _
                , "TN" _
                , "UT" _
                , "VA" _
                , "VT" _
                , "WI" _
                , "WY" _
                , "WV" _
                , "MA" _
                , "NY" _
                , "PA" _
                , "WA" _
                , "FL" _
                , "NJ" _
                , "TX" _
                , "CA"
                Return True
            Case Else
                Return False
        End Select
    End Function

    Function IsUsStateWithNoSection(ByVal State As String) As Boolean

        ' Holds the 40 codes listed in IsUs48State before MA, plus AK and HI. MA, NY, PA, WA, FL,
        ' NJ, TX and CA return False here.
        Select Case UCase(Trim(State))
            Case "AK", "AL", "AR", "AZ", "CT", "CO", "DE", "GA", "HI", "IA",
                  "ID", "IL", "IN", "KS", "KY", "LA", "MD", "ME", "MI", "MN",
                  "MO", "MS", "MT", "NC", "ND", "NE", "NH", "NM", "NV", "OH",
                  "OK", "OR", "RI", "SC", "SD", "TN", "UT", "VA", "VT",
                  "WI", "WY", "WV"
                Return True
            Case Else
                Return False
        End Select
    End Function

    Function IsHFContestDigiBandsZero() As Boolean

        IsHFContestDigiBandsZero = False

        ' Checks indexes 1, 2, 4, 6, 7, 8 and 10. It returns True as soon as one of them has both
        ' entries at zero, and False only if every checked index has at least one nonzero entry.
        For I = 1 To 10
            If Not I = 3 And Not I = 5 And Not I = 9 Then
                If DigiBands(I, 0) = 0 And DigiBands(I, 1) = 0 Then
                    IsHFContestDigiBandsZero = True
                    Exit For
                End If
            End If
        Next

    End Function

    Function CountUniqueString(ByVal c() As String, ByVal First As Long, ByVal last As Long) As Long
        Dim s = ""
        Dim I As Long
        Dim RetCount As Long

        ' Counts the places where the value changes, so duplicates are merged only when they are
        ' adjacent. {"A","A","B","A"} gives 3, not 2. A leading "" is not counted because s starts
        ' as "". If First > last the result is 0.
        For I = First To last
            If c(I) <> s Then
                s = c(I)
                RetCount = RetCount + 1
            End If
        Next
        CountUniqueString = RetCount
    End Function

    ''' <summary>
    ''' The array is a reference type, so the caller's elements are reordered even though it is
    ''' passed ByVal. The pivot is the value at the middle index, copied before any swap moves it.
    ''' </summary>
    Sub StringQuickSort(ByVal c() As String, ByVal First As Long, ByVal last As Long)

        Dim MidPoint As String
        Dim LowPtr As Long = First
        Dim HighPtr As Long = last
        MidPoint = c((First + last) \ 2)
        Do
            While c(LowPtr) < MidPoint
                LowPtr = LowPtr + 1
            End While
            While c(HighPtr) > MidPoint
                HighPtr = HighPtr - 1
            End While

            ' After a swap both pointers step past the swapped pair. The loop ends once they
            ' cross, so each recursive call works on a range no larger than the one it was given.
            If LowPtr <= HighPtr Then
                Swap(c(LowPtr), c(HighPtr))
                LowPtr = LowPtr + 1
                HighPtr = HighPtr - 1
            End If
        Loop Until LowPtr > HighPtr

        If First < HighPtr Then StringQuickSort(c, First, HighPtr)
        If LowPtr < last Then StringQuickSort(c, LowPtr, last)
    End Sub

    Sub QuickSortVariants(ByVal vArray As Object,
    ByVal inLow As Long,
    ByVal inHi As Long)

        Dim pivot As Object
        Dim tmpSwap As Object
        Dim tmpLow As Long
        Dim tmpHi As Long

        tmpLow = inLow
        tmpHi = inHi

        pivot = vArray((inLow + inHi) \ 2)

        While (tmpLow <= tmpHi)

            ' The bounds tests keep each scan inside inLow..inHi. Elements are read and compared
            ' through late binding on Object.
            While ((vArray(tmpLow) < pivot) And (tmpLow < inHi))
                tmpLow = tmpLow + 1
            End While

            While ((pivot < vArray(tmpHi)) And (tmpHi > inLow))
                tmpHi = tmpHi - 1
            End While

            If (tmpLow <= tmpHi) Then
                tmpSwap = vArray(tmpLow)
                vArray(tmpLow) = vArray(tmpHi)
                vArray(tmpHi) = tmpSwap
                tmpLow = tmpLow + 1
                tmpHi = tmpHi - 1
            End If

        End While

        If (inLow < tmpHi) Then QuickSortVariants(vArray, inLow, tmpHi)
        If (tmpLow < inHi) Then QuickSortVariants(vArray, tmpLow, inHi)

    End Sub

    Private Sub Swap(ByRef a As String, ByRef b As String)
        Dim c As String
        c = a
        a = b
        b = c
    End Sub

    ''' <summary>
    ''' The first call starts the stopwatch and returns about 0. Later calls return milliseconds
    ''' since that first call.
    ''' </summary>
    Function TimeGetTime() As Long
        'Replace normal calls with this one to speed things up.
        Static Stopwatch As System.Diagnostics.Stopwatch = Nothing
        If Stopwatch Is Nothing Then
            Stopwatch = New System.Diagnostics.Stopwatch()
            Stopwatch.Start()
        End If
        Return Stopwatch.ElapsedMilliseconds
    End Function

    Function TimeGetTimeUsec() As Long
        'Replace normal calls with this one to speed things up.
        Static Stopwatch As System.Diagnostics.Stopwatch = Nothing
        If Stopwatch Is Nothing Then
            Stopwatch = New System.Diagnostics.Stopwatch()
            Stopwatch.Start()
        End If
        ' Counts from this function's own first call, not from TimeGetTime's.
        Return ElapsedMicroSeconds(Stopwatch)

    End Function

    Function RemoveTrailingWhitespace(ByVal aString As String)

        ' Bare line feeds become CR LF first, and an existing CR LF stays as it is; interior
        ' breaks stay, and only trailing ones are stripped below.
        Dim cleaned As String = aString.Replace(vbCrLf, Chr(10)).Replace(Chr(10), vbCrLf)
        ' RTrim removes only spaces, so each pass strips trailing spaces and then at most one tab,
        ' CR or LF. "ab \t\r\n " becomes "ab" after five passes. An empty string exits on the
        ' first pass.
        Do
            cleaned = Microsoft.VisualBasic.RTrim(cleaned)
            If Microsoft.VisualBasic.Right(cleaned, 1) = Chr(9) Then
                cleaned = Left(cleaned, Microsoft.VisualBasic.Len(cleaned) - 1)
            ElseIf Microsoft.VisualBasic.Right(cleaned, 1) = Chr(13) Then
                cleaned = Left(cleaned, Microsoft.VisualBasic.Len(cleaned) - 1)
            ElseIf Microsoft.VisualBasic.Right(cleaned, 1) = Chr(10) Then
                cleaned = Left(cleaned, Microsoft.VisualBasic.Len(cleaned) - 1)
            Else
                Exit Do
            End If

        Loop
        ' A trailing comma gets one space appended, so "a,b," returns "a,b, ".
        If Microsoft.VisualBasic.Right(cleaned, 1) = "," Then cleaned = cleaned & " "

        Return cleaned


    End Function

    Function ContestRulesURL(ByVal name As String, ByVal SubType As String)
        'Use to see the contest rules, QSO point, multiplier, etc
        If name = "QSOPARTY" Then
            Return CYRETECLibPrefix & "rules_setup?rules=QSOP_" & SubType
        Else
            Return CYRETECLibPrefix & "rules_setup?rules=" & name
        End If
    End Function

    Function ContestSetupURL(ByVal name As String, ByVal SubType As String)
        'use to see Exchange settings, score multiplier, etc.
        If name = "QSOPARTY" Then
            Return CYRETECLibPrefix & "rules_setup?setup=QSOP_" & SubType
        Else
            Return CYRETECLibPrefix & "rules_setup?setup=" & name
        End If
    End Function

    Sub DisplayLogError(aStr As String)
        ' MsgBox is modal, so the log entry is written only after the user dismisses the dialog.
        MsgBox("The county exchange '" + aStr + "' is not logged because it is incorrect!", MsgBoxStyle.Exclamation, "Invalid Exchange Not Logged")
        ' Station.CurrentContestInstance must be set, because its SubType is read for the log
        ' text.
        LogError("QSO Party " + Station.CurrentContestInstance.SubType + " county entry " + aStr + " not logged.", "", False)
    End Sub


End Module
End Namespace
