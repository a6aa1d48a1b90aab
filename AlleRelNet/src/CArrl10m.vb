' Scoring and entry rules for a 10 meter contest plug-in. Initialize registers the contest with
' the host API, and the host then calls the overrides to score contacts, build multiplier SQL
' filters, check exchanges and lay out log and entry windows. Stations split into two groups:
' those with country prefix K, KH6, KL, VE or XE (IsUSVEAKHIXE for the other station,
' IsMeUSVEAKHIXE for the operator) exchange a state or province, and all others exchange a serial
' number. Contacts are late-bound Objects, so fields such as Sect, NR, Exchange1 and CountryPrefix
' are resolved at run time.
Namespace AlleRel.Net
Friend Class CArrl10m
    Inherits IContest

    Public Sub New()
    End Sub

    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            Return "50SDC14PX"
        End Get
    End Property

    ''' <summary>
    ''' Stores the host API that SentExch, DefaultContestExchange, LogInfo, QsoErrorString and
    ''' IsMeUSVEAKHIXE use later, so it must run before any of them.
    ''' </summary>
    Friend Overrides Sub Initialize(ByRef interface_Renamed As ContestPlugInAPI)

        api = interface_Renamed

        api.AddChgContest("ARRL10M", "ARRL 10 Meter Contest", "ARRL-10", "Both", 3, "StateProvince", _
                               "CountryPrefix", "N/A", 2, 1, "3.0")
        UsesDigitalTimeRoutine = False
    End Sub
    Friend Overrides ReadOnly Property CabrilloSubmissionEmailAddress() As String
        Get
            Return "Contest sponsor <10Meter@arrl.org>"
        End Get
    End Property

    Friend Overrides Function SelfSpotAllowed() As Boolean
        Return True
    End Function

    Friend Overrides Function UseMult2AsSecondSingleMult() As Boolean
        Return True
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        Return False
    End Function

    Friend Overrides Function Nummults() As Short
        Return 2
    End Function

    ''' <summary>
    ''' Scores 4 for CW and 2 for phone, but only for contacts IsWorkable accepts; a CW contact on
    ''' band 28 gives 4, USB gives 2, and any contact on band 21 gives 0.
    ''' </summary>
    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer

        Dim pts As Integer = 0
        If IsWorkable(c) Then
            If Left(c.Mode, 2) = "CW" Then pts = 4 Else pts = 2  'phone
        End If
        Return pts
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

        c.Exchange1 = aStr
        ' Exchange1 always keeps the raw text; for the state/province group it is also the
        ' section, otherwise Val turns it into the serial, so "12A" gives 12 and "AB" gives 0.
        If IsUSVEAKHIXE(c) Then c.Sect = aStr Else c.NR = Val(aStr)
    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        Return c.Exchange1
    End Function

    ''' <summary>
    ''' Operators in the state/province group send the exchange configured in the host, and all
    ''' others send this contact's own serial.
    ''' </summary>
    Friend Overrides Function SentExch(ByRef c As Object) As String

        If IsMeUSVEAKHIXE() Then
            SentExch = api.ContestSentExch()
        Else
            SentExch = c.SentNR
        End If
    End Function

    Friend Overrides Function SectionADIFName() As String
        Return "STATE"
    End Function

    ''' <summary>
    ''' Doubles single quotes so a value like O'X becomes O''X inside the SQL literal; appending ""
    ''' turns Nothing into an empty string.
    ''' </summary>
    Private Shared Function SqlQuote(ByVal value As Object) As String
        Return Replace(value & "", "'", "''")
    End Function

    ''' <summary>
    ''' Returns "EXIT" when the contact cannot be a state/province multiplier: off band 28, a /MM
    ''' call, outside the group, or K/XE with both Sect and Exchange1 empty. Otherwise it returns a
    ''' WHERE fragment, e.g. K with Sect "OH" on USB gives "Sect = 'OH' and (Mode = 'USB' or Mode =
    ''' 'LSB')".
    ''' </summary>
    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        Dim w As String = ""
        MultSqlString = "EXIT"

        If c.band <> 28 Then Exit Function
        If Right(c.CallSign, 3) = "/MM" Then Exit Function

        If IsUSVEAKHIXE(c) Then

            Select Case c.CountryPrefix

                Case "K", "XE"

                    ' With no parsed section, the raw exchange text is matched instead.
                    If c.Sect.length > 0 Then
                        w = w & "Sect = '" & SqlQuote(c.Sect) & "'"
                        GoTo DoTheSubbiespotThingie

                    ElseIf c.Exchange1.length > 0 Then
                        w = w & "Exchange1 = '" & SqlQuote(c.Exchange1) & "'"
                        GoTo DoTheSubbiespotThingie

                    Else
                        Exit Function

                    End If


                Case "KH6"
                    If Len(c.Sect) > 0 Then
                        w = w & "Sect = '" & SqlQuote(c.Sect) & "'"
                        GoTo DoTheSubbiespotThingie
                    Else
                        ' A KH6 station with no section counts as HI, just as KL defaults to AK
                        ' below.
                        w = w & "Sect = 'HI'"
                        GoTo DoTheSubbiespotThingie
                    End If

                Case "KL"

                    If Len(c.Sect) > 0 Then
                        w = w & "Sect = '" & SqlQuote(c.Sect) & "'"
                        GoTo DoTheSubbiespotThingie

                    Else
                        w = w & "Sect = 'AK'"
                        GoTo DoTheSubbiespotThingie

                    End If
                Case "VE"
                    If Len(c.Sect) > 0 Then
                        w = w & "Sect = '" & SqlQuote(c.Sect) & "'"
                        GoTo DoTheSubbiespotThingie
                    Else
                        ' A VE station with no section is matched on whatever ValidateInLookup
                        ' returns for its WPX prefix.
                        w = w & "Sect = '" & ValidateInLookup("50SDC14PX", c.WPXPrefix, "", False) & "'"
                        GoTo DoTheSubbiespotThingie
                    End If

            End Select

        Else
            Exit Function
        End If

DoTheSubbiespotThingie:
        ' Any mode ending in SB matches both sidebands, so USB and LSB contacts share one
        ' multiplier under the once-per-mode rule.
        If Right(c.Mode, 2) = "SB" Then
            w = w & " and (Mode = 'USB' or Mode = 'LSB')"
        Else
            w = w & " and Mode = '" & SqlQuote(c.Mode) & "'"
        End If

        MultSqlString = w
    End Function

    ''' <summary>
    ''' Second multiplier: a /MM call counts only with region R1, R2 or R3 as its section,
    ''' state/province stations return "EXIT", and everyone else is keyed on country prefix, e.g. DL
    ''' on CW gives "CountryPrefix = 'DL' and Mode = 'CW'".
    ''' </summary>
    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        Dim w As String = ""
        MultSqlString2 = "EXIT"

        If c.band <> 28 Then Exit Function
        If Right(c.CallSign, 3) = "/MM" Then
            If Len(c.Sect) = 0 Then Exit Function
            If c.Sect <> "R1" And c.Sect <> "R2" And c.Sect <> "R3" Then Exit Function
            w = w & "Sect = '" & SqlQuote(c.Sect) & "'"
        ElseIf IsUSVEAKHIXE(c) Then
            Exit Function
        Else
            w = w & "CountryPrefix = '" & SqlQuote(c.CountryPrefix) & "'"

        End If

DoTheSubbiespotThingie:
        If Right(c.Mode, 2) = "SB" Then
            w = w & " and (Mode = 'USB' or Mode = 'LSB')"
        Else
            w = w & " and Mode = '" & SqlQuote(c.Mode) & "'"
        End If

        MultSqlString2 = w
    End Function

    ''' <summary>
    ''' An empty result means no error; the checks run in order and the first failure's message is
    ''' returned.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        Dim answer As String = ""
        Dim ctypfix As String = c.CountryPrefix

        ' Region codes R1 to R3 are accepted only from /MM calls.
        Select Case c.Sect
            Case "R1", "R2", "R3"
                If Right(c.CallSign, 3) <> "/MM" Then
                    answer = "Missing/Invalid Exch"
                    Return answer
                End If
        End Select


        ' A /MM call must carry a region code and then goes on to the exchange checks.
        If Right(c.CallSign, 3) = "/MM" Then

            If Not (c.Sect <> "R1" And c.Sect <> "R2" And c.Sect <> "R3") Then GoTo CheckExchange
            answer = "Missing/Invalid Exch"
            Return answer
        End If


        ' A state/province station passes on only when no serial was parsed (NR is 0); a numeric
        ' exchange such as "15" yields "Missing/Invalid State/Prov".
        If IsUSVEAKHIXE(c) Then


            If c.NR = 0 Then GoTo CheckExchange
            answer = "Missing/Invalid State/Prov"
            Return answer

        End If

        Select Case c.CountryPrefix

            ' For these prefixes a section that the lookup validates moves the contact to prefix K
            ' and asks it to recompute its points, returning no error.
            Case "KP2", "KP4", "KH2", "KH8", "KH0"
                If c.Sect = "" Then GoTo CheckExchange
                Dim b As String
                Dim retVal As String
                With api
                    b = "50SDC14PX"
                    retVal = .ValidateViaLookup(b, c.sect)
                End With
                If Len(retVal) = 0 Then GoTo CheckExchange
                c.CountryPrefix = "K"
                c.ComputePoints()
                Return answer

            ' Other DX stations must send a serial, so any section text is an error.
            Case Else
                If c.Sect <> "" Then
                    answer = "Missing/Invalid Serial #"
                    Return answer
                End If

        End Select


' An empty exchange fails, and so does a non-numeric one with no section, e.g. Exchange1 "ZZ" with
' Sect "" gives "Missing/Invalid Section".
CheckExchange:
        If Len(c.Exchange1) = 0 Then
            answer = "Missing/Invalid Exch"
            Return answer
        End If


        If Not IsNumeric(c.Exchange1) And c.Sect = "" Then
            answer = "Missing/Invalid Section"
            Return answer
        End If

        Return answer
    End Function

    ''' <summary>
    ''' Operators outside the state/province group get an extra SentNR column because they send
    ''' serials; the Mode column appears only in the MIXED mode category.
    ''' </summary>
    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)
        Dim LogForm As LogItems = DirectCast(CObj_Renamed, LogItems)

        If IsMeUSVEAKHIXE() Then
            LogForm.Add(LogItem.LogItemNameType.Timestamp, 1500)
            LogForm.Add(LogItem.LogItemNameType.CallSign, 1200)
            LogForm.Add(LogItem.LogItemNameType.Frequency, 900)
            If api.ModeCategory = "MIXED" Then
                LogForm.Add(LogItem.LogItemNameType.Mode, 500)
            End If
            LogForm.Add(LogItem.LogItemNameType.SentReport, 500)
            LogForm.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        Else
            LogForm.Add(LogItem.LogItemNameType.Timestamp, 1500)
            LogForm.Add(LogItem.LogItemNameType.CallSign, 1200)
            LogForm.Add(LogItem.LogItemNameType.Frequency, 900)
            If api.ModeCategory = "MIXED" Then
                LogForm.Add(LogItem.LogItemNameType.Mode, 500)
            End If
            LogForm.Add(LogItem.LogItemNameType.SentReport, 500)
            LogForm.Add(LogItem.LogItemNameType.SentNR, 600)
            LogForm.Add(LogItem.LogItemNameType.ReceiveReport, 500)
        End If
        LogForm.Add(LogItem.LogItemNameType.Exchange1, 600)
        LogForm.Add(LogItem.LogItemNameType.IsMultiplier1, 400)
        LogForm.Add(LogItem.LogItemNameType.IsMultiplier2, 400)
        LogForm.Add(LogItem.LogItemNameType.CountryPrefix, 500)
        LogForm.Add(LogItem.LogItemNameType.Points, 400)

    End Sub

    ''' <summary>
    ''' Header text follows the same split as EntryWindowInfo, with a SentNR column only for
    ''' operators who send serials.
    ''' </summary>
    Friend Overrides Function FrameText(ByRef c As Object) As String

        If IsMeUSVEAKHIXE() Then
            FrameText = "Snt        Rcv       Exch"

        Else
            FrameText = "Snt      SentNR    Rcv      Exch"
        End If
    End Function
    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)
        Dim EntryWindow As LogItems = DirectCast(CObj_Renamed, LogItems)

        EntryWindow.Add(LogItem.LogItemNameType.SNTText, 550)
        If Not IsMeUSVEAKHIXE() Then EntryWindow.Add(LogItem.LogItemNameType.SntNrText, 600)
        EntryWindow.Add(LogItem.LogItemNameType.RCVText, 550)
        EntryWindow.Add(LogItem.LogItemNameType.Exchange1Text, 800)

    End Sub

    ''' <summary>
    ''' Routes typed text: /MM calls and R1 to R3 go straight to the section, numbers become the
    ''' serial with the section cleared, and anything else is normalised by the lookup and written
    ''' to both Sect and Exchange1.
    ''' </summary>
    Friend Overrides Sub Exchange1Changed(ByRef c As Object, ByRef ExchTextBox As Object)

        If Right(c.CallSign, 3) = "/MM" Then
            c.Sect = ExchTextBox.Text
            c.NR = 0
            Return
        End If

        Select Case ExchTextBox.Text

            Case "R1", "R2", "R3"
                c.Sect = ExchTextBox.Text
                c.NR = 0
                Return
            Case Else
                'nop
        End Select

        If IsNumeric(ExchTextBox.Text) Then
            c.NR = Val(ExchTextBox.Text)
            c.Sect = ""
        Else
            Dim sectx As String = ValidateInLookup("50SDC14PX", ExchTextBox.Text, "", False)
            c.Sect = sectx
            c.Exchange1 = sectx
            c.NR = 0
        End If
    End Sub

    ''' <summary>
    ''' Pre-fills an empty exchange for state/province stations only, trying call history, then the
    ''' VE lookup, then HI for KH6 and AK for KL; the first non-empty value is selected for
    ''' overwrite, and typed text is never replaced.
    ''' </summary>
    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object, ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)

        If Len(ExchTextBox.Text) > 0 Then Return
        If Not IsUSVEAKHIXE(c) Then Return
        If IsCallHistoryLookup Then
            If c.callhist.state.length > 0 Then ExchTextBox.Text = c.CallHist.state
            If Len(ExchTextBox.Text) > 0 Then
                SetForOverwrite(ExchTextBox, "")
                Return
            End If
        End If
        If c.IsVE Then
            ExchTextBox.Text = ValidateInLookup("50SDC14PX", c.WPXPrefix, "", False)
            If Len(ExchTextBox.Text) > 0 Then
                SetForOverwrite(ExchTextBox, "")
                Return
            End If
        End If
        If c.CountryPrefix = "KH6" Then
            ExchTextBox.Text = "HI"
            If Len(ExchTextBox.Text) > 0 Then
                SetForOverwrite(ExchTextBox, "")
                Return
            End If
        End If

        If c.CountryPrefix = "KL" Then
            ExchTextBox.Text = "AK"
            If Len(ExchTextBox.Text) > 0 Then
                SetForOverwrite(ExchTextBox, "")
            End If
        End If

    End Sub

    ''' <summary>
    ''' A serial of 0 is taken to mean no serial, so the section is shown instead.
    ''' </summary>
    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As System.Windows.Forms.TextBox)

        If c.NR = 0 Then
            ExchTextBox.Text = c.Sect
        Else
            ExchTextBox.Text = c.NR
        End If

    End Sub

    ''' <summary>
    ''' State/province operators default to their own state from the host; all others default to the
    ''' literal "#".
    ''' </summary>
    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String

        If IsMeUSVEAKHIXE() Then
            DefaultContestExchange = api.MyState
        Else
            DefaultContestExchange = "#"
        End If

    End Function

    ''' <summary>
    ''' Only band 28 contacts in phone or CW modes count, which also makes ComputePoints return 0
    ''' for every other contact.
    ''' </summary>
    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean

        Return (c.Band = 28 AndAlso (IsPhoneMode(c.mode) Or IsCWMode(c.mode)))
    End Function

    ''' <summary>
    ''' Every multiplier counts once per mode, whatever m is.
    ''' </summary>
    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        Return (MultPer.Oncepermode)
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Return "S-P,Cty"
    End Function

    ''' <summary>
    ''' Multipliers are tied to the single band that BandIndexFor gives for 28500, matching the band
    ''' 28 checks elsewhere.
    ''' </summary>
    Friend Overrides Function MultiplierBands() As Short
        Return BandIndexFor(28500)
    End Function

    ''' <summary>
    ''' The operator is in the state/province group when the host reports US/VE or the operator's
    ''' own prefix is XE, KL or KH6.
    ''' </summary>
    Friend Function IsMeUSVEAKHIXE() As Boolean
        IsMeUSVEAKHIXE = True
        If True = api.IsUSVE OrElse
            True = (api.MyCountryPrefix = "XE") OrElse
            True = (api.MyCountryPrefix = "KL") OrElse
            True = (api.MyCountryPrefix = "KH6") Then Return True
        Return False
    End Function

    ''' <summary>
    ''' The result starts as True and the listed prefixes leave it there; any other prefix, e.g. DL,
    ''' returns False.
    ''' </summary>
    Friend Function IsUSVEAKHIXE(ByRef c As Object) As Boolean

        IsUSVEAKHIXE = True
        Select Case c.CountryPrefix

            Case "K", "KH6", "KL", "VE", "XE"
                'nop
            Case Else : Return False
        End Select
    End Function

    Friend Overrides Function IsMixedSerialNumberContest() As Boolean

        Return True
    End Function

    ''' <summary>
    ''' Lists the same lookup type that ValidateInLookup uses, so the offered exchanges and the
    ''' validation draw on the same rows.
    ''' </summary>
    Friend Overrides Function ExchLookupQuery() As String
        Return "Select Key from lookup where type = '50SDC14PX'"
    End Function

    Friend Overrides Function SCPTextBoxName() As String
        Return "EXCHANGE1"
    End Function


End Class
End Namespace
