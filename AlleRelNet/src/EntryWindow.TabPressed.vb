' Fills the contact entry form when the operator tabs out of the call box or a space macro fires:
' it settles which call is being worked, then layers exchange data into the form from several
' sources. If the call box is empty, the call comes from the call stack or the call frame, and the
' frame is cleared once its call has been copied in. With a call present, and in QSO mode, boxes
' are filled in a fixed order: column defaults through SetForOverwrite, contest-specific
' SSExchange text, call history, a matching packet spot, then the contest's SpacePressed. Most
' steps write only into boxes that are still empty, so earlier sources win over later ones. An
' external lookup is then broadcast once per distinct call.
Imports System.Collections.Concurrent
Imports System.Data.SQLite
Imports System.Drawing.Printing
Imports System.Runtime.Caching
Imports System.Text.RegularExpressions
Imports AlleRel.RigControlClasses
Imports AlleRelPlus

Namespace AlleRel.Net
Partial Public Class EntryWindow
    Inherits CYRETECBaseForm

    ''' <summary>
    ''' ctl is the control given focus after the SSExchange caret is placed. spacemacro makes the
    ''' call frame's call be copied into the call box in S&amp;P mode (Run box unchecked) and keeps
    ''' the call frame from being cleared afterwards.
    ''' </summary>
    Public Sub TabPressed(Optional ByVal ctl As Control = Nothing, Optional ByVal spacemacro As Boolean = False)
        Dim temprst As String
        Dim contact As Contact
        Dim partialcallsign As String
        Dim historyLocator As String = ""
        Dim spot As PacketSpot
        Dim m As String

        'code for continuing a search-and-pounce run after loss of connection or Start S&P is clicked
        If CallSign.Text = "" Then
            ' The call box is only refilled when the call frame holds a usable call. The branches
            ' run in priority order: stacked contacts first, then the stack routine in Run mode,
            ' then the frame's own call when the Run box is unchecked.
            If IsUsableCallStr(CalFrame.Text) Then
                If Station.Stack.count > 0 Then
                    ' Popping removes the contact from the stack, so each Tab with an empty call
                    ' box takes the next stacked call. The frame is then redrawn from what the
                    ' stack now shows, and the caret is moved to the end of the call.
                    contact = Station.Stack.PopContact()
                    CallSign.Text = Trim(contact.CallSign)
                    SetCallFrame(Station.Stack.DisplayCall(), Nothing, False, False)
                    CallSign.SelectionStart = Len(CallSign.Text)
                ElseIf CallsStacked And RunBox.CheckState = System.Windows.Forms.CheckState.Checked Then
                    ' This branch is reached only when the stack count is zero, so here
                    ' SOCallStack handles the stack itself rather than a popped contact.
                    SOCallStack(False, False)
                ElseIf Not MIVOVIO_special AndAlso RunBox.CheckState = CheckState.Unchecked Then
                    CallSign.Text = Trim(CallFrameCall())
                End If
                ' This check is separate from the If/ElseIf chain above. With spacemacro set and
                ' the Run box unchecked, the call box is overwritten with the frame's call even if
                ' a contact was just popped from the stack.
                If spacemacro = True AndAlso RunBox.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                    CallSign.Text = Trim(CallFrameCall())
                End If
                'code to reset callsign when a contact is logged in Run. Use case is "DXPEDITION" contest
                'Look at SaveandsendCWstring to understand
                If RunBox.Checked AndAlso IsDontSetRunBox AndAlso CallSign.Text.Length = 0 AndAlso Station.CurrentContest.Name = "DXPEDITION" Then
                    ' This runs only if every branch above left the call box empty. That happens
                    ' in Run mode while IsDontSetRunBox is set.
                    CallSign.Text = Trim(CallFrameCall())
                End If
            Else
                ' When the call frame text is not a usable call but is recognised as special text,
                ' the call stack routine still runs. The call box itself is not filled on this
                ' path.
                If CallsStacked AndAlso IsSpecialCallText(Me.CalFrame.Text) Then SOCallStack(False, False)
            End If
        End If
        'code to keep call from being overwritten if we are using the auto callstack.
        If RunBox.CheckState = CheckState.Unchecked AndAlso CallSign.Text = CalFrame.Text AndAlso CallSign.Text <> "" AndAlso spacemacro = False Then
            ' Once the frame's call has been copied into the call box in S&P mode, the frame is
            ' blanked. Without this, the empty-call branch above could copy the same frame call in
            ' again on a later Tab. A space macro leaves the frame as it is.
            Me.CalFrame.Text = ""
        End If

        ' The serial number is set even when there is still no call, before any exchange filling.
        SetSerialNumber()

        If Len(CallSign.Text) <> 0 Then
            Station.RaiseRefreshDupeGrid(CallSign.Text)

            ' The default RST depends on the current contact mode of RadioNr. It is used only for
            ' the sent and received boxes that are still empty, and never in RQTC mode.
            temprst = RSTForMode(ModeClass.ContactMode(RadioNr, -1))

            'code to fill the last RQTC SENT value if correcting the sent number in a 40m QSO        
            If ct.Exchange1 = "RQTC" And Len(SNTText.Text) = 2 And Len(LastRQTCSentNr) = 4 Then
                ' When only two digits are typed, they keep the first two digits of the last RQTC
                ' number sent. For example, LastRQTCSentNr "1234" and a typed "56" give "1256".
                SNTText.Text = Strings.Left(LastRQTCSentNr, 2) & SNTText.Text
            End If
            ' InStr matches any contest name containing "WAE", so WAECW, WAESSB and WAERTTY all
            ' show the QTC totals for this call.
            If InStr(Station.CurrentContest.Name, "WAE") > 0 Then ShowTotalQTCs(CallSign.Text, "")
            If Len(SNTText.Text) = 0 And QTCMode <> "RQTC" Then SNTText.Text = temprst
            If Len(RCVText.Text) = 0 And QTCMode <> "RQTC" Then RCVText.Text = temprst
            ' The issued-callsign check runs only for this station call and only when
            ' Issued_Callsigns has entries. A base call of three characters or fewer is skipped.
            If Station.MyCall = "N0CALL" AndAlso Issued_Callsigns.Count > 0 Then
                'Code to beep if the call is a US or VE call
                'The call here is stripped of any "/", so it could be a weird call.
                partialcallsign = BaseCall(CallSign.Text)
                If partialcallsign.Length > 3 Then
                    If Not Issued_Callsigns.ContainsKey(partialcallsign) Then
                        ' For a portable call, a throwaway Contact holding only the base call is
                        ' tested, so its US and VE flags come from the base call. Without a slash,
                        ' the flags of ct are read instead. Both messages can be raised for the
                        ' same call.
                        If CallSign.Text.Contains("/") Then
                            Dim tempct As New Contact
                            tempct.CallSign = partialcallsign
                            If tempct.IsUSKLKH6KP4KP2 = True Then
                                CallValidMessage("US", partialcallsign)
                            End If
                            If tempct.IsVE = True Then
                                CallValidMessage("VE", partialcallsign)
                            End If
                        Else
                            If ct.IsUSKLKH6KP4KP2 = True Then
                                CallValidMessage("US", partialcallsign)
                            End If
                            If ct.IsVE = True Then
                                CallValidMessage("VE", partialcallsign)
                            End If
                        End If
                    End If
                End If
            End If
            If QTCMode = "QSO" Then
                ' In QSO mode, each visible empty box is passed to SetForOverwrite with a column
                ' name, the same names GetColumn takes elsewhere in this method. Boxes the
                ' operator already typed into are skipped.
                If NameText.Visible AndAlso Len(NameText.Text) = 0 Then SetForOverwrite(NameText, "Name")
                If SectionText.Visible AndAlso Len(SectionText.Text) = 0 Then SetForOverwrite(SectionText, "Sect")
                If PowerText.Visible AndAlso Len(PowerText.Text) = 0 Then SetForOverwrite(PowerText, "Power")
                If CQZoneText.Visible AndAlso Len(CQZoneText.Text) = 0 Then SetForOverwrite(CQZoneText, "ZN")

                ' ARRL10GHZ is left out here, so its grid box gets no column default.
                Select Case Station.CurrentContest.Name
                    Case "ARRL10GHZ"
                    Case Else
                        If GridSquareText.Visible AndAlso Len(GridSquareText.Text) = 0 Then SetForOverwrite(GridSquareText, "GridSquare")
                End Select

                ' The LZ contests, the WAE contests, MOROZ and RUSFIELD are left out here, so
                ' their MiscText gets no column default. Every other contest uses the MiscText
                ' column.
                If MiscText.Visible AndAlso Len(MiscText.Text) = 0 Then
                    Select Case Station.CurrentContest.Name
                        Case "LZOPEN"
                        Case "LZDOMESTIC"
                        Case "LZFIELD60"
                        Case "WAECW"
                        Case "WAESSB"
                        Case "WAERTTY"
                        Case "LZBALCHIK"
                        Case "MOROZ"
                        Case "RUSFIELD"
                        Case Else
                            SetForOverwrite(MiscText, "MiscText")
                    End Select
                End If

                If Exchange1Text.Visible AndAlso Len(Exchange1Text.Text) = 0 Then

                    ' Only the contests listed here give Exchange1 a column default; any other
                    ' contest leaves the box for the later sources. HADX, WAG and YOHFDX fill it
                    ' only for callers whose country prefix matches that contest's home country.
                    Select Case Station.CurrentContest.Name
                        Case "QSOPARTY"
                            'special treatment for IN, 7QP, NEWE and DE QSO parties
                            Select Case Station.CurrentContestInstance.SubType
                                ' These QSO-party subtypes try the MiscText column first and fall
                                ' back to the Exchange1 column only if that leaves the box blank.
                                Case "IN", "7QP", "NEWE", "DE"
                                    SetForOverwrite(Exchange1Text, "MiscText")
                                    If Trim(Exchange1Text.Text) = "" Then
                                        SetForOverwrite(Exchange1Text, "Exchange1")
                                    End If
                                Case Else
                                    SetForOverwrite(Exchange1Text, "Exchange1")
                            End Select
                        Case "RRRTTY" 'RTTY ROUNDUP has section
                            SetForOverwrite(Exchange1Text, "Sect")
                        Case "ARRL10M"
                            ' Exit Select leaves the box empty when the stored Exchange1 value is
                            ' numeric, so only non-numeric values are offered as defaults.
                            If IsNumeric(GetColumn(CallSign.Text, "Exchange1")) Then Exit Select
                            SetForOverwrite(Exchange1Text, "Exchange1")
                        Case "ARRL-SCR"
                            SetForOverwrite(Exchange1Text, "Exchange1")
                        Case "ARRL160"
                            SetForOverwrite(Exchange1Text, "Exchange1")
                        Case "CQ160CW"
                            SetForOverwrite(Exchange1Text, "Exchange1")
                        Case "CQ160SSB"
                            SetForOverwrite(Exchange1Text, "Exchange1")
                        Case "CWOPS"
                            SetForOverwrite(Exchange1Text, "Exchange1")
                        Case "FD"
                            SetForOverwrite(Exchange1Text, "Exchange1")
                        Case "FDGOTA"
                            SetForOverwrite(Exchange1Text, "Exchange1")
                        Case "WFD"
                            SetForOverwrite(Exchange1Text, "Exchange1")
                        Case "FOCCW"
                            SetForOverwrite(Exchange1Text, "Exchange1")
                        Case "FOCBWQP"
                            SetForOverwrite(Exchange1Text, "Exchange1")
                        Case "HELVETIA"
                            SetForOverwrite(Exchange1Text, "Exchange1")
                        Case "HSCCW"
                            SetForOverwrite(Exchange1Text, "Exchange1")
                        Case "RAEM"
                            SetForOverwrite(Exchange1Text, "Exchange1")
                        Case "SCCRTTY"
                            SetForOverwrite(Exchange1Text, "Exchange1")
                        Case "YUDX"
                            SetForOverwrite(Exchange1Text, "Exchange1")
                        Case "UBACW"
                            SetForOverwrite(Exchange1Text, "Exchange1")
                        Case "UBASSB"
                            SetForOverwrite(Exchange1Text, "Exchange1")
                        Case "HADX"
                            If ct.CountryPrefix = "HA" Then SetForOverwrite(Exchange1Text, "Exchange1")
                        Case "WAG"
                            'added to deal with DL contacts in this contest
                            If ct.CountryPrefix = "DL" Then SetForOverwrite(Exchange1Text, "Exchange1")
                        Case "9ADX"
                            SetForOverwrite(Exchange1Text, "Exchange1")
                        Case "ALLASIACW"
                            SetForOverwrite(Exchange1Text, "Exchange1")
                        Case "ALLASIASSB"
                            SetForOverwrite(Exchange1Text, "Exchange1")
                        Case "YOHFDX"
                            If ct.CountryPrefix = "YO" Then SetForOverwrite(Exchange1Text, "Sect")
                    End Select
                End If

                Select Case Station.CurrentContest.Name
                    Case "RRCW", "RRSSB", "RRRTTY"
                        ' For RTTY Roundup only, the received-number box is defaulted from the CK
                        ' column.
                        If Station.CurrentContest.Name = "RRRTTY" AndAlso RcvNrText.Visible AndAlso Len(RcvNrText.Text) = 0 Then SetForOverwrite(RcvNrText, "CK")
                        'auto-fill SSEXCHANGE with name, CK, and state info from call history.
                        If Len(SSExchange.Text) = 0 AndAlso Len(GetColumn(CallSign.Text, "Name")) > 0 Then
                            ' The string is built as name, check, section, with a trailing space.
                            ' Val turns the CK text into a number, so a name "BOB", CK "72" and
                            ' section "CT" give "BOB 72 CT ". A blank CK gives 0.
                            SSExchange.Text = GetColumn(CallSign.Text, "Name") & " " & Val(GetColumn(CallSign.Text, "CK")) & " " & GetColumn(CallSign.Text, "Sect") & " "
                        End If
                    Case "SSCW", "SSSSB"
                        If Len(SSExchange.Text) = 0 AndAlso Len(GetColumn(CallSign.Text, "Sect")) > 0 Then
                            Dim checkYear As String = GetColumn(CallSign.Text, "CK")
                            If checkYear.Length > 0 Then
                                ' A one-digit check is padded to two digits, and the section
                                ' follows the check with no space. For example, Prec "A", CK "5"
                                ' and Sect "CT" give "A 05CT". With no stored CK, SSExchange is
                                ' not filled and UpdateContactInfoFromContact is not called.
                                If checkYear.Length = 1 Then
                                    SSExchange.Text = GetColumn(CallSign.Text, "Prec") & " 0" & checkYear & GetColumn(CallSign.Text, "Sect")
                                Else
                                    SSExchange.Text = GetColumn(CallSign.Text, "Prec") & " " & checkYear & GetColumn(CallSign.Text, "Sect")
                                End If
                                UpdateContactInfoFromContact(ct)
                            End If
                        End If
                End Select

                If IsCallHistoryLookup Then
                    'Do a lookup of call history
                    ct.CallHist.Lookup(CallSign.Text)
                    ' If the call as typed has no valid history, the lookup is repeated once with
                    ' the normalized call, but only when normalizing changed the text.
                    If Not ct.CallHist.CallHistoryValid Then
                        m = NormalizeCall(CallSign.Text)
                        If m <> CallSign.Text Then ct.CallHist.Lookup(m)
                    End If

                    If ct.CallHist.CallHistoryValid Then
                        'call a match
                        'name text box
                        If NameText.Visible AndAlso Len(NameText.Text) = 0 Then
                            NameText.Text = ct.CallHist.name
                            SetForOverwrite(NameText)
                        End If

                        'Exchange 1 Text.
                        If Exchange1Text.Visible AndAlso Len(Exchange1Text.Text) = 0 Then
                            Select Case Station.CurrentContest.Name
                                ' These contests never take Exchange1 from call history. The empty
                                ' Case keeps the box for later sources.
                                Case "REFCW", "REFSSB", "ARRLRTTY", "10MRTTY", "JARTSWWRTY", "FTROUNDUP"
                                Case Else
                                    Exchange1Text.Text = ct.CallHist.Exchange1
                                    SetForOverwrite(Exchange1Text)
                            End Select
                        End If

                        If SSExchange.Visible Then
                            Select Case Station.CurrentContest.Name
                                Case "RRCW", "RRSSB", "RRRTTY"
                                    If Len(SSExchange.Text) = 0 Then
                                        temprst = ct.CallHist.name
                                        ' The check is added only when its value is above zero.
                                        ' For example, name "BOB", CK 0 and state "CT" give "BOB
                                        ' CT ". If all three parts are blank, the box stays empty,
                                        ' but SetForOverwrite is still called.
                                        If Val(ct.CallHist.CK) > 0 Then
                                            temprst = temprst & " " & Val(ct.CallHist.CK)
                                        End If
                                        temprst = Trim$(temprst & " " & ct.CallHist.State)
                                        If Len(temprst) > 0 Then
                                            SSExchange.Text = temprst & " "
                                        End If
                                        SetForOverwrite(SSExchange)
                                    End If
                            End Select
                        End If

                        'here we are assuming that the callhist unit has section data.  The only way it doesn't is if edited by user action
                        'SectionText

                        If Len(ct.Sect) = 0 Then
                            ' The first match decides which state or section source is used.
                            If InStr(UCase(Station.CurrentContest.contestobj.MultWindowType), "STATE") > 0 Then   'multtype is state
                                ' History state is used when the contest's mult window type
                                ' contains "STATE" (any case) or "50", or its section ADIF name is
                                ' "STATE". Otherwise the history section is used.
                                ct.Sect = ct.CallHist.State
                            ElseIf InStr(Station.CurrentContest.MultWindowType(), "50") > 0 Then
                                'code added for ARRLDX Multtype is /DX where slash represents 50 states. Trigger from string search on "50" - caused sect to return error below
                                ct.Sect = ct.CallHist.State
                            ElseIf Station.CurrentContest.SectionADIFName = "STATE" Then
                                ' For CQWWRTTY, the state goes straight into the section box
                                ' rather than into ct.Sect. XE, HI and AK are never written, and
                                ' neither is a blank state.
                                If Station.CurrentContest.Name = "CQWWRTTY" Then 'WAS
                                    temprst = ct.CallHist.State
                                    If Len(temprst) > 0 AndAlso temprst <> "XE" AndAlso temprst <> "HI" AndAlso temprst <> "AK" Then
                                        SectionText.Text = temprst
                                    End If
                                Else
                                    ct.Sect = ct.CallHist.State
                                End If

                            Else
                                ' When SSExchange is shown, ct.Sect is left empty here. The
                                ' section then reaches the form through the SSExchange text built
                                ' further down.
                                If Not SSExchange.Visible Then ct.Sect = ct.CallHist.Sect
                            End If
                        End If

                        'Power text
                        If PowerText.Visible Then
                            ' History power is offered only for ARRLDXCW and ARRLDXSSB, where the
                            ' station must be US or VE, and for ARCI. Other contests leave the
                            ' power box alone.
                            temprst = ct.CallHist.Power.Trim
                            If PowerText.Text.Length = 0 AndAlso temprst.Length > 0 Then
                                Select Case Station.CurrentContest.Name
                                    Case "ARRLDXCW", "ARRLDXSSB"
                                        If Station.IsUSVE Then
                                            'added to deal with an issue for ARRLDX
                                            PowerText.Text = temprst
                                            SetForOverwrite(PowerText)
                                        End If
                                    Case "ARCI" 'allows autofill of power
                                        PowerText.Text = temprst
                                        SetForOverwrite(PowerText)
                                End Select
                            End If
                        End If

                        'MiscText
                        If MiscText.Visible AndAlso MiscText.Text.Length = 0 Then
                            ' The history MiscText is copied into ct as well as the box, so both
                            ' stay the same.
                            ct.MiscText = ct.CallHist.MiscText
                            MiscText.Text = ct.MiscText
                            SetForOverwrite(MiscText)
                        End If

                        'GridSquare
                        historyLocator = ct.CallHist.Locator1.Trim()
                        ' historyLocator is set on this valid-history path. It is reused below for
                        ' the bearing when the grid box is hidden.
                        If GridSquareText.Visible AndAlso GridSquareText.Text.Length = 0 AndAlso historyLocator.Length > 0 Then
                            ct.GridSquare = historyLocator
                            GridSquareText.Text = historyLocator
                            SetForOverwrite(GridSquareText)
                        End If

                        If SSExchange.Visible AndAlso SSExchange.Text.Length = 0 Then
                            'at this point, the only option available is to lookup the cK and section

                            temprst = ""

                            ' A CK between 0 and 9 gets a leading zero and a larger one is used as
                            ' is; the section is appended with no space. For example, CK 5 and
                            ' section "CT" give "05CT". A history section is used only if it is at
                            ' least two characters long and ct.Sect is still empty.
                            If ct.CK < 1 AndAlso ct.CallHist.CK > -1 Then
                                If ct.CallHist.CK > 9 Then
                                    temprst = ct.CallHist.CK.ToString
                                Else
                                    temprst = "0" & ct.CallHist.CK.ToString
                                End If
                            End If

                            If ct.Sect.Length = 0 AndAlso ct.CallHist.Sect.Length > 1 Then
                                temprst = temprst & ct.CallHist.Sect
                            End If

                            If temprst.Length > 0 Then
                                SSExchange.Text = Trim(temprst)
                                UpdateContactInfoFromContact(ct)
                            End If

                        End If

                        'SectionText
                        If SectionText.Visible AndAlso SectionText.Text.Length = 0 Then
                            ' For IARU and WRTC, ct.Sect is cleared so the step below cannot
                            ' overwrite the history value. When there is no history section, the
                            ' ITU zone is shown in two digits, so zone 8 becomes "08". Other
                            ' contests only mark the empty section box with SetForOverwrite.
                            If Station.CurrentContest.Name = "IARU" OrElse Station.CurrentContest.Name = "WRTC" Then
                                'Code to deal with the fact that we don't store ITUZones in the Section Field
                                ct.Sect = ""
                                SectionText.Text = ct.CallHist.Sect
                                If SectionText.Text.Length = 0 Then
                                    If ct.CallHist.ITUZone > 0 Then
                                        SectionText.Text = Format(ct.CallHist.ITUZone, "00")
                                    End If
                                End If
                            End If
                            SetForOverwrite(SectionText)
                        End If

                        'CQZone
                        If CQZoneText.Visible AndAlso CQZoneText.Text.Length = 0 Then
                            ' Zones are formatted to two digits, so 5 becomes "05". A zone of 0 or
                            ' less leaves the box empty.
                            If ct.CallHist.CqZone > 0 Then CQZoneText.Text = Format(ct.CallHist.CqZone, "00")
                            SetForOverwrite(CQZoneText)
                        End If
                    End If
                    'this code needs to come here to correct for call history overwriting section data
                    If SectionText.Visible AndAlso SectionText.Text.Length = 0 AndAlso ct.Sect.Length > 0 Then
                        ' Whatever ct.Sect holds by now is moved into the section box, and ct.Sect
                        ' is cleared so the value lives in one place only. This runs whether or
                        ' not the history lookup was valid.
                        m = ct.Sect
                        ct.Sect = ""
                        SectionText.Text = m
                        SetForOverwrite(SectionText)
                    End If

                    If SSExchange.Visible Then
                        ' The caret goes to the end of any SSExchange text so typing continues
                        ' after it. Focus then moves to the control passed in as ctl.
                        If Len(Trim(SSExchange.Text)) > 0 Then SSExchange.SelectionStart = Len(SSExchange.Text)
                        ctl.Focus()
                    End If
                End If

                ' The WPX prefix is worked out from the call box text each time, whatever the
                ' history or spot results were.
                ct.WPXPrefix = WpxPrefixFromCall(CallSign.Text)

                'with all contests, look for call in Packet Spot database.
                spot = PacketManager.TryFindCallSignOrBestSpotAtFrequency(MyRadio.Frequency, ct.CallSign, False)
                'Code to look at Packet Data
                If Not IsNotObject(spot) Then
                    ' The spot search may return the best spot at the radio frequency even if it
                    ' is for another call, so its data is used only if its call exactly matches.
                    ' BARTGSRTTY and ANARTSRTTY never take spot data.
                    If CallSign.Text = spot.CallSign And Station.CurrentContest.Name <> "BARTGSRTTY" And Station.CurrentContest.Name <> "ANARTSRTTY" Then
                        'we found a spot in the packet spot database
                        If SectionText.Visible AndAlso Len(SectionText.Text) = 0 Then
                            ct.Sect = ""
                            SectionText.Text = spot.Sect
                            SetForOverwrite(SectionText)
                            ' A spot whose comment contains "Local spot" (case-insensitive) sets
                            ' IsTypedExchange whenever one of its values is copied into a box.
                            If InStr(1, spot.Comment, "Local spot", vbTextCompare) > 0 Then IsTypedExchange = True
                        End If
                        If Exchange1Text.Visible AndAlso Len(Exchange1Text.Text) = 0 Then
                            Exchange1Text.Text = spot.Exchange1
                            SetForOverwrite(Exchange1Text)
                            If InStr(1, spot.Comment, "Local spot", vbTextCompare) > 0 Then IsTypedExchange = True
                        End If
                        If SSExchange.Visible AndAlso (Len(SSExchange.Text) = 0 And Len(Trim(spot.Exchange1)) > 0) Then
                            SSExchange.Text = Trim(spot.Exchange1) & " "
                            If InStr(1, spot.Comment, "Local spot", vbTextCompare) > 0 Then IsTypedExchange = True
                        End If
                        ' The grid text is copied from the spot even when the grid box is hidden;
                        ' only SetForOverwrite depends on visibility.
                        If Len(GridSquareText.Text) = 0 Then
                            GridSquareText.Text = spot.GridSquare
                            If GridSquareText.Visible Then SetForOverwrite(GridSquareText)
                            If InStr(1, spot.Comment, "Local spot", vbTextCompare) > 0 Then IsTypedExchange = True
                        End If
                        If MiscText.Visible AndAlso Len(MiscText.Text) = 0 Then
                            Select Case Station.CurrentContest.Name
                                ' These LZ contests never take MiscText from a spot.
                                Case "LZOPEN", "LZFIELD60", "LZDOMESTIC", "LZBALCHIK"
                                Case Else
                                    MiscText.Text = spot.MiscText
                                    SetForOverwrite(MiscText)
                                    If InStr(1, spot.Comment, "Local spot", vbTextCompare) > 0 Then IsTypedExchange = True
                            End Select
                        End If
                        If NameText.Visible AndAlso Len(NameText.Text) = 0 Then
                            NameText.Text = spot.name
                            SetForOverwrite(NameText)
                            If InStr(1, spot.Comment, "Local spot", vbTextCompare) > 0 Then IsTypedExchange = True
                        End If
                        If RcvNrText.Visible AndAlso (Len(RcvNrText.Text) = 0 And spot.NR > 0) Then
                            ' In WAE contests the received-number box is set to empty rather than
                            ' to the spot number, so a spot NR never lands there. Elsewhere, any
                            ' spot NR above zero is used.
                            If InStr(Station.CurrentContest.Name, "WAE") > 0 Then
                                RcvNrText.Text = ""
                            Else
                                RcvNrText.Text = spot.NR
                            End If
                            If InStr(1, spot.Comment, "Local spot", vbTextCompare) > 0 Then IsTypedExchange = True
                        End If
                    End If
                End If

                ' The contest object gets ct, the dupe state and four boxes, so contest-specific
                ' filling runs after history and spots. If MiscText is still empty afterwards, it
                ' is refilled from ct.MiscText.
                Station.CurrentContest.SpacePressed(ct, lbl_Dupe.Visible, Exchange1Text, SectionText, CQZoneText, GridSquareText)
                If MiscText.Visible AndAlso Len(MiscText.Text) = 0 Then
                    If MiscText.Text <> ct.MiscText Then MiscText.Text = ct.MiscText
                    SetForOverwrite(MiscText)
                End If

                ' The bearing uses the history locator only when the grid box is hidden. A grid
                ' copied from a spot is not used here.
                If GridSquareText.Visible = False Then
                    ' historyLocator is filled only when the history lookup ran and was
                    ' valid. Otherwise it is still empty.
                    SetBearingText(historyLocator, False)
                End If

                If UserInfo.Visible Then
                    ' When history lookup is on, the lookup done above is reused, including its
                    ' retry with the normalized call. Otherwise the raw call is looked up just to
                    ' fill the user info box.
                    If Not IsCallHistoryLookup Then
                        'Do a lookup of call history
                        ct.CallHist.Lookup((CallSign.Text))
                    End If
                    If ct.CallHist.CallHistoryValid Then
                        UserInfo.Text = ct.CallHist.UserText
                    End If
                End If
            End If

            ' ========  LOOKUP CALL WITH EXTERNAL PROGRAM =========================================================
            Static priorcall As String = ""
            ' priorcall is Static, so it keeps its value between calls. The external lookup is
            ' broadcast only when the call differs from the one last broadcast, so repeated Tabs
            ' on the same call send nothing. This runs in every QTC mode, but only when the call
            ' box holds text.
            If priorcall <> CallSign.Text Then
                priorcall = CallSign.Text
                ct.BroadcastExternalLookupIfEnabled()
            End If

        End If
    End Sub

End Class
End Namespace
