' Routes logger commands to two digital interface windows, DigitalMMTYIo.DigitalInterface1 and
' DigitalInterface2, and works out display colours and multiplier counts for callsigns. Most
' routines first check which window objects exist. They then pick a target from either their
' windownr argument or the shared intInterface field, and call that window's methods or click
' handlers. intInterface is read as 1 while it is still 0, and several routines send an interface
' 2 request to window 1 when the second window is absent. DIO_InterfaceVariable and DIO_ClearRX
' write intInterface, so they set the target for later calls. Colour results are cached per
' interface in CSCCall and CSCColor, and a cached call is dropped when the station raises
' ContactLogged.
Option Explicit On
Option Strict On

Imports AlleRel.Net.SharedCode

Namespace AlleRel.Net
Public Module DigitalLoggerIf

    ''' <summary>
    ''' Indexed by radio number and written only through DIO_DigLastCallSent.
    ''' </summary>
    Public DigitalLastCallSent(2) As String
    ''' <summary>
    ''' Set by DIO_GetContactStatusColor to True when the call it is computing has a non-empty
    ''' country description, which is kept in Precountry.
    ''' </summary>
    Public Pregood As Boolean = False
    ''' <summary>
    ''' Per-interface colour cache: CSCCall(i) holds the last call coloured for interface i and
    ''' CSCColor(i) holds its colour. DIO_GetContactStatusColor returns the cached colour at once
    ''' for a repeat request, and stn_ContactLogged clears an entry when its call is logged.
    ''' </summary>
    Public CSCCall(2) As String
    Public CSCColor(2) As System.Drawing.Color
    Public DI1TextOutputFilename As String
    Public DI2TextOutputFilename As String
    Public DI1TextOutputDate As String
    Public DI2TextOutputDate As String
    Public intnum As Integer
    ''' <summary>
    ''' Shared target interface (1 or 2) for routines that take no window number. A value of 0 means
    ''' none has been chosen yet, and most routines turn 0 into 1 before routing.
    ''' </summary>
    Public intInterface As Integer
    ''' <summary>
    ''' Written only by DIO_Interfacewindow in this module.
    ''' </summary>
    Public window As Integer
    Public Precountry As String
    ''' <summary>
    ''' Bound WithEvents to the shared Station object, so its ContactLogged event reaches
    ''' stn_ContactLogged.
    ''' </summary>
    Private WithEvents stn As StationClass = Station
    ''' <summary>
    ''' An NR above 0 replaces intInterface before routing. When intInterface is still 0, the
    ''' transmission is aborted on every window that exists. Otherwise only the selected window is
    ''' aborted, and a request for 2 goes to window 1 when the second window is absent.
    ''' </summary>
    Public Sub DIO_AbortRttyXmit(Optional ByVal NR As Integer = 0)

        Dim Interface1present As Boolean = (DigitalMMTYIo.DigitalInterface1 IsNot Nothing)
        Dim Interface2present As Boolean = (DigitalMMTYIo.DigitalInterface2 IsNot Nothing)
        If NR > 0 Then
            intInterface = NR
        End If

        If intInterface = 0 Then
            If Interface1present Then DigitalMMTYIo.DigitalInterface1.AbortXmit()
            If Interface2present Then DigitalMMTYIo.DigitalInterface2.AbortXmit()
        End If
        Select Case intInterface

            Case 1
                If Interface1present Then DigitalMMTYIo.DigitalInterface1.AbortXmit()

            Case 2
                If Interface2present Then
                    DigitalMMTYIo.DigitalInterface2.AbortXmit()
                Else
                    DigitalMMTYIo.DigitalInterface1.AbortXmit()
                End If

        End Select

    End Sub
    ''' <summary>
    ''' Builds a temporary Contact for aCall and gives it the active contact's timestamp and the
    ''' contest zone. It loads the contact with the state of the radio for interface inter and then
    ''' asks it whether it is a dupe. A call shorter than three characters is reported as not a dupe
    ''' without consulting IsDupe.
    ''' </summary>
    Public Function DigitalDupe(ByVal aCall As String, ByVal inter As Integer) As Boolean
        Dim Dupetrue As Boolean = False
        Dim newContact As New Contact
        newContact.CallSign = aCall
        newContact.Timestamp = Station.ActiveContact.Timestamp
        newContact.ZN = newContact.ZoneForCurrentContest
        newContact.UpdateContactInfoOn(Station.RadioFor(inter))
        If Len(newContact.CallSign) >= 3 Then

            If newContact.IsDupe Then
                Dupetrue = True
            Else
                Dupetrue = False
            End If
        End If
        Return Dupetrue

    End Function
    ''' <summary>
    ''' The target comes from windownr, not intInterface; intInterface is only defaulted to 1.
    ''' Window 1 is aligned by simulating a click on its Alignbtn, while window 2 has its click
    ''' handler called directly. A request for 2 goes to window 1 when the second window is absent,
    ''' and other windownr values do nothing.
    ''' </summary>
    Public Sub DIO_AlignSignal(ByVal windownr As Integer)
        Dim Interface1present As Boolean = (DigitalMMTYIo.DigitalInterface1 IsNot Nothing)
        Dim Interface2present As Boolean = (DigitalMMTYIo.DigitalInterface2 IsNot Nothing)

        If intInterface = 0 Then intInterface = 1
        Select Case windownr
            Case 1
                If Interface1present Then DigitalMMTYIo.DigitalInterface1.Alignbtn.PerformClick()

            Case 2
                If Interface2present Then
                    DigitalMMTYIo.DigitalInterface2.Alignbtn_Click(DigitalMMTYIo.DigitalInterface2, New System.EventArgs)
                Else
                    DigitalMMTYIo.DigitalInterface1.Alignbtn.PerformClick()
                End If
        End Select

    End Sub
    ''' <summary>
    ''' Empties the Calltext grab list of the window named by windownr. It uses the same fallback to
    ''' window 1 as the other window-number routines.
    ''' </summary>
    Public Sub DIO_ClearGrabWindow(ByVal windownr As Integer)
        Dim Interface1present As Boolean = (DigitalMMTYIo.DigitalInterface1 IsNot Nothing)
        Dim Interface2present As Boolean = (DigitalMMTYIo.DigitalInterface2 IsNot Nothing)

        If intInterface = 0 Then intInterface = 1
        Select Case windownr
            Case 1
                If Interface1present Then DigitalMMTYIo.DigitalInterface1.Calltext.Items.Clear()

            Case 2
                If Interface2present Then
                    DigitalMMTYIo.DigitalInterface2.Calltext.Items.Clear()
                Else
                    DigitalMMTYIo.DigitalInterface1.Calltext.Items.Clear()
                End If
        End Select

    End Sub
    ''' <summary>
    ''' Clears the transmit text of the window chosen by intInterface. Unlike the grab-window
    ''' routines, a request for interface 2 does nothing when the second window is absent.
    ''' </summary>
    Public Sub DIO_ClearTX()
        Dim Interface1present As Boolean = (DigitalMMTYIo.DigitalInterface1 IsNot Nothing)
        Dim Interface2present As Boolean = (DigitalMMTYIo.DigitalInterface2 IsNot Nothing)

        If intInterface = 0 Then intInterface = 1
        Select Case intInterface
            Case 1
                If Interface1present Then DigitalMMTYIo.DigitalInterface1.mnuClearTXWindow(DigitalMMTYIo.DigitalInterface1, New System.EventArgs)

            Case 2
                If Interface2present Then
                    DigitalMMTYIo.DigitalInterface2.mnuClearTXWindow(DigitalMMTYIo.DigitalInterface2, New System.EventArgs)
                End If
        End Select

    End Sub

    ''' <summary>
    ''' A windownr of 0 takes the active radio's number instead. Either way the value is stored in
    ''' intInterface, so it also becomes the target for later routines that read that field.
    ''' Interface 2 is cleared only if its window exists.
    ''' </summary>
    Public Sub DIO_ClearRX(Optional ByVal windownr As Integer = 0)
        Dim Interface1present As Boolean = (DigitalMMTYIo.DigitalInterface1 IsNot Nothing)
        Dim Interface2present As Boolean = (DigitalMMTYIo.DigitalInterface2 IsNot Nothing)

        If windownr <> 0 Then
            intInterface = windownr
        Else
            intInterface = Station.ActiveRadio.RadioNr
        End If
        Select Case intInterface
            Case 1
                If Interface1present Then DigitalMMTYIo.DigitalInterface1.ClearRx_Click(DigitalMMTYIo.DigitalInterface1, New System.EventArgs)

            Case 2
                If Interface2present Then
                    DigitalMMTYIo.DigitalInterface2.ClearRx_Click(DigitalMMTYIo.DigitalInterface2, New System.EventArgs)
                End If
        End Select

    End Sub
    ''' <summary>
    ''' Stores the call under the radio number. The array's upper bound is 2, so radionum must lie
    ''' between 0 and 2 or the assignment throws.
    ''' </summary>
    Public Sub DIO_DigLastCallSent(ByVal Callsg As String, ByVal radionum As Integer)
        DigitalLastCallSent(radionum) = Callsg
    End Sub
    ''' <summary>
    ''' Removes one callsign from the grab list of the window named by windownr. A request for 2
    ''' goes to window 1 when the second window is absent.
    ''' </summary>
    Public Sub DIO_DeleteCallFromGrabWindow(ByVal windownr As Integer, ByVal Callsgn As String)

        Dim Interface1present As Boolean = (DigitalMMTYIo.DigitalInterface1 IsNot Nothing)
        Dim Interface2present As Boolean = (DigitalMMTYIo.DigitalInterface2 IsNot Nothing)

        If intInterface = 0 Then intInterface = 1
        Select Case windownr
            Case 1
                If Interface1present Then DigitalMMTYIo.DigitalInterface1.CallTextClearCall(Callsgn)

            Case 2
                If Interface2present Then
                    DigitalMMTYIo.DigitalInterface2.CallTextClearCall(Callsgn)
                Else
                    DigitalMMTYIo.DigitalInterface1.CallTextClearCall(Callsgn)
                End If

        End Select

    End Sub
    Public Sub DIO_EntryWindowCallSign_KeyPress(ByVal KeyAscii As Integer)

        Select Case Station.FocusWindowNr
            Case 1

            Case 2

        End Select

    End Sub
    ''' <summary>
    ''' Colour precedence is own call, then dupe, then the contact's workable and multiplier status.
    ''' Calls under three characters return the default Color value. So do highlight modes other
    ''' than Foreground and Background. Every call of three or more characters that misses the cache
    ''' stores its result in the cache for Intf. As a side effect, Pregood and Precountry are left
    ''' describing the country of the call.
    ''' </summary>
    Public Function DIO_GetContactStatusColor(ByVal SCall As String, ByVal Intf As Integer) As Color
        Dim colorform As New Color
        Dim isOwnCall As Boolean
        Dim aContact As New Contact
        Dim aQSO As RadioInterface = New RadioInterface
        If Len(SCall) >= 3 Then
            If CSCCall(Intf) = SCall Then
                colorform = CSCColor(Intf)
                Return colorform
            End If
            Pregood = False
            aContact.CallSign = SCall
            ' The contact is filled in a fixed order before any status is read: current GMT time,
            ' country prefix and continent from its country, contest zone, WPX prefix, and finally
            ' the state of the radio for Intf.
            aContact.Timestamp = GMTNow()
            aContact.CountryPrefix = aContact.Country.CountryPrefix
            aContact.Continent = aContact.Country.Continent
            aContact.ZN = aContact.ZoneForCurrentContest
            aContact.SetWPXPrefix()
            aContact.UpdateContactInfoOn(Station.RadioFor(Intf))
            Precountry = aContact.Country.CountryDescription(False)
            If Len(Precountry) > 0 Then Pregood = True
            isOwnCall = False
            ' Own-call test: each prefix of MyCall, from four characters up to its full length, is
            ' searched for inside the call. Example: with MyCall ABCDE the prefixes ABCD and ABCDE
            ' are tried, so ABCDX hits on ABCD and counts as the own call unless a resource match
            ' is found. A MyCall of three characters or fewer skips the test.
            If Len(Station.MyCall) > 3 Then
                For n = 4 To Len(Station.MyCall)
                    Dim MyNewCall As String = Left(Station.MyCall, n)
                    If InStr(aContact.CallSign, MyNewCall) > 0 Then
                        ' Reset before each lookup so that only this prefix's lookup can end the
                        ' loop. With all four match options off it stays False and the own-call
                        ' hit stands.
                        Matchedmaster = False
                        If UseTelnetMatch Or UseCallHistoryMatch Or UseLogMatch Or UseMasterMatch Then
                            MatchResourceFile(MyNewCall)
                        End If
                        ' A match on any prefix clears an earlier own-call hit and ends the loop.
                        ' Without a match the loop keeps going and isOwnCall stays True.
                        If Matchedmaster Then
                            isOwnCall = False
                            Exit For
                        Else
                            isOwnCall = True
                        End If
                    End If
                Next
            End If

            ' Own call wins over dupe, which wins over the status colours below. All three
            ' branches refresh the cache entry for Intf.
            If aContact.CallSign = Station.MyCall Or isOwnCall Then
                colorform = AppStyles.MyCallSignColor
                CSCCall(Intf) = aContact.CallSign
                CSCColor(Intf) = colorform
            ElseIf aContact.IsDupe Then
                colorform = AppStyles.DupeColor
                CSCCall(Intf) = aContact.CallSign
                CSCColor(Intf) = colorform
            Else

                'Lookup Callsign if needed
                If Len(aContact.Sect) = 0 Then
                    aContact.Sect = GetColumn(aContact.CallSign, "Sect")
                    ' The zone column is read only when a section was found. An empty or
                    ' non-numeric zone reads as 0, the zone a contact without one is logged with.
                    If Len(aContact.Sect) > 0 Then aContact.ZN = CInt(Val(GetColumn(aContact.CallSign, "ZN")))
                End If

                '--------------Lookup Section-----------
                If Len(aContact.Sect) = 0 Then
                    ' Call history is the second source for the section. It is tried only when the
                    ' column lookup left the section empty and IsCallHistoryLookup is set, and
                    ' FindSect is the last resort.
                    If IsCallHistoryLookup Then aContact.UpdateFromCallHistory()
                End If
                If Len(aContact.Sect) = 0 Then aContact.FindSect()

                '-----------------------------------------
                Select Case TextHighlight
                    ' Foreground mode uses the text colour set. Background mode uses the back
                    ' colour set, except for the own call, which keeps MyCallSignColor in both
                    ' modes.
                    Case "Foreground"

                        ' With UseDTAFile on, a status colour is chosen only when the call matches
                        ' the resource file or UseDTACombo is set; otherwise colorform keeps its
                        ' default value. With UseDTAFile off, a status colour is always chosen.
                        Select Case UseDTAFile
                            Case True

                                ' The foreground lookup passes the call upper-cased, while the
                                ' background lookup passes it as given.
                                MatchResourceFile(UCase(SCall))
                                If Matchedmaster Then
                                    ' Select Case True takes the first test that holds: not
                                    ' workable, then exactly one multiplier, then more than one,
                                    ' then own call, and otherwise the plain QSO colour. Example:
                                    ' a workable call with MultCount 2 gets MultiMultColor, while
                                    ' a call that is not workable gets DupeColor whatever its
                                    ' multipliers.
                                    Select Case True
                                        Case Not aContact.IsWorkable
                                            colorform = AppStyles.DupeColor
                                        Case aContact.MultCount = 1
                                            colorform = AppStyles.MultColor
                                        Case aContact.MultCount > 1
                                            colorform = AppStyles.MultiMultColor
                                        Case aContact.CallSign = Station.MyCall
                                            colorform = AppStyles.MyCallSignColor
                                        Case Else
                                            colorform = AppStyles.QColor
                                    End Select
                                ElseIf UseDTACombo Then
                                    Select Case True
                                        Case Not aContact.IsWorkable
                                            colorform = AppStyles.DupeColor
                                        Case aContact.MultCount = 1
                                            colorform = AppStyles.MultColor
                                        Case aContact.MultCount > 1
                                            colorform = AppStyles.MultiMultColor
                                        Case aContact.CallSign = Station.MyCall
                                            colorform = AppStyles.MyCallSignColor
                                        Case Else
                                            colorform = AppStyles.QColor
                                    End Select
                                End If
                            Case Else
                                Select Case True
                                    Case Not aContact.IsWorkable
                                        colorform = AppStyles.DupeColor
                                    Case aContact.MultCount = 1
                                        colorform = AppStyles.MultColor
                                    Case aContact.MultCount > 1
                                        colorform = AppStyles.MultiMultColor
                                    Case aContact.CallSign = Station.MyCall
                                        colorform = AppStyles.MyCallSignColor
                                    Case Else
                                        colorform = AppStyles.QColor
                                End Select
                        End Select

                    Case "Background"

                        Select Case UseDTAFile
                            Case True
                                ' Same decision as the foreground branch, but the call goes to
                                ' MatchResourceFile unchanged and the back colours are used.
                                MatchResourceFile(SCall)
                                If Matchedmaster Then
                                    Select Case True
                                        Case Not aContact.IsWorkable
                                            colorform = AppStyles.DupeBackColor
                                        Case aContact.MultCount = 1
                                            colorform = AppStyles.MultBackColor
                                        Case aContact.MultCount > 1
                                            colorform = AppStyles.MultiMultBackColor
                                        Case aContact.CallSign = Station.MyCall
                                            colorform = AppStyles.MyCallSignColor
                                        Case Else
                                            colorform = AppStyles.QBackColor
                                    End Select
                                ElseIf UseDTACombo Then
                                    Select Case True
                                        Case Not aContact.IsWorkable
                                            colorform = AppStyles.DupeBackColor
                                        Case aContact.MultCount = 1
                                            colorform = AppStyles.MultBackColor
                                        Case aContact.MultCount > 1
                                            colorform = AppStyles.MultiMultBackColor
                                        Case aContact.CallSign = Station.MyCall
                                            colorform = AppStyles.MyCallSignColor
                                        Case Else
                                            colorform = AppStyles.QBackColor
                                    End Select
                                End If

                            Case Else
                                Select Case True
                                    Case Not aContact.IsWorkable
                                        colorform = AppStyles.DupeBackColor
                                    Case aContact.MultCount = 1
                                        colorform = AppStyles.MultBackColor
                                    Case aContact.MultCount > 1
                                        colorform = AppStyles.MultiMultBackColor
                                    Case aContact.CallSign = Station.MyCall
                                        colorform = AppStyles.MyCallSignColor
                                    Case Else
                                        colorform = AppStyles.QBackColor
                                End Select
                        End Select
                End Select
                ' Cached even when no colour was chosen. A repeat request then returns the same
                ' default value until the call is logged or another call replaces it for this
                ' interface.
                CSCCall(Intf) = aContact.CallSign
                CSCColor(Intf) = colorform

            End If
        End If
        Return colorform
    End Function
    ''' <summary>
    ''' Returns the multiplier count, or -1 when the call is a dupe. It returns 0 for calls under
    ''' three characters or when any step throws, such as a CShort overflow.
    ''' </summary>
    Public Function DIO_GetMultCount(ByVal aCall As String, ByVal IntRn As Integer) As Short
        Dim LMultCount As Short
        Dim aContact As New Contact
        Dim aQSO As RadioInterface = New RadioInterface

        Try
            ' Exit Function returns the function's own result variable, which is never assigned
            ' here, so the caller gets 0.
            If Len(aCall) < 3 Then LMultCount = 0 : Exit Function
            ' Pregood is cleared here but not set again. After a multiplier query it reads False
            ' until DIO_GetContactStatusColor runs.
            Pregood = False
            aContact.CallSign = aCall
            aContact.Timestamp = GMTNow()

            '--------------Lookup Section-----------
            'Lookup Callsign if needed
            If Len(aContact.Sect) = 0 Then
                ' Here the section lookup runs before country and zone are filled in. Any zone
                ' read alongside the section is then replaced by ZoneForCurrentContest below.
                aContact.Sect = GetColumn(aContact.CallSign, "Sect")
                If Len(aContact.Sect) > 0 Then aContact.ZN = CInt(Val(GetColumn(aContact.CallSign, "ZN")))
            End If
            If Len(aContact.Sect) = 0 Then
                If IsCallHistoryLookup Then aContact.UpdateFromCallHistory()
            End If
            If Len(aContact.Sect) = 0 Then aContact.FindSect()

            '-----------------------------------------

            aContact.CountryPrefix = aContact.Country.CountryPrefix
            aContact.Continent = aContact.Country.Continent
            aContact.ZN = aContact.ZoneForCurrentContest
            aContact.SetWPXPrefix()
            aContact.UpdateContactInfoOn(Station.RadioFor(IntRn))
            LMultCount = CShort(aContact.MultCount)
            ' A dupe overrides the multiplier count, so a dupe that would also be a multiplier
            ' still returns -1.
            If aContact.IsDupe Then LMultCount = -1


        Catch ex As Exception
            HandleError(ex, "", "", "")
            LMultCount = 0
        End Try

        Return LMultCount
    End Function
    ''' <summary>
    ''' Passes the grab request to the window chosen by intInterface, forwarding insertPressed and
    ''' altdown unchanged. A request for 2 goes to window 1 when the second window is absent.
    ''' </summary>
    Public Sub DIO_GrabCallsign(ByVal insertPressed As Boolean, Optional ByVal altdown As Boolean = False)
        Dim Interface1present As Boolean = (DigitalMMTYIo.DigitalInterface1 IsNot Nothing)
        Dim Interface2present As Boolean = (DigitalMMTYIo.DigitalInterface2 IsNot Nothing)

        If intInterface = 0 Then intInterface = 1
        Select Case intInterface

            Case 1
                If Interface1present Then DigitalMMTYIo.DigitalInterface1.GrabCallsign(insertPressed, altdown)

            Case 2
                If Interface2present Then
                    DigitalMMTYIo.DigitalInterface2.GrabCallsign(insertPressed, altdown)
                Else
                    DigitalMMTYIo.DigitalInterface1.GrabCallsign(insertPressed, altdown)
                End If
        End Select

    End Sub
    ''' <summary>
    ''' Selects the active interface and shows the TXDot marker only on that window. Asking for 2
    ''' when the second window is absent selects 1 instead, and values other than 1 and 2 change
    ''' nothing.
    ''' </summary>
    Public Sub DIO_InterfaceVariable(ByVal intfacenum As Integer)
        Dim Interface1present As Boolean = (DigitalMMTYIo.DigitalInterface1 IsNot Nothing)
        Dim Interface2present As Boolean = (DigitalMMTYIo.DigitalInterface2 IsNot Nothing)

        Select Case intfacenum
            Case 1

                intInterface = intfacenum
                If Interface1present Then DigitalMMTYIo.DigitalInterface1.TXDot.Visible = True
                If Interface2present Then DigitalMMTYIo.DigitalInterface2.TXDot.Visible = False
            Case 2
                If Interface2present Then
                    intInterface = intfacenum
                    If Interface1present Then DigitalMMTYIo.DigitalInterface1.TXDot.Visible = False
                    If Interface2present Then DigitalMMTYIo.DigitalInterface2.TXDot.Visible = True

                Else
                    intInterface = 1
                    If Interface1present Then DigitalMMTYIo.DigitalInterface1.TXDot.Visible = True
                    If Interface2present Then DigitalMMTYIo.DigitalInterface2.TXDot.Visible = False
                End If

        End Select


    End Sub
    ''' <summary>
    ''' The parameter shadows the module field intnum, so only window is written.
    ''' </summary>
    Public Sub DIO_Interfacewindow(ByVal intnum As Integer)

        window = intnum

    End Sub
    ''' <summary>
    ''' Always reports False.
    ''' </summary>
    Public Function DIO_IsRunMode() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Sends on the window chosen by intInterface, and a request for 2 goes to window 1 when the
    ''' second window is absent. Under interface 1, both the IsTwoWindow path and the other path
    ''' reach window 1, since intInterface is 1 there.
    ''' </summary>
    Public Sub DIO_SendRTTYString(ByVal sData As String, ByVal msg As String, ByVal Index As Integer)
        Dim Interface1present As Boolean = (DigitalMMTYIo.DigitalInterface1 IsNot Nothing)
        Dim Interface2present As Boolean = (DigitalMMTYIo.DigitalInterface2 IsNot Nothing)

        If intInterface = 0 Then intInterface = 1
        Select Case intInterface
            Case 1
                If IsTwoWindow Then
                    If Interface1present Then DigitalMMTYIo.DigitalInterface1.XmitMsg(sData, msg, Index)
                Else
                    Select Case intInterface
                        Case 1
                            If Interface1present Then DigitalMMTYIo.DigitalInterface1.XmitMsg(sData, msg, Index)
                        Case 2
                            If Interface2present Then DigitalMMTYIo.DigitalInterface2.XmitMsg(sData, msg, Index)
                    End Select

                End If
            Case 2
                If Interface2present Then
                    DigitalMMTYIo.DigitalInterface2.XmitMsg(sData, msg, Index)
                Else
                    DigitalMMTYIo.DigitalInterface1.XmitMsg(sData, msg, Index)
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Its only effect is defaulting intInterface to 1.
    ''' </summary>
    Public Sub DIO_SetEntryWindowCallSign(ByVal SCall As String)

        If intInterface = 0 Then intInterface = 1
        Select Case intInterface
            Case 1

            Case 2

        End Select
    End Sub

    Public Sub DIO_SetEntryWindowSendBtn(ByVal iBtnNmbr As Integer)


    End Sub
    ''' <summary>
    ''' Turns AFC off on the window given by windownr, with a request for 2 going to window 1 when
    ''' the second window is absent. DIO_SetMMTTYAFCon is the matching switch-on.
    ''' </summary>
    Public Sub DIO_SetMMTTYAFC(ByVal windownr As Integer)
        Dim Interface1present As Boolean = (DigitalMMTYIo.DigitalInterface1 IsNot Nothing)
        Dim Interface2present As Boolean = (DigitalMMTYIo.DigitalInterface2 IsNot Nothing)

        If intInterface = 0 Then intInterface = 1
        Select Case windownr
            Case 1
                If Interface1present Then DigitalMMTYIo.DigitalInterface1.TurnMTYAFCOff()

            Case 2
                If Interface2present Then
                    DigitalMMTYIo.DigitalInterface2.TurnMTYAFCOff()
                Else
                    DigitalMMTYIo.DigitalInterface1.TurnMTYAFCOff()
                End If
        End Select

    End Sub
    Public Sub DIO_SetMMTTYAFCon(ByVal windownr As Integer)
        Dim Interface1present As Boolean = (DigitalMMTYIo.DigitalInterface1 IsNot Nothing)
        Dim Interface2present As Boolean = (DigitalMMTYIo.DigitalInterface2 IsNot Nothing)

        If intInterface = 0 Then intInterface = 1
        Select Case windownr
            Case 1
                If Interface1present Then DigitalMMTYIo.DigitalInterface1.TurnMTYAFCOn()

            Case 2
                If Interface2present Then
                    DigitalMMTYIo.DigitalInterface2.TurnMTYAFCOn()
                Else
                    DigitalMMTYIo.DigitalInterface1.TurnMTYAFCOn()
                End If
        End Select

    End Sub
    ''' <summary>
    ''' Window 1 is switched off only when its mnuNetOnOffwithRun item is checked, because that
    ''' check is folded into Interface1present. Window 2 checks its own item. When the second window
    ''' is absent, a request for 2 switches window 1 off without checking the item.
    ''' </summary>
    Public Sub DIO_SetMMTTYNetOff(ByVal windownr As Integer)
        Dim Interface1present As Boolean = ((DigitalMMTYIo.DigitalInterface1 IsNot Nothing) AndAlso DigitalMMTYIo.DigitalInterface1.mnuNetOnOffwithRun.Checked)
        Dim Interface2present As Boolean = DigitalMMTYIo.DigitalInterface2 IsNot Nothing

        If intInterface = 0 Then intInterface = 1

        Select Case windownr
            Case 1
                If Interface1present Then DigitalMMTYIo.DigitalInterface1.TurnMTYNetOff()
            Case 2
                If Interface2present Then
                    If DigitalMMTYIo.DigitalInterface2.mnuNetOnOffwithRun.Checked = True Then
                        DigitalMMTYIo.DigitalInterface2.TurnMTYNetOff()
                    End If
                Else
                    DigitalMMTYIo.DigitalInterface1.TurnMTYNetOff()
                End If
        End Select

    End Sub
    ''' <summary>
    ''' Switches the net on, under the same menu-item conditions and routing as DIO_SetMMTTYNetOff.
    ''' </summary>
    Public Sub DIO_SetMMTTYNetOn(ByVal windownr As Integer)
        Dim Interface1present As Boolean = ((DigitalMMTYIo.DigitalInterface1 IsNot Nothing) AndAlso DigitalMMTYIo.DigitalInterface1.mnuNetOnOffwithRun.Checked)
        Dim Interface2present As Boolean = DigitalMMTYIo.DigitalInterface2 IsNot Nothing

        If intInterface = 0 Then intInterface = 1
        Select Case windownr
            Case 1
                If Interface1present Then DigitalMMTYIo.DigitalInterface1.TurnMTYNetOn()
            Case 2
                If Interface2present Then
                    If DigitalMMTYIo.DigitalInterface2.mnuNetOnOffwithRun.Checked = True Then
                        DigitalMMTYIo.DigitalInterface2.TurnMTYNetOn()
                    End If
                Else
                    DigitalMMTYIo.DigitalInterface1.TurnMTYNetOn()
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Puts the window chosen by intInterface into receive. Nothing happens for 2 when the second
    ''' window is absent.
    ''' </summary>
    Public Sub DIO_SetRX()
        Dim Interface1present As Boolean = (DigitalMMTYIo.DigitalInterface1 IsNot Nothing)
        Dim Interface2present As Boolean = (DigitalMMTYIo.DigitalInterface2 IsNot Nothing)

        If intInterface = 0 Then intInterface = 1
        Select Case intInterface
            Case 1
                If Interface1present Then DigitalMMTYIo.DigitalInterface1.RXClick()

            Case 2
                If Interface2present Then DigitalMMTYIo.DigitalInterface2.RXClick()


        End Select

    End Sub
    ''' <summary>
    ''' Forwards the transmit state to the station with an empty second argument.
    ''' </summary>
    Public Sub DIO_SetStationXmit(ByVal bValue As Boolean)
        Station.SetXmit(bValue, "")
    End Sub
    ''' <summary>
    ''' Transmit counterpart of DIO_SetRX, with the same routing.
    ''' </summary>
    Public Sub DIO_SetTX()
        Dim Interface1present As Boolean = (DigitalMMTYIo.DigitalInterface1 IsNot Nothing)
        Dim Interface2present As Boolean = (DigitalMMTYIo.DigitalInterface2 IsNot Nothing)

        If intInterface = 0 Then intInterface = 1
        Select Case intInterface
            Case 1
                If Interface1present Then DigitalMMTYIo.DigitalInterface1.TXClick()
            Case 2
                If Interface2present Then DigitalMMTYIo.DigitalInterface2.TXClick()
        End Select

    End Sub

    ''' <summary>
    ''' Drops the cached colour of the logged call on both interfaces, so the next
    ''' DIO_GetContactStatusColor for that call recomputes it instead of returning the colour from
    ''' before logging.
    ''' </summary>
    Private Sub stn_ContactLogged(ByVal c As Contact) Handles stn.ContactLogged

        For i = 1 To 2
            If c.CallSign = CSCCall(i) Then
                CSCCall(i) = ""
                CSCColor(i) = Color.Transparent
            End If
        Next

    End Sub

End Module
End Namespace
