' Module-level helpers for contest logging: county-line automation for QSO party rovers, expansion
' of telnet, VARYMSG and PgDelay macro tags, filling spot or contact fields from call history,
' blacklisting spots and jumping between them, and changing the rover QTH. The procedures share
' state through module and Station fields. ChangeCountyLine writes CountyGridLineStr,
' CountyGridLineIncrSerNum and Station.RoverQTH, while ChangeRoverQTHUDP and UpdateGridLatLong
' write RoverQTH and the station grid and coordinates. The macro helpers take the macro text ByRef
' and remove their own tag from it, so callers get the shortened string back. Several routines
' catch exceptions and pass them to HandleError, and others report problems through ShowStatus or
' MsgBox.
Imports AlleRel.Net
Imports NorveNix

Namespace AlleRel.Net
Partial Module AlleRelCommon

#Region "County Line Automation"

    ''' <summary>
    ''' Builds the comma-joined county list that drives county-line logging, from the operator's
    ''' input. It also sets RoverQTH to the first valid county and can opt in to serial-number
    ''' incrementing.
    ''' </summary>
    Public Sub ChangeCountyLine(ByVal IsSerialNrContest As Boolean)

        ' Both automation fields are cleared first, so every early exit below (wrong contest, not
        ' rover, cancel, invalid or single county) leaves the automation disabled.
        CountyGridLineStr = ""
        CountyGridLineIncrSerNum = False

        Dim NewCountyLine As String
        Dim NewCounty() As String
        Dim CountyValidationMessage As String = ""
        Dim CountyValid As Boolean = False
        ' Input is cut to 50 characters, which allows at most 26 entries, so this Byte counter
        ' cannot overflow.
        Dim NrValidCounties As Byte = 0

        If Station.CurrentContest.Name <> "QSOPARTY" Then
            MsgBox("The current contest is not QSOParty", vbInformation + vbOKOnly, "Wrong Contest Selection")
            Exit Sub
        End If

        ' Rover mode must already be on, because the first valid county becomes Station.RoverQTH.
        ' The message shown only changes its wording by Cabrillo version and call sign.
        If Station.CurrentContestInstance.IsRoverMode = False Then
            Select Case Station.CurrentContest.CabrilloVersion
                Case "2.0" ' IN-Person
                    MsgBox("The Station Category is not configured for Rover operation", vbInformation + vbOKOnly, "Program Operation Mode Error")
                Case Else ' Mobile
                    If Station.MyCall = "N0CALL" Then
                        MsgBox("The Station Category is not configured for Mobile, Portable, or Rover operation", vbInformation + vbOKOnly, "Program Operation Mode Error")
                    Else
                        MsgBox("The Station Category is not configured for Mobile, or Rover operation", vbInformation + vbOKOnly, "Program Operation Mode Error")
                    End If
            End Select
            Exit Sub
        End If
        ' The flag is set before the prompt, so it is already set even if the operator cancels.
        IsResetRadios = True
        NewCountyLine = InputBox("Enter the county line abbreviations as a comma separated list." +
                                 ControlChars.Cr + ControlChars.Cr +
                                 "Cancel, no entry, program restart, or a contest change disables the County Line logging automation. " +
                                 ControlChars.Cr,
                                 "County Line Abbreviation Input")


        ' A cancelled InputBox returns an empty string, so cancel and blank input both end here
        ' with the automation off.
        If Len(Trim(NewCountyLine)) = 0 Then
            Exit Sub
        End If

        NewCountyLine = Left(SharedCode.UCase(NewCountyLine), 50)

        Dim Delim As String
        ' A slash anywhere switches the separator, so "ABC/DEF" and "ABC,DEF" split the same way.
        ' Input that mixes both separators is split on slashes only.
        If InStr(NewCountyLine, "/") > 0 Then
            Delim = "/"
        Else
            Delim = ","
        End If
        NewCounty = Split(NewCountyLine, Delim)

        Dim i As Integer
        For i = 0 To UBound(NewCounty)
            NewCounty(i) = Trim(NewCounty(i))
            ' An empty result from the QSOPARTY lookup for the current subtype marks the entry as
            ' unknown. Unknown entries are collected for the warning and are not added to the
            ' list.
            If Len(DBSupport.ValidateInLookup("QSOPARTY", NewCounty(i), Station.CurrentContestInstance.SubType, False)) = 0 Then
                CountyValidationMessage = CountyValidationMessage + "  " + NewCounty(i)
            Else
                NrValidCounties += CByte(1)
                ' Only the first valid county sets RoverQTH. For "AAA,BBB,CCC" with all three
                ' valid, RoverQTH is AAA and the list is "AAA,BBB,CCC".
                If Not CountyValid Then
                    Station.RoverQTH = NewCounty(i)
                    CountyValid = True
                End If
                If Len(CountyGridLineStr) = 0 Then
                    CountyGridLineStr = NewCounty(i)
                Else
                    CountyGridLineStr = CountyGridLineStr + "," + NewCounty(i)
                End If
            End If
        Next

        If Len(CountyValidationMessage) > 0 Then
            MsgBox("The following county abbreviation(s) are not recognized:" & ControlChars.Cr &
                   "  " & CountyValidationMessage & ControlChars.Cr & ControlChars.Cr &
                   "The valid county abbreviations are displayed in the Multiplier Window, 'Other' radio button.",
                   vbInformation + vbOKOnly,
                   "Invalid County Abbreviation")
            ' Any unrecognized entry disables the automation completely. RoverQTH can still have
            ' been changed by a valid entry earlier in the list.
            CountyGridLineStr = ""
        End If

        ' One valid county is treated as plain rover operation. The list is cleared, but the
        ' RoverQTH set in the loop stays.
        If NrValidCounties = 1 Then
            MsgBox("County Line mode is not used for a single county, use Rover mode." + ControlChars.Cr + ControlChars.Cr +
                   "RoverQTH has already been set to the single valid county and Rover mode is enabled." + ControlChars.Cr,
                   vbInformation + vbOKOnly,
                   "Single Valid County Entered")
            CountyGridLineStr = ""
        End If

        ' AndAlso binds looser than And, so the question only appears when the contest uses serial
        ' numbers and more than one county is valid. The default button is No.
        If IsSerialNrContest And NrValidCounties > 1 AndAlso
            MsgBox("Should the county line logging automation increment the " &
                   "'sent' and 'received' serial number during logging? " &
                   "The sent serial numbers are determined by the reservation system." + ControlChars.Cr + ControlChars.Cr,
                   vbYesNo + vbDefaultButton2,
                   "County Line Automation - Increment Serial Numbers") = MsgBoxResult.Yes Then
            CountyGridLineIncrSerNum = True
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Shows the current spotting filter description in a non-modal message form.
    ''' </summary>
    Public Sub ShowSpottingFilterDescription()
        Dim msg As New MsgForm
        msg.MessageText.Text = CStr(SpottingFilter.Description)
        msg.Show()
    End Sub

    ''' <summary>
    ''' Sends the TELNET macro parameter to the telnet window only if that form is open. It then
    ''' removes every "{Telnet parm}" tag from the caller's string, ignoring case, whether or not
    ''' anything was sent.
    ''' </summary>
    Private Sub SendTelnetCommand(ByRef astring As String)
        Dim aa As String
        aa = GetMacroParm(astring, "TELNET")
        Dim telnet As TelnetClient = Nothing
        If SharedLib.TryGetFormIfOpen(telnet) Then telnet.Output(aa, True)
        astring = Replace(astring, "{Telnet " + aa + "}", "", 1, -1, CompareMethod.Text)
    End Sub

    ''' <summary>
    ''' Expected form is "{VARYMSG&amp;first&amp;second&amp;n&amp;}" with n from 0 to 5. Any text
    ''' before or after the tag is kept and rejoined around the chosen message.
    ''' </summary>
    Private Sub SelectMessage(ByRef aStr As String, ByRef Counter As Long)

        ' This routine parses VARYMSG macro commands and chooses or suppresses
        ' one of the two alternative messages based on the current QSO Counter value, current message
        ' and modulo value.
        Dim arrMsg() As String
        Dim PartStr1 As String = ""
        Dim PartStr2 As String = ""

        Try
            ' Text before the tag is split off into PartStr1, so the tag itself starts at position
            ' 1 for the format check below.
            Dim Posn1 As Integer = InStr(1, aStr, "{VARYMSG", CompareMethod.Text)
            If Posn1 > 1 Then
                PartStr1 = Left(aStr, Posn1 - 1)
                aStr = Mid(aStr, Posn1)
            End If
            ' When "&}" is found, everything after its closing brace moves to PartStr2, and aStr
            ' ends exactly at the tag's end.
            Posn1 = InStr(1, aStr, "&}", CompareMethod.Text)
            If Posn1 + 1 < Len(aStr) Then
                PartStr2 = Mid(aStr, Posn1 + 2)
                aStr = Left(aStr, Posn1 + 1)
            End If
            Posn1 = InStr(1, aStr, "{VARYMSG", CompareMethod.Text)
            If Posn1 = 1 And Right(aStr, 2) = "&}" Then

                ' Splitting "{VARYMSG&A&B&2&}" on "&" gives five parts, so UBound must be 4. The
                ' last part is the bare "}".
                arrMsg = Split(aStr, "&")
                If UBound(arrMsg) = 4 Then
                    Posn1 = CInt(Val(arrMsg(3)))
                    If Posn1 >= 0 And Posn1 <= 5 Then
                        ' Counter is incremented before the test and stops at the Int32 maximum
                        ' even though it is a Long. Example with n=2: a counter going 3→4 picks B
                        ' (4 Mod 2 = 0), and 4→5 picks A. With n=0 the first message is always
                        ' used.
                        If Counter < 2147483647 Then Counter += 1
                        If Posn1 = 0 Then
                            aStr = arrMsg(1)
                        ElseIf (Counter Mod Posn1) <> 0 Then
                            aStr = arrMsg(1)
                        Else
                            aStr = arrMsg(2)
                        End If
                        aStr = PartStr1 + aStr + PartStr2
                    Else
                        ' A modulo value outside 0–5 still sends the first message and shows a
                        ' status warning.
                        aStr = PartStr1 + arrMsg(1) + PartStr2
                        ShowStatus("Modulo value must be 0 - 5", False, False, 1, False)
                    End If
                Else
                    ' On a bad field count or bad format the whole tag is dropped and only the
                    ' surrounding text is kept.
                    aStr = PartStr1 + PartStr2
                    ShowStatus("Wrong number of macro fields", False, False, 1, False)
                End If
            Else
                aStr = PartStr1 + PartStr2
                ShowStatus("Improper macro format", False, False, 1, False)
            End If


        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' SpotOrContact is late-bound, so any object with CallSign, GridSquare, Sect, CountryPrefix,
    ''' Name, Exchange1 and MiscText members works here. Fields are filled only when they are empty
    ''' or too short, so existing data is kept.
    ''' </summary>
    Public Sub UpdateFromCallHistory(SpotOrContact As Object)


        Dim LookupContact As New Contact
        ' look up this call in Call History, if available
        If LookupContact.CallHist.Lookup(SpotOrContact.CallSign) Then
            ' A grid with fewer than 4 characters is treated as missing and replaced with the
            ' history locator.
            If Len(SpotOrContact.GridSquare) < 4 Then
                SpotOrContact.GridSquare = LookupContact.CallHist.Locator1
            End If

            ' The section, name, exchange and misc fields are filled only when call-history lookup
            ' is enabled. The grid above is filled regardless.
            If IsCallHistoryLookup Then

                If Len(SpotOrContact.Sect) = 0 Then
                    ' Which history field is used as the section depends on the country prefix,
                    ' the uppercased multiplier window type and, for some prefixes, the contest
                    ' name.
                    Dim MultType As String = SharedCode.UCase(Station.CurrentContest.contestobj.MultWindowType)
                    Select Case SpotOrContact.CountryPrefix
                        Case "K"
                            If InStr(MultType, "SEC") > 0 Then
                                ' For ARRL160, the section comes from Exchange1 first and falls
                                ' back to the history Sect when Exchange1 is empty.
                                If Station.CurrentContest.Name = "ARRL160" Then
                                    SpotOrContact.Sect = LookupContact.CallHist.Exchange1
                                    If SpotOrContact.Sect = "" Then SpotOrContact.Sect = LookupContact.CallHist.Sect
                                Else
                                    SpotOrContact.Sect = LookupContact.CallHist.Sect
                                End If
                            ElseIf InStr(MultType, "48S") > 0 _
                                    Or InStr(MultType, "49S") > 0 _
                                    Or InStr(MultType, "50S") > 0 Then
                                SpotOrContact.Sect = LookupContact.CallHist.State
                            End If
                        Case "VE"
                            If InStr(MultType, "SEC") > 0 Then
                                If Station.CurrentContest.Name = "ARRL160" Then
                                    SpotOrContact.Sect = LookupContact.CallHist.Exchange1
                                    If SpotOrContact.Sect = "" Then SpotOrContact.Sect = LookupContact.CallHist.Sect
                                Else
                                    SpotOrContact.Sect = LookupContact.CallHist.Sect
                                End If
                            ElseIf Microsoft.VisualBasic.Right(MultType, 1) = "P" And IsNumeric(Microsoft.VisualBasic.Right(Station.CurrentContest.contestobj.MultWindowType, 2)) _
                                    Or InStr(MultType, "13P") > 0 _
                                    Or InStr(MultType, "14P") > 0 Then
                                SpotOrContact.Sect = LookupContact.CallHist.State
                            End If
                        Case "UA", "UA9", "UA2"
                            If InStr(MultType, "OBLAST") > 0 Then
                                SpotOrContact.Sect = LookupContact.CallHist.Sect
                            End If
                            If InStr(MultType, "RDAC") > 0 Then
                                SpotOrContact.Sect = LookupContact.CallHist.Exchange1
                            End If
                            If InStr(MultType, "RCC") > 0 Then
                                SpotOrContact.Sect = LookupContact.CallHist.Sect
                            End If
                        Case "XE"
                            If Station.CurrentContest.Name = "ARRL10M" Then
                                SpotOrContact.Sect = LookupContact.CallHist.State
                            End If
                        Case "YO"
                            If Station.CurrentContest.Name = "YOHFDX" Then
                                SpotOrContact.Sect = LookupContact.CallHist.Exchange1 'use exchange1 for call history Callarea to support
                            End If
                        Case "SP"
                            If Station.CurrentContest.Name = "SPDX" Then
                                SpotOrContact.Sect = LookupContact.CallHist.Sect
                            End If
                        Case "EA"
                            If Station.CurrentContest.Name = "KINGEACW" OrElse Station.CurrentContest.Name = "KINGEASSB" Then
                                SpotOrContact.Sect = LookupContact.CallHist.Exchange1
                            End If
                    End Select


                    ' This runs when no prefix-specific rule supplied a section. It covers IARU
                    ' windows, user-defined contests that have a multiplier window type, and three
                    ' named contests.
                    If Len(SpotOrContact.Sect) = 0 Then
                        If InStr(MultType, "IARU") > 0 Then
                            SpotOrContact.Sect = LookupContact.CallHist.Sect
                        ElseIf UserDefContest.CName <> "" And Len(Station.CurrentContest.contestobj.MultWindowType) > 0 Then
                            SpotOrContact.Sect = LookupContact.CallHist.Sect
                        ElseIf Station.CurrentContest.Name = "SCCRTTY" Or Station.CurrentContest.Name = "DARC10M" Or Station.CurrentContest.Name = "EUHFC" Then
                            SpotOrContact.Sect = LookupContact.CallHist.Sect
                        End If
                    End If

                End If

                If Len(SpotOrContact.Name) = 0 Then SpotOrContact.Name = LookupContact.CallHist.Name
                If Len(SpotOrContact.Exchange1) = 0 Then SpotOrContact.Exchange1 = LookupContact.CallHist.Exchange1
                If Len(SpotOrContact.MiscText) = 0 Then SpotOrContact.MiscText = LookupContact.CallHist.MiscText
            End If
            Exit Sub
        End If

        ' #82
        ' If call was not found, but lookup for it was attempted in this IOTA contest
        ' then we did a Resolve if initial lookup in the Master.scp database failed...
        ' in which case we don't want to believe the country prefix of the spot.
        ' So we do the same lookup to maybe correct the prefix
        Dim IsRefLookup As Boolean
        ' Runs only when the call itself was not found. In IOTA the country prefix is looked up as
        ' a key instead, and its Sect overrides the spot's section.
        IsRefLookup = (Station.CurrentContest.Name = "IOTA") _
            And LookupContact.CallHist.Lookup(SpotOrContact.CountryPrefix)
        If IsRefLookup Then
            SpotOrContact.Sect = LookupContact.CallHist.Sect
        End If

    End Sub

    Public Sub SendReplay(ByVal aStr As String, ByVal i As Integer)


    End Sub

    ''' <summary>
    ''' Deletes any existing BADSPOTS row for the call before inserting a new one, so each call has
    ''' a single entry stamped with the operator and the current time.
    ''' </summary>
    Public Sub BlacklistSpot(ps As PacketSpot)
        Try
            AdminDb.LookupTable.DeleteByTypeAndAbbreviation("BADSPOTS", ps.CallSign)

            AdminDb.LookupTable.InsertInto("BADSPOTS", ps.CallSign, CurrentOperator & " " & Now)
            ' The blacklist goes to other stations only when the multi-op manager exists. The
            ' local spot at that exact frequency is then removed, and the call is marked in the
            ' SCP store with a MaxBands-wide blank prefix.
            If Not IsNotObject(MultiOpMgr) Then MultiOpMgr.SendBlacklist(ps.CallSign)
            PacketManager.DeleteExactSpot(ps.CallSign, ps.Freq)
            Station.RaiseStoreCallsignForSCP(ps.CallSign, Space(MaxBands) & ") B ")
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Tunes to the first returned spot for the same call above the current frequency. If none is
    ''' found, it searches again from 0 to wrap around the band. An empty return means success, and
    ''' any other return is a status message.
    ''' </summary>
    Public Function JumpToNextPacketSpot(aCall As String, aRadio As RadioInterface) As String
        Dim method As String = aCall
        ' The +1 Hz start excludes the spot the radio is already on. The same value is used later
        ' to see whether the radio actually moved.
        Dim freq = aRadio.Frequency + 1
        Dim spot = PacketManager.GetAllSpotsForFrequencyRange(freq, 10000000000,
            Function(s As PacketSpot)
                If s Is Nothing Then Return False
                Return s.CallSign = method
            End Function).FirstOrDefault()
        If spot Is Nothing Then
            ' might have wrapped past the top of the band, get the lowest spot on the band then
            spot = PacketManager.GetAllSpotsForFrequencyRange(0, 10000000000,
            Function(s As PacketSpot)
                If s Is Nothing Then Return False
                Return s.CallSign = method
            End Function).FirstOrDefault()
        End If
        If spot Is Nothing Then
            Return method & " spot not found"
        Else
            Dim radioToQsy As RadioInterface = aRadio
            radioToQsy.QsyMainReceiver(spot, True)
            ' If the radio is still within 1 of freq after the QSY, the only match was the current
            ' spot.
            If IsNear(aRadio.Frequency, freq, 1) Then
                Return method & " no other spot found"
            Else
                Return ""
            End If
        End If
    End Function
    ''' <summary>
    ''' start is the position of the tag, and its first eight characters are skipped to reach the
    ''' number. Example: in "AB{PgDelay5}CD" with start 3, the text between 11 and the "}" at 12 is
    ''' "5", so DelayLen becomes 5 and str becomes "ABCD".
    ''' </summary>
    Private Sub PgDelay(ByRef str As String, start As Integer,
                        ByRef DelayLen As Integer)
        Try
            Dim ii As Integer = InStr(start + 8, str, "}")
            ' InStr returns 0 when there is no "}", which is below start. The whole macro string
            ' is then discarded.
            If ii < start Then
                str = ""
                MsgBox("Error: PgDelay macro command end terminator missing.")
                Exit Sub
            End If
            ' Non-numeric text leaves the caller's DelayLen unchanged, but it is still clamped to
            ' the 0–20 range.
            If IsNumeric(Mid(str, start + 8, ii - (start + 8))) Then
                DelayLen = CInt(Mid(str, start + 8, ii - (start + 8)))
            End If
            If DelayLen > 20 Then DelayLen = 20
            If DelayLen < 0 Then DelayLen = 0
            str = Left(str, start - 1) + Right(str, Len(str) - ii)
        Catch ex As Exception
            HandleError(ex, "", "", "")
        End Try
    End Sub

    Public Function IsDigitalEnabled() As Boolean
        Dim ReturnValue As Boolean = False
        ' And binds tighter than Or, so this is true when either interface is loaded with its own
        ' digital mode nonzero.
        If IsLoaded("DigitalInterface1") And DigitalMMTYIo.DigitalMode <> 0 Or IsLoaded("DigitalInterface2") And DigitalMMTYIo.DigitalMode2 <> 0 Then
            ReturnValue = True
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Short-circuit order matters: MultiOpMgr is checked for Nothing before MyStation is called on
    ''' it, and no multi-op work happens during shutdown.
    ''' </summary>
    Public Function IsMultiUserAndMultiOpMgrMyStation() As Boolean
        Return IsMultiUser AndAlso Not CWIFMain.IsShuttingDown AndAlso MultiOpMgr IsNot Nothing AndAlso MultiOpMgr.MyStation() IsNot Nothing
    End Function

    Public Function IsMultiUserAndMultiOpMgr() As Boolean
        Return IsMultiUser AndAlso Not CWIFMain.IsShuttingDown AndAlso MultiOpMgr IsNot Nothing
    End Function

    Public Function IsMultiUserAndNotShuttingDown() As Boolean
        Return IsMultiUser AndAlso Not CWIFMain.IsShuttingDown
    End Function

    ''' <summary>
    ''' Accepts a 4- or 6-character grid for any contest. Otherwise it accepts a lookup-validated
    ''' county for QSOPARTY or a section for WFD. Select Case True takes the first matching case.
    ''' </summary>
    Public Sub ChangeRoverQTHUDP(str As Object)
        Dim IsValid As Boolean = True
        Dim NewQTH As String = CStr(str)
        Dim LookupResult As String = ""

        If Not Station.CurrentContestInstance.IsRoverMode Then
            ShowStatus("Not in Rover Mode", False, False, 1, False)
            Exit Sub
        End If

        Select Case True
            Case IsValidGridCheck(NewQTH, 4)
                UpdateGridLatLong(NewQTH)
            Case IsValidGridCheck(NewQTH, 6)
                UpdateGridLatLong(NewQTH)
            Case Station.CurrentContest.Name = "QSOPARTY"
                ' The lookup result replaces the received text, so the stored QTH is the form
                ' returned by the lookup table and not the raw input.
                LookupResult = DBSupport.ValidateInLookup("QSOPARTY", NewQTH, Station.CurrentContestInstance.SubType, False)
                If LookupResult.Length = 0 Then
                    IsValid = False
                Else
                    NewQTH = LookupResult
                End If
            Case Station.CurrentContest.Name = "WFD"
                LookupResult = DBSupport.ValidateInLookup("SECTION", NewQTH, Station.CurrentContestInstance.SubType, False)
                If LookupResult.Length = 0 Then
                    IsValid = False
                Else
                    NewQTH = LookupResult
                End If
            Case Else
                IsValid = False
        End Select

        If IsValid Then
            Station.RoverQTH = NewQTH
            ShowStatus(String.Format("RoverQTH changed to {0}", NewQTH), False, False, 1, False)
            Exit Sub
        End If
        ' The rejection message echoes the original value received, not any converted form.
        ShowStatus(String.Format("Invalid RoverQTH {0} received.  Ignored.", str), False, False, 1, False)
    End Sub

    ''' <summary>
    ''' Station latitude and longitude are always derived from the same grid string, so the three
    ''' values stay consistent.
    ''' </summary>
    Public Sub UpdateGridLatLong(str As Object)
        With Station
            .GridSquare = CStr(str)
            .Latitude = LatFromGrid(CStr(str))
            .Longitude = LongFromGrid(CStr(str))
        End With
    End Sub

End Module
End Namespace
