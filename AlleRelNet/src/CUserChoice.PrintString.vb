' Builds one fixed-column text line for a logged contact, the contact's printable form. A fixed
' header of date, time, frequency, mode and the station's own callsign comes first. After it come
' the fields named in the user-defined layout string UserDefContest.CGenericPrintString, in that
' string's order. That string holds comma-separated field-name and width pairs. Most fields read
' from the contact object, the sent-exchange fields read from api.ContestSentExch, and the header
' uses Station.MyCall.
Imports AlleRel
Imports AlleRelCommon
Imports System.Math
Imports System.Net.Sockets
Imports Contester40
Imports CYRETECLib
Imports System.Data.SQLite


Namespace AlleRel.Net
Partial Friend Class CUserChoice
    Inherits IContest


    ''' <summary>
    ''' c is typed Object, so every member such as Timestamp, CallSign or IsMultiplier1 is resolved
    ''' late, at run time, on whatever contact object is passed in. The result is built only by
    ''' appending to temp, so the field order in the layout string is the column order of the line.
    ''' </summary>
    Friend Overrides Function GenericPrintString(ByRef c As Object) As String

        Dim temp$ = ""
        ' The date is written as yyyyMMdd and the time as HHmm, both from the same Timestamp, with
        ' one space between them.
        temp$ = temp$ & Format(c.Timestamp, "yyyyMMdd")
        temp$ = temp$ & " " & Format(c.Timestamp, "HHmm")
        ' The frequency is right-aligned in 14 characters with one decimal. For example, 14025.5
        ' formats as "14025.5", which is 7 characters, so 7 spaces go before it.
        temp$ = temp$ & Space(14 - Len(Format(c.Freq, "0.0"))) & Format(c.Freq, "0.0")
        ' Appending four spaces and then cutting to four characters always gives exactly four:
        ' "CW" becomes "CW  " and "PSK31" becomes "PSK3".
        temp$ = temp$ & " " & Left$(c.Mode & Space(4), 4)
        ' The own callsign is left-aligned and padded with trailing spaces to 12 characters.
        temp$ = temp$ & " " & Station.MyCall & Space(12 - Len(Station.MyCall))

        Dim tmpArray() As String

        ' An empty layout splits into a single empty element with UBound 0, so the test below
        ' skips it and only the header is returned.
        tmpArray = Split(UserDefContest.CGenericPrintString, ",")

        ' A list with only one pair has UBound 1, which is enough to print its field.
        If UserDefContest.CGenericPrintString <> "" And UBound(tmpArray) >= 1 Then

            ' x moves one index at a time rather than two. A pair is recognised wherever a
            ' non-numeric token is followed by a numeric one. In "CallSign,10,RCV,5", x=0 and x=2
            ' match, while x=1 ("10","RCV") does not.
            For x As Int16 = 0 To UBound(tmpArray) - 1

                If Not IsNumeric(tmpArray(x)) And IsNumeric(tmpArray(x + 1)) Then

                    ' The name is trimmed, so "CallSign, 10, RCV, 5" also works. A name matching
                    ' no Case appends nothing.
                    Select Case Trim(tmpArray(x))

                        ' SNT, RCV and Points are right-aligned in the given width. When the value
                        ' fills or exceeds the width, a single space separates it instead.
                        Case "SNT"
                            If CShort(tmpArray(x + 1)) - Len(Left(c.SNT, 3)) > 0 Then
                                temp = temp & Space(CShort(tmpArray(x + 1)) - Len(Left(c.SNT, 3))) & Left(c.SNT, 3)
                            Else
                                temp = temp & Space(1) & Left(c.SNT, 3)
                            End If
                        ' Left-aligned fields start with a fixed lead of one or two spaces, print
                        ' the value, then pad with trailing spaces. A CallSign "DL1ABC" with width
                        ' 10 gives "  DL1ABC    ".
                        Case "CallSign"

                            If CShort(tmpArray(x + 1)) - Len(c.CallSign) > 0 Then
                                temp = temp & "  " & c.CallSign & Space(CShort(tmpArray(x + 1)) - Len(c.CallSign))
                            Else
                                temp = temp & "  " & c.CallSign & Space(1)
                            End If

                        Case "RCV"
                            If CShort(tmpArray(x + 1)) - Len(Left(c.RCV, 3)) > 0 Then
                                temp = temp & Space(CShort(tmpArray(x + 1)) - Len(Left(c.RCV, 3))) & Left(c.RCV, 3)
                            Else
                                temp = temp & Space(1) & Left(c.RCV, 3)
                            End If

                        ' The width is ignored for both serial numbers. Each is zero-padded to at
                        ' least three digits, so 7 prints as "  007".
                        Case "RcvNr"
                            temp = temp & "  " & Format(c.NR, "000")

                        Case "SentNr"
                            temp = temp & "  " & Format(c.SentNR, "000")

                        Case "SentExch"

                            ' The whole trimmed sent exchange is printed, but the trailing padding
                            ' is measured on at most its first six characters.
                            If CShort(tmpArray(x + 1)) - Len(Left$(Trim$(api.ContestSentExch), 6)) > 0 Then
                                temp = temp & " " & Trim$(api.ContestSentExch) & Space(CShort(tmpArray(x + 1)) - Len(Left$(Trim$(api.ContestSentExch), 6)))
                            Else
                                temp = temp & " " & Trim$(api.ContestSentExch) & Space(1)
                            End If

                        Case "SentExchPart1"

                            ' The three SentExchPart cases differ only in the index passed to
                            ' TokenNumber (0, 1 or 2). Each pads its token the same way as
                            ' SentExch.
                            If CShort(tmpArray(x + 1)) - Len(Left$(Trim$(TokenNumber(api.ContestSentExch, 0)), 6)) > 0 Then
                                temp = temp & " " & Trim$(TokenNumber(api.ContestSentExch, 0)) & Space(CShort(tmpArray(x + 1)) - Len(Left$(Trim$(TokenNumber(api.ContestSentExch, 0)), 6)))
                            Else
                                temp = temp & " " & Trim$(TokenNumber(api.ContestSentExch, 0)) & Space(1)
                            End If

                        Case "SentExchPart2"

                            If CShort(tmpArray(x + 1)) - Len(Left$(Trim$(TokenNumber(api.ContestSentExch, 1)), 6)) > 0 Then
                                temp = temp & " " & Trim$(TokenNumber(api.ContestSentExch, 1)) & Space(CShort(tmpArray(x + 1)) - Len(Left$(Trim$(TokenNumber(api.ContestSentExch, 1)), 6)))
                            Else
                                temp = temp & " " & Trim$(TokenNumber(api.ContestSentExch, 1)) & Space(1)
                            End If

                        Case "SentExchPart3"

                            If CShort(tmpArray(x + 1)) - Len(Left$(Trim$(TokenNumber(api.ContestSentExch, 2)), 6)) > 0 Then
                                temp = temp & " " & Trim$(TokenNumber(api.ContestSentExch, 2)) & Space(CShort(tmpArray(x + 1)) - Len(Left$(Trim$(TokenNumber(api.ContestSentExch, 2)), 6)))
                            Else
                                temp = temp & " " & Trim$(TokenNumber(api.ContestSentExch, 2)) & Space(1)
                            End If

                        ' GridSquare, Exchange1 and Name measure padding on at most six
                        ' characters. Comment and Misc measure on 19, and Sect on 10.
                        Case "GridSquare"
                            If CShort(tmpArray(x + 1)) - Len(Left(c.GridSquare, 6)) > 0 Then
                                temp = temp & "  " & c.GridSquare & Space(CShort(tmpArray(x + 1)) - Len(Left(c.GridSquare, 6)))
                            Else
                                temp = temp & "  " & c.GridSquare & Space(1)
                            End If

                        Case "Exchange1"
                            If CShort(tmpArray(x + 1)) - Len(Left(c.Exchange1, 6)) > 0 Then
                                temp = temp & " " & c.Exchange1 & Space(CShort(tmpArray(x + 1)) - Len(Left(c.Exchange1, 6)))
                            Else
                                temp = temp & " " & c.Exchange1 & Space(1)
                            End If


                        Case "Comment"
                            If CShort(tmpArray(x + 1)) - Len(Left(c.Comment, 19)) > 0 Then
                                temp = temp & " " & c.Comment & Space(CShort(tmpArray(x + 1)) - Len(Left(c.Comment, 19)))
                            Else
                                temp = temp & " " & c.Comment & Space(1)
                            End If


                        Case "Misc"
                            If CShort(tmpArray(x + 1)) - Len(Left(c.MiscText, 19)) > 0 Then
                                temp = temp & " " & c.MiscText & Space(CShort(tmpArray(x + 1)) - Len(Left(c.MiscText, 19)))
                            Else
                                temp = temp & " " & c.MiscText & Space(1)
                            End If


                        Case "Name"
                            If CShort(tmpArray(x + 1)) - Len(Left(c.name, 6)) > 0 Then
                                temp = temp & " " & c.name & Space(CShort(tmpArray(x + 1)) - Len(Left(c.name, 6)))
                            Else
                                temp = temp & " " & c.name & Space(1)
                            End If

                        ' A Points value of 12 with width 5 gives "   12". c.Points is converted
                        ' by string concatenation.
                        Case "Points"
                            If CShort(tmpArray(x + 1)) - Len(CStr(c.Points)) > 0 Then
                                temp = temp & Space(CShort(tmpArray(x + 1)) - Len(CStr(c.Points))) & c.Points
                            Else
                                temp = temp & Space(1) & c.Points
                            End If

                        Case "Multiplier1"
                            ' A positive IsMultiplier flag prints "Yes" right-aligned. With width
                            ' 6 that is "   Yes", and with width 3 or less it is " Yes".
                            If c.IsMultiplier1 > 0 Then
                                If CShort(tmpArray(x + 1)) > 3 Then
                                    temp$ = temp$ & Space(CShort(tmpArray(x + 1)) - 3) & "Yes"
                                Else
                                    temp$ = temp$ & Space(1) & "Yes"
                                End If
                            Else
                                ' A contact that is not a multiplier gets a blank run of the full
                                ' width, so the later columns stay in line with rows that print
                                ' "Yes".
                                temp$ = temp$ & Space(CShort(tmpArray(x + 1)))
                            End If

                        Case "Multiplier2"
                            If c.IsMultiplier2 > 0 Then
                                If CShort(tmpArray(x + 1)) > 3 Then
                                    temp$ = temp$ & Space(CShort(tmpArray(x + 1)) - 3) & "Yes"
                                Else
                                    temp$ = temp$ & Space(1) & "Yes"
                                End If
                            Else
                                temp$ = temp$ & Space(CShort(tmpArray(x + 1)))
                            End If

                        Case "Multiplier3"
                            If c.IsMultiplier3 > 0 Then
                                If CShort(tmpArray(x + 1)) > 3 Then
                                    temp$ = temp$ & Space(CShort(tmpArray(x + 1)) - 3) & "Yes"
                                Else
                                    temp$ = temp$ & Space(1) & "Yes"
                                End If
                            Else
                                temp$ = temp$ & Space(CShort(tmpArray(x + 1)))
                            End If


                        ' Sect is printed in full with a one-space lead and padded to the width,
                        ' counting at most its first ten characters.
                        Case "Sect"
                            If CShort(tmpArray(x + 1)) - Len(Left(c.Sect, 10)) > 0 Then
                                temp = temp & " " & c.Sect & Space(CShort(tmpArray(x + 1)) - Len(Left(c.Sect, 10)))
                            Else
                                temp = temp & " " & c.Sect & Space(1)
                            End If

                    End Select


                End If


            Next

        End If

        ' The line is returned without a line terminator.
        Return temp


    End Function

End Class
End Namespace
