' Expands caption placeholders, waits for a set time, and parses brace-delimited macro commands
' that control radios and their switching. Each parser takes the macro text ByRef with the 1-based
' position of a command, reads the argument between the command prefix and the next "}", and cuts
' the whole command out of that text. The argument then goes to the CAT, OTRSP or delay handling,
' so later searches of the same text only see what is left. A missing "}" empties the text and
' shows a message, so nothing more from that macro runs. FreqString formats a radio frequency as
' text for commands.
Imports System.Reflection
Imports AlleRel.Net.AlleRelCommon

Namespace AlleRel.Net

    Partial Module AlleRelCommon

        '************************************************************************************************************
        '*   Shared procedures and functions                                                                        *
        '************************************************************************************************************

#Region "Declarations"

#End Region

#Region "Not Yet Classified"

        '****************************************************************************************
        '*   Replace macro commands in the input string with actual content                     *
        '*                                                                                      *
        '*   Calls:                                                                             *
        '*       StringSubstitutions                                                            *
        '****************************************************************************************

        Function CaptionSubstitution(ByVal aStr As String) As Object

            ' Setting the default first means empty input, or an exception caught below, gives an
            ' empty string.
            CaptionSubstitution = ""

            Try

                If Len(aStr) = 0 Then Exit Function
                ' The test and the Replace both use CompareMethod.Text, so "{mycall}" matches as
                ' well as "{MYCALL}".
                If InStr(1, aStr, "{MYCALL}", CompareMethod.Text) > 0 Then
                    aStr = Replace(aStr, "{MYCALL}", Station.MyCall, , , CompareMethod.Text)
                End If
                If InStr(1, aStr, "{GRID}", CompareMethod.Text) > 0 Then
                    aStr = Replace(aStr, "{GRID}", Station.GridSquare, , , CompareMethod.Text)
                End If
                If InStr(1, aStr, "{EXCH}", CompareMethod.Text) > 0 Then
                    ' StringSubstitutions gets only the bare "{EXCH}" token, so just the expansion
                    ' of that one token is inserted. The InStr test above skips this call when the
                    ' token is absent.
                    aStr = Replace(aStr, "{EXCH}", StringSubstitutions("{EXCH}", "", "", "", "", "", "", "", "", "", "", "", "", False, -1, 0), , , CompareMethod.Text)
                End If
                ' {ROVERQTH} and {COUNTYLINE} are never both filled. With no county or grid line,
                ' the rover QTH appears only in rover mode and {COUNTYLINE} is removed. Otherwise
                ' the rover QTH is removed and the county line is shown with commas turned to
                ' slashes, so "A,B" becomes "A/B".
                If Len(CountyGridLineStr) = 0 Then

                    If Station.CurrentContestInstance.IsRoverMode Then
                        aStr = Replace(aStr, "{ROVERQTH}", Station.RoverQTH, , , CompareMethod.Text)
                    Else
                        aStr = Replace(aStr, "{ROVERQTH}", "", , , CompareMethod.Text)
                    End If
                    aStr = Replace(aStr, "{COUNTYLINE}", "", , , CompareMethod.Text)
                Else
                    aStr = Replace(aStr, "{ROVERQTH}", "", , , CompareMethod.Text)
                    aStr = Replace(aStr, "{COUNTYLINE}", ReplaceAll(CountyGridLineStr, ",", "/"), , , CompareMethod.Text)
                End If
                Return aStr
            Catch ex As Exception
                HandleError(ex, "", "", "")
            End Try

        End Function

        '************************************************************************************************************
        '*   Do nothing for the specified time                                                                      *
        '************************************************************************************************************

        Sub KillTime(ByVal LengthMs As Integer)

            Dim llTime As Long

            Try

                llTime = TimeGetTime
                ' A LengthMs of zero or less returns at once. The "> -1" test ends the wait if the
                ' difference goes negative, so a counter that restarts below llTime cannot hold
                ' the loop. Each pass sleeps 5 ms, so the wait can run over by about one pass.
                Do While ((TimeGetTime() - llTime) < LengthMs) And ((TimeGetTime() - llTime) > -1)
                    CW.sSleep(5)
                    ' DoEvents keeps the forms responsive during the wait, so other event handlers
                    ' can run before KillTime returns. A thread without a message loop (the update
                    ' check's task) has no forms to keep responsive and only sleeps.
                    If Application.MessageLoop Then Application.DoEvents()
                Loop
            Catch ex As Exception
                HandleError(ex, "", "", "")
            End Try

        End Sub

        ''' <summary>
        ''' Removes CAT macro commands by radio number. Only the first occurrence of each of the
        ''' four prefixes is examined, and each is removed only when the active radio has the number
        ''' its test names.
        ''' </summary>
        Private Sub RemoveInvalidCatCmds(ByRef str As String)

            Dim start As Integer
            Dim lastchar As Integer

            Try


                start = InStr(1, str, "{CATA2", CompareMethod.Text)
                If start > 0 And Station.ActiveRadio.RadioNr = 1 Then
                    ' InStr returns 0 when no "}" follows, so the "< start" test catches a missing
                    ' terminator. The string is then emptied so none of the macro is sent.
                    lastchar = InStr(start, str, "}")
                    If lastchar < start Then
                        str = ""
                        MsgBox("Error: CATA2 macro command end terminator not found.")
                        Exit Sub
                    Else
                        ' Keeps the text before "{" and after "}". For "ab{CATA2 x}cd", start is 3
                        ' and lastchar is 11, so "ab" & Right(str, 13 - 11) gives "abcd".
                        str = Left(str, start - 1) & Right(str, Len(str) - lastchar)
                    End If
                End If


                start = InStr(1, str, "{CATA1", CompareMethod.Text)
                If start > 0 And Station.ActiveRadio.RadioNr = 2 Then
                    lastchar = InStr(start, str, "}")
                    If lastchar < start Then
                        str = ""
                        MsgBox("Error: CATA1 macro command end terminator not found.")
                        Exit Sub
                    Else
                        str = Left(str, start - 1) & Right(str, Len(str) - lastchar)
                    End If
                End If


                start = InStr(1, str, "{CATI1", CompareMethod.Text)
                If start > 0 And Station.ActiveRadio.RadioNr = 1 Then
                    lastchar = InStr(start, str, "}")
                    If lastchar < start Then
                        str = ""
                        MsgBox("Error: CATI1 macro command end terminator not found.")
                        Exit Sub
                    Else
                        str = Left(str, start - 1) & Right(str, Len(str) - lastchar)
                    End If
                End If


                start = InStr(1, str, "{CATI2", CompareMethod.Text)
                If start > 0 And Station.ActiveRadio.RadioNr = 2 Then
                    lastchar = InStr(start, str, "}")
                    If lastchar < start Then
                        str = ""
                        MsgBox("Error: CATI2 macro command end terminator not found.")
                        Exit Sub
                    Else
                        str = Left(str, start - 1) & Right(str, Len(str) - lastchar)
                    End If
                End If


            Catch ex As Exception
                HandleError(ex, "", "", "")
            End Try

        End Sub

        ''' <summary>
        ''' length is the length of the command prefix, so the hex argument runs from start+length
        ''' up to just before the "}". Unlike CatAsc, the argument is not trimmed.
        ''' </summary>
        Private Sub CatHex(ByRef str As String, ByVal start As Integer, ByVal radionum As Integer, ByVal length As Integer)

            Dim Lastchar As Integer
            Dim CatString As String

            Try

                Lastchar = InStr(start + length, str, "}")
                If Lastchar < start Then
                    str = ""
                    MsgBox("Error: CatHex macro command end terminator missing.")
                Else
                    ' With start 1, length 5 and "}" at position 10, Mid takes the 4 characters at
                    ' positions 6 to 9.
                    CatString = Mid(str, start + length, Lastchar - (start + length))
                    str = Left(str, start - 1) & Right(str, Len(str) - Lastchar)
                    ' Without SO2R, every command goes to radio 1, whatever number was passed.
                    If Not IsSO2R Then radionum = 1
                    CatHexCmdHandler(CatString, radionum)

                    ' When the remaining text names no .WAV file, the active entry window's repeat
                    ' timer is turned on again if Val of its Tag is 0 or more. A Tag that is empty
                    ' or not numeric gives 0, so the timer is enabled.
                    If InStr(1, str, ".WAV", CompareMethod.Text) = 0 Then
                        Station.EntryWindowFor(Station.ActiveRadio.RadioNr).RepeatTimer.Enabled = Val(Station.EntryWindowFor(Station.ActiveRadio.RadioNr).RepeatTimer.Tag) >= 0
                    End If

                    Exit Sub
                End If

            Catch ex As Exception
                HandleError(ex, "", "", "")
            End Try

        End Sub


        Private Sub CatAsc(ByRef str As String, ByVal start As Integer, ByVal radionum As Integer, ByVal length As Integer)

            Dim Lastchar As Integer
            Dim CatString As String

            Try


                Lastchar = InStr(start + length, str, "}")
                If Lastchar < start Then
                    str = ""
                    MsgBox("Error: CatAsc macro command end terminator missing.")
                Else
                    ' LTrim drops only the spaces after the prefix; trailing spaces stay in the
                    ' ASCII command.
                    CatString = LTrim(Mid(str, start + length, Lastchar - (start + length)))
                    str = Left(str, start - 1) & Right(str, Len(str) - Lastchar)
                    If Not IsSO2R Then radionum = 1
                    CatAscCmdHandler(CatString, radionum)

                    If InStr(1, str, ".WAV", CompareMethod.Text) = 0 Then
                        Station.EntryWindowFor(Station.ActiveRadio.RadioNr).RepeatTimer.Enabled = Val(Station.EntryWindowFor(Station.ActiveRadio.RadioNr).RepeatTimer.Tag) >= 0
                    End If

                    Exit Sub
                End If

            Catch ex As Exception
                HandleError(ex, "", "", "")
            End Try

        End Sub

        ''' <summary>
        ''' Uses zero-based .NET string methods, while startIndex is 1-based like InStr, which is
        ''' why startIndex - 1 is used throughout. For "xx{SO2RDELAY 50}yy" with startIndex 3, the
        ''' prefix is 11 characters and "}" is at index 15. That gives paramStartIndex 13 and
        ''' paramValue "50", and Remove(2, 14) leaves "xxyy".
        ''' </summary>
        Private Sub ProcessCommand(ByRef inputString As String, ByVal startIndex As Integer, ByRef paramValue As String, ByVal commandName As String)

            Dim commandPrefix As String
            Dim endIndex As Integer
            Dim paramStartIndex As Integer
            Dim paramLength As Integer

            Try

                ' This exception is caught by the Catch below and passed to HandleError, so
                ' inputString and paramValue stay unchanged.
                If startIndex < 1 OrElse startIndex > inputString.Length Then
                    Throw New ArgumentOutOfRangeException("Invalid start position")
                End If

                ' Determine the command prefix, e.g., "{SO2RDELAY "
                commandPrefix = "{" & commandName & " "

                ' Find the end of the command
                endIndex = inputString.IndexOf("}"c, startIndex - 1)
                If endIndex = -1 Then
                    inputString = String.Empty
                    MessageBox.Show($"Error: {commandName} command end terminator missing.", "Macro Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If

                ' Extract the length parameter
                paramStartIndex = startIndex - 1 + commandPrefix.Length
                ' If a "}" comes before the end of the prefix, this length is negative, and
                ' Substring throws into HandleError.
                paramLength = endIndex - paramStartIndex
                paramValue = inputString.Substring(paramStartIndex, paramLength).Trim()

                ' Remove the entire command from the input string
                inputString = inputString.Remove(startIndex - 1, (endIndex - (startIndex - 1)) + 1)

            Catch ex As Exception
                HandleError(ex, "", "", "")
            End Try

        End Sub

        ''' <summary>
        ''' The argument starts at the fixed offset start+9. A numeric argument replaces DelayLen;
        ''' otherwise the caller's value is kept. Either way the result is clamped to 0–200, so 500
        ''' becomes 200 and -5 becomes 0.
        ''' </summary>
        Private Sub CatDelay(ByRef str As String, ByVal start As Integer, ByRef DelayLen As Integer)

            Dim Lastchar As Integer

            Try

                Lastchar = InStr(start + 9, str, "}")
                If Lastchar < start Then
                    str = ""
                    MsgBox("Error: CatDelay macro command end terminator missing.")
                Else
                    If IsNumeric(Mid(str, start + 9, Lastchar - (start + 9))) Then DelayLen = CInt((Mid(str, start + 9, Lastchar - (start + 9))))
                    If DelayLen > 200 Then DelayLen = 200 'limit to 200 mSec
                    If DelayLen < 0 Then DelayLen = 0
                    str = Left(str, start - 1) & Right(str, Len(str) - Lastchar)
                    Exit Sub
                End If

            Catch ex As Exception
                HandleError(ex, "", "", "")
            End Try

        End Sub

        '****************************************************************************************
        '*   Send OTRSP commands                                                                *
        '****************************************************************************************

        Sub Otrsp(ByRef str As String, ByVal start As Integer, ByVal radionum As Integer, ByVal length As Integer, Optional ByVal otherflag As Boolean = False)

            Dim Lastchar As Integer
            Dim OTRSPstr As String
            Dim radio As Integer = 1

            Try

                ' The OTRSP argument starts one character later than the CAT parsers' argument
                ' (start+length+1) and is trimmed.
                Lastchar = InStr(start + length, str, "}")
                If Lastchar < start Then
                    str = ""
                    MsgBox("Error: OTRSP macro command end terminator missing.")
                    Exit Sub
                End If
                OTRSPstr = Mid(str, start + length + 1, Lastchar - (start + length + 1))
                OTRSPstr = Trim(OTRSPstr)
                ' "RX1", "RX2" and "RX" clear dual receive, and "RX1S" and "RX2S" set it.
                ' oldstereovalue records the radio number joined to the flag, so radionum 2 with
                ' "RX2S" gives "2True". Any other string is sent unchanged.
                Select Case OTRSPstr
                    Case "RX1"
                        oldstereovalue = radionum & "False"
                        IsTwoRadioDualReceive = False
                    Case "RX1S"
                        oldstereovalue = radionum & "True"
                        IsTwoRadioDualReceive = True
                    Case "RX2"
                        oldstereovalue = radionum & "False"
                        IsTwoRadioDualReceive = False
                    Case "RX2S"
                        oldstereovalue = radionum & "True"
                        IsTwoRadioDualReceive = True
                    Case "RX"
                        oldstereovalue = radionum & "False"
                        IsTwoRadioDualReceive = False
                        ' A bare "RX" gets a radio number. With otherflag it is the radio that is
                        ' not active: 2 when radio 1 is active, otherwise 1. Without otherflag it
                        ' is the active radio.
                        If otherflag Then
                            If Station.ActiveRadio.RadioNr = 1 Then
                                radio = 2
                            End If
                            OTRSPstr = OTRSPstr & radio
                        Else
                            OTRSPstr = OTRSPstr & Station.ActiveRadio.RadioNr
                        End If
                End Select
                str = Left(str, start - 1) & Right(str, Len(str) - Lastchar)
                If Not IsSO2R Then radionum = 1
                ' As in the CAT handlers, without SO2R the command goes to radio 1.
                CYRETECPorts.SetOtrsp(OTRSPstr, radionum)

            Catch ex As Exception
                HandleError(ex, "", "", "")
            End Try

        End Sub

        ''' <summary>
        ''' Digital radios get two decimals unless Round_to is set. Otherwise there is one decimal,
        ''' which can be cut to the kHz inside the band, rounded to whole kHz, or passed through
        ''' CWDecimal.
        ''' </summary>
        Private Function FreqString(ByVal radio As RadioInterface, ByVal Cut As Boolean, Optional ByVal Round_to As Boolean = False) As String

            Dim Freqstr As String

            'note: use for waterfall marks on Flex and few other radio types
            If Not Round_to AndAlso IsDigitalRadioNr() Then
                Freqstr = Format((radio.Frequency), "#####.00")
                Return Freqstr
            End If

            Freqstr = Format((radio.Frequency), "#####.0")

            If Cut Then 'Yaesu DY commands needs CW freq without decimal digit (freq is rounted by the -12, +32, or 32 Hz)
                ' The offset from the band base decides how many characters to keep. 14025.3 on
                ' band 14 is 25.3 above 14000, so 4 characters give "25.3". 14125.0 keeps 5
                ' characters, "125.0", which then becomes "125".
                If (radio.Frequency - 1000 * Int(radio.Band)) < 100 Then
                    Freqstr = Right(Freqstr, 4)
                Else
                    Freqstr = Right(Freqstr, 5)
                End If
                If Right(Freqstr, 2) = ".0" Then
                    Freqstr = Left(Freqstr, Len(Freqstr) - 2)
                End If
            End If

            If Round_to Then 'Boolean - round to kHz for DUPE-freq setting
                ' Math.Round rounds halves to even by default, so "14025.5" becomes "14026" and
                ' "14024.5" becomes "14024".
                Return Math.Round(CDbl(Freqstr)).ToString
            Else
                ' The CW test uses the mode of Station.FocusRadio, not the radio passed in.
                If IsCWMode(Station.FocusRadio.Mode) Then
                    Return CWDecimal(Freqstr)
                End If
            End If
            Return Freqstr

        End Function

#End Region


    End Module

End Namespace
