' Shared helpers used across the logging program: stepping a frequency down to a lower band's
' default, writing text to entry windows, filtering characters in calls and exchange fields, file
' dialogs, null-tolerant conversions of database values, parsing pipe-delimited contest
' descriptors, stripping {macros}, and grid and locator math. The functions are independent and
' call no particular order. They read global state such as Station.CurrentContest flags, the focus
' window and grid square, and FilePathMgr folders. Both dialog helpers set IsResetRadios before
' showing a dialog and ChDir back to FilePathMgr.FolderPathUser when they finish normally or catch
' an error.
Imports System.Runtime.Caching
Imports System.Text
Imports System.Net.Sockets
Imports System.Data.SQLite
Imports System.Math
Imports System.IO.Ports
Imports System.Management
Imports System.IO
Imports AlleRel.SharedCode


Namespace AlleRel.Net
Partial Module AlleRelCommon

#Region "Start of Common Programs"

    ''' <summary>
    ''' Maps a frequency to the default frequency of the next band below, with the offset chosen by
    ''' mode. Example: 7100 with a phone mode gives 3500 + 300 = 3800, while the same frequency in
    ''' CW gives 3500.
    ''' </summary>
    Public Function DefaultFreqDown(ByVal AFreq As Double, ByVal amode As String) As Double
        Dim bFreq As Double
        Dim IsNotWarc As Boolean
        Dim Carrier As Integer


        IsNotWarc = True
        '06-18-2014
        If Mid$(amode, 1, 2) = "CW" Then
            ' Carrier is 0 for any mode starting with "CW" and 1 otherwise, so it switches each
            ' band's phone offset on or off.
            Carrier = 0
        Else : Carrier = 1
        End If

        Select Case AFreq
            ' Select Case takes the first range that matches, so exactly 1800 lands here.
            ' Everything under 3500 wraps up to 10 m: 28000 for CW, 28450 otherwise.
            Case 0 To 1800 '160  
                bFreq = 28000 + (Carrier * 450)
            Case 1800 To 3499.99
                bFreq = 28000 + (Carrier * 450)
            Case 3500 To 6999.99 '80 meters
                bFreq = 1800 + (Carrier * 40)
            Case 7000 To 9999.99 '40m
                bFreq = 3500 + (Carrier * 300)
            Case 10000 To 13999.99 '30
                bFreq = 7000 + (Carrier * 150)
            Case 14000 To 18067.99 '20 m
                ' When the contest allows DX, 20 m steps to the fixed 10100 with no mode offset,
                ' even for CW.
                If (Station.CurrentContest.IsDX = True) Then
                    bFreq = 10100
                Else
                    bFreq = 7000 + (Carrier * 150)
                End If
            Case 18068 To 20999.99
                bFreq = 14000 + (Carrier * 150)
            Case 21000 To 24879.99 '15m
                If (Station.CurrentContest.IsDX = True) Then
                    bFreq = 18068
                Else
                    bFreq = 14000 + (Carrier * 150)
                End If
            Case 24890 To 27999.99
                bFreq = 21000 + (Carrier * 200)
            Case 28000 To 49999.99 '10
                If (Station.CurrentContest.IsDX = True) Then
                    bFreq = 24890
                Else
                    ' The non-DX 10 m step uses a phone offset of 150, while the 12 m case above
                    ' uses 200.
                    bFreq = 21000 + (Carrier * 150)
                End If
            Case 50000 To 143999.99 '6 meters
                ' The 6 m result falls inside the top range below, so stepping down again from it
                ' gives 241000000 and the sequence cycles back through the microwave bands.
                bFreq = 400000000000
            Case 144000 To 221999.99
                bFreq = 50000
            Case 222000 To 419999.99
                bFreq = 144000
            Case 420000 To 901999.99
                bFreq = 222000
            Case 902000 To 1239999.99
                bFreq = 420000
            Case 1240000 To 2299999.99
                bFreq = 902000
            Case 2300000 To 3299999.99
                bFreq = 1240000
            Case 3300000 To 5649999.99
                bFreq = 2300000
            Case 5650000 To 9999999.99
                bFreq = 3300000
            Case 10000000 To 23999999.99
                bFreq = 5650000
            Case 24000000 To 46999999.99
                bFreq = 10000000
            Case 47000000 To 75499999.99
                bFreq = 24000000
            Case 75500000 To 122249999.99
                bFreq = 47000000
            Case 122250000 To 133999999.99
                bFreq = 75500000
            Case 134000000 To 240999999.99
                bFreq = 122250000
            Case 241000000 To 250999999.99
                bFreq = 134000000
            Case 399990000000.01 To 1.0E+21
                bFreq = 241000000
            Case Else
                ' Negative input and values in the unlisted gap between 251 million and the top
                ' range fall through to the 80 m default.
                bFreq = 1800 + (Carrier * 40)

        End Select
        ' IsNotWarc is always True, so this holds only when WARC bands are hidden. A result keyed
        ' by BandFor as 10, 18 or 24 is then stepped down again by recursion. Example: with DX on,
        ' 14050 gives 10100; if that is band 10, the recursive call returns 7000 or 7150.
        If (IsNotWarc <> Station.CurrentContest.IsShowWARCBands) Then
            If (BandFor(bFreq) = 10 Or BandFor(bFreq) = 18 Or BandFor(bFreq) = 24) Then bFreq = DefaultFreqDown(bFreq, amode)
        End If
        Return bFreq
    End Function
    ''' <summary>
    ''' Writes the same text to status areas 1 and 2, passing False for the last ShowStatus argument
    ''' both times.
    ''' </summary>
    Public Sub ShowStatusBoth(ByVal aStr As String, Optional ByVal warning As Boolean = False, Optional ByVal MakeClick As Boolean = False)
        ShowStatus(aStr, warning, MakeClick, 1, False)
        ShowStatus(aStr, warning, MakeClick, 2, False)
    End Sub

    ''' <summary>
    ''' A RadioNR of 0 targets the window that has focus; any other value picks that radio's entry
    ''' window.
    ''' </summary>
    Public Sub ShowBearing(ByVal aStr As String, Optional ByVal MakeClick As Boolean = False, Optional ByVal RadioNR As Integer = 0)
        Dim SE As EntryWindow
        If RadioNR = 0 Then
            SE = Station.FocusWindow()
        Else
            SE = Station.EntryWindowFor(RadioNR)
        End If

        SE.BearingInfo.Text = aStr
        If MakeClick Then CW.click()
    End Sub

    ''' <summary>
    ''' Window selection works as in ShowBearing; only the QTC info label is written.
    ''' </summary>
    Public Sub ShowQTCInfo(ByVal aStr As String, Optional ByVal RadioNR As Integer = 0)
        Dim SE As EntryWindow
        If RadioNR = 0 Then
            SE = Station.FocusWindow()
        Else
            SE = Station.EntryWindowFor(RadioNR)
        End If

        SE.QTCinfo.Text = aStr
    End Sub

    ''' <summary>
    ''' InStr looks for the whole argument as a substring of the list, so single characters test
    ''' membership and "()" also counts as bad. An empty argument gives True because InStr returns
    ''' its start position for an empty search string.
    ''' </summary>
    Public Function IsBadChar(ByVal aString As String) As Boolean
        IsBadChar = (InStr("!@#$%^&()-_=+`~[]{};':"",.<>", aString) <> 0)
        ' A leading plus or minus is exempt, so "+" and "-" alone are not bad even though both are
        ' in the list.
        If Mid(aString, 1, 1) = "+" Or Mid(aString, 1, 1) = "-" Then IsBadChar = False
    End Function

    Public Function RemoveBadChar(ByVal aString As String) As String
        Dim cString As String = aString
        Dim cc As Char
        ' This list omits minus, plus, comma and period, so those survive. Control characters are
        ' removed in a second pass.
        For Each cc In "!@#$%^&()_=`~[]{};':""<>"
            cString = cString.Replace(cc, "")
        Next
        Dim sb As New StringBuilder(cString.Length)
        For Each c As Char In cString
            If Not Char.IsControl(c) Then sb.Append(c)
        Next
        RemoveBadChar = sb.ToString()
    End Function

    Public Function RemoveStationCallBadChar(ByVal aString As String) As String
        Dim cString As String = ""
        Dim aChar As Char
        For Each aChar In aString.ToUpper()
            ' Keeps only A to Z (65 to 90) and codes 47 to 57, meaning the slash and digits, after
            ' upper-casing. Example: "k1ab/p " becomes "K1AB/P".
            If (Asc(aChar) > 64 And Asc(aChar) < 91) Or (Asc(aChar) > 46 And Asc(aChar) < 58) Then cString += aChar
        Next
        RemoveStationCallBadChar = cString
    End Function

    Public Function IsBasicBadChar(ByVal aString As String) As Boolean
        ' Same test as IsBadChar but without the leading plus or minus exemption.
        Return (InStr("!@#$%^&()-_=+`~[]{};':"",.<>", aString) <> 0)
    End Function

    Public Function IsNeverAllowedChar(ByVal aString As String) As Boolean
        Return (InStr("<>&", aString) <> 0)
    End Function

    Public Sub SetFocusOther()

        ' Toggles focus between the two entry windows. Going to window 2 creates SO2RWindow on
        ' first use and shows it once, then records that state in IsTwoWindow.
        Select Case Station.FocusWindowNr
            Case 1
                If Not IsTwoWindow Then
                    IsTwoWindow = True
                    If IsNotObject(SO2RWindow) Then SO2RWindow = New EntryWindow()
                    SO2RWindow.Show()
                End If
                SO2RWindow.SetFocus()
                SO2RWindow.CallSign.Focus()
                ' With two keyboards, input is switched to the keyboard source of the window that
                ' now has focus.
                If Two_Keyboards Then Current_Keyboard = Keyboard_Source(2)
            Case 2
                MainEntryWindow.SetFocus()
                MainEntryWindow.CallSign.Focus()
                If Two_Keyboards Then Current_Keyboard = Keyboard_Source(1)
        End Select
    End Sub

    Public Function IsExactTuningTolerance(ByVal AFreq As Double, ByVal bFreq As Double) As Boolean

        ' True when AFreq is at least TuningTolerance away from bFreq, boundary included. Example:
        ' bFreq 14000 with tolerance 0.5 gives True for 14000.5 and False for 14000.2.
        IsExactTuningTolerance = ((AFreq <= (bFreq - TuningTolerance)) Or (AFreq >= (bFreq + TuningTolerance)))
    End Function

    Public Function ChooseSecFile(Optional ByVal IsSave As Boolean = False) As String
        ' IsSave is passed into the IsSaveNotUsed slot, which ChooseFilteredFile never reads, so
        ' an open dialog is shown either way.
        ChooseSecFile = ChooseFilteredFile("SEC (Section) Files (*.sec)|*.sec|All files (*.*)|*.*", , IsSave, , "Choose a File") 'ref start common

    End Function
    Public Function ChooseGenericFile(Optional ByVal FileName As String = "", Optional ByVal IsSave As Boolean = False) As String
        ChooseGenericFile = ChooseFilteredFile("All files (*.*)|*.*", FileName, IsSave, , "Choose a File") 'ref start common

    End Function
    ''' <summary>
    ''' Returns "" on cancel or when nothing usable is chosen, a comma-joined list of the non-blank
    ''' names when multiple selection is on, and otherwise the single chosen path.
    ''' </summary>
    Public Function ChooseFilteredFile(ByVal str As String, Optional ByVal FileName As String = "", Optional ByVal IsSaveNotUsed As Boolean = False, _
                                       Optional ByVal InitialDir As String = "", Optional ByVal TitleStr As String = "Choose a File", Optional ByVal CheckFile As Boolean = False, _
                                       Optional ByVal CheckFileOverWrite As Boolean = False, Optional ByVal AllowMultipleFiles As Boolean = False) As String
        Dim ctr As Integer = 0
        Dim FileNames() As String = Nothing
        Try
            IsResetRadios = True
            ' Overwrite checking selects a save dialog, which is single-file, so multiple
            ' selection is turned off.
            If CheckFileOverWrite = True Then AllowMultipleFiles = False
            If InitialDir = "" Then InitialDir = FilePathMgr.FolderPathUserAdifCabrilloFiles

            ' The save dialog's own overwrite prompt is disabled because the MsgBox below asks
            ' instead. Using disposes whichever dialog is created.
            Using objDlg = If(CheckFileOverWrite, DirectCast(New SaveFileDialog With {.OverwritePrompt = False}, FileDialog), New OpenFileDialog)
                With objDlg
                    .Title = TitleStr
                    .CheckFileExists = CheckFile
                    .InitialDirectory = InitialDir
                    .Filter = str
                    .FilterIndex = 1
                    .FileName = FileName
                    ' Multiselect exists only on OpenFileDialog; this cast would fail on the save
                    ' dialog, hence the guard.
                    If Not CheckFileOverWrite Then DirectCast(objDlg, OpenFileDialog).Multiselect = AllowMultipleFiles
                End With
                If objDlg.ShowDialog = DialogResult.OK Then
                    FileNames = objDlg.FileNames
                End If
            End Using

            If IsNothing(FileNames) Then
                ChooseFilteredFile = ""
                Exit Function
            Else
                ChooseFilteredFile = ""
                If AllowMultipleFiles Then


                    For ctr = 0 To UBound(FileNames)
                        If Len(Trim(FileNames(ctr))) > 0 Then
                            If Len(ChooseFilteredFile) = 0 Then
                                ChooseFilteredFile = FileNames(ctr)
                            Else : ChooseFilteredFile = ChooseFilteredFile & "," & FileNames(ctr)
                            End If
                        End If
                    Next ctr
                Else
                    If Len(FileNames(0)) = 0 Then
                        ChooseFilteredFile = ""
                        Exit Function
                    End If
                    ' The confirmation defaults to No; any answer other than Yes returns "".
                    If CheckFileOverWrite And IO.File.Exists(FileNames(0)) Then
                        If MsgBox(FileNames(0) & " already exists." & vbCr & vbCr & "Overwrite File?", vbYesNo + vbDefaultButton2) <> vbYes Then
                            ChooseFilteredFile = ""
                            Exit Function
                        End If
                    End If
                    ChooseFilteredFile = FileNames(0)
                End If

            End If
            ChDir(FilePathMgr.FolderPathUser)
            Return ChooseFilteredFile
        Catch ex As Exception
            HandleError(ex, "", "", "")
            ChDir(FilePathMgr.FolderPathUser)
            Return ""

        End Try
    End Function


    Public Function ChooseFile_SaveDialog(ByVal FilterStr As String, ByVal InitialDir As String, Optional ByVal FileName As String = "", Optional ByVal TitleStr As String = "Save a File", Optional ByVal OverwritePromptOption As Boolean = True) As String
        Dim dlg As New SaveFileDialog
        Try

            ChooseFile_SaveDialog = ""
            IsResetRadios = True

            ' An empty InitialDir returns "" at once without showing a dialog.
            If InitialDir = "" Then Exit Function
            dlg.Title = TitleStr
            dlg.CheckFileExists = False
            dlg.CheckPathExists = True
            dlg.CreatePrompt = False
            ' Unlike ChooseFilteredFile, the dialog itself asks about overwriting unless the
            ' caller passes False.
            dlg.OverwritePrompt = OverwritePromptOption
            dlg.InitialDirectory = InitialDir
            dlg.Filter = FilterStr
            dlg.FilterIndex = 1
            dlg.FileName = FileName
            If dlg.ShowDialog = DialogResult.OK Then
                ChooseFile_SaveDialog = dlg.FileName
            End If
            ChDir(FilePathMgr.FolderPathUser)
        Catch ex As Exception
            HandleError(ex, "", "", "")
            ChDir(FilePathMgr.FolderPathUser)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Converts BandFor's band key into an ADIF band name; keys not listed return "". Example: a
    ''' key of 14 gives "20M".
    ''' </summary>
    Public Function ADIFBand(ByVal Freq As Double) As String
        Dim bFreq As Single
        ADIFBand = "" 'vb.net
        bFreq = BandFor(Freq)

        Select Case bFreq
            ' The F suffix keeps the comparison in Single. A Double 1.8 literal would widen bFreq
            ' to Double and not compare equal, because 1.8 is not exact in binary. 3.5 and the
            ' integers are exact, so they need no suffix.
            Case 0.136F
                ADIFBand = "2190M"
            Case 1.8F
                ADIFBand = "160M"
            Case 3.5
                ADIFBand = "80M"
            Case 5
                ADIFBand = "60M"
            Case 7
                ADIFBand = "40M"
            Case 10
                ADIFBand = "30M"
            Case 14
                ADIFBand = "20M"
            Case 18
                ADIFBand = "17M"
            Case 21
                ADIFBand = "15M"
            Case 24
                ADIFBand = "12M"
            Case 28
                ADIFBand = "10M"
            Case 50
                ADIFBand = "6M"
            Case 70
                ADIFBand = "4M"
            Case 144
                ADIFBand = "2M"
            ' Paired values let either key of the band map to the same name.
            Case 220, 222
                ADIFBand = "1.25M"
            Case 420, 432
                ADIFBand = "70CM"
            Case 902
                ADIFBand = "33CM"
            Case 1300, 1240
                ADIFBand = "23CM"
            Case 2300
                ADIFBand = "13CM"
            Case 3300
                ADIFBand = "9CM"
            Case 5660, 5650
                ADIFBand = "6CM"
            Case 10000
                ADIFBand = "3CM"
            Case 24000
                ADIFBand = "1.25CM"
            Case 47000
                ADIFBand = "6MM"
            Case 75000, 76000
                ADIFBand = "4MM"
            Case 120000, 122250
                ADIFBand = "2.5MM"
            Case 142000, 134000
                ADIFBand = "2MM"
            Case 241000
                ADIFBand = "1MM"
            Case 400000000
                ADIFBand = "LIGHT"
            Case 900000000
                ADIFBand = "Tot"

        End Select
    End Function

    Public Function uDate(ByVal aDate As Date) As String
        '1/31/2005 moved from CabrilloEventEntry to here
        ' returns YYYY-MM-DD for use in a string
        uDate = Format(aDate, "yyyy-MM-dd")

    End Function

    Public Function LocalNum(ByVal aUnum As String) As Double
        Dim Pieces() As String
        Pieces = Split(aUnum, ".")
        ' The part after the point is always read as hundredths, whatever its length: "14.25"
        ' gives 14.25 but "14.5" gives 14.05. Input with no point fails on Pieces(1).
        LocalNum = CDbl(Pieces(0)) + CDbl(Pieces(1)) / 100
    End Function


    Public Function NullsOk(ByVal aString As Object) As String

        ' Both Nothing and DBNull map to an empty string, so callers can use database fields
        ' directly.
        If IsNothing(aString) OrElse IsDBNull(aString) Then
            Return String.Empty
        Else
            Return CStr(aString)
        End If


    End Function

    Public Function TrimNullsOk(ByVal aString As Object) As String

        Return (Trim(NullsOk(aString)))

    End Function

    Public Function NullsOkInt(ByVal aString As Object) As Integer

        ' DBNull.ToString is empty and maps to -1, but Nothing throws here. Int rounds down, so
        ' "-2.5" gives -3.
        If aString.ToString = "" Then
            NullsOkInt = -1
        Else
            NullsOkInt = Int(aString)
        End If

    End Function

    Public Function NullsOkDate(ByVal aString As Object) As Date

        If aString.ToString = "" Then
            ' The empty-value sentinel is 1900-01-01 rather than Date.MinValue.
            NullsOkDate = CDate("1900-01-01")
        Else
            NullsOkDate = CDate(aString)
        End If

    End Function

    Public Function ExactCast(Of T)(dbValue As Object) As T
        Return CType(dbValue, T)
    End Function

    Public Function ExactCastOrDefaultForDateTime(dbValue As Object) As DateTime
        If dbValue Is Nothing OrElse IsDBNull(dbValue) Then
            Return DateTime.MinValue
        Else
            ' The value must be a boxed DateTime or DirectCast throws. ToUniversalTime treats
            ' Unspecified or Local kinds as local time and shifts them.
            Return DirectCast(dbValue, DateTime).ToUniversalTime
        End If
    End Function

    Public Function ExactCastOrDefaultValue(Of T)(dbValue As Object) As T
        If dbValue Is Nothing OrElse IsDBNull(dbValue) Then
            ' Returns the default of T, such as 0 for numbers or Nothing for reference types.
            Return CType(Nothing, T)
        Else
            Return ExactCast(Of T)(dbValue)
        End If
    End Function

    Public Function ExactCastOrDefaultForString(dbValue As Object, Optional returnEmptyStringOnNullStrings As Boolean = True) As String
        ' Nothing and DBNull are handled the same; the flag chooses between "" and Nothing. Any
        ' non-string value makes DirectCast throw.
        If dbValue Is Nothing Then
            If returnEmptyStringOnNullStrings Then
                Return String.Empty
            Else
                Return Nothing
            End If
        ElseIf IsDBNull(dbValue) Then
            If returnEmptyStringOnNullStrings Then
                Return String.Empty
            Else
                Return Nothing
            End If
        Else
            Return DirectCast(dbValue, String)
        End If
    End Function

    ''' <summary>
    ''' Descriptors are pipe-delimited: field 0 is the name, 1 the date, 3 the number and 4 the
    ''' subtype. Example: "A|x|y|12|B" gives number "12" and subtype "B".
    ''' </summary>
    Public Function CTestNumber(ByVal aStr As String) As String
        Dim Pieces() As String
        Pieces = Split(aStr, "|")
        CTestNumber = ""
        If UBound(Pieces) > 2 Then CTestNumber = Trim(Pieces(3))
    End Function

    Public Function CTestName(ByVal aStr As String) As String
        CTestName = FirstToken(aStr, "|")
    End Function


    Public Function CSubType(ByVal aStr As String) As String
        Dim Pieces() As String
        Pieces = Split(aStr, "|")
        CSubType = ""
        If UBound(Pieces) > 3 Then CSubType = Trim(Pieces(4))
    End Function

    Public Function CTestDate(ByVal aStr As String) As Date
        Dim Pieces() As String
        Pieces = Split(aStr, "|")
        CTestDate = CDate("1900-01-01")
        ' Unparseable dates give the 1900-01-01 sentinel, but a descriptor with no pipe throws on
        ' Pieces(1).
        If IsDate(Pieces(1)) Then CTestDate = CDate(Pieces(1))
    End Function

    Public Function CTestDatabase(ByVal aStr As String) As String
        Dim Pieces() As String
        Dim ctr As Int16
        Pieces = Split(aStr, "|")
        CTestDatabase = ""
        ' Scans fields from last to first, case-insensitively, and returns the first one that
        ' contains the user databases folder followed by a backslash. InStr's nonzero result
        ' serves as True.
        For ctr = UBound(Pieces) To 0 Step -1
            If InStr(Pieces(ctr), FilePathMgr.FolderPathUserDatabases & "\", CompareMethod.Text) Then
                CTestDatabase = Trim(Pieces(ctr))
                Exit Function
            End If
        Next

    End Function

    Public Function RemoveAllMacros(ByVal aStr As String) As String
        Dim ctr, ctr2 As Int64
        Dim MacroStr As String = ""
        RemoveAllMacros = ""
        Try
            If Len(aStr) = 0 Then Exit Function
            RemoveAllMacros = ""
            Dim ResultStr As String = aStr
            ' Each pass takes the first "{" and the first "}" after it, then removes every
            ' occurrence of that whole text, ignoring case. Example: "CQ {MYCALL} TEST {EXCH}"
            ' becomes "CQ  TEST" after Trim. For nested braces, "{a{b}c}" leaves "c}".
            Do
                ctr = InStr(1, ResultStr, "{", CompareMethod.Text)
                ' A "{" at position 1024 or later ends the loop and the rest is kept.
                If ctr > 0 And ctr < 1024 Then
                    ctr2 = InStr(CInt(ctr), ResultStr, "}", CompareMethod.Text)
                    If ctr2 = 0 Then
                        ' An unclosed brace stops the loop and keeps everything that remains.
                        Exit Do
                    End If
                    MacroStr = Mid$(ResultStr, CInt(ctr), CInt(ctr2 - ctr + 1))
                    ResultStr = Replace(ResultStr, MacroStr, "", 1, -1, CompareMethod.Text)
                Else
                    Exit Do
                End If
            Loop
            RemoveAllMacros = Trim(ResultStr)
        Catch ex As Exception
            ' The function was set to "" before the Try, so an error returns "".
            HandleError(ex, "", "", "")
        End Try
    End Function

    Public Function GridDistance(ByVal grid As String) As Double
        Dim Distance As Double = 0
        ' Only 4- or 6-character grids are measured; any other length returns 0. Distance is
        ' measured from the station's own grid square.
        If Len(grid) = 4 Or Len(grid) = 6 Then

            Distance = DistanceFrom(LatFromGrid(Station.GridSquare), LongFromGrid(Station.GridSquare), _
                              LatFromGrid(grid), _
                              LongFromGrid(grid))

        End If
        Return Distance

    End Function

    Public Function isTWValidCall(ByVal CallSign As String) As Boolean
        isTWValidCall = False
        ' Accepts 3 to 10 characters that include a number and pass ValidChars.
        If Len(CallSign) < 11 And Len(CallSign) > 2 And HasNumber(CallSign) And ValidChars(CallSign) Then isTWValidCall = True

    End Function

    Public Function ValidChars(ByVal SCall As String) As Boolean

        Dim ctr2 As Integer
        Dim it_is As Integer

        Dim VC As Boolean = True

        'check for valid characters
        For ctr2 = 1 To Len(SCall)
            it_is = Asc(Mid$(SCall, ctr2, 1))
            ' Allowed codes are 47 to 57 and 65 to 90: the slash, digits and uppercase letters, so
            ' lowercase fails.
            If it_is < 47 Or it_is > 90 Then
                VC = False
            End If
            If it_is > 57 And it_is < 65 Then
                VC = False
            End If
        Next
        'end check for valid characters
        If InStr(SCall, "/") <= 0 And Len(SCall) < 4 Then
            If IsNumeric(Mid$(SCall, 1, 1)) And IsNumeric(Mid$(SCall, 3, 1)) Then
                VC = False
            End If
            If IsNumeric(Mid$(SCall, 2, 1)) And IsNumeric(Mid$(SCall, 3, 1)) Then
                VC = False
            End If
        End If

        ValidChars = VC
    End Function

    Public Sub RemoveInvalidExchChars(ByRef InputStr As String, ByVal IncludeSlash As Boolean, ByVal ToUpperCase As Boolean, ByVal IsName As Boolean, ByVal FieldString As String)
        Dim intStrChar As Integer
        Dim strChar As Integer
        Dim lowestKeptChar As Integer = 48
        Dim strOutStr As String = ""
        Dim strWorkingStr As String = InputStr
        If ToUpperCase Then strWorkingStr = strWorkingStr.ToUpper
        If IncludeSlash Then lowestKeptChar = 47

        For intStrChar = 1 To Len(strWorkingStr)
            strChar = Asc(Mid$(strWorkingStr, intStrChar, 1))

            ' And binds tighter than Or, so a character is dropped below lowestKeptChar, between
            ' 57 and 65, between 90 and 97, or above 122. Digits and letters of either case are
            ' kept, and the slash is kept only with IncludeSlash.
            If (strChar < (lowestKeptChar) Or strChar > 57 And strChar < 65) Or (strChar > 90 And strChar < 97 Or strChar > 122) Then
                ' Names keep the hyphen and drop other characters silently. Other fields report
                ' each dropped code: "59 9" becomes "599" with a message for code 32.
                If IsName Then
                    If strChar = 45 Then
                        strOutStr = strOutStr & Chr(strChar)

                    End If
                Else
                    ShowMessage("Decimal Character " & strChar & " removed from " & FieldString & " field: " & strWorkingStr)
                End If
            Else
                strOutStr = strOutStr & Chr(strChar)
            End If
        Next intStrChar
        InputStr = strOutStr
    End Sub
#End Region

#Region "End of Common Programs"

    Public Function WPXCallAreaString(ByVal CountryPrefix As Object, ByVal WPXPrefix As Object) As String

        ' Joins the country prefix with the last character of the WPX prefix. Example: "K" and
        ' "W6" give "K6".
        WPXCallAreaString = CountryPrefix & Right(CStr(WPXPrefix), 1)
    End Function

    Public Sub ShowSpecialInstructions()
        ' Shows a popup only when the contest has special instructions.
        If Len(Station.CurrentContest.contestobj.SpecialInstructions) = 0 Then Exit Sub
        MsgBox(Station.CurrentContest.contestobj.SpecialInstructions, MsgBoxStyle.Exclamation, "Special Note")
    End Sub
    Public Function PctAppend(ByVal aStr As Object) As String
        'World Champion Contest
        PctAppend = aStr & "%"
    End Function

    Public Function LocatorfromLatLon(ByVal Latitude As Double, ByVal Longitude As Double) As String

        'calculates a Maidenhead locator from LAT LON.

        Dim l_parsed, l1 As Double

        Dim l_found As Integer

        Dim l_longitude, l_lat As String

        Dim l_sq1, l_sq2, l_ssq1, l_ssq2 As String


        ' Builds a six-character locator in the order: longitude letter, latitude letter,
        ' longitude digit, latitude digit, longitude sub-letter, latitude sub-letter. Example:
        ' latitude 40, longitude 0 gives "JN00AA".
        l_parsed = Latitude + 90

        ' The longitude field letter comes from Int((180 - Longitude) / 20) added to 65.
        l1 = (180 - Longitude) / 2 / 10
        l_sq1 = Chr(Int(l1) + 65)

        l1 = l1 * 10
        ' The digit is the character before the decimal point in the text of the value times ten.
        ' The sub-letter is the fraction times 24. A whole number has no point, so its last digit
        ' is used and the sub-letter is "A".
        If InStr(CStr(l1), ".") Then

            l_found = InStr(CStr(l1), ".")
            l_ssq1 = Mid$(CStr(l1), l_found - 1, 1)

            l1 = l1 - Int(l1)
            l1 = l1 * 24

            ' Both cases truncate with Int and add 65, as latitude does.
            If Longitude < 0 Then
                l_longitude = Chr(Int(l1) + 65)
            Else
                l_longitude = Chr(Int(l1) + 65)
            End If

        Else
            l_ssq1 = Right(CStr(l1), 1)
            l_longitude = "A"
        End If

        ' Latitude uses the same steps with a width of 10 on the value shifted by 90.
        l_parsed = l_parsed / 10

        l_sq2 = Chr(Int(l_parsed) + 65)

        l_parsed = l_parsed * 10

        If InStr(CStr(l_parsed), ".") Then

            l_found = InStr(CStr(l_parsed), ".")
            l_ssq2 = Mid$(CStr(l_parsed), l_found - 1, 1)

            l_parsed = l_parsed - Int(l_parsed)
            l_parsed = l_parsed * 24

            l_lat = Chr(Int(l_parsed) + 65)

        Else
            l_ssq2 = Right(CStr(l_parsed), 1)
            l_lat = "A"
        End If


        LocatorfromLatLon = l_sq1 & l_sq2 & l_ssq1 & l_ssq2 & l_longitude & l_lat

    End Function

#End Region

End Module
End Namespace
