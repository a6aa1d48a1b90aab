' Decides whether each incoming cluster spot may reach the bandmap, and keeps the filter settings
' that drive that decision. IsUseableSpot applies its checks in a fixed order: the CQ-Frequency
' bypass, beacons, blacklisted spotters and calls, busted-call detection against nearby spots,
' call history, the self-spot bypass, allowed bands, mode, and finally the spotter's continent,
' country or call area. init loads the flags and band list from persisted settings, SaveSettings
' and SaveBands write them back under the same keys, and Description turns the current state into
' a readable summary. The public properties are the state these methods share.
Imports AlleRel
Imports System.Text
Imports System.Data.SQLite

Namespace AlleRel.Net
''' <summary>
''' Holds one set of spot-filter switches together with the logic that applies them, so callers
''' change the properties and then ask IsUseableSpot about each spot.
''' </summary>
Friend Class SpotFilter
    Public Property IsMyContinentOnly As Boolean = False
    Public Property IsMyCountryOnly As Boolean = False
    Public Property IsCallAreaListOnly As Boolean = False
    ''' <summary>
    ''' init always forces this to True, and IsUseableSpot never reads it.
    ''' </summary>
    Public Property IsShowSkimmerSPCalls As Boolean = True
    Public Property IsBlacklistSpotters As Boolean = False
    Public Property IsBlacklistSpots As Boolean = False
    ''' <summary>
    ''' Only has an effect when IsCallHistoryLookup is also on; then a spot passes only if its call
    ''' is already in Calls or CallHistory.Lookup finds it.
    ''' </summary>
    Public Property ShowOnlyCHSpots As Boolean = False
    ''' <summary>
    ''' Only the " BEACON" comment test honours this flag; comments containing "NCDXF B" are
    ''' rejected whatever its value.
    ''' </summary>
    Public Property ShowBeaconSpots As Boolean = False

    ''' <summary>
    ''' Raw space-separated text of call areas, kept so it can be saved and shown in Description
    ''' unchanged.
    ''' </summary>
    Private _CallAreaList As String = ""
    Public Property CallAreaList() As String
        Get
            Return _CallAreaList
        End Get
        Set(ByVal Value As String)
            _CallAreaList = Value
            ' Split with no arguments breaks on whitespace, so "VE3 W1" gives two entries;
            ' CallAreas is filled only here, so the call-area filter depends on this property
            ' having been assigned, as init does.
            CallAreas = _CallAreaList.Split
        End Set
    End Property

    Private CallAreas As String()

    ''' <summary>
    ''' Band values that IsUseableSpot compares against BandFor(Freq); ResetDefaults fills it from
    ''' DefaultBands.
    ''' </summary>
    Private _AllowedBands As New List(Of Single)

    '-------------------------------[ Property AllowedBands ]-------------------------------
    Public Property AllowedBands() As List(Of Single)
        Get
            Return _AllowedBands
        End Get
        Set(ByVal Value As List(Of Single))
            ' Stores the caller's list object itself, so later changes the caller makes to that
            ' list change the filter too.
            _AllowedBands = Value
        End Set
    End Property

    '--------------------------------[ Property IsCWMode ]----------------------------
    Private _IsCWMode As Boolean = True
    ''' <summary>
    ''' The four mode flags start True here, but init overwrites each one from settings whose
    ''' default is False.
    ''' </summary>
    Public Property IsCWMode() As Boolean
        Get
            Return _IsCWMode
        End Get
        Set(ByVal Value As Boolean)
            _IsCWMode = Value
        End Set
    End Property

    '--------------------------------[ Property IsPhoneMode ]----------------------------
    Private _IsPhoneMode As Boolean = True
    Public Property IsPhoneMode() As Boolean
        Get
            Return _IsPhoneMode
        End Get
        Set(ByVal Value As Boolean)
            _IsPhoneMode = Value
        End Set
    End Property

    '--------------------------------[ Property IsRTTYMode ]----------------------------
    Private _IsRTTYMode As Boolean = True
    Public Property IsRTTYMode() As Boolean
        Get
            Return _IsRTTYMode
        End Get
        Set(ByVal Value As Boolean)
            _IsRTTYMode = Value
        End Set
    End Property

    '--------------------------------[ Property IsDigiMode ]----------------------------
    Private _IsDigiMode As Boolean = True
    Public Property IsDigiMode() As Boolean
        Get
            Return _IsDigiMode
        End Get
        Set(ByVal Value As Boolean)
            _IsDigiMode = Value
        End Set
    End Property

    '--------------------------------[ Property IsContestModesOnly ]----------------------------
    Private _IsContestModesOnly As Boolean = False
    ''' <summary>
    ''' When True, the spot's mode must fit the current contest's ModeCategory, and the four
    ''' individual mode flags are not consulted.
    ''' </summary>
    Public Property IsContestModesOnly() As Boolean
        Get
            Return _IsContestModesOnly
        End Get
        Set(ByVal Value As Boolean)
            _IsContestModesOnly = Value
        End Set
    End Property


    ''' <summary>
    ''' ResetDefaults copies these values into AllowedBands; a spot passes the band test only if
    ''' BandFor returns a value exactly equal to one of them.
    ''' </summary>
    Private DefaultBands As Single() = {1.8, 3.5, 5, 7, 10, 14, 18, 21, 24, 28, 50, 70, 144, 222, 420, 902, 1240, 2300, 3300, 5650, 10000, 24000, 47000, 76000, 122250, 134000, 241000}

    ''' <summary>
    ''' Returns True when the spot should be shown. Several checks also have side effects:
    ''' blacklisted or busted calls get their telnet counts zeroed, and a weaker existing spot can
    ''' be deleted from the bandmap.
    ''' </summary>
    Public Function IsUseableSpot(ByRef Callsign As String, ByRef Freq As Double, ByRef QSXFreq As Double, ByRef SpotterCall As String, ByRef Comment As String, Optional StoreCallsignForSCP As Boolean = False) As Boolean
        ' Assigning the function name sets the default result, so the Exit Function in the
        ' busted-spot check returns False; the Return Nothing statements further down also yield
        ' False in this Boolean function.
        IsUseableSpot = False
        Dim SpotterName As String = ""
        ' The contest instance is dereferenced at entry, so Station.CurrentContestInstance must
        ' not be Nothing even for spots that pass at once.
        Dim TempContest As ContestInstance = Station.CurrentContestInstance
        Dim ContestMode As String = TempContest.ModeCategory
        Dim i As Int16
        Dim TempContact As Contact

        ' This pseudo-call bypasses every filter; the comparison ignores case.
        If UCase(Callsign) = UCase("CQ-Frequency") Then
            Return True
        End If

        ' " BEACON" needs its leading space, so it only matches when the word is not at the start
        ' of the comment.
        If InStr(Comment, "NCDXF B") > 0 Or (InStr(Comment, " BEACON") > 0 AndAlso ShowBeaconSpots = False) Then
            Return False
        End If

        If IsBlacklistSpotters Then
            ' The spotter field is reduced to a bare call before the BADSPOTTR lookup; a non-empty
            ' lookup result means the spotter is listed.
            SpotterName = SpotterFor(SpotterCall)
            If Len(ValidateInLookup("BADSPOTTR", SpotterName, "", True)) > 0 Then
                Return False
            End If
        End If

        If IsBlacklistSpots Then
            ' A blacklisted call has both its full and base counts zeroed, so it carries no weight
            ' when later spots are compared in the busted-spot check.
            If Len(ValidateInLookup("BADSPOTS", Callsign, "", True)) > 0 Then
                TelnetCallsArray.GetInstance.ZeroCallsignCount(Callsign)
                Dim baseCallsign As String = BaseCall(Callsign)
                If baseCallsign <> Callsign Then
                    TelnetCallsArray.GetInstance.ZeroCallsignCount(baseCallsign)
                End If
                Return False
            End If
        End If

        ' Skipped entirely while the calling thread already holds the spot collection's read lock.
        If IsRemoveBustedSpots = True And PacketManager.Col.lock.IsReadLockHeld = False Then
            ' Looks only at spots within one tuning tolerance either side of the new spot's
            ' frequency.
            Dim SpotsArray = PacketManager.GetAllSpotsForFrequencyRange(Freq - 1.0 * TuningTolerance(), Freq + 1.0 * TuningTolerance(), Nothing)
            Dim aSpot As PacketSpot
            ' Largest edit distance that counts as a near-miss call: 1, or 2 when
            ' IsStringDistanceTwo is set.
            Dim length As Integer = 1
            If IsStringDistanceTwo Then
                length = 2
            End If
            For Each aSpot In SpotsArray
                If IsNotObject(aSpot) Then Continue For
                Dim baseSpotCall As String = BaseCall(aSpot.CallSign)
                Dim baseNewCall As String = BaseCall(Callsign)
                ' Compares base calls, so spots with the same base call are never treated as busts
                ' of each other. For example, K1ABC against K1ABD has distance 1 and is examined,
                ' while K1ABC against K2ABD has distance 2 and is examined only when length is 2.
                If baseSpotCall <> baseNewCall Then
                    Dim distance As Integer = LevenshteinDistance(baseSpotCall, baseNewCall)
                    If distance > 0 AndAlso distance <= length Then
                        Dim spotCallsignCount As Integer = TelnetCallsArray.GetInstance.GetCallsignCount(baseNewCall)
                        Dim existSpotCallsignCount As Integer = TelnetCallsArray.GetInstance.GetCallsignCount(baseSpotCall)
                        ' The thresholds use the existing spot's mode. Example: the existing call
                        ' has a count of 25 and the new call 5 on CW, so 25 − 5 = 20 > 18 and the
                        ' new spot is taken as busted; its counts are zeroed and the function
                        ' returns False.
                        If (aSpot.Mode = "CW" AndAlso existSpotCallsignCount - spotCallsignCount > 18) _
                            OrElse (aSpot.Mode <> "CW" AndAlso existSpotCallsignCount - spotCallsignCount > 8) Then
                            TelnetCallsArray.GetInstance.ZeroCallsignCount(Callsign)
                            TelnetCallsArray.GetInstance.ZeroCallsignCount(baseNewCall)
                            Exit Function
                        End If
                        ' The reverse case: if the new call is far more frequent (for example 12
                        ' against 3 on SSB, so 9 > 8), the existing spot is removed through entry
                        ' window 1 and its counts are zeroed. The loop then goes on, and the new
                        ' spot continues through the remaining filters.
                        If (aSpot.Mode = "CW" AndAlso spotCallsignCount - existSpotCallsignCount > 18) _
                            OrElse (aSpot.Mode <> "CW" AndAlso spotCallsignCount - existSpotCallsignCount > 8) Then
                            Station.EntryWindowFor(1).DeleteSpotInvoke(aSpot.CallSign, aSpot.Freq)
                            TelnetCallsArray.GetInstance.ZeroCallsignCount(aSpot.CallSign)
                            TelnetCallsArray.GetInstance.ZeroCallsignCount(baseSpotCall)
                        End If
                    End If
                End If
            Next
        End If
        ' Only calls that survived the blacklist and busted-spot checks reach the super check
        ' partial store; the comment is passed with a trailing space appended.
        If StoreCallsignForSCP Then
            Station.RaiseStoreCallsignForSCP(Callsign, Comment & " ")
        End If

        ' Calls already present in Calls skip the CallHistory lookup; any other call must be found
        ' there or the spot is rejected.
        If IsCallHistoryLookup Then
            If ShowOnlyCHSpots = True Then
                Dim CH As New CallHistory
                If Not Calls.Contains(Callsign) Then
                    If CH.Lookup(Callsign) = False Then Return False
                End If
            End If
        End If

        ' quick return if original spotter was self ( don't toss it even if in an undesired band edge)
        If SpotterCall = Station.MyCall Then Return True

        ' here is the bandmap filtering for sub-band frequencies

        Dim Band As Single = BandFor(Freq)

        ' quick return if my band not found in user's configured bands
        If AllowedBands.Contains(Band) = False Then Return False

        ' Mode and sub-band tests use the QSX frequency when one is given, with 0 meaning none;
        ' the band test above always uses Freq.
        Dim MapFreq As Double = QSXFreq
        If MapFreq = 0 Then MapFreq = Freq

        ' When all five mode flags are False this block is skipped, so spots of every mode pass
        ' the mode stage.
        If (IsContestModesOnly Or IsCWMode Or IsPhoneMode Or IsRTTYMode Or IsDigiMode) Then
            ' Within each category case the order is fixed: tokens that reject come first, then
            ' tokens or a sub-band test that accept through Exit Select, then a final rejection.
            ' Matching is by substring anywhere in the comment.
            If IsContestModesOnly Then
                Select Case UCase(Station.CurrentContestInstance.ModeCategory)
                    Case "CW"
                        ' Because the rejecting tokens come first, a comment such as "CW FT8" is
                        ' rejected in a CW contest even though it also contains CW.
                        If Comment.Contains("LSB") Then Return Nothing
                        If Comment.Contains("USB") Then Return Nothing
                        If Comment.Contains("FT8") Then Return Nothing
                        If Comment.Contains("FT4") Then Return Nothing
                        If Comment.Contains("FT2") Then Return Nothing
                        If Comment.Contains("RTT") Then Return Nothing
                        If Comment.Contains("PSK") Then Return Nothing
                        If Comment.Contains("CW") Then Exit Select
                        If IsCW(MapFreq) Then Exit Select
                        Return Nothing
                    ' "RTT" also matches "RTTY", so either spelling in the comment accepts the
                    ' spot.
                    Case "RTTY"
                        If Comment.Contains("CW") Then Return Nothing
                        If Comment.Contains("LSB") Then Return Nothing
                        If Comment.Contains("USB") Then Return Nothing
                        If Comment.Contains("FT8") Then Return Nothing
                        If Comment.Contains("FT4") Then Return Nothing
                        If Comment.Contains("FT2") Then Return Nothing
                        If Comment.Contains("PSK") Then Return Nothing
                        If Comment.Contains("RTT") Then Exit Select
                        If IsDigi(MapFreq) Then Exit Select
                        Return Nothing
                    ' The digital sub-band test comes before the token tests, so once CW, LSB and
                    ' USB are absent, any spot inside a digital sub-band passes with no mode word
                    ' at all.
                    Case "DIGITAL"
                        If Comment.Contains("CW") Then Return Nothing
                        If Comment.Contains("LSB") Then Return Nothing
                        If Comment.Contains("USB") Then Return Nothing
                        If IsDigi(MapFreq) Then Exit Select
                        If Comment.Contains("RTT") Then Exit Select
                        If Comment.Contains("PSK") Then Exit Select
                        If Comment.Contains("FT8") Then Exit Select
                        If Comment.Contains("FT4") Then Exit Select
                        If Comment.Contains("FT2") Then Exit Select
                        If Comment.Contains("JTTY") Then Exit Select
                        Return Nothing
                    ' Only an explicit PSK token or a digital sub-band frequency passes; every
                    ' other digital mode word rejects the spot.
                    Case "PSK"
                        If Comment.Contains("CW") Then Return Nothing
                        If Comment.Contains("FT8") Then Return Nothing
                        If Comment.Contains("FT4") Then Return Nothing
                        If Comment.Contains("FT2") Then Return Nothing
                        If Comment.Contains("JTTY") Then Return Nothing
                        If Comment.Contains("RTT") Then Return Nothing
                        If Comment.Contains("LSB") Then Return Nothing
                        If Comment.Contains("USB") Then Return Nothing
                        If Comment.Contains("PSK") Then Exit Select
                        If IsDigi(MapFreq) Then Exit Select
                        Return Nothing
                    ' With no final rejection, any spot that has no digital token and is not in a
                    ' digital sub-band passes, which covers both CW and phone.
                    Case "MIXED"
                        If Comment.Contains("FT8") Then Return Nothing
                        If Comment.Contains("FT4") Then Return Nothing
                        If Comment.Contains("FT2") Then Return Nothing
                        If Comment.Contains("JTTY") Then Return Nothing
                        If Comment.Contains("PSK") Then Return Nothing
                        If Comment.Contains("RTT") Then Return Nothing
                        If IsDigi(MapFreq) Then Return Nothing
                    ' SSB and FM share one rule: after the excluded tokens are checked, the
                    ' frequency must lie in an SSB sub-band; an "FM" token alone does not admit
                    ' the spot.
                    Case "SSB", "FM"
                        If Comment.Contains("CW") Then Return Nothing
                        If Comment.Contains("FT8") Then Return Nothing
                        If Comment.Contains("FT4") Then Return Nothing
                        If Comment.Contains("FT2") Then Return Nothing
                        If Comment.Contains("JTTY") Then Return Nothing
                        If Comment.Contains("PSK") Then Return Nothing
                        If Comment.Contains("RTT") Then Return Nothing
                        If IsSSB(MapFreq) Then Exit Select
                        Return Nothing
                    ' These categories, and any unrecognised one, apply no mode filtering.
                    Case "MIXED+DIG"
                    Case Else
                End Select
            Else
                ' Select Case True runs the first case whose expression is True, so the case order
                ' sets the priority. Example: a comment "FT8" on a CW sub-band frequency is judged
                ' by IsDigiMode, because the token case comes before the IsCW frequency case.
                Select Case True
                    Case Comment.Contains("CW")
                        If IsCWMode = False Then Return Nothing
                    Case Comment.Contains("LSB"), Comment.Contains("USB"), Comment.Contains("FM")
                        If IsPhoneMode = False Then Return Nothing
                    Case Comment.Contains("RTT")
                        If IsRTTYMode = False Then Return Nothing
                    Case Comment.Contains("PSK"),
                        Comment.Contains("FT8"),
                        Comment.Contains("FT4"),
                        Comment.Contains("FT2"),
                        Comment.Contains("JTTY")
                        If IsDigiMode = False Then Return Nothing
                    ' A digital sub-band spot without a mode token passes if either RTTY or
                    ' digital is enabled.
                    Case IsDigi(MapFreq)
                        If IsRTTYMode = False AndAlso IsDigiMode = False Then Return Nothing
                    Case IsCW(MapFreq)
                        If IsCWMode = False Then Return Nothing
                    ' Anything not identified as CW, RTTY or digital is treated as phone; when
                    ' phone is enabled no case matches and the spot passes.
                    Case IsPhoneMode = False
                        Return Nothing
                End Select
            End If
        End If

        ' if they set zero filters, we're done here
        If IsMyContinentOnly = False And IsMyCountryOnly = False And IsCallAreaListOnly = False Then
            ' With no geographic filter enabled, every spot that reaches this point is accepted.
            Return True
        End If

        ' let's build the spot..if it exists in CYRETEC's super check partial database
        ' then there is a possiblity that it's the one originally spotted
        TempContact = New Contact
        ' The geographic filters examine the spotter's call, not the spotted station's.
        TempContact.CallSign = SpotterCall

        ' if we need to check the spot for its continent
        If IsMyContinentOnly Then
            ' Continent and country are compared to what the Contact gives for the spotter's
            ' callsign.
            If Station.MyCountry.Continent <> TempContact.Country.Continent Then
                Return False
            End If
        End If

        ' if we need to check the spot for its country
        If IsMyCountryOnly Then
            ' Countries are compared by CountryPrefix.
            If Station.MyCountry.CountryPrefix <> TempContact.CountryPrefix Then
                Return False
            End If
        End If

        ' if we need to check the call area on the list
        If IsCallAreaListOnly Then
            ' A spot passes if the spotter's country prefix, call area or full call equals any
            ' list entry exactly. For example, with the list "VE3 W1", a spotter whose Callarea is
            ' "W1" returns True at once. Because this is the last filter, a match skips nothing.
            For i = 0 To UBound(CallAreas)
                If TempContact.CountryPrefix = CallAreas(i) _
         OrElse TempContact.Callarea = CallAreas(i) _
         OrElse TempContact.CallSign = CallAreas(i) Then
                    Return True
                End If
            Next
            ' searched the list, this spot not in it, and the only filter was
            ' a callarea list match, so we are done here
            Return False
        End If

        ' we found nothing to say this spot was invalid, so:
        IsUseableSpot = True
    End Function

    ''' <summary>
    ''' Each flag becomes True only when its stored text equals "TRUE" in any letter case, so a
    ''' missing key leaves the flag False.
    ''' </summary>
    Public Sub init()
        Dim n As String = GetCYRETECSetting("My Country Only", "False")
        IsMyCountryOnly = (UCase(n) = "TRUE")
        n = GetCYRETECSetting("My Continent Only", "False")
        IsMyContinentOnly = (UCase(n) = "TRUE")
        n = GetCYRETECSetting("Callarea List Only", "False")
        IsCallAreaListOnly = (UCase(n) = "TRUE")
        n = GetCYRETECSetting("Contest Modes Only", "False")
        IsContestModesOnly = (UCase(n) = "TRUE")
        n = GetCYRETECSetting("CW Allowed", "False")
        IsCWMode = (UCase(n) = "TRUE")
        n = GetCYRETECSetting("Phone Allowed", "False")
        IsPhoneMode = (UCase(n) = "TRUE")
        n = GetCYRETECSetting("RTTY Allowed", "False")
        IsRTTYMode = (UCase(n) = "TRUE")
        n = GetCYRETECSetting("PSK Allowed", "False")
        IsDigiMode = (UCase(n) = "TRUE")
        IsShowSkimmerSPCalls = True 'True even when Skimmer list selection is gone
        n = GetCYRETECSetting("Call Area List", "")
        ' The list is uppercased before the setter splits it into CallAreas.
        CallAreaList = UCase(n)
        n = GetCYRETECSetting("Blacklist Spotters", "False")
        IsBlacklistSpotters = (UCase(n) = "TRUE")
        n = GetCYRETECSetting("Blacklist Spots", "False")
        IsBlacklistSpots = (UCase(n) = "TRUE")
        n = GetCYRETECSetting("IsShowBeaconSpots", "False")
        ShowBeaconSpots = (UCase(n) = "TRUE")


        'Set up the Band List
        Dim ba As String() = Split(GetCYRETECSetting("Allowed Bands", " "), " ")
        ' Defaults are loaded first and replaced only if the stored string's first token is
        ' non-blank. The default " " splits into two empty strings, so the defaults stay; "14 21
        ' 28" gives exactly those three bands.
        ResetDefaults()
        If Trim(ba(0)).Length > 0 Then AllowedBands.Clear()
        ' Reads the current culture's number format so its decimal separator is available while
        ' the band tokens are parsed.
        Dim fi As System.Globalization.NumberFormatInfo = System.Globalization.CultureInfo.CurrentCulture.NumberFormat()

        For Each st As String In ba
            ' A non-zero Length converts to True, so empty tokens produced by repeated spaces are
            ' skipped.
            If st.Length Then
                st.Replace(".", fi.NumberDecimalSeparator)
                ' Val always reads "." as the decimal point regardless of culture, so "1.8"
                ' becomes 1.8 before it is stored as a Single.
                AllowedBands.Add(Val(st))
            End If
        Next

    End Sub

    ''' <summary>
    ''' These keys must match the ones init reads. ShowOnlyCHSpots and IsShowSkimmerSPCalls are
    ''' neither read nor written by this pair of methods.
    ''' </summary>
    Public Sub SaveSettings()
        SaveCYRETECSetting("My Country Only", IsMyCountryOnly)
        SaveCYRETECSetting("My Continent Only", IsMyContinentOnly)
        SaveCYRETECSetting("Callarea List Only", IsCallAreaListOnly)
        SaveCYRETECSetting("Contest Modes Only", IsContestModesOnly)
        SaveCYRETECSetting("Call Area List", CallAreaList)
        SaveCYRETECSetting("Blacklist Spotters", IsBlacklistSpotters)
        SaveCYRETECSetting("Blacklist Spots", IsBlacklistSpots)
        SaveCYRETECSetting("CW Allowed", IsCWMode)
        SaveCYRETECSetting("Phone Allowed", IsPhoneMode)
        SaveCYRETECSetting("RTTY Allowed", IsRTTYMode)
        SaveCYRETECSetting("PSK Allowed", IsDigiMode)
        SaveCYRETECSetting("IsShowBeaconSpots", ShowBeaconSpots)
        SaveBands()
    End Sub

    ''' <summary>
    ''' Builds a multi-line summary of the active filtering. As a side effect it shows the
    ''' TelnetClient window and restores it to the normal window state.
    ''' </summary>
    Public Function Description()
        Dim SB As New StringBuilder

        ShowAWindow(Of TelnetClient)(Nothing, True).WindowState = FormWindowState.Normal

        SB.Append("Telnet/Packet Spot Information:" & vbCr & vbCr)
        ' Only a warning is added here; the filtering itself does not check the assisted category.
        If IsAssisted() = False Then
            SB.Append("You are not assisted. Spots are not shown unless you are in an assisted category!!!" & vbCrLf & vbCrLf)
        End If
        SB.Append("In addition to filters set at the cluster node, CYRETEC Logger provides two primary tiers of filters. They are selectable from the Telnet ")
        SB.Append("right-click menu." & vbCrLf & vbCrLf)

        SB.Append("After spots pass through the first filter layer, additional optional filters may be applied to pass only spots from your own continent ")
        SB.Append("or country, from selected call areas, or certain contest mode(s). " & vbCrLf & vbCrLf)

        SB.Append("The use of the Digital mode filter requires that Digital ")
        SB.Append("sub-band frequencies be added with the " & vbCrLf)
        SB.Append("Config > Change Digital Sub-bands window. " & vbCrLf & vbCrLf)
        SB.Append("Regardless of the filtering selections, the Bandmap frequency ")
        SB.Append("bar displays the three mode frequency ranges in different colors on every band. CW is blue color, Digital is magenta, and SSB is black." & vbCrLf & vbCrLf)


        SB.Append("Verify the contest Mode Category in the Contest Configuration and the time at the top of the Log window which is in GMT." & vbCrLf & vbCrLf)

        ' This warning reads the flag through SpottingFilter rather than through this instance.
        If SpottingFilter.IsContestModesOnly And IsModeCatgryDigital() And IsHFContestDigiBandsZero() Then
            SB.Append("The Mode Category includes Digital mode and some Digital HF contest Sub-Band frequencies are set to zero. No Digital spots will appear in the Bandmap or Available windows on these band(s) until this is corrected." & vbCrLf & vbCrLf)
        End If

        SB.Append("The current user selections are:" & vbCrLf)
        SB.Append("Spots are removed when older than " & MaxSpotAge & " minutes." & vbCrLf)
        If IsSpotAllCallsLocally = False Then
            SB.Append("You are NOT self-spotting calls when QSYing in S&P mode. (Enabled in Entry Window Config menu)." & vbCrLf)
        End If
        If IsShowNonWorkableSpots = False Then
            SB.Append("You are NOT self-spotting unworkable calls, including worked stations. (Enabled in Entry Window Config menu)." & vbCrLf)
        End If
        If IsMyCountryOnly Then
            SB.Append("Spots allowed from my country only " & " ( " & Station.MyCountry.CountryPrefix & " )." & vbCrLf)
        End If
        If IsMyContinentOnly Then
            SB.Append("Spots allowed from my continent only " & " ( " & Station.MyCountry.Continent & " )." & vbCrLf)
        End If

        ' Uses the same trimmed band text that SaveBands stores.
        SB.Append("Spots are allowed for only the following bands: " & AllowedBandString() & vbCrLf)
        If IsContestModesOnly Then
            SB.Append("Filter selected to display only " & UCase(Station.CurrentContestInstance.ModeCategory) & " mode spots." & vbCrLf)
        Else
            SB.Append("Spots are allowed for the following modes: ")
            If IsCWMode Then SB.Append("CW ")
            If IsPhoneMode Then SB.Append("PH ")
            If IsRTTYMode Then SB.Append("RTTY ")
            If IsDigiMode Then SB.Append("PSK ")
        End If
        ' This appears after any list of modes, so with every mode flag off the line reads "Spots
        ' are allowed for the following modes: ******* NONE *******".
        If IsContestModesOnly = False And IsCWMode = False And IsPhoneMode = False And IsRTTYMode = False And IsDigiMode = False Then
            SB.Append("******* NONE *******")
        End If
        SB.Append(vbCrLf)
        If IsCallAreaListOnly Then SB.Append("Spots allowed from these call areas: " & CallAreaList & vbCrLf)
        If IsBlacklistSpots Then
            SB.Append("Filtering (removing) blacklisted spots is enabled for: ")
            ' Each Using block disposes its reader after ListOfCalls has read every row.
            Using r As SQLiteDataReader = AdminDb.LookupTable.SelectByType("BADSPOTS", "abbreviation", "abbreviation")
                SB.Append(ListOfCalls(r))
            End Using
        End If
        If IsBlacklistSpotters Then
            SB.Append("Filtering (removing) blacklisted spotters is enabled for: ")
            Using r As SQLiteDataReader = AdminDb.LookupTable.SelectByType("BADSPOTTR", "abbreviation", "abbreviation")
                SB.Append(ListOfCalls(r))
            End Using
        End If
        SB.Append(vbCrLf)
        SB.Append("Try sending a telnet sh/filter command to the cluster to see what filters are enabled on the cluster." & vbCrLf)

        Return SB.ToString

    End Function

    ''' <summary>
    ''' Takes the text after the first "[" (the whole string when there is none), then its first
    ''' space-separated token, then drops everything from the first "-". For example, "K1ABC-2"
    ''' becomes "K1ABC".
    ''' </summary>
    Private Function SpotterFor(ByRef aSpotter As String) As String
        Dim InWork As String
        InWork = aSpotter
        InWork = Mid(InWork, InStr(InWork, "[") + 1)
        InWork = FirstToken(InWork, " ")
        If InStr(InWork, "-") > 0 Then
            InWork = Left(InWork, InStr(InWork, "-") - 1)
        End If
        Return InWork

    End Function

    ''' <summary>
    ''' Returns one abbreviation per line, or "No calls" when the reader has no rows.
    ''' </summary>
    Private Function ListOfCalls(ByVal rdr As SQLiteDataReader)
        Dim s As String = ""
        If Not rdr.HasRows Then Return "No calls" & vbCrLf
        While rdr.Read
            s = s & rdr("abbreviation") & vbCrLf
        End While
        Return s
    End Function

    ''' <summary>
    ''' Assigns a new list instead of clearing the existing one, so a list obtained earlier from
    ''' AllowedBands keeps its old contents.
    ''' </summary>
    Public Sub ClearBands()
        AllowedBands = New List(Of Single)
    End Sub

    ''' <summary>
    ''' No duplicate check is made; duplicates do not change the result of Contains in
    ''' IsUseableSpot.
    ''' </summary>
    Public Sub AddBand(ByVal band As Single)
        AllowedBands.Add(band)
    End Sub

    ''' <summary>
    ''' Replaces the band list with a fresh copy of DefaultBands, dropping any bands the user chose.
    ''' </summary>
    Public Sub ResetDefaults()

        ClearBands()
        AllowedBands.AddRange(DefaultBands)

    End Sub

    ''' <summary>
    ''' Stored as space-separated text, the same format that init splits and parses.
    ''' </summary>
    Private Sub SaveBands()
        SaveCYRETECSetting("Allowed Bands", AllowedBandString())
    End Sub

    ''' <summary>
    ''' Each band is formatted by uNum, followed by a space. The result has ".00" removed and ".80"
    ''' and ".50" shortened, so "14.00" becomes "14" and "1.80" becomes "1.8". ".00" is replaced
    ''' first.
    ''' </summary>
    Private Function AllowedBandString() As String
        Dim band As Single
        Dim s As New StringBuilder

        For Each band In AllowedBands
            s.Append(uNum(band))
            s.Append(" ")
        Next

        AllowedBandString = ReplaceAll(ReplaceAll(ReplaceAll(s.ToString, ".00", ""), ".80", ".8"), ".50", ".5")
    End Function

    ''' <summary>
    ''' Builds the same space-separated uNum list of AllowedBands as AllowedBandString, but without
    ''' the trimming replacements.
    ''' </summary>
    Private Function AllowedModeString() As String
        Dim band As Single
        Dim s As New StringBuilder

        For Each band In AllowedBands
            s.Append(uNum(band))
            s.Append(" ")
        Next

        AllowedModeString = s.ToString
    End Function

End Class
End Namespace
