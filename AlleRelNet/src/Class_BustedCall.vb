Namespace AlleRel.Net
''' <summary>
''' Loads the pattern file and compiles its rules, then flags a callsign tagged with band and mode
''' by returning the matching rule's explanation.
''' </summary>
Class BustedCallChecker

#Region "Declarations"
    ''' <summary>
    ''' Rules start at index 1, so 0 never names a rule.
    ''' </summary>
    Private Const NO_BUST As Short = 0
    ' Operations: 
    Private NPATMAX As Short
    Private Const LITERAL As Short = 1 ' literal character
    Private Const CHARCLASS As Short = 2 ' a class of characters
    Private Const NCLASS As Short = 3 ' inverted class
    Private Const ALPHA As Short = 4 ' alphabetic class
    Private Const DIGIT As Short = 5 ' digit class
    Private Const NALPHA As Short = 6 ' alphanumeric class
    Private Const MALPHA As Short = 7 ' match any alpha character
    Private Const MDIGIT As Short = 8 ' match any digit character
    Private Const MNALPHA As Short = 9 ' match and alphanumeric character
    Private Const PALPHA As Short = 10 ' match any number of alpha character
    Private Const PDIGIT As Short = 11 ' match any number of digit character
    Private Const PNALPHA As Short = 12 ' match any number of alphanumeric character
    Private Const SALPHA As Short = 13 ' match any number of alpha character
    Private Const SDIGIT As Short = 14 ' match any number of digit character
    Private Const SNALPHA As Short = 15 ' match any number of alphanumeric character
    Private Const RANGE As Short = 16 ' character Range
    Private Const ENDPAT As Short = 17 ' end of pattern

    Private npat As Short
    Private mpp() As String
    Private explain() As String
#End Region


    Private Function XlatMode(ByRef Mode As String) As String


        'Keep this simple. All we want to do here is translate our mode to
        'minimal modes (Digital, SSB and CW)
        Select Case Mode
            Case "CW", "CW-R"
                XlatMode = "C"
            Case "USB", "LSB"
                XlatMode = "S"
            Case Else
                XlatMode = "O"
        End Select


    End Function
    Private Function XlatBand(ByRef Band As String) As String


        'Similar Simplification for band.
        Select Case Band
            Case "1.8"
                XlatBand = CStr(1)
            Case "3.5"
                XlatBand = CStr(2)
            Case "7"
                XlatBand = CStr(3)
            Case "14"
                XlatBand = CStr(4)
            Case "21"
                XlatBand = CStr(5)
            Case "28"
                XlatBand = CStr(6)
            Case Else
                XlatBand = Band
        End Select



    End Function
    ''' <summary>
    ''' Returns "" for a band outside the six mapped ones, "OK" when no rule matches, and otherwise
    ''' the explanation of the first matching rule. Before ComPat has run, npat is 0 and every call
    ''' gives "OK".
    ''' </summary>
    Public Function Checkcallsign(ByRef Callsign As String, ByRef Band As String, ByRef Mode As String) As String


        Dim theCall As String
        Dim i As Short
        Dim j As Short
        Dim LBand As String
        Dim LMode As String


        Checkcallsign = ""
        LBand = XlatBand(Band)
        ' An unmapped band such as "50" passes through unchanged and fails here. A band already
        ' given as "1" to "6" is accepted as that slot.
        If Val(LBand) < 1 Or Val(LBand) > 6 Then Exit Function

        ' Mode is uppercased first, so "cw" maps to C; every unlisted mode becomes O.
        LMode = XlatMode(UCase(Mode))
        If LMode <> "S" And LMode <> "C" And LMode <> "O" Then Exit Function

        ' The rules match this combined line; for example "k1abc" on "14" in "cw" gives
        ' "K1ABC=4C", which "K:D+A=4C" matches.
        theCall = UCase(Callsign & "=" & LBand & LMode)
        i = NO_BUST

        For j = 1 To npat

            ' First match wins, so rule order in the file sets priority.
            If pmatch((theCall), (mpp(j))) Then
                i = j
                Exit For
            End If
        Next j

        If i = NO_BUST Then
            Checkcallsign = "OK"
        Else
            Checkcallsign = explain(i)
        End If


    End Function
    Public Sub ComPat()
        Dim i As Short
        Dim pfn As String
        Dim src As Short
        Dim pch As String


        NPATMAX = 200
        'UPGRADE_WARNING: Lower bound of array mpp was changed from 1 to 0. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0F1C9BE1-5EA4-479F-8445-8773EBEC2BA4"'
        ReDim mpp(NPATMAX)
        'UPGRADE_WARNING: Lower bound of array explain was changed from 1 to 0. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0F1C9BE1-5EA4-479F-8445-8773EBEC2BA4"'
        ReDim explain(NPATMAX)

        Try


            ' compile appends to the slot, so every slot must start empty. This also clears rules
            ' from an earlier load.
            For i = 1 To NPATMAX
                mpp(i) = ""
                explain(i) = ""
            Next i

            npat = 0

            pfn = SharedCode.FilePathMgr.CallsignPat.FilePath

            src = FreeFile
            FileOpen(src, pfn, OpenMode.Input, OpenAccess.Default, OpenShare.Shared)


            ' Rules are pairs of lines, explanation then pattern. A leading "!" skips a line only
            ' where an explanation is expected; a pattern line is always consumed.
            Do While Not EOF(src)
                pch = LineInput(src)
                If Mid(pch, 1, 1) <> "!" Then
                    npat = npat + 1
                    ' Arrays grow ten slots at a time. Index 0 stays unused because npat counts
                    ' from 1.
                    If npat > NPATMAX Then
                        NPATMAX = NPATMAX + 10
                        'UPGRADE_WARNING: Lower bound of array mpp was changed from 1 to 0. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0F1C9BE1-5EA4-479F-8445-8773EBEC2BA4"'
                        ReDim Preserve mpp(NPATMAX)
                        'UPGRADE_WARNING: Lower bound of array explain was changed from 1 to 0. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="0F1C9BE1-5EA4-479F-8445-8773EBEC2BA4"'
                        ReDim Preserve explain(NPATMAX)
                    End If
                    explain(npat) = pch
                    ' An explanation with no pattern line after it ends the load here.
                    If EOF(src) Then
                        ConfigError("Odd number of lines in " & SharedCode.FilePathMgr.CallsignPat.FileName & " file.")
                        npat = npat - 1
                        FileClose(src)
                        Exit Sub
                    End If
                    pch = LineInput(src)
                    pch = UCase(Trim(pch))
                    For i = 1 To Len(pch)
                        ' Runs on the trimmed, uppercased line. A flagged character is
                        ' replaced by "?", which then compiles as a literal "?".
                        If InStr("ABCDEFGHIJKLMNOPQRSTUVWXYZ0123456789!*+-=:[]", Mid(pch, i, 1)) = 0 Then
                            Mid(pch, i, 1) = "?"
                            ' One message box appears per flagged character.
                            ConfigError("Possible error in pattern file(see ?): " & pch)
                        End If

                    Next i
                    pch = Trim(pch)
                    pch = UCase(pch)
                    compile(pch)

                End If
            Loop
            FileClose(src)
            'some sort of failure in the try portion has happened if we get here. Give a nice, detailed message maybe?
        Catch ex As Exception
            If src <> 0 Then FileClose(src)
            SharedCode.HandleError(ex, "", "", "")

        End Try

    End Sub
    ''' <summary>
    ''' Appends op bytes for one pattern line to mpp(npat), so the caller must already have moved
    ''' npat to an empty slot. ":X" matches exactly one, "-X" zero or one, "+X" one or more, and
    ''' "*X" zero or more, where X is A (letter), D (digit) or N (letter or digit). "[...]" is a
    ''' class, and any other character matches itself.
    ''' </summary>
    Private Function compile(ByRef source As String)
        '
        '               foreach character in source:  {
        '                       if  char = '['          {       keep a few state variables }
        '                       if  char = ':'          { type of char in class }
        '                       if  char = '-'          { type of char in class }
        '                       if char = '+'           { type of char in class }
        '                       if char = '*'           { repeat previous char 1 or more times }
        '                       else                            {store the char and move on}
        '               }
        '               place end pattern indicator in pattern space.
        '               the above are not entirely recursive.  In particular, doing
        '               closure on a class works better if the contents are not sorted in
        '               a class.  Brackets are atomic--if "]*" appears in the pattern, the
        '               class will not be repeated.  And, the Charset (second stage of
        '               compilation) looks only a character representations and not bracket
        '               operators or ops. This is fine, it allows us to percompile the
        '               class for much better matching.
        '----------------------------------------------------------------------

        Dim src As Short
        Dim pch As String
        Dim op As Integer


        'Stage 1: Tokenize, expand classes, etc.
        src = 1
        pch = Mid(source, src, 1)
        src = src + 1

        ' pch is read one ahead, so src may reach Len+1 while the last character is handled. An
        ' empty source stores only ENDPAT, and that pattern matches every callsign.
        Do While (src <= Len(source) + 1)
            If pch = "[" Then
                src = cclass(source, src)
                '*** one place where ops are 2 bytes ***
                '*** checking the range is tricky if that's the case ***
            Else
                If pch = ":" Then
                    pch = Mid(source, src, 1)
                    src = src + 1
                    If pch = "A" Then
                        op = ALPHA
                        Store(op) '<- As I mentioned, ops are stored in a single
                        '   byte.  I use the string memory manager as a means of expanding
                        '   pattern space.  Normally you would just declare and array and
                        '   replace all these stores with indexing into the array.  BUT, for
                        '   production matching, the code is optimized by abandoning the
                        '   string representation and using the fastest method possible.  Since
                        '   everyhting is interpreted here I wanted clean understandable code
                        '   that operates on a local buffer in reasonable time.
                        '
                    ElseIf pch = "D" Then
                        op = DIGIT
                        Store(op)
                    ElseIf pch = "N" Then
                        op = NALPHA
                        Store(op)
                    Else
                        badpat("Unknown : type", (source), src)
                        ' No compilation past this point... ever.
                    End If
                Else
                    If pch = "-" Then
                        pch = Mid(source, src, 1)
                        src = src + 1
                        If pch = "A" Then
                            op = MALPHA
                            Store(op)
                        ElseIf pch = "D" Then
                            op = MDIGIT
                            Store(op)
                        ElseIf pch = "N" Then
                            op = MNALPHA
                            Store(op)
                        Else
                            badpat("Unknown : type", (source), src)
                            ' No compilation past this point... ever.
                        End If
                    Else
                        If pch = "+" Then
                            pch = Mid(source, src, 1)
                            src = src + 1
                            If pch = "A" Then
                                op = PALPHA
                                Store(op)
                            ElseIf pch = "D" Then
                                op = PDIGIT
                                Store(op)
                            ElseIf pch = "N" Then
                                op = PNALPHA
                                Store(op)
                            Else
                                badpat("Unknown : type", (source), src)
                            End If
                        Else
                            If pch = "*" Then
                                pch = Mid(source, src, 1)
                                src = src + 1
                                If pch = "A" Then
                                    op = SALPHA
                                    Store(op)
                                ElseIf pch = "D" Then
                                    op = SDIGIT
                                    Store(op)
                                ElseIf pch = "N" Then
                                    op = SNALPHA
                                    Store(op)
                                Else
                                    badpat("Unknown : type", (source), src)
                                End If
                            Else
                                op = LITERAL
                                Store(op)
                                storec((pch))
                            End If
                        End If
                    End If
                End If
            End If
            pch = Mid(source, src, 1)
            src = src + 1
        Loop

        op = ENDPAT
        Store(op)


        compile = Nothing
    End Function


    Private Function cclass(ByRef source As String, ByRef src As Short) As Short
        '
        '       compile class, [-^a-zA-Z],  in pattern array MPP.
        '
        '       Class syntax:
        '               1. op (2 bytes - "positive" or "negative")
        '               2. number of bytes in a slightly compressed class.
        '               3. bitmap representing the ascii character set:
        '                       standard : 16, 8 bit bytes
        '                       modified : 32, 4 bit bytes- no "-" allowed
        '       We also do a preliminary range check.

        Dim start As Short
        Dim op As Integer
        Dim mark As Short
        Dim arg As Short
        Dim pch As String
        '
        start = src
        op = CHARCLASS
        ' "[!" inverts the class: it matches one character that is not listed.
        If Mid(source, start, 1) = "!" Then
            start = start + 1
            op = NCLASS
        End If

        Store(op)
        arg = 0
        ' The count byte starts as a zero placeholder and is overwritten once the class is
        ' complete. mark is its position, so Len minus mark counts the class bytes after it.
        Store(arg)
        mark = Len(mpp(npat))
        pch = Mid(source, start, 1)
        Do While (pch <> "]") And (start <= Len(source) + 1)
            start = start + 1
            If pch = "\" Then
                start = start + 1
                pch = Mid(source, start, 1)
                start = start + 1
                If pch = vbNullChar Then
                    badpat("Class terminates badly", (source), start)
                Else
                    storec((pch))
                End If

            Else
                ' A "-" is a range only when a character is already stored and the next one is not
                ' "]". The stored character is rewritten to RANGE and followed by the low and high
                ' ends, so "[A-C]" compiles to Chr(2), Chr(3), Chr(16), "A", "C". A leading or
                ' trailing "-" is stored as a literal.
                If (pch = "-") And (Len(mpp(npat)) - mark > 0) And (Mid(source, start, 1) <> "]") And (Mid(source, start, 1) <> vbNullChar) Then
                    pch = Mid(mpp(npat), Len(mpp(npat)), 1)
                    Mid(mpp(npat), Len(mpp(npat)), 1) = Chr(RANGE)
                    storec((pch))
                    pch = Mid(source, start, 1)
                    start = start + 1
                    storec((pch))
                Else
                    storec((pch))
                End If
            End If
            pch = Mid(source, start, 1)
        Loop

        If pch <> "]" Then
            badpat("Unterminated class", (source), start)
        End If
        ' The count is written back as a single character, hence the 255 limit.
        If Len(mpp(npat)) - mark >= 256 Then
            badpat("Class too large", (source), start)
        End If
        If Len(mpp(npat)) - mark = 0 Then
            badpat("Empty class", (source), start)
        End If
        arg = Len(mpp(npat)) - mark
        Mid(mpp(npat), mark, 1) = Chr(arg)
        ' Returns the position just past "]", which compile reads as its next character.
        cclass = start + 1

    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub storec(ByRef op As String)


        '' Store a character in "pattern-space" (mpp[npat]).

        mpp(npat) = mpp(npat) & op


    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub Store(ByRef op As Integer)
        'Store an operator into pattern mpp[npat]

        Dim lvl As String
        ' Ops share the string with literal characters. pmatch tells them apart only by position.
        lvl = Chr(op)
        mpp(npat) = mpp(npat) & lvl

    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub badpat(ByRef message As String, ByRef source As String, ByRef stopat As Short)

        ' Only shows a message. The faulty token stores nothing and the rest of the line is still
        ' compiled.
        ConfigError("Bad Pattern: " & message & " pattern: " & source & " at byte: " & Str(stopat))


    End Sub


    ''' <summary>
    ''' Matching is anchored at the first character but not at the end: it succeeds as soon as
    ''' ENDPAT is reached, so a rule limits band and mode only if its pattern spells out the "="
    ''' suffix. There is no backtracking; a "+" or "*" run takes every matching character, so "+A"
    ''' followed by a literal letter can never match.
    ''' </summary>
    Private Function pmatch(ByRef line As String, ByRef pattern As String) As Short
        'match the line to the passed pattern
        '       Returns:
        '               1 on a match, 0 otherwise

        Dim src As Short
        Dim dst As Short
        Dim dch As String
        Dim pch As Short
        Dim arg As Short
        Dim cch1 As String
        Dim cch2 As String
        Dim carg As Short
        Dim cch As String

        'Initialize variables
        src = 1
        dst = 1
        pch = Asc(Mid(pattern, dst, 1))
        dst = dst + 1

        ' Past the end of line, Mid returns "", which fails every single-character test. Only the
        ' optional and zero-or-more tokens can succeed there.
        Do While pch <> ENDPAT
            Select Case pch
                Case LITERAL
                    dch = Mid(line, src, 1)
                    src = src + 1
                    If dch <> Mid(pattern, dst, 1) Then
                        pmatch = 0
                        Exit Function
                    End If
                    dst = dst + 1
                Case DIGIT
                    dch = Mid(line, src, 1)
                    src = src + 1
                    If Not isdigit((dch)) Then
                        pmatch = 0
                        Exit Function
                    End If
                ' Consumes a digit if one is present; this token never fails.
                Case MDIGIT
                    dch = Mid(line, src, 1)
                    If isdigit((dch)) Then
                        src = src + 1
                    End If
                Case PDIGIT
                    dch = Mid(line, src, 1)
                    src = src + 1
                    If Not isdigit((dch)) Then
                        pmatch = 0
                        Exit Function
                    End If
                    Do While isdigit(Mid(line, src, 1))
                        src = src + 1
                    Loop
                Case SDIGIT
                    Do While isdigit(Mid(line, src, 1))
                        src = src + 1
                    Loop
                Case ALPHA
                    dch = Mid(line, src, 1)
                    src = src + 1
                    If Not isalpha((dch)) Then
                        pmatch = 0
                        Exit Function
                    End If
                Case MALPHA
                    dch = Mid(line, src, 1)
                    If isalpha((dch)) Then
                        src = src + 1
                    End If
                Case PALPHA
                    dch = Mid(line, src, 1)
                    src = src + 1
                    If Not isalpha((dch)) Then
                        pmatch = 0
                        Exit Function
                    End If
                    Do While isalpha(Mid(line, src, 1))
                        src = src + 1
                    Loop
                Case SALPHA
                    Do While isalpha(Mid(line, src, 1))
                        src = src + 1
                    Loop
                Case NALPHA
                    dch = Mid(line, src, 1)
                    src = src + 1
                    If Not isalnum((dch)) Then
                        pmatch = 0
                        Exit Function
                    End If
                Case MNALPHA
                    dch = Mid(line, src, 1)
                    If isalnum((dch)) Then
                        src = src + 1
                    End If
                Case PNALPHA
                    dch = Mid(line, src, 1)
                    src = src + 1
                    If Not isalnum((dch)) Then
                        pmatch = 0
                        Exit Function
                    End If
                    Do While isalnum(Mid(line, src, 1))
                        src = src + 1
                    Loop
                Case SNALPHA
                    Do While isalnum(Mid(line, src, 1))
                        src = src + 1
                    Loop
                ' After the op come one count byte and then the entries. Each entry is a literal
                ' character, or RANGE followed by the low and high characters.
                Case CHARCLASS, NCLASS
                    dch = Mid(line, src, 1)
                    src = src + 1
                    carg = Asc(Mid(pattern, dst, 1))
                    dst = dst + 1
                    Do
                        If Asc(Mid(pattern, dst, 1)) = RANGE Then
                            dst = dst + 1
                            cch1 = Mid(pattern, dst, 1)
                            dst = dst + 1
                            cch2 = Mid(pattern, dst, 1)
                            dst = dst + 1
                            ' A range takes three bytes but subtracts two here, and one more below
                            ' only when it fails. On a hit, carg minus one is therefore always the
                            ' number of class bytes still unread.
                            carg = carg - 2
                            If (dch >= cch1) And (dch <= cch2) Then
                                Exit Do
                            End If
                        Else
                            cch = Mid(pattern, dst, 1)
                            dst = dst + 1
                            If dch = cch Then
                                Exit Do
                            End If
                        End If
                        carg = carg - 1
                    Loop While carg > 0
                    ' On a hit the loop leaves early, so only a positive class needs the skip
                    ' below. A negative class that reaches here has carg at zero or less, and dst
                    ' is already past the class.
                    If (pch = CHARCLASS) And (carg <= 0) Then
                        pmatch = 0
                        Exit Function
                    End If
                    If ((pch <> CHARCLASS) And (carg > 0)) Then
                        pmatch = 0
                        Exit Function
                    End If
                    If pch = CHARCLASS Then
                        ' For example, "[AB]" hit on A leaves carg 2 and skips the one byte B.
                        ' "[A-Z]" hit leaves carg 1 (3 minus 2) and skips nothing.
                        dst = dst + carg - 1
                    End If
                Case Else
                    ConfigError("Bad op code")
            End Select

            pch = Asc(Mid(pattern, dst, 1))
            dst = dst + 1
        Loop

        pmatch = 1
    End Function



    Private Function isdigit(ByRef c As String) As Boolean
        'Isdigit returns TRUE if the character is a digit (0-9)

        isdigit = (c >= "0") And (c <= "9")

    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function isalpha(ByRef c As String) As Boolean
        'Isalpha returns TRUE if the character is an alphabetic (A-Z)

        isalpha = (c >= "A") And (c <= "Z")

    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function isalnum(ByRef c As String) As Boolean
        'Isalnum returns TRUE if the character is a number (0-9) or
        'an alphabetic (A-Z)

        isalnum = isalpha((c)) Or isdigit((c))


    End Function

    Private Sub ConfigError(ByRef aStr As String)
        MsgBox(aStr, MsgBoxStyle.Critical, "Configuration Error")
    End Sub


End Class

' This class allows you to create an instance of a collection of checkboxes.
Public Class CheckBoxCollection
    Inherits CollectionBase
    ' This variable will hold a reference back to our host form.
    Private ReadOnly HostForm As System.Windows.Forms.Form
    ' Used to hold the number of checkboxes created.
    Private num_boxes As Integer

    '*********************************************************
    ' Function used to create a checkbox and add it to the   *
    ' current form.                                                *
    '*********************************************************
    Public Function AddNewBox() As System.Windows.Forms.CheckBox
        ' Add a new checkbox object to our collection.
        Dim new_check_box As New System.Windows.Forms.CheckBox
        ' Add this checkbox to the CollectionBase references.
        List.Add(new_check_box)
        ' Add the control to the hosting form.
        HostForm.Controls.Add(new_check_box)
        ' I just assign the current index of the checkbox to the Tag property
        new_check_box.Tag = Count

        ' Increment the checkbox counter.
        num_boxes = num_boxes + 1
        ' Now, return reference to the calling code.
        Return new_check_box
    End Function

    '*********************************************************
    ' Procedure used to remove a particular checkbox from the *
    ' collection                                               *
    '*********************************************************
    Public Sub RemoveBox(ByVal Index As Integer)
        Dim box As System.Windows.Forms.CheckBox = CType(List(Index), System.Windows.Forms.CheckBox)
        ' Remove an object from the inner object.
        List.RemoveAt(Index)
        ' Also get rid of the checkbox from the form.
        HostForm.Controls.Remove(box)
        ' Reduce the checkbox counter.
        num_boxes = num_boxes - 1
    End Sub

    '*********************************************************
    ' New constructor to allow our code to assign the host   *
    ' form's reference to our internal member variable.      *
    '*********************************************************
    Public Sub New(ByVal host As System.Windows.Forms.Form)
        ' Assign our hosting form to the internal member variable.
        HostForm = host
        ' Init checkboxes counter.
        num_boxes = 0
    End Sub

    '***************************************************************
    ' This member provides access to the list of CheckBoxes type.  *
    '***************************************************************
    Public Default ReadOnly Property Item(ByVal Index As Integer) As System.Windows.Forms.CheckBox
        Get
            ' Index is the 0-based list position. After removals it no longer matches the Tag
            ' given when the box was created.
            Return List(Index)
        End Get
    End Property
    
End Class
End Namespace
