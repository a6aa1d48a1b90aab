' Builds one Cabrillo log line for this contact in three layouts. Each function fills a
' fixed-field structure from the contact's fields and the current station and contest, then passes
' it to a converter that returns the text. The first two functions get the used length back
' through a ByRef argument and cut the text to it. CabrilloString99 keeps a 32-character prefix
' and appends text from the contest object. On an exception each function shows a message, passes
' the error to SharedCode.HandleError and returns an empty string.
Namespace AlleRel.Net
Partial Public Class Contact

    ''' <summary>
    ''' fmt picks the exchange tokens: for 3 the second and third space-separated tokens, otherwise
    ''' the first and second.
    ''' </summary>
    Function CabrilloString2(ByRef fmt As Short, Optional ByRef CheckForNonIntfcRadio As Boolean = False) As String
        Dim CabrilloStruct As AlleRelCommon.CabrilloAlternate = New AlleRelCommon.CabrilloAlternate
        Dim CabrilloLength As Integer
        Dim results As String = ""
        Dim ret As String = ""
        Dim chunk() As String
        Try
            ' Only an IsClaimedQso of 1 gives a plain "QSO:" line; any other value writes
            ' "X-QSO:".
            If Me.IsClaimedQso = 1 Then
                CabrilloStruct.QSO = "QSO:"
            Else
                CabrilloStruct.QSO = "X-QSO:"
            End If
            ' When the caller asks for it and the radio is not interfaced, the band bottom from
            ' AbsBandBottom replaces the logged frequency. Either value is zero-padded to five
            ' digits, so 3525 becomes "03525".
            If Me.RadioInterfaced = 0 And CheckForNonIntfcRadio = True Then
                CabrilloStruct.Freq = Format(AlleRelCommon.AbsBandBottom(Me.Freq), "00000")
            Else
                CabrilloStruct.Freq = Format(Me.Freq, "00000")
            End If
            ' CW-R folds into CW, the voice modes into PH, and RTTY and PSK variants into RY; any
            ' other mode passes through unchanged.
            Select Case Me.Mode
                Case "CW", "CW-R"
                    CabrilloStruct.Mode = "CW"
                Case "USB", "LSB", "AM"
                    CabrilloStruct.Mode = "PH"
                Case "RTTY", "RTTY-R", "PSK31", "PSK63", "PSK125"
                    CabrilloStruct.Mode = "RY"
                Case Else
                    CabrilloStruct.Mode = Me.Mode
            End Select
            CabrilloStruct.aDate = Format(Me.Timestamp, "yyyy-MM-dd")
            CabrilloStruct.Time = Format(Me.Timestamp, "HHmm")
            CabrilloStruct.sentCall = AlleRelCommon.Station.MyCall
            CabrilloStruct.RcvdCall = Me.CallSign
            If AlleRelCommon.Station.CurrentContestInstance.IsMultiOneOrTwo() = True Then
                ' Run1Run2 is shifted down by one, so 1 writes "0" and 2 writes "1".
                CabrilloStruct.stationnr = CStr(Me.Run1Run2 - 1)
            Else
                CabrilloStruct.stationnr = " "
            End If
            ' Right-justifies into four columns: NR 12 gives "  12", and longer values keep only
            ' their last four characters.
            CabrilloStruct.RcvdNr = Right$(Space(4) & Me.NR, 4)
            CabrilloStruct.SentNR = Right$(Space(4) & Me.SentNR, 4)
            ' Split uses single spaces, so "599 05" gives {"599","05"}. With fmt 3 fewer than
            ' three tokens leaves SentExch1 unset, which triggers the sent-exchange error below.
            chunk = Split(Trim(AlleRelCommon.Station.CurrentContest.SentExch(Me)), " ")
            ' Four blanks stand in when the second exchange token is absent.
            CabrilloStruct.SentExch2 = "    "
            If fmt = 3 Then
                If UBound(chunk, 1) > 1 Then CabrilloStruct.SentExch2 = chunk(2)
            Else
                If UBound(chunk, 1) > 0 Then CabrilloStruct.SentExch2 = chunk(1)
            End If
            If fmt = 3 Then
                If UBound(chunk, 1) > 1 Then CabrilloStruct.SentExch1 = Left$(chunk(1), 10)
            Else
                If Len(chunk(0)) > 0 Then CabrilloStruct.SentExch1 = Left$(chunk(0), 10)
            End If
            chunk = Split(Trim(AlleRelCommon.Station.CurrentContest.RcvdExch(Me)), " ")
            CabrilloStruct.RcvdExch2 = "    "
            If fmt = 3 Then
                If UBound(chunk, 1) > 1 Then CabrilloStruct.RcvdExch2 = chunk(2)
            Else
                If UBound(chunk, 1) > 0 Then CabrilloStruct.RcvdExch2 = chunk(1)
            End If
            If fmt = 3 Then
                If UBound(chunk, 1) > 1 Then CabrilloStruct.RcvdExch1 = Left$(chunk(1), 10)
            Else
                If UBound(chunk, 1) >= 0 Then CabrilloStruct.RcvdExch1 = Left$(chunk(0), 10)
            End If

            ' An empty received exchange only warns; the line is still produced.
            If Len(CabrilloStruct.RcvdExch1) = 0 Then
                MsgBox("Bad exchange for: " & Me.CallSign & " @ " & Me.Timestamp, MsgBoxStyle.Critical, "QSO Error")
            End If
            ' A missing sent exchange stops the conversion and returns the marker text instead of
            ' a line.
            If CabrilloStruct.SentExch1 Is Nothing Then
                MsgBox("Sent Exchange is set incorrectly for this contest" & vbCrLf &
                       "Correct this in 'File->Open Log in Database'", MsgBoxStyle.Critical, "Sent Exchange Error")
                Return "Bad Sent Exchange"
            End If
            results = ConvertCabrilloStructAlternateToString(CabrilloStruct, CabrilloLength)
            ' The converter reports the meaningful length, and Mid drops everything after it.
            ret = Mid(results, 1, CabrilloLength)
        Catch ex As Exception
            ' results is still empty if the failure happened before conversion.
            MsgBox("Malformed element in " & results, MsgBoxStyle.Exclamation, "Bad data")
            SharedCode.HandleError(ex)
        End Try
        Return ret
    End Function
    Function CabrilloString4(ByRef fmt As Short, Optional ByRef CheckForNonIntfcRadio As Boolean = False) As String
        Dim CabrilloStruct As AlleRelCommon.CabrilloQSOSS = New AlleRelCommon.CabrilloQSOSS
        Dim CabrilloLength As Integer
        Dim results As String = ""
        Dim ret As String = ""
        Try


            ' Fills the SS fields shared by every format before the exchange text is chosen below.
            SetStdSSCabrilloFields(CabrilloStruct, CheckForNonIntfcRadio)

            Select Case (True)
                Case (fmt = 5)
                    ' Section and serial are joined without a space: Sect "OH" with NR 7 gives
                    ' "OH007".
                    CabrilloStruct.SentExch = AlleRelCommon.Station.CurrentContestInstance.SentExchange & Format(Me.SentNR, "000")
                    CabrilloStruct.RcvdExch = Me.Sect & Format(Me.NR, "000")
                Case (fmt = 6)
                    CabrilloStruct.SentExch = AlleRelCommon.Station.CurrentContestInstance.SentExchange & " "
                    ' The name is right-justified in twelve columns, so "Bob" gets nine leading
                    ' blanks. The two-digit check and the section follow, padded with three
                    ' blanks.
                    CabrilloStruct.RcvdExch = Space(12 - Len(Me.Name)) & Me.Name & " " & Format(Me.CK, "00") & " " & Me.Sect & "   "
                Case Else
                    ' Serials get four digits. Runs of two or more spaces in the sent exchange
                    ' collapse to one, and the section is padded or cut to three characters.
                    CabrilloStruct.SentExch = Format(Me.SentNR, "0000") & " " & System.Text.RegularExpressions.Regex.Replace(AlleRelCommon.Station.CurrentContestInstance.SentExchange, " {2,}", " ").Trim()
                    CabrilloStruct.RcvdExch = Format(Me.NR, "0000") & " " & Me.Prec & " " & Format(Me.CK, "00") & " " & Mid(Me.Sect & "   ", 1, 3)
            End Select

            results = ConvertCabrilloStructSSToString(CabrilloStruct, CabrilloLength)
            ret = Mid(results, 1, CabrilloLength)
        Catch ex As Exception
            MsgBox("Malformed element in " & results, MsgBoxStyle.Exclamation, "Bad data")
            SharedCode.HandleError(ex)
        End Try
        Return ret
    End Function

    Function CabrilloString99(Optional ByRef CheckForNonIntfcRadio As Boolean = False) As String
        Dim CabrilloStruct As AlleRelCommon.CabrilloQSOStd = New AlleRelCommon.CabrilloQSOStd
        Dim CabrilloLength As Integer
        Dim results As String = ""
        Dim fmt As Short
        Try
            SetStdCabrilloFields(CabrilloStruct, CheckForNonIntfcRadio)
            fmt = 99
            results = ConvertCabrilloStructStdToString(fmt, CabrilloStruct, CabrilloLength)
            ' For a QTC entry, the first three characters of the 32-character prefix are replaced
            ' by "QTC".
            If Right(Me.Exchange1, 3) = "QTC" Then
                Return "QTC" & Right(Left(results, 32), 29) & AlleRelCommon.Station.CurrentContest.contestobj.CabrilloString(Me)
            Else
                Return Left(results, 32) & AlleRelCommon.Station.CurrentContest.contestobj.CabrilloString(Me)
            End If

        Catch ex As Exception
            MsgBox("Malformed element in " & results, MsgBoxStyle.Exclamation, "Bad data")
            SharedCode.HandleError(ex)
        End Try
        ' Reached only after an exception has been handled.
        Return ""
    End Function

End Class
End Namespace
