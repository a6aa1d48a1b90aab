' Contest plug-in for the North American Sprint in CW mode. It registers itself through the
' plug-in API and then supplies exchange formatting, QSO validation, multiplier and dupe SQL
' fragments, scoring, and window layouts. Much of its behaviour branches on the active contest
' name. The SPRINTNS and SPRINTLADD variants use the "50SDC8P" section list, count multipliers
' once per band and accept KH6, 9Y, PJ4, P4 and PJ2 alongside North America. The plain form uses
' once-per-contest multipliers. Many members read api, so Initialize must run first. MultSqlString
' relies on QsoErrorString normalising c.Sect before it builds its filter.
Imports System.Math

Namespace AlleRel.Net
Friend Class CNASprintCW
    Inherits IContest
    ''' <summary>
    ''' Returns the name of the section list shown in the multiplier window, choosing between the
    ''' two lists by contest variant.
    ''' </summary>
    Friend Overrides ReadOnly Property MultWindowType() As String
        Get
            If IsSprintNsLadd() Then
                Return "50SDC8P"
            Else
                Return "49S8P"
            End If

        End Get
    End Property

    Friend Overrides Sub Initialize(ByRef [interface] As ContestPlugInAPI)
        api = [interface]
        api.AddChgContest("SPRINTCW", "North American Sprint - CW", "NA-SPRINT-CW", "CW", 2, "Sect", "N/A", "N/A", 2, 2, "2.0")
        UsesDigitalTimeRoutine = False
    End Sub
    Friend Overrides Function IsShowMyCountryStations() As Boolean
        Return True
    End Function
    Friend Overrides Function IsShowWARCBands() As Boolean
        Return False
    End Function

    Friend Overrides Function ZoneType() As String
        Return "CQ"
    End Function

    ''' <summary>
    ''' Passes the sent exchange through unchanged.
    ''' </summary>
    Friend Overrides Function SetSentExch(ByRef aStr As Object) As String
        Return aStr
    End Function

    Friend Overrides Function IsCQZoneMultContest() As Boolean
        'Not needed for this contest.
        Return False
    End Function

    ''' <summary>
    ''' Only one multiplier type, sections, is counted; MultSqlString2 and MultSqlString3 always
    ''' return the "EXIT" sentinel.
    ''' </summary>
    Friend Overrides Function Nummults() As Short
        Return 1
    End Function

    Friend Overrides Function ComputePoints(ByRef c As Object) As Integer

        Return 1
    End Function

    Friend Overrides Sub SetRcvdExch(ByRef aStr As String, ByRef c As Object)

    End Sub

    Friend Overrides Function RcvdExch(ByRef c As Object) As String
        ' Pads the serial to four digits, e.g. NR 7, name "BOB", section "CA" gives "0007 BOB CA".
        Return Format(c.NR, "0000") & " " & c.name & " " & c.Sect
    End Function

    Friend Overrides Function SentExch(ByRef c As Object) As String
        ' Drops the first three characters of the configured sent exchange, which
        ' DefaultContestExchange fills with the "001" placeholder, and puts the real serial in
        ' their place. For example, SentNR 12 with "001 JOE OH" gives "0012" & " JOE OH" = "0012
        ' JOE OH".
        Return Format(c.SentNR, "0000") & Mid(api.ContestSentExch(), 4)
    End Function

    Friend Overrides Function SectionADIFName() As String
        Return "STATE"
    End Function

    Friend Overrides Function MultSqlString(ByRef c As Object) As String
        ' "EXIT" means no multiplier query. It is returned for stations outside the accepted area,
        ' for sections shorter than two characters, and for contacts that fail validation.
        Dim SqlString As String = "EXIT"
        If IsSprintNsLadd() Then
            If c.Country.Continent <> "NA" And c.CountryPrefix <> "KH6" And c.CountryPrefix <> "9Y" And c.CountryPrefix <> "PJ4" _
               And c.CountryPrefix <> "P4" And c.CountryPrefix <> "PJ2" Then
                Return SqlString
            End If
        Else

            If c.Country.Continent <> "NA" Then
                Return SqlString
            End If
        End If

        If Len(c.Sect) >= 2 Then
            ' QsoErrorString also overwrites c.Sect with its normalised value, so the section put
            ' into the filter below is the value after validation, not the one checked for length
            ' above.
            If Len(QsoErrorString(c)) <= 0 Then
                SqlString = "Sect = '" & c.Sect & "'"
            End If
        End If
        Return SqlString
    End Function

    ''' <summary>
    ''' Validates only objects whose type name is "Contact"; anything else returns an empty string
    ''' and is left untouched. A zero serial sets an error that is still returned after section
    ''' checks pass, but a section error replaces it and returns at once.
    ''' </summary>
    Friend Overrides Function QsoErrorString(ByRef c As Object) As String
        Dim Sect As String = ""
        Dim RetStr As String = ""

        If TypeName(c) = "Contact" Then


            If c.NR = 0 Then
                RetStr = "Missing/Invalid Serial Number"
            End If

            If IsSprintNsLadd() Then
                ' US, VE and KL stations, plus KH6, must give a section found in the "50SDC8P"
                ' lookup. Any other country must enter its own prefix as the section, e.g. a 9Y
                ' station sends "9Y".
                If c.IsUSVEKL Or c.CountryPrefix = "KH6" Then
                    Sect = api.ValidateViaLookup("50SDC8P", c.Sect)
                    If Len(Sect) = 0 And c.Sect <> "DX" Then
                        RetStr = "Missing/Invalid Section"
                        Return RetStr
                    End If
                Else
                    If c.CountryPrefix <> c.Sect Then
                        RetStr = "Invalid country prefix as section"
                        Return RetStr
                    Else
                        Sect = c.Sect
                    End If
                End If
            Else

                ' In the plain variant, US, VE, KL, KP4 and KP2 stations are checked against the
                ' "49S8PCA" lookup; all other stations must use their country prefix.
                If c.IsUSVEKLKP4KP2 Then
                    Sect = api.ValidateViaLookup("49S8PCA", c.Sect)
                    If (Len(Sect) = 0 And c.Sect <> "DX") Then
                        RetStr = "Missing/Invalid Section"
                        Return RetStr
                    End If
                Else
                    If (c.CountryPrefix <> c.Sect) Then
                        RetStr = "Invalid country prefix as section"
                        Return RetStr
                    Else
                        Sect = c.sect 'Assume everything is ok for the final 65 multipliers.)
                    End If
                End If
            End If
            ' This overwrites the caller's section with the normalised value. A "DX" entry that
            ' the lookup rejects passes without error but is cleared here.
            c.Sect = Sect
        End If
        Return RetStr
    End Function

    Friend Overrides Function CreateKeysSQLString(ByRef c As Object) As String
        Dim ExpectedKey As String

        ExpectedKey = ""
        ' Adds a clause excluding key 'HI' only in RTTY mode; otherwise the returned fragment is
        ' empty and adds no filter.
        If IsRTTY() Then
            ExpectedKey = " and key <> 'HI' "
        End If
        Return ExpectedKey
    End Function

    Friend Overrides Sub LogInfo(ByRef CObj_Renamed As Object)

        ' Each entry pairs a log column with a width value; the columns appear in the order they
        ' are added.
        Dim LogFields As LogItems = CType(CObj_Renamed, LogItems)

        LogFields.Add(LogItem.LogItemNameType.Timestamp, 1500)
        LogFields.Add(LogItem.LogItemNameType.CallSign, 1200)
        LogFields.Add(LogItem.LogItemNameType.Frequency, 900)
        LogFields.Add(LogItem.LogItemNameType.SentNR, 400)
        LogFields.Add(LogItem.LogItemNameType.NR, 400)
        LogFields.Add(LogItem.LogItemNameType.opname, 1400)
        LogFields.Add(LogItem.LogItemNameType.Section, 500)
        LogFields.Add(LogItem.LogItemNameType.IsMultiplier1, 500)
        LogFields.Add(LogItem.LogItemNameType.Points, 500)
    End Sub

    Friend Overrides Function FrameText(ByRef c As Object) As String
        ' Header labels follow the order of the entry-window fields added in EntryWindowInfo: sent
        ' number, received number, name, section.
        Return "Snt Rcv    Name                               Sect"
    End Function

    Friend Overrides Sub EntryWindowInfo(ByRef CObj_Renamed As Object)

        Dim EntryWindowItems As LogItems = CType(CObj_Renamed, LogItems)
        EntryWindowItems.Add(LogItem.LogItemNameType.SntNrText, 900)
        EntryWindowItems.Add(LogItem.LogItemNameType.RcvNrText, 900)
        EntryWindowItems.Add(LogItem.LogItemNameType.NameText, 1650)
        EntryWindowItems.Add(LogItem.LogItemNameType.SectionText, 600)
    End Sub

    Friend Overrides Sub Exchange1Changed(ByRef c As Object,
                                          ByRef ExchTextBox As Object)

    End Sub

    Friend Overrides Sub SpacePressed(ByRef c As Object, ByRef IsDupe As Boolean, ByRef ExchTextBox As Object,
                                      ByRef SectionTextBox As Object, ByRef CQZoneTextBox As Object, ByRef GridSquareTextBox As Object)
        ' Prefills the section only when it is empty and the station is not US, VE, KL, KP4 or
        ' KP2. This matches the rule in QsoErrorString that such stations use their prefix, e.g. a
        ' PJ2 station gets "PJ2".
        If Len(SectionTextBox.Text) > 0 Then
            Return
        End If
        If c.IsUSVEKLKP4KP2 Then
            Return
        End If
        ' In the Ns/Ladd variants a KH6 station is validated against the section list, so it gets
        ' "HI" rather than its prefix.
        If IsSprintNsLadd() And c.CountryPrefix = "KH6" Then
            SectionTextBox.Text = "HI"
        Else

            SectionTextBox.Text = c.CountryPrefix
        End If

    End Sub


    Friend Overrides Sub UpdateContactInfoFromContact(ByRef c As Object, ByRef ExchTextBox As TextBox)

    End Sub

    Friend Overrides Sub GenericLogInfo(ByRef CObj_Renamed As Object)
    End Sub

    Friend Overrides Function Version() As String
        ' Builds the version from the assembly's major, minor and revision numbers; the build
        ' number is left out.
        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." &
               My.Application.Info.Version.Revision

    End Function

    Friend Overrides Function SpotInfo(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function CabrilloFormat() As Short
        Return 3
    End Function

    Friend Overrides Function DefaultContestExchange(ByRef ci As Object) As String
        Const RstExch As String = "001 "

        ' Produces the placeholder serial, then the station name's first token in upper case, then
        ' the operator's state. For example, a name of "joe smith" and state "OH" give "001 JOE
        ' OH".
        Return RstExch & Trim(UCase(FirstToken(Station.Name, " "))) & " " & api.MyState
    End Function


    Friend Overrides Function IsWorkable(ByRef c As Object) As Boolean
        ' Static locals keep the last callsign and its result between calls, so repeated checks of
        ' the same callsign skip the area tests below.
        Static pmLastCallsignWorkable As Boolean
        Static pmLastCallsign As String

        If IsSprintNsLadd() Then
            If c.CallSign = pmLastCallsign Then
                Return pmLastCallsignWorkable

            End If

            IsWorkable = False
            pmLastCallsignWorkable = False
            pmLastCallsign = c.CallSign

            ' An operator in North America or at one of the listed prefixes may work anyone;
            ' otherwise only contacts in that same area are workable.
            If api.MyContinent() = "NA" _
                  Or api.MyCountryPrefix() = "KH6" _
                  Or api.MyCountryPrefix() = "9Y" _
                  Or api.MyCountryPrefix() = "PJ4" _
                  Or api.MyCountryPrefix() = "P4" _
                  Or api.MyCountryPrefix() = "PJ2" Then
                pmLastCallsignWorkable = True
                Return True

            End If

            If (c.Country.Continent = "NA" _
                   Or c.CountryPrefix = "KH6" _
                   Or c.CountryPrefix = "9Y" _
                   Or c.CountryPrefix = "PJ4" _
                   Or c.CountryPrefix = "P4" _
                   Or c.CountryPrefix = "PJ2") Then
                pmLastCallsignWorkable = True
                Return True

            End If
            Return False

        Else


            ' In the plain variant, North American operators may work anyone, and everyone else
            ' may work only US, VE and KL stations.
            If api.MyContinent() = "NA" Then
                Return True
            Else
                Return c.IsUSVEKL

            End If
        End If
    End Function

    Friend Overrides Function SpecialInstructions() As String
        Return ""
    End Function

    Friend Overrides Function DupeSqlString(ByRef c As Object) As String
        Dim ReturnString As String = ""
        ' Applies only to SPRINTLADD. Unless the last logged contact has the same callsign on the
        ' same band, " and 1 <> 1" makes the dupe query match nothing. So W1AW on 20m, then K5ZD,
        ' then W1AW on 20m again is not a dupe.
        If IsSPRINTLADD() Then

            If TypeName(c) = "Contact" Then
                Dim dupeContact As Contact = DBSupport.LastContact()
                If Not (dupeContact.CallSign = c.CallSign And dupeContact.Band = c.Band) Then
                    ReturnString = " and 1 <> 1"
                End If
            End If
        End If
        Return ReturnString
    End Function

    Friend Overrides Function StartOfContest(ByRef dte As Date) As Date
        ' Weekday with Saturday as day one numbers Saturday 1 through Friday 7. Subtracting it and
        ' adding 2 gives midnight of the Sunday on or before the given date. A Saturday instead
        ' maps to the following Sunday: 1 is subtracted and 2 added, a net gain of one day.
        Return DateTime.FromOADate(CDate(Format(dte, "yyyy-MM-dd")).ToOADate - Weekday(dte, FirstDayOfWeek.Saturday) + 2)
    End Function

    Friend Overrides Function EndOfContest(ByRef dte As Date) As Date
        ' OLE dates count in days, so adding 10/60 of a day puts the end four hours after the
        ' start.
        Return DateTime.FromOADate(StartOfContest(dte).ToOADate + CDbl(10) / 60)
    End Function

    Friend Overrides Function IsMultPer(ByRef m As Short) As MultPer
        ' The Ns/Ladd variants count each section again on every band; the plain form counts it
        ' once per contest.
        If IsSprintNsLadd() Then
            Return MultPer.Onceperband
        Else
            Return MultPer.OncePerContest
        End If
    End Function

    Friend Overrides Function MinimumOffTime() As Short
        Return 15
    End Function

    Friend Overrides Function UsesWAECountries() As Boolean
        Return False
    End Function

    Friend Overrides Function MultSqlString2(ByRef c As Object) As String
        Return "EXIT"
    End Function


    Friend Overrides Function MultSqlString3(ByRef c As Object) As String
        Return "EXIT"
    End Function

    Friend Overrides Function SetSentTimeForContact(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function ComputeScore(ByRef PointTotal As Integer, ByRef Mult1Count As Integer,
                                            ByRef mult2Count As Integer,
                                            ByRef Mult3Count As Integer) As Decimal
        ' Points times the summed multiplier counts; for example, 300 one-point QSOs and 50
        ' sections score 15000.
        ComputeScore = PointTotal * (Mult1Count + mult2Count + Mult3Count)
    End Function

    Friend Overrides Function ScoreSummaryMultNames() As String
        Return "Sec"
    End Function

    Friend Overrides Function CabrilloString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function GenericPrintString(ByRef c As Object) As String
        Return ""
    End Function

    Friend Overrides Function IsQsoNumbersByBand() As Boolean
        Return False
    End Function

    Friend Overrides Function GenericPrintStringHeader() As String
        Return ""
    End Function

    Friend Overrides Function MultiplierBands() As Short
        Return kAllHFContestBands
    End Function

    Friend Overrides Sub CallsignChanged(ByRef c As Object)

    End Sub
    Friend Function IsSPRINTLADD() As Boolean
        Return api.ContestName = "SPRINTLADD"
    End Function
    Friend Function IsSPRINTNS() As Boolean
        Return api.ContestName = "SPRINTNS"
    End Function
    Friend Function IsSprintNsLadd() As Boolean
        ' True for either Ns/Ladd variant name; every branch that tests this falls back to the
        ' plain-variant rules for any other name.
        Return api.ContestName = "SPRINTNS" Or api.ContestName = "SPRINTLADD"
    End Function
    Friend Overrides Function DigitalModeSqlString(ByRef c As Object) As String
        'NOP
        DigitalModeSqlString = ""
        Return DigitalModeSqlString
    End Function

    Friend Overrides Sub NameChanged(ByRef c As Object, ByRef NameTextBox As Object)

    End Sub
End Class
End Namespace
