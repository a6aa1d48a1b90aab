' Loads, edits and stores per-radio filter command codes for CW, SSB and Digi in wide and narrow
' form, kept in the INI file's BandMap section under keys built from the mode label, the radio
' name, " RadioNr" and the radio number. SetUpWideNarrow reads the stored text, and the six Set
' routines let the user edit one code in an input box. Both paths hand the text to SetCode, which
' stores either a string or a byte array in the matching sCW/sSSB/sDigi slot. GetCodes turns a
' slot back into text for the input box, and SaveCodeSettings writes or removes the key, so its
' key format must match SetUpWideNarrow's.
Option Explicit On


Namespace AlleRel.Net
Partial Module RadioCodes

    Private Sub SetUpWideNarrow(ByRef RadioNr As Short)
        Dim lstr As String

        ' Each key is optional; an absent or empty value leaves that slot as it was.
        lstr = GetPrivateProfString(INIFileName, "BandMap", "CW Wide - " & Station.RadioFor(RadioNr).Port.RadioName & " RadioNr" & RadioNr)
        If Len(lstr) > 0 Then SetCode(lstr, sCWWide(RadioNr), RadioNr)
        lstr = GetPrivateProfString(INIFileName, "BandMap", "CW Narrow - " & Station.RadioFor(RadioNr).Port.RadioName & " RadioNr" & RadioNr)
        If Len(lstr) > 0 Then SetCode(lstr, sCWNarrow(RadioNr), RadioNr)
        lstr = GetPrivateProfString(INIFileName, "BandMap", "SSB Wide - " & Station.RadioFor(RadioNr).Port.RadioName & " RadioNr" & RadioNr)
        If Len(lstr) > 0 Then SetCode(lstr, sSSBWide(RadioNr), RadioNr)
        lstr = GetPrivateProfString(INIFileName, "BandMap", "SSB Narrow - " & Station.RadioFor(RadioNr).Port.RadioName & " RadioNr" & RadioNr)
        If Len(lstr) > 0 Then SetCode(lstr, sSSBNarrow(RadioNr), RadioNr)
        lstr = GetPrivateProfString(INIFileName, "BandMap", "Digi Wide - " & Station.RadioFor(RadioNr).Port.RadioName & " RadioNr" & RadioNr)
        If Len(lstr) > 0 Then SetCode(lstr, sDigiWide(RadioNr), RadioNr)
        lstr = GetPrivateProfString(INIFileName, "BandMap", "Digi Narrow - " & Station.RadioFor(RadioNr).Port.RadioName & " RadioNr" & RadioNr)
        If Len(lstr) > 0 Then SetCode(lstr, sDigiNarrow(RadioNr), RadioNr)
    End Sub

    ''' <summary>
    ''' var is assigned only at the very end, so a parse failure leaves the previous code in place
    ''' and just shows a status message.
    ''' </summary>
    Private Sub SetCode(ByRef aStr As String, ByRef var As Object, ByRef RadioNR As Short)
        Dim i As Short
        Dim varStr() As String


        'Variant and it's underlying types are a constant pain in the butt.  VB.NET has introduce additional 
        'complexity.  A String is not a byte array and an individual element of a byte array is a byte.
        'a byte is not an integer is not a double... A String is not a string.

        Try
            'Translate the CR Marker
            Dim Tmpstr As String = Replace(aStr, "{CR}", vbCr, 1, -1, CompareMethod.Text)
            If Len(Tmpstr) = 0 Then Exit Sub
            varStr = Split(Trim(Tmpstr), " ")
            ' i holds the radio type for the check below and is then reused as the loop index.
            i = Station.RadioFor(RadioNR).RadioType
            ' Text with no space is kept as a string, and so is any text for radio types 181 and
            ' 182; for example "FW1;" stays text while "FE 1A" goes on to be split.
            If (varStr(0) = Tmpstr) Or (i = 181) Or (i = 182) Then  'is there a space in the string? True indicates no.
                var = Trim(Tmpstr)
                Exit Sub
            End If
            Dim result() As Byte
            ReDim result(UBound(varStr))
            ' Icom tokens are read as hex, so "FE 1A" gives 254, 26; a value above FF does not fit
            ' a Byte and ends up in the Catch.
            If Station.RadioFor(RadioNR).IsIcom Then
                For i = 0 To UBound(varStr)
                    result(i) = Convert.ToInt32(varStr(i), 16)
                Next i
            Else
                ' Other radios use decimal tokens, so "13 10" gives 13, 10 through implicit String
                ' to Byte conversion.
                For i = 0 To UBound(varStr)
                    result(i) = varStr(i)
                Next
            End If

            var = result
        Catch ex As Exception
            ShowStatus("Filter code error, input ignored.", True, False, 1, False)
        End Try

    End Sub
    Private Sub SaveCodeSettings(ByRef key As String, ByRef CodeStr As String, ByRef RadioNR As Short)
        ' A blank code writes Nothing, which the Win32 profile API treats as deleting the key, and
        ' then calls SetUpRadioCodes to rebuild this radio's codes, because SetCode was skipped
        ' for blank text.
        If Len(Trim(CodeStr)) = 0 Then
            WritePrivateProfileString("BandMap", key & Station.RadioFor(RadioNR).Port.RadioName & " RadioNr" & RadioNR, Nothing, INIFileName)
            SetUpRadioCodes(Station.RadioFor(RadioNR).Port.RadioType, RadioNR)
        Else
            ' The raw text is saved, including any {CR} markers, so SetUpWideNarrow can parse it
            ' again.
            WritePrivateProfileString("BandMap", key & Station.RadioFor(RadioNR).Port.RadioName & " RadioNr" & RadioNR, CodeStr, INIFileName)
        End If
    End Sub
    ''' <summary>
    ''' All six Set routines use the same order: show the current code, exit on Cancel, parse
    ''' non-blank input, then save; they differ only in slot and key label.
    ''' </summary>
    Public Sub SetCWNarrow(ByRef RadioNR As Short)
        Dim Str As String
        Dim ShowStr As String
        'Show space instead of blank and disallow empty values.
        ShowStr = GetCodes(sCWNarrow(RadioNR), RadioNR)
        Str = InputBox(FilterMsg, "Set Codes", ShowStr)
        ' InputBox returns "" on Cancel. GetCodes offers a space rather than an empty default, so
        ' pressing OK on a blank entry returns " " and reaches the clearing path instead of
        ' looking like Cancel.
        If Str = "" Then
            Exit Sub  'Entry Cancelled.
        End If
        ' Whitespace-only input skips parsing but is still passed on, and SaveCodeSettings treats
        ' it as a request to clear.
        If Len(Trim(Str)) > 0 Then SetCode(Str, sCWNarrow(RadioNR), RadioNR)
        SaveCodeSettings("CW Narrow - ", Str, RadioNR)
    End Sub
    Public Sub SetCWWide(ByRef RadioNR As Short)
        Dim Str As String
        Dim ShowStr As String
        'Show space instead of blank and disallow empty values.
        ShowStr = GetCodes(sCWWide(RadioNR), RadioNR)
        Str = InputBox(FilterMsg, "Set Codes", ShowStr)
        If Str = "" Then
            Exit Sub  'Entry Cancelled.
        End If
        If Len(Trim(Str)) > 0 Then SetCode(Str, sCWWide(RadioNR), RadioNR)
        SaveCodeSettings("CW Wide - ", Str, RadioNR)
    End Sub
    Public Sub SetDigiNarrow(ByRef RadioNR As Short)
        Dim Str As String
        Dim ShowStr As String
        'Show space instead of blank and disallow empty values.
        ShowStr = GetCodes(sDigiNarrow(RadioNR), RadioNR)
        Str = InputBox(FilterMsg, "Set Codes", ShowStr)
        If Str = "" Then
            Exit Sub  'Entry Cancelled.
        End If
        If Len(Trim(Str)) > 0 Then SetCode(Str, sDigiNarrow(RadioNR), RadioNR)
        SaveCodeSettings("Digi Narrow - ", Str, RadioNR)
    End Sub
    Public Sub SetDigiWide(ByRef RadioNR As Short)
        Dim Str As String
        Dim ShowStr As String
        'Show space instead of blank and disallow empty values.
        ShowStr = GetCodes(sDigiWide(RadioNR), RadioNR)
        Str = InputBox(FilterMsg, "Set Codes", ShowStr)
        If Str = "" Then
            Exit Sub  'Entry Cancelled.
        End If
        If Len(Trim(Str)) > 0 Then SetCode(Str, sDigiWide(RadioNR), RadioNR)
        SaveCodeSettings("Digi Wide - ", Str, RadioNR)
    End Sub
    Public Sub SetSSBNarrow(ByRef RadioNR As Short)
        Dim Str As String
        Dim ShowStr As String
        'Show space instead of blank and disallow empty values.
        ShowStr = GetCodes(sSSBNarrow(RadioNR), RadioNR)
        Str = InputBox(FilterMsg, "Set Codes", ShowStr)
        If Str = "" Then
            Exit Sub  'Entry Cancelled.
        End If
        If Len(Trim(Str)) > 0 Then SetCode(Str, sSSBNarrow(RadioNR), RadioNR)
        SaveCodeSettings("SSB Narrow - ", Str, RadioNR)
    End Sub
    Public Sub SetSSBWide(ByRef RadioNR As Short)
        Dim Str As String
        Dim ShowStr As String
        'Show space instead of blank and disallow empty values.
        ShowStr = GetCodes(sSSBWide(RadioNR), RadioNR)
        Str = InputBox(FilterMsg, "Set Codes", ShowStr)
        If Str = "" Then
            Exit Sub  'Entry Cancelled.
        End If
        If Len(Trim(Str)) > 0 Then SetCode(Str, sSSBWide(RadioNR), RadioNR)
        SaveCodeSettings("SSB Wide - ", Str, RadioNR)
    End Sub

    ''' <summary>
    ''' Produces the same text form that SetCode accepts, so edits round-trip: hex for Icom byte
    ''' arrays, decimal for other byte arrays, trimmed text for strings.
    ''' </summary>
    Private Function GetCodes(ByRef var As Object, ByRef RadioNR As Short) As String
        Dim i As Short
        Dim tempStr As String = ""
        Dim ReturnStr As String
        Try
            ReturnStr = " "
            If Station.RadioFor(RadioNR).IsIcom AndAlso TypeName(var) = "Byte()" Then
                Dim codeBytes() As Byte = var
                For i = 0 To UBound(codeBytes)
                    ' Hex does not pad, so {254, 5} becomes "FE 5", which Convert.ToInt32 still
                    ' reads back.
                    tempStr = tempStr & Hex(codeBytes(i)) & " "
                Next i
                ReturnStr = Trim(tempStr)
                ' An empty array would yield "", so a space is returned to keep the input box
                ' default non-empty.
                If ReturnStr.Length = 0 Then ReturnStr = " "
                Return ReturnStr
            End If
            ' Any other type, such as an unset slot, matches no case and returns the initial
            ' space.
            Select Case TypeName(var)
                Case "String"
                    ReturnStr = Trim(var)
                Case "Byte()"
                    For i = 0 To UBound(var)
                        tempStr = tempStr & CStr(var(i)) & " "
                    Next i
                    ReturnStr = Trim(tempStr)
            End Select
        Catch ex As Exception
            ' Errors are reported, and a space is returned so the caller can still open the input
            ' box.
            HandleError(ex, "", "", "")
            ReturnStr = " "
        End Try
        Return ReturnStr
    End Function

End Module
End Namespace
