Imports AlleRel.Net.AlleRelCommon

Namespace AlleRel.Net
Partial Module AlleRelCommon

#Region "Voice Keyer Numbering"
    ''' <summary>
    ''' Returns the numbers for up to three numbers.
    ''' </summary>
    ''' <param name="LettersPath"></param>
    ''' <param name="aString"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function ThreeNumber(LettersPath, aString) As String
        ThreeNumber = ""
        ' Three digits are expected. A first character that Val reads as 0 hands the last two to
        ' TwoNumber. "305" gives 3.wav, hundred.wav, then TwoNumber("05"); "300" stops after
        ' hundred.wav.
        Select Case Val(Left(aString, 1))
            Case 0 'hundreds place is zero..don't send hundreds. Send tens and ones
                ThreeNumber = TwoNumber(LettersPath, Right(aString, 2))
            Case 1, 2, 3, 4, 5, 6, 7, 8, 9
                If Right(aString, 2) = "00" Then 'No tens or ones send hundreds
                    ThreeNumber = LettersPath & Left(aString, 1) & ".wav" & "," & LettersPath & "hundred.wav"
                Else 'Send tens and ones
                    ThreeNumber = LettersPath & Left(aString, 1) & ".wav" & "," & LettersPath & "hundred.wav" & "," & TwoNumber(LettersPath, Right(aString, 2))
                End If
        End Select
    End Function
    Friend Function FourNumber(LettersPath, aString) As String
        FourNumber = ""
        ' "2005" gives 2.wav, thousand.wav, then ThreeNumber("005"), which passes "05" on to
        ' TwoNumber.
        Select Case Val(Left(aString, 1))
            Case 0
                FourNumber = ThreeNumber(LettersPath, Right(aString, 3))
            Case 1, 2, 3, 4, 5, 6, 7, 8, 9
                If Right(aString, 3) = "000" Then
                    FourNumber = LettersPath & Left(aString, 1) & ".wav" & "," & LettersPath & "thousand.wav"
                Else
                    FourNumber = LettersPath & Left(aString, 1) & ".wav" & "," & LettersPath & "thousand.wav" & "," & ThreeNumber(LettersPath, Right(aString, 3))
                End If
        End Select
    End Function
    ''' <summary>
    ''' Provide for up to 5 numbers.
    ''' </summary>
    ''' <param name="LettersPath"></param>
    ''' <param name="aString"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function FiveNumber(LettersPath, aString) As String
        FiveNumber = ""
        ' Five digits are expected, and the first two are read as one value. Case 0 means "00" and
        ' passes the last four digits to FourNumber.
        Select Case Val(Left(aString, 2))
            Case 0
                FiveNumber = FourNumber(LettersPath, Right(aString, 4))
            ' Each of these pairs has its own recording. For example, "15042" gives 15.wav,
            ' thousand.wav, then ThreeNumber("042").
            Case 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20, 30
                If Right(aString, 3) = "000" Then
                    FiveNumber = LettersPath & Left(aString, 2) & ".wav" & "," & LettersPath & "thousand.wav"
                Else
                    FiveNumber = LettersPath & Left(aString, 2) & ".wav" & "," & LettersPath & "thousand.wav" & "," & ThreeNumber(LettersPath, Right(aString, 3))
                End If
            ' 21 to 29 are spoken as twenty plus the units digit. "23500" gives 20.wav, 3.wav,
            ' thousand.wav, 5.wav, hundred.wav.
            Case 21, 22, 23, 24, 25, 26, 27, 28, 29
                If Right(aString, 3) = "000" Then
                    FiveNumber = LettersPath & "20.wav" & "," & LettersPath & Mid(aString, 2, 1) & ".wav" & "," & LettersPath & "thousand.wav"
                Else
                    FiveNumber = LettersPath & "20.wav" & "," & LettersPath & Mid(aString, 2, 1) & ".wav" & "," & LettersPath & "thousand.wav" & "," & ThreeNumber(LettersPath, Right(aString, 3))
                End If
            ' Same split with 30.wav, so 32 is the highest leading pair handled.
            Case 31, 32
                If Right(aString, 3) = "000" Then
                    FiveNumber = LettersPath & "30.wav" & "," & LettersPath & Mid(aString, 2, 1) & ".wav" & "," & LettersPath & "thousand.wav"
                Else
                    FiveNumber = LettersPath & "30.wav" & "," & LettersPath & Mid(aString, 2, 1) & ".wav" & "," & LettersPath & "thousand.wav" & "," & ThreeNumber(LettersPath, Right(aString, 3))
                End If
        End Select
    End Function

#End Region

#Region "Macros and Function Keys"

    ''' <summary>
    ''' Set once the advanced numbering file check has run. Together with CheckingForOperatorName it
    ''' makes the check repeat only after a restart or an operator change.
    ''' </summary>
    Dim isOneTimeFileCheckFlag As Boolean
    Dim isSSBAdvancedNumberingFiles As Boolean ' Cache whether or not to use advance numbering with SSB
    Dim CheckingForOperatorName As String ' Caches the name of the current operator at the time of checking for advance numbering so we don't accidentally cache the incorrect value after the operator names changes

    Friend Function ParseUpSSB(aString As String, delimiter As String, TextString As String, NumberToSend As Integer) As String
        Dim resultStr As String = ""

        ' Without a delimiter the string comes back unchanged, with none of the trailing commas
        ' the other paths add.
        If InStr(aString, delimiter, CompareMethod.Text) = 0 Then
            Return aString
        End If

        ParseUpSSB = ""
        Dim words() As String
        words = Split(aString, delimiter)
        Dim i As Short

        Select Case delimiter
            Case "!"
                ' Every piece gets a trailing comma and the inserted text goes only between
                ' pieces, so n delimiters give n insertions. The list ends in a comma that
                ' CleanUpAfterParseUp strips.
                For i = 0 To UBound(words)
                    resultStr = resultStr & words(i) & ","
                    If i < UBound(words) Then
                        resultStr = resultStr & StringAsCommaString(TextString) & ","
                    End If
                Next

            Case "@"
                For i = 0 To UBound(words)
                    resultStr = resultStr & words(i) & ","
                    If i < UBound(words) Then
                        resultStr = resultStr & StringAsCommaString(SpokenListeningFreq) & ","
                    End If
                Next

            ' This case throws away the text around the delimiter. The result is only the inserted
            ' value between commas. With NumberToSend = -1 and an empty TextString the result is
            ' empty.
            Case Chr(29)
                If NumberToSend = -1 Then 'this is a user defined string not from the logger.
                    If TextString.Length > 0 Then
                        resultStr = resultStr & "," & StringAsCommaString(TextString) & ","
                    End If
                Else
                    resultStr = resultStr & "," & StringAsCommaString(CStr(NumberToSend)) & ","
                End If
            Case "#"
                For i = 0 To UBound(words)
                    resultStr = resultStr & words(i) & ","
                    If i < UBound(words) Then 'Don't put a number after the last one
                        ' If advance number file check of all files has been done, skip in lieu of using it.
                        If Not isOneTimeFileCheckFlag Or CheckingForOperatorName <> CurrentOperator Then
                            ' The check and its message run only for the first number after
                            ' start-up or after an operator change.
                            CheckingForOperatorName = CurrentOperator
                            isSSBAdvancedNumberingFiles = AdvancedNumberingFileCheck()
                            isOneTimeFileCheckFlag = True
                            If isSSBAdvancedNumberingFiles Then
                                ShowMessage("One time advance number file check of all files has passed. Using advanced voice numbering.")
                            Else
                                ShowMessage("Files missing for advanced voice numbering, using basic numbering. To repeat check, restart program or change operator.")
                            End If
                        End If
                        Dim snStr = CStr(NumberToSend)
                        If IsLeadingZeroFilled Then
                            ' For example, 7 becomes "007". Format does not shorten longer
                            ' numbers, so 1234 stays "1234".
                            snStr = Format$(NumberToSend, "000")
                        End If
                        Dim LettersPath As String = GetLettersPath()
                        LettersPath = LettersPath + snStr + ".wav"
                        ' A recording named after the whole number, such as 007.wav, takes
                        ' precedence over building the number from parts.
                        If IsFilePathValid(LettersPath) Then
                            resultStr = resultStr & LettersPath & ","
                        Else
                            If isSSBAdvancedNumberingFiles Then
                                resultStr = resultStr & NumberStringAsCommaString(snStr) & ","
                            Else
                                resultStr = resultStr & StringAsCommaString(snStr) & ","
                            End If
                        End If
                    End If
                Next

        End Select

        ' ParseUpSSB was set to "" above, so an empty result returns "".
        If Len(resultStr) > 0 Then
            ParseUpSSB = resultStr
        End If
    End Function

    Friend Function CleanUpAfterParseUp(aString As String) As String
        CleanUpAfterParseUp = ""
        ' Each loop repeats until none remain. Spaces next to commas go first, so ", ," becomes
        ' ",," and is then collapsed. After that at most one comma is left at each end, which the
        ' single-character trims below rely on.
        While InStr(aString, ", ") > 0
            aString = SharedCode.ReplaceAll(aString, ", ", ",")
        End While
        While InStr(aString, " ,") > 0
            aString = SharedCode.ReplaceAll(aString, " ,", ",")
        End While
        While InStr(aString, ",,") > 0
            aString = SharedCode.ReplaceAll(aString, ",,", ",")
        End While
        While InStr(aString, Chr(34)) > 0
            aString = SharedCode.ReplaceAll(aString, Chr(34), "")
        End While
        If Left(aString, 2) = Chr(28) + "," Then
            aString = Replace(aString, Chr(28) + ",", "")
        End If

        If Left(aString, 1) = "," Then
            aString = Mid(aString, 2)
        End If
        If Right(aString, 1) = "," Then
            aString = Mid(aString, 1, Len(aString) - 1)
        End If

        aString = Trim(aString)

        If Len(aString) > 0 Then
            CleanUpAfterParseUp = aString
        End If
    End Function

    Friend Function SpokenListeningFreq() As String
        Dim temp As String
        ' For example, 14205.0 becomes "14205", and 14205.5 becomes "14205", Chr(28), "5".
        temp = Format$(Station.ActiveRadio.Frequency, "0.0")
        If Right(temp, 1) = "0" Then
            temp = Left(temp, Len(temp) - 2)
        End If
        temp = Replace(temp, ".", Chr(28))
        ' Format$ follows the current culture, which may write the decimal separator as a comma,
        ' so both forms become Chr(28).
        temp = Replace(temp, ",", Chr(28))
        SpokenListeningFreq = temp
    End Function

    Friend Function DaysOld() As Integer
        ' The absolute value makes a write time later than GMTNow still count as positive days.
        ' Returning the Double as Integer rounds to the nearest whole day.
        Dim ts As TimeSpan = GMTNow() - System.IO.File.GetLastWriteTime(System.Windows.Forms.Application.ExecutablePath)
        Return (Math.Abs(ts.TotalDays))
    End Function

    Public Function FormatString(ByRef aStr As Object) As String
        Try
            FormatString = ""
            Dim arStr As String = ""
            Dim arByte() As Byte
            Dim i As Short
            'Display an variable, given either String, byte(), or integer().
            If TypeName(aStr) = "Integer()" Then
                ' An empty Integer() skips this block and returns "". Only values 0 to 255 pass
                ' CByte; others throw and give the error text. Output stops after 42 values with
                ' "...".
                If UBound(aStr) > -1 Then
                    ReDim arByte(UBound(aStr))
                    For i = 0 To UBound(aStr)
                        arStr = arStr & " " & Hex$(CByte(aStr(i)))
                        If i > 40 Then
                            arStr = arStr & "..."
                            Exit For
                        End If
                    Next i
                    FormatString = arStr
                    Exit Function
                End If
            End If

            ' Byte arrays print every value with no limit, each preceded by a space and not zero
            ' padded. {10, 255} gives " A FF".
            If TypeName(aStr) = "Byte()" Then
                If UBound(aStr) = -1 Then
                    FormatString = "Array with no elements"
                    Exit Function
                End If
                If UBound(aStr) > -1 Then
                    ReDim arByte(UBound(aStr))
                    For i = 0 To UBound(aStr)
                        arByte(i) = aStr(i)
                        arStr = arStr & " " & Hex$(arByte(i))
                    Next i
                    FormatString = arStr
                    Exit Function
                End If
            End If

            If TypeName(aStr) = "String" Then
                ' Any type other than these three returns "".
                If Len(aStr) = 0 Then
                    FormatString = "Null"
                    Exit Function
                End If
                FormatString = CType(aStr, String)
            End If
        Catch ex As Exception
            FormatString = "Unable to display value in FormatString()"
            HandleError(ex, "", "", "") 'handle the error
        End Try
    End Function

    ''' <summary>
    ''' The file name setting will point to the XXX Default Messages.mc file if it
    ''' has not been modified or has no custom file.   This 'Default Messages' file is
    ''' supposed to be operator independent.    However some users want to modify this or have
    ''' an operator specific file for each function key to use with a contest.
    ''' We keep the associated file function keys for each contest in the DB as originally
    ''' specified and have this logic to map in a operator specific file name instead
    ''' on load as long as:
    ''' 1) The current operator is not mycall
    ''' 2) It has not already been pathed explicitly in the DB
    ''' </summary>
    ''' <param name="AssociatedFkFilename"></param>
    ''' <returns></returns>
    Friend Function GetAssociatedFunctionKeyFile(AssociatedFkFilename As String, Optional CheckForValidFilePath As Boolean = True) As String
        Try
            'the DB holds the individual contests instances original associated FK file
            If CurrentOperator = Station.MyCall OrElse Not IsPerOperatorFKeyMessages Then
                Return AssociatedFkFilename
            End If
            Dim filePath As String
            ' The operator folder goes before the file name. "a\b.mc" becomes "a\<operator>\b.mc",
            ' and "b.mc" becomes "<operator>\b.mc".
            If AssociatedFkFilename.Contains("\") Then
                Dim i As Integer = AssociatedFkFilename.LastIndexOf("\")
                filePath = Left$(AssociatedFkFilename, i) + "\" + CurrentOperator + "\" +
                    Right$(AssociatedFkFilename, AssociatedFkFilename.Length - i - 1)
            Else
                filePath = CurrentOperator + "\" + AssociatedFkFilename
            End If
            ' Callers passing False get the mapped path even when the file does not exist yet,
            ' which GetAddNameOfFile needs in order to create it.
            If CheckForValidFilePath AndAlso Not IsFilePathValid(filePath) Then
                Return AssociatedFkFilename
            End If
            Return filePath
        Catch ex As Exception
            HandleError(ex, "", "", "") 'handle the error
            Return AssociatedFkFilename
        End Try

    End Function

    ''' <summary>
    ''' Given the filepath returned from GetAssociatedFunctionKeyFile() this returns
    ''' the Operator subdir of that filepath if there is one.
    ''' </summary>
    ''' <param name="AssociatedFkFilename"></param>
    ''' <returns></returns>
    Friend Function GetAssociatedFunctionDirectory(AssociatedFkFilename As String) As String
        Try
            'the DB holds the individual contests instances original associated FK file
            If AssociatedFkFilename.Contains("\") Then
                Dim i As Integer = AssociatedFkFilename.LastIndexOf("\")
                If CurrentOperator = Station.MyCall OrElse Not IsPerOperatorFKeyMessages Then
                    Return Left$(AssociatedFkFilename, i)
                Else
                    Return Left$(AssociatedFkFilename, i) + "\" + CurrentOperator
                End If
            End If
            ' With no folder in the name and no mapping, "" stands for the macro root itself.
            If CurrentOperator = Station.MyCall OrElse Not IsPerOperatorFKeyMessages Then
                Return ""
            End If
            Return CurrentOperator
        Catch ex As Exception
            HandleError(ex, "", "", "") 'handle the error
            Return CurrentOperator
        End Try
    End Function

    Friend Function GetAddNameOfFile(IndexNr As Integer) As String
        Dim aName As String = ""
        Dim defaultMessagesFullPath As String = ""
        Try
            'the DB holds the individual contests instances original associated FK file
            defaultMessagesFullPath = FilePathMgr.FolderPathUserFunctionKeyMacros + "\" +
            FunctionKeyFileFor(Station.CurrentContest.Name, IndexNr, Station.CurrentContestInstance.SubType)
            Dim assocFunctDir As String = GetAssociatedFunctionDirectory(
                FunctionKeyFileFor(Station.CurrentContest.Name, IndexNr, Station.CurrentContestInstance.SubType))

            ' Missing Operator specific subdir? Create it.
            If Not System.IO.Directory.Exists(FilePathMgr.FolderPathUserFunctionKeyMacros + "\" + assocFunctDir) AndAlso
                assocFunctDir.Length > 0 Then
                MkDirErrCk(FilePathMgr.FolderPathUserFunctionKeyMacros + "\" + assocFunctDir)
            End If
            ' Missing Operator specific file name? Copy from Default file on and and rename to that file name
            If Not IsFilePathValid(defaultMessagesFullPath) Then
                ' Log it so they know and if possible issue an in-place warning
                If Station.EntryWindowFor(1).Visible Then
                    Station.EntryWindowFor(1).NIMBAppendTextInvoke("The associated function key file for this contest is missing. Copying the default function key file text into the missing filename.",
                        ForeColorFor(AppStyles.GridAlternateColor), True)
                Else
                    MsgBox("The associated function key file for this contest is missing. Copying the default function key file text into the missing filename." & vbCr & vbCr +
                           defaultMessagesFullPath, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "File error")
                End If

                ' The index selects the mode default: 0 SSB, 1 CW, anything else Digi.
                Select Case IndexNr
                    Case 0
                        FileCopy(FilePathMgr.FolderPathUserFunctionKeyMacros + "\SSB Default Messages.mc", defaultMessagesFullPath)
                    Case 1
                        FileCopy(FilePathMgr.FolderPathUserFunctionKeyMacros + "\CW Default Messages.mc", defaultMessagesFullPath)
                    Case Else
                        FileCopy(FilePathMgr.FolderPathUserFunctionKeyMacros + "\Digi Default Messages.mc", defaultMessagesFullPath)
                End Select
            End If
            'If the full path to the associated file does not exist make a copy.
            Dim associatedFkFilename As String = GetAssociatedFunctionKeyFile(
                FunctionKeyFileFor(Station.CurrentContest.Name, IndexNr, Station.CurrentContestInstance.SubType), False)
            ' OperatorA\filename or OperatorB\filename or MyCall\filename or filename of per-operator not needed or used
            If IsFilePathValid(FilePathMgr.FolderPathUserFunctionKeyMacros + "\" + associatedFkFilename) Then
                ' Found it. Done.
                Return FilePathMgr.FolderPathUserFunctionKeyMacros + "\" + associatedFkFilename
            End If

            ' Build path to the per-operator, if it exists
            assocFunctDir = GetAssociatedFunctionDirectory(
                FunctionKeyFileFor(Station.CurrentContest.Name, IndexNr, Station.CurrentContestInstance.SubType))

            ' Missing Operator specific path? Create it
            If Not System.IO.Directory.Exists(FilePathMgr.FolderPathUserFunctionKeyMacros + "\" + assocFunctDir) AndAlso
                assocFunctDir.Length > 0 Then
                MkDirErrCk(FilePathMgr.FolderPathUserFunctionKeyMacros + "\" + assocFunctDir)
            End If

            ' If the dir is there or was added, build the full per-operator path+filename, allow
            ' for the possibility that Mycall or "operators" are specified or all branches.
            associatedFkFilename = FilePathMgr.FolderPathUserFunctionKeyMacros + "\" + GetAssociatedFunctionKeyFile(
                    FunctionKeyFileFor(Station.CurrentContest.Name, IndexNr, Station.CurrentContestInstance.SubType), False)

            ' Is the Operator specific file there? Create it.
            If IsFilePathValid(defaultMessagesFullPath) Then
                Station.EntryWindowFor(1).NIMBAppendTextInvoke("Creating the initial per-operator function key file from the base file.",
                   ForeColorFor(AppStyles.GridAlternateColor), True)
                FileCopy(defaultMessagesFullPath, associatedFkFilename)
            End If
            Return associatedFkFilename
        Catch ex As Exception
            HandleError(ex, "", "", "") 'handle the error
            ' On error the base file path is used.
            Return defaultMessagesFullPath
        End Try
    End Function
    ''' <summary>
    ''' Load up the function keys
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub LoadFunctionKeyMacros()
        ' The indexes 0 SSB, 1 CW and 2 Digi match the defaults copied in GetAddNameOfFile. Each
        ' call may create folders and files.
        LoadMacrosFromFile(0, GetAddNameOfFile(0))
        LoadMacrosFromFile(1, GetAddNameOfFile(1))
        LoadMacrosFromFile(2, GetAddNameOfFile(2))
    End Sub

#End Region

    Private Function ColorToAbgr(c As System.Drawing.Color) As Integer
        ' Packs blue, green and red into the low three bytes and drops alpha. R=&H12, G=&H34,
        ' B=&H56 gives &H563412.
        Return (CInt(c.B) << 16) Or (CInt(c.G) << 8) Or c.R
    End Function

End Module
End Namespace
