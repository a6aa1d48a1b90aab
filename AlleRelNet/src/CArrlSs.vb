' Implements the Sweepstakes contest rules for the logger host, with CW and SSB variants. Every
' contact scores two points and sections are the only multiplier; the host finds section
' multipliers through the SQL fragments built here. Most of the work is in InterpretSSExchange,
' which Exchange1Changed calls as the operator types into the single combined exchange box. It
' parses that free text right to left into serial number, precedence, callsign, check and section
' on the contact object, and UpdateContactInfoFromContact rebuilds the box text in a form the
' parser reads back. Initialize must run first, because it stores the host API that section
' lookups go through.
Imports AlleRel.Net.AlleRelCommon

Namespace AlleRel.Net
Friend Class CArrlSs
    Inherits IContest

    ''' <summary>
    ''' Untyped wrapper over the shared api field; the setter casts, so assigning anything that is
    ''' not a ContestPlugInAPI fails at run time.
    ''' </summary>
    Private Property LoggerAPI() As Object
        Get
            Return api
        End Get
        Set(value As Object)
            api = CType(value, ContestPlugInAPI)
        End Set
    End Property

    Friend Overrides ReadOnly Property CabrilloSubmissionEmailAddress As String
        Get
            ' Only a mode category of exactly "CW" picks the CW submission address; SSB and any
            ' other value get the phone address.
            If AlleRelCommon.Station.CurrentContestInstance.ModeCategory = "CW" Then
                Return "Contest Sponsor <SSCW@arrl.org>"
            Else
                Return "Contest sponsor <SSPhone@arrl.org>"
            End If
        End Get
    End Property

    Friend Overrides ReadOnly Property MultWindowType As String
        Get
            Return "Section"
        End Get
    End Property

    ''' <summary>
    ''' Registers both mode variants with the host and keeps the API reference, which
    ''' InterpretSSExchange later uses for section lookups; calling it twice simply re-registers and
    ''' overwrites the stored reference.
    ''' </summary>
    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)
        api = interface_Renamed
        api.AddChgContest("SSCW", "ARRL Sweepstakes CW (November)", "ARRL-SS-CW", "CW", 1, "Sect", "N/A", "N/A", 2, 2, "3.0")
        api.AddChgContest("SSSSB", "ARRL Sweepstakes SSB (November)", "ARRL-SS-SSB", "SSB", 1, "Sect", "N/A", "N/A", 2, 2, "3.0")
        UsesDigitalTimeRoutine = False
    End Sub

    ''' <summary>
    ''' Always shows own-country stations, since nearly every contact here is within the US and
    ''' Canada.
    ''' </summary>
    Friend Overrides Function IsShowMyCountryStations() As Boolean

        'SS doesn't care about any country.  Won't do dxcc countries of the US & Canada
        'The pages say that US & Canada stations should not contact each other for there
        'is no point (either sweepstakes exchange or CQ/ITU rate zones on VY2 & Alaska)
        'So we could just do everything on that basis.
        'For now dxcc stuff not checked as we don't contact anybody with our exchange
        'in this contest.  For those in VE or W we don't have dxcc prefixes.
        Return True
    End Function

    Friend Overrides Function SelfSpotAllowed() As Boolean
        Return True
    End Function
    Friend Overrides Function IsShowWARCBands() As Boolean
        Return False
    End Function

    Friend Overrides Function ZoneType() As String
        Return "CQ"
    End Function

    ''' <summary>
    ''' The sent exchange is passed through unchanged; this contest adds no formatting of its own.
    ''' </summary>
    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
        Return (aStr)
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return (False)
    End Function

    Friend Overrides Function Nummults() As Short
        Return (1)
    End Function

    ''' <summary>
    ''' Flat scoring: every contact is worth 2 points regardless of band, mode or station, so c is
    ''' ignored.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer
        Return 2
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function SectionADIFName() As String
        Return "ARRL_SECT"
    End Function

    ''' <summary>
    ''' Builds the WHERE-clause fragment the host uses to test whether a section is already worked;
    ''' "EXIT" is the sentinel for there being nothing to test, returned when the section is empty
    ''' or the object is neither a spot nor a contact.
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        Dim MultSqlStr As String
        Dim tmp As String

        MultSqlStr = "EXIT"

        Select Case TypeName(c)
            Case "PacketSpot"
                tmp = CStr(c.Sect)
                If Len(tmp) <> 0 Then
                    ' Single quotes are doubled so a section value can't end the SQL string
                    ' literal early, e.g. O'X becomes 'O''X'.
                    MultSqlStr = " Sect = " & Chr(39) & tmp.Replace("'", "''") & Chr(39)
                End If

            Case "Contact"
                If Len(c.Sect) <> 0 Then
                    MultSqlStr = " Sect = " & Chr(39) & CStr(c.Sect).Replace("'", "''") & Chr(39)
                End If
        End Select


        Return MultSqlStr

    End Function

    ''' <summary>
    ''' Reports only the first problem found, checked in exchange order (serial, precedence, check,
    ''' section); an empty result means the exchange is complete. NR 0 and CK -1 are the "not
    ''' entered" markers set by InterpretSSExchange.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String

        Dim tmpStr As String = ""

        If c.NR = 0 Then
            tmpStr = "Missing/Invalid Serial Number"
        ElseIf Len(c.Prec) = 0 Then
            tmpStr = "Missing/Invalid Precedence"
        ElseIf c.CK = -1 Then
            tmpStr = "Missing/Invalid Check"
        ElseIf Len(c.Sect) = 0 Then
            tmpStr = "Missing/Invalid Section"
        End If

        Return tmpStr

    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        CreateKeysSQLString = " "
    End Function

    ''' <summary>
    ''' Defines the log grid columns in display order, each with its width; Section is followed by
    ''' the multiplier flag because sections are the only multiplier.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim [CObj] As LogItems
        [CObj] = CObj_Renamed

        [CObj].Add(LogItem.LogItemNameType.Timestamp, 1500)
        [CObj].Add(LogItem.LogItemNameType.CallSign, 1200)
        [CObj].Add(LogItem.LogItemNameType.Frequency, 900)
        [CObj].Add(LogItem.LogItemNameType.SentNR, 600)
        [CObj].Add(LogItem.LogItemNameType.NR, 600)
        [CObj].Add(LogItem.LogItemNameType.Prec, 500)
        [CObj].Add(LogItem.LogItemNameType.CK, 500)
        [CObj].Add(LogItem.LogItemNameType.Section, 600)
        [CObj].Add(LogItem.LogItemNameType.IsMultiplier1, 400)
        [CObj].Add(LogItem.LogItemNameType.Points, 500)
    End Sub

    ''' <summary>
    ''' With no callsign yet, returns the column header line; otherwise a one-line summary of the
    ''' contact, leaving out the check when CK is -1 and padding it to two digits otherwise.
    ''' </summary>
    Friend Overrides Function FrameText(ByRef c As Object) As String
        Dim tempString As String

        If Len(c.CallSign) = 0 Then
            tempString = "Snt Nr           Nr  Prec  CK  Section"
        Else
            If c.CK = -1 Then
                tempString = Trim("Snt Nr           " & c.NR & c.Prec & " " & c.CallSign & " " & c.Sect)
            Else
                tempString = Trim("Snt Nr           " & c.NR & c.Prec & " " & c.CallSign & " " & Format(c.CK, "00") & " " & c.Sect)
            End If
        End If

        Return tempString

    End Function

    ''' <summary>
    ''' The entry window has just a sent-number label and one free-text exchange box; every received
    ''' field is parsed out of that box.
    ''' </summary>
    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim [CObj] As LogItems
        [CObj] = CObj_Renamed

        [CObj].Add(LogItem.LogItemNameType.SntNrText, 600)
        [CObj].Add(LogItem.LogItemNameType.SSExchange, 2000)
    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)
        InterpretSSExchange(c, ExchTextBox)
    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object,
                                      ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object,
                                      ByRef GridSquareTextBox As Object)
        ' we don't do this in sweeps contests
    End Sub

    ''' <summary>
    ''' Rebuilds the exchange box from the contact, skipping unset fields. Example: NR 5, Prec "A",
    ''' CK 8, Sect "CT" gives "005A 08 CT ", which InterpretSSExchange parses back to the same
    ''' values. The trailing space lets the operator keep typing straight after it.
    ''' </summary>
    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)

        Dim tmpstr As String = ""

        If c.NR > 0 Then
            tmpstr = tmpstr & Format(c.NR, "000")
        End If

        If Len(c.Prec) > 0 Then
            tmpstr = tmpstr & c.Prec
        End If

        If c.CK <> -1 Then
            If tmpstr.Trim.Length = 0 Then
                tmpstr = Format(c.ck, "00")
            Else
                tmpstr = tmpstr & " " & Format(c.CK, "00")
            End If
        End If

        If Len(c.Sect) > 0 Then
            If tmpstr.Trim.Length = 0 Then
                tmpstr = c.Sect
            Else
                tmpstr = tmpstr & " " & c.Sect
            End If
        End If

        ExchTextBox.Text = tmpstr & " "

    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
    End Sub

    ''' <summary>
    ''' Tokens are taken from the end of the text, so when a field appears twice the rightmost value
    ''' wins. The flags and the Len(prec)/Len(Sectnum) tests stop later, more leftward tokens from
    ''' overwriting it.
    ''' </summary>
    Private Sub InterpretSSExchange(ByRef c As Object, ByRef ExchTextBox As Object)
        ' This is an OO language. We should have objects for all of our major data types.
        ' This routine should parse a combined exchange field that we will refer to as an ARRL SS contact
        ' into the 4 fields for a contact, NR, Check, Prec, and Section.
        ' c is a contact struct that we will fill in with the data we get.  Some fields may not be parsed out
        ' and left for the user to fill in later.
        Dim ETextBox As String
        Dim secstr As String
        Dim Sectnum As String
        Dim prec As String
        Dim token As String
        Dim prevToken As String
        Dim aStr As String
        Dim lookupStr As String

        Dim bGotSection As Boolean
        Dim bGotCall As Boolean
        Dim bGotNR As Boolean

        bGotSection = False
        ETextBox = ExchTextBox.Text
        aStr = ""
        Sectnum = ""
        secstr = ""
        ' Starts from the contact's existing section, so text with no recognisable section keeps
        ' what was there.
        If c.Sect.Length = 0 Then
            secstr = ""
        Else
            secstr = c.sect
        End If

        prec = ""

        bGotCall = False
        bGotNR = False

        Do While Len(Trim(ETextBox)) > 0

            ' Each pass removes one token, or two when a pair is merged below, so the loop ends
            ' once the text is used up.
            token = LastToken(ETextBox, " ")
            ETextBox = AllButLastToken(ETextBox, " ")
            prevToken = LastToken(ETextBox, " ")

            'Handle the common case of a contact rcvd P 64, .nr = 64, .prec = "P" (set prec to P & NR to P64
            If Len(token) = 1 AndAlso isalpha(token) AndAlso IsNumeric(prevToken) Then
                token = prevToken & token
                ETextBox = AllButLastToken(ETextBox, " ")
            ElseIf Len(token) < 4 AndAlso Len(token) >= 2 AndAlso AllAlpha(token) AndAlso IsNumeric(prevToken) Then
                token = prevToken & token
                ETextBox = AllButLastToken(ETextBox, " ")
            End If

            Select Case True
                ' Digits followed by one non-digit, e.g. "123A": the digits become the serial
                ' number and the letter is offered as precedence.
                Case Len(token) > 1 And Not IsNumeric(Mid(token, Len(token))) And IsNumeric(Mid(token, 1, Len(token) - 1))
                    If Not bGotNR Then
                        aStr = CStr(Val(Mid(token, 1, Len(token) - 1)))
                        bGotNR = True
                    End If
                    If Len(prec) = 0 Then
                        prec = ValidatePrec(Mid(token, Len(token)))
                    End If

                ' Tested after the serial-plus-letter case, so "123A" is never taken as a
                ' callsign; IsCallsign needs a letter first, which keeps "08CT" out of this case
                ' too.
                Case IsCallsign(token)
                    If Not bGotCall Then
                        c.CallSign = token
                        bGotCall = True
                    End If

                ' Two digits then letters, e.g. "08CT": check 08 and section CT. The section
                ' counts only if the host lookup returns a non-empty value.
                Case Len(token) > 3 AndAlso Not IsNumeric(token) AndAlso IsNumeric(Left(token, 2)) AndAlso AllAlpha(Mid(token, 3))
                    If Len(Sectnum) = 0 Then
                        Sectnum = Left(token, 2)      'Sectnum only means has a call section
                    End If
                    If Not bGotSection Then
                        lookupStr = api.ValidateViaLookup("SECTION", Mid(token, 3))
                        If lookupStr.Length > 0 Then
                            secstr = lookupStr
                            bGotSection = True
                        End If
                    End If

                ' One digit then letters, e.g. "8CT": check 8 with section CT, for checks sent
                ' without a leading zero.
                Case Len(token) > 2 AndAlso Not IsNumeric(token) AndAlso IsNumeric(Left(token, 1)) AndAlso AllAlpha(Mid(token, 2))
                    If Len(Sectnum) = 0 Then
                        Sectnum = Left(token, 1)
                    End If
                    If Not bGotSection Then
                        lookupStr = api.ValidateViaLookup("SECTION", Mid(token, 2))
                        If lookupStr.Length > 0 Then
                            secstr = lookupStr
                            bGotSection = True
                        End If
                    End If

                ' A single non-zero digit or a number of three or more digits is taken as the
                ' serial; two-digit numbers fall through because they could be either a serial or
                ' a check.
                Case IsNumeric(token) AndAlso Len(token) = 1 AndAlso Val(token) > 0, IsNumeric(token) And Len(token) > 2
                    If Not bGotNR Then
                        aStr = token
                    End If
                    bGotNR = True

                ' A two-digit number (or a lone 0) seen after a check is already known is kept as
                ' a tentative serial, but does not set bGotNR, so a clearer serial further left
                ' still replaces it.
                Case IsNumeric(token) And Len(Sectnum) > 0 And Not bGotNR    'Note token is numeric but lacks leading 0 expected by NR field
                    If Len(aStr) = 0 Then   'only do this if we haven't already got a full number
                        aStr = token   'Ambiguity.  Could be NR or a Check digit field
                    End If

                ' With no check yet, a leftover two-digit number is taken as the check.
                Case IsNumeric(token)
                    If Len(Sectnum) = 0 Then
                        Sectnum = token    'Only one item numerical and no section prefix.  Must be a check digit
                    End If

                ' Any other multi-character text is tried as a bare section name through the host
                ' lookup.
                Case Len(token) > 1
                    If Not bGotSection Then
                        lookupStr = api.ValidateViaLookup("SECTION", token)
                        If lookupStr.Length > 0 Then
                            secstr = lookupStr
                            bGotSection = True
                        End If
                    End If

                ' A single non-digit character can only be the precedence; letters ValidatePrec
                ' rejects leave it empty.
                Case Else
                    If Len(prec) = 0 Then
                        prec = ValidatePrec(token)
                    End If
            End Select

        Loop
        ' CK -1 marks "no check"; NR is capped at 10000 and CK at 99, and a serial that never
        ' parsed gives Val("") = 0, the "missing" marker QsoErrorString looks for.
        c.CK = -1
        c.NR = Min(CInt(Val(aStr)), 10000)
        If Len(Sectnum) > 0 Then
            c.CK = Min(CInt(Val(Sectnum)), 99)
        End If
        c.Sect = secstr
        c.prec = prec
    End Sub

    ''' <summary>
    ''' Accepts only the six precedence letters, in either case, and returns them upper-cased;
    ''' anything else returns an empty string, so the caller's Len(prec) = 0 test lets a later token
    ''' try again.
    ''' </summary>
    Private Function ValidatePrec(ByRef aStr As String) As String

        Dim tmpstr As String

        tmpstr = SharedCode.UCase(aStr)

        If (tmpstr = "A" OrElse tmpstr = "B" OrElse tmpstr = "Q" OrElse
            tmpstr = "U" OrElse tmpstr = "M" OrElse tmpstr = "S") Then
            ValidatePrec = SharedCode.UCase(aStr)
        Else
            ValidatePrec = ""
        End If

    End Function

    ''' <summary>
    ''' A rough callsign test: anything after the first "/" is ignored, and the rest needs at least
    ''' three characters, an upper-case letter at each end and a digit somewhere between. Example:
    ''' "K1ABC/7" is checked as "K1ABC" and passes; "ABC" fails for having no digit.
    ''' </summary>
    Private Function IsCallsign(ByRef aCall As String) As Boolean
        Dim tmpstr As String
        Dim tmpint As Short
        Dim chrStr As String

        tmpstr = aCall
        IsCallsign = False

        tmpint = InStr(tmpstr, "/")
        If tmpint > 0 Then
            tmpstr = Mid(tmpstr, 1, tmpint - 1)
        End If

        If Len(tmpstr) < 3 Then
            Exit Function
        End If

        chrStr = Mid$(tmpstr, 1, 1)
        If chrStr < "A" OrElse chrStr > "Z" Then
            Exit Function
        End If

        chrStr = Mid$(tmpstr, Len(tmpstr))
        If chrStr < "A" OrElse chrStr > "Z" Then
            Exit Function
        End If

        'Need to have some digit in there
        For tmpint = 2 To Len(tmpstr) - 1
            If IsNumeric(Mid(tmpstr, tmpint, 1)) Then
                IsCallsign = True
                Exit For
            End If
        Next tmpint

    End Function

    ''' <summary>
    ''' Version string is major.minor.revision of the running assembly; the build number is left
    ''' out.
    ''' </summary>
    Friend Overrides Function Version() As String
        Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Return ("")
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        Return 4
    End Function

    ''' <summary>
    ''' Default sent exchange: precedence, check and the station's section, in an order the parser
    ''' accepts.
    ''' </summary>
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        Return ("A 98 " & Station.ARRLSection)
    End Function

    ''' <summary>
    ''' Returns True only for the listed prefixes. For island and Alaskan prefixes it also fills in
    ''' a default section when the operator has not entered one.
    ''' </summary>
    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean

        Select Case c.CountryPrefix
            Case "K", "VE", "KG4"
                Return True
            Case "KP1", "KP5"
                Return True
            Case "KH0", "KH1", "KH2", "KH3", "KH4", "KH5", "KH5K", "KH6", "KH7K", "KH8", "KH9"
                IsWorkable = True
                If c.sect.length = 0 Then
                    c.sect = "PAC"
                End If
            Case "KL"
                IsWorkable = True
                If c.sect.length = 0 Then
                    c.sect = "AK"
                End If
            Case "KP2"
                IsWorkable = True
                If c.sect.length = 0 Then
                    c.sect = "VI"
                End If
            Case "KP4"
                IsWorkable = True
                If c.sect.length = 0 Then
                    c.sect = "PR"
                End If
            Case Else
                Return False
        End Select

    End Function

    Friend Overrides Function SpecialInstructions() As String
        Return ("")
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        Return ("")
    End Function

    ''' <summary>
    ''' Weekday with Saturday as day 1 steps back to the Saturday on or before dte (a Saturday stays
    ''' put, a Friday goes back six days), and adding 0.875 of a day gives 21:00 on that Saturday.
    ''' </summary>
    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        StartOfContest = Date.FromOADate(CDate(Format((dte), "yyyy-MM-dd")).ToOADate - Weekday(dte,
             FirstDayOfWeek.Saturday) + 1 + 0.875)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' The contest runs 1.25 days, i.e. 30 hours, from the computed start, ending at 03:00 on
        ' the Monday.
        EndOfContest = Date.FromOADate(StartOfContest(dte).ToOADate + 1.25)
    End Function

    ''' <summary>
    ''' Each section counts once for the whole contest, not once per band.
    ''' </summary>
    Friend Overrides Function IsMultPer(ByRef m As Short) As IContest.MultPer
        Return IContest.MultPer.OncePerContest
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        Return 30
    End Function
    Friend Overrides Function UsesWAECountries() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Second and third multiplier queries always return the "no query" sentinel, since Nummults
    ''' reports a single multiplier.
    ''' </summary>
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        Return ("EXIT")
    End Function
    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        Return ("EXIT")
    End Function
    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ("")
    End Function
    ''' <summary>
    ''' Score is points times the sum of the multiplier counts; only Mult1 is ever non-zero here.
    ''' Example: 100 contacts at 2 points each and 80 sections give 200 × 80 = 16000.
    ''' </summary>
    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer,
                                           ByRef mult2Count As Integer, ByRef Mult3Count As Integer) As Decimal
        Return (PointTotal * (Mult1Count + mult2Count + Mult3Count))
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Return ("")
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Return ("")
    End Function
    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        Return ("")
    End Function
    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        Return (False)
    End Function
    Friend Overrides Function GenericPrintStringHeader() As String
        Return ("")
    End Function

    ''' <summary>
    ''' kAllHFContestBands is passed straight to the host as the multiplier band set.
    ''' </summary>
    Friend Overrides Function MultiplierBands() As Short
        Return kAllHFContestBands
    End Function
    Friend Overrides Sub CallsignChanged(ByRef c As Object)
    End Sub

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub
End Class
End Namespace
