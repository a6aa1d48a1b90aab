Imports System.Text.RegularExpressions

Namespace AlleRel.Net
''' <summary>
''' One spotted station: a contact that has not been logged, plus what the spot tells (spotter,
''' QSX frequency, comment). Dupe, mult, workable and QTC states are worked out once by the Set*
''' methods and then read from the cache, because the bandmap and the Available Mults and Qs
''' window read them for every spot on every refresh. Key identifies the spot of one call on one
''' band in one mode group, so a newer spot of it replaces the older one in the spot list.
''' </summary>
Public Class PacketSpot
    Inherits Contact

    Public Property Spotter As String = ""
    Public Property QSXFreq As Double
    Public Property SpottedByPreferredSpotter As Boolean
    Public Property SpecialSpotForNetworkedStation As Boolean
    ''' <summary>TimeGetTime of the last time the spectrum display heard a signal at the spot.</summary>
    Public Property LastHeard As Long = -1000000
    Public Property FrequencyText As String = ""
    ''' <summary>Which window or message selected the spot, shown in the status bar.</summary>
    Public Property Source As String = ""

    Private _isDupe As Boolean
    Private _isMult, _isMult1, _isMult2, _isMult3 As Boolean
    Private _multCount As Integer
    Private _isWorkable As Boolean = True
    Private _isQTCSR As Boolean
    Private _cachedPoints As Integer

    Public ReadOnly Property Key As String
        Get
            Return UCase(CallSign) & "|" & CStr(BandFor(Freq)) & "|" & ModeGroup(CachedMode)
        End Get
    End Property

    Public ReadOnly Property Frequency As Double
        Get
            Return Freq
        End Get
    End Property

    Public ReadOnly Property SpotComment As String
        Get
            Return Comment
        End Get
    End Property

    Public ReadOnly Property SenderOrPrimaryRadioNr As Integer
        Get
            Return If(RadioNr > 0, CInt(RadioNr), 1)
        End Get
    End Property

#Region "Cached states"
    Public Shadows Property IsDupe As Boolean
        Get
            Return _isDupe
        End Get
        Set(value As Boolean)
            _isDupe = value
        End Set
    End Property

    Public Sub SetIsDupe()
        _isDupe = MyBase.IsDupe()
    End Sub

    Public Shadows ReadOnly Property IsMult As Boolean
        Get
            Return _isMult
        End Get
    End Property

    Public ReadOnly Property IsMult1 As Boolean
        Get
            Return _isMult1
        End Get
    End Property

    Public ReadOnly Property IsMult2 As Boolean
        Get
            Return _isMult2
        End Get
    End Property

    Public ReadOnly Property IsMult3 As Boolean
        Get
            Return _isMult3
        End Get
    End Property

    Public Sub SetIsMult()
        _isMult1 = DBSupport.IsMultiplier(Me)
        _isMult2 = DBSupport.IsMultiplierTwo(Me)
        _isMult3 = DBSupport.IsMultiplierThree(Me)
        _isMult = _isMult1
        _multCount = If(_isMult1, 1, 0) + If(_isMult2, 1, 0) + If(_isMult3, 1, 0)
    End Sub

    Public Shadows Function CachedMultCount() As Integer
        Return _multCount
    End Function

    Public Shadows Property IsWorkable As Boolean
        Get
            Return _isWorkable
        End Get
        Set(value As Boolean)
            _isWorkable = value
        End Set
    End Property

    Public Sub SetIsWorkable()
        _isWorkable = IsCQ() OrElse MyBase.IsWorkable()
    End Sub

    Public Shadows ReadOnly Property IsQTCSR As Boolean
        Get
            Return _isQTCSR
        End Get
    End Property

    Public Sub SetIsQTCSR()
        _isQTCSR = MyBase.IsQTCSR()
    End Sub

    ''' <summary>
    ''' Works out every cached state against the current contest and log.
    ''' </summary>
    Public Sub SetAllStates()
        ' Before a contest is loaded (or for a mark rather than a station) a spot stays workable.
        If Station Is Nothing OrElse Station.CurrentContest Is Nothing OrElse
           IsCQ() OrElse IsBusy() OrElse SpecialSpotForNetworkedStation Then
            _isDupe = False
            _isWorkable = True
            Return
        End If
        SetIsWorkable()
        SetIsDupe()
        SetIsMult()
    End Sub

    ''' <summary>
    ''' The mode of the spot. SetModeFromComment takes it from the comment, or from the band plan
    ''' at the frequency when the comment names none; only the latter is worked out again by
    ''' ClearCachedMode after the band plan changes.
    ''' </summary>
    Public ReadOnly Property CachedMode As String
        Get
            Return Mode
        End Get
    End Property

    Private _isModeFromBandPlan As Boolean

    Public Sub SetModeFromComment()
        Dim named As String = ModeNamedIn(Comment)
        _isModeFromBandPlan = (named.Length = 0)
        If named = "SSB" Then named = If(Freq < 10000, "LSB", "USB")
        Mode = If(_isModeFromBandPlan, BandPlanMode(Freq), named)
    End Sub

    Public Sub ClearCachedMode()
        If _isModeFromBandPlan Then Mode = BandPlanMode(Freq)
    End Sub
#End Region

#Region "Kinds of spot"
    Public Function IsCQ() As Boolean
        Return CallSign = CQLiteral
    End Function

    Public Function IsBusy() As Boolean
        Return UCase(Left(CallSign, 4)) = "BUSY"
    End Function

    Public Function IsBustedSpot() As Boolean
        Return InStr(CallSign, "BUST") > 0
    End Function

    Public Function IsBust() As Boolean
        Return IsBustedSpot()
    End Function

    Public Function IsMyCall() As Boolean
        Return Station IsNot Nothing AndAlso UCase(CallSign) = UCase(Station.MyCall)
    End Function

    Public Function IsSelfSpot() As Boolean
        Return InStr(Comment, SelfSpottedLiteral, CompareMethod.Text) > 0 OrElse
            (Station IsNot Nothing AndAlso Len(Spotter) > 0 AndAlso UCase(Spotter) = UCase(Station.MyCall))
    End Function

    Public Function IsSameCallBandMode(ByVal other As PacketSpot) As Boolean
        If other Is Nothing Then Return False
        Return Key = other.Key
    End Function

    ''' <summary>
    ''' True when the spot's mode is one the contest allows (any mode for a mixed contest).
    ''' </summary>
    Public Function ModeMatchesContest() As Boolean
        Dim category As String = ""
        If Station IsNot Nothing AndAlso Station.CurrentContestInstance IsNot Nothing Then
            category = UCase(Station.CurrentContestInstance.ModeCategory)
        End If
        Select Case category
            Case "CW"
                Return ModeGroup(CachedMode) = "CW"
            Case "SSB", "PH", "PHONE", "FM", "AM"
                Return ModeGroup(CachedMode) = "PH"
            Case "RTTY", "DIGI", "PSK", "FT8", "FT4"
                Return ModeGroup(CachedMode) = "DG"
            Case Else
                Return True
        End Select
    End Function

    Public Function IsProperMode() As Boolean
        Return ModeMatchesContest()
    End Function
#End Region

#Region "Columns of the Available Mults and Qs window"
    Public ReadOnly Property Bearing As Integer
        Get
            Return CInt(Heading()) Mod 360
        End Get
    End Property

    Public ReadOnly Property Beam As Integer
        Get
            Return Bearing
        End Get
    End Property

    ''' <summary>Spot time and the minutes left before the spot times out, e.g. "1204 (25)".</summary>
    Public ReadOnly Property ExpirationAnnotatedTime As String
        Get
            Dim left As Long = MaxSpotAge - CLng(Math.Floor((SharedCode.GMTNow() - Timestamp).TotalMinutes))
            Return Format(Timestamp, "HHmm") & " (" & Math.Max(0, left) & ")"
        End Get
    End Property

    ''' <summary>
    ''' Signal to noise ratio given in the comment ("12 dB"), or Nothing: the list shows it empty
    ''' and its SN sort, which takes the value as a number, as 0 ("" would stop that sort).
    ''' </summary>
    Public ReadOnly Property SNR As String
        Get
            Dim m As Match = Regex.Match(Comment, "(-?\d+)\s*dB", RegexOptions.IgnoreCase)
            Return If(m.Success, m.Groups(1).Value, Nothing)
        End Get
    End Property

    Public ReadOnly Property OLVMult As String
        Get
            Select Case _multCount
                Case 0 : Return ""
                Case 1 : Return "M"
                Case Else : Return "M" & _multCount
            End Select
        End Get
    End Property

    Public ReadOnly Property Sun As String
        Get
            Return If(Country Is Nothing, "", Country.SunDescription(False))
        End Get
    End Property

    Public ReadOnly Property CachedPoints As Integer
        Get
            Return _cachedPoints
        End Get
    End Property

    Public Sub AMQComputeCachedPoints()
        ComputePoints()
        _cachedPoints = Points
    End Sub

    Public ReadOnly Property PreferredSpotterAnnotation As String
        Get
            Return If(SpottedByPreferredSpotter, "*", "")
        End Get
    End Property

    Public ReadOnly Property SpecialCallAnnotation As String
        Get
            If IsQsoPartySpecialCalls AndAlso SpecialCallsList IsNot Nothing AndAlso SpecialCallsList.Contains(UCase(CallSign)) Then Return "*"
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Seconds since the spectrum display last heard the spot, in tens and negative (-30); 1 when
    ''' not heard lately, which the list's column shows empty (it shows 0 and below only).
    ''' </summary>
    Public ReadOnly Property LastHeardRounded As Integer
        Get
            Dim ms As Long = TimeGetTime() - LastHeard
            If LastHeard < 0 OrElse ms > 600000 Then Return 1
            Return -CInt((ms \ 10000) * 10)
        End Get
    End Property
#End Region

#Region "Sort keys of the Available Mults and Qs window (ThreadedSortPacketSpots)"
    Public ReadOnly Property [Call] As String
        Get
            Return CallSign
        End Get
    End Property

    ''' <summary>The Dir column's heading, as a number.</summary>
    Public ReadOnly Property Azimuth As Double
        Get
            Return Bearing
        End Get
    End Property

    ''' <summary>The Mlt column's text.</summary>
    Public ReadOnly Property MultString As String
        Get
            Return OLVMult
        End Get
    End Property

    ''' <summary>The ★ column: spotted by one of the preferred (favourite) spotters.</summary>
    Public ReadOnly Property bFavorite As Boolean
        Get
            Return SpottedByPreferredSpotter
        End Get
    End Property

    ''' <summary>The ♥ column: the call is in my list of special calls.</summary>
    Public ReadOnly Property bMyCall As Boolean
        Get
            Return SpecialCallAnnotation.Length > 0
        End Get
    End Property

    ''' <summary>
    ''' The 🔊 column as a number that grows the more recently the spectrum display heard the
    ''' spot: 600 just heard, down to 0 at ten minutes or when not heard.
    ''' </summary>
    Public ReadOnly Property VolumeIndicator As Integer
        Get
            If LastHeard < 0 Then Return 0
            Return CInt(Math.Max(0, 600 - (TimeGetTime() - LastHeard) \ 1000))
        End Get
    End Property
#End Region

    ''' <summary>
    ''' The quality tag a skimmer ends its comment with: "?" (call not verified), "V" (verified),
    ''' "Q" or "B" (busted, after ") "); "" when there is none.
    ''' </summary>
    Public Function QualityTag() As String
        Dim c As String = RTrim(Comment & "")
        If c.Length < 2 OrElse c(c.Length - 2) <> " "c Then Return ""
        Select Case c.Substring(c.Length - 1)
            Case "?", "V", "Q"
                Return c.Substring(c.Length - 1)
            Case "B"
                Return If(c.EndsWith(") B"), "B", "")
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' The bandmap's tooltip text after the call: frequency, mode, spotter, age at now (minutes)
    ''' and, with IsWithComment, the comment.
    ''' </summary>
    Public Function SpotDescription(ByVal now As Date, ByVal IsWithComment As Boolean) As String
        Dim age As Long = Math.Max(0, CLng(Math.Floor((now - Timestamp).TotalMinutes)))
        Dim s As String = String.Format("{0:0.0} {1} by {2} {3} min ago", Freq, CachedMode, Spotter, age)
        If QSXFreq > 0 Then s &= String.Format(", QSX {0:0.0}", QSXFreq)
        If IsWithComment AndAlso Len(Trim(Comment & "")) > 0 Then s &= ": " & Trim(Comment)
        Return s
    End Function

    Public Function FullDescription() As String
        Return String.Format("{0} {1:0.0} {2} by {3} at {4}: {5}", CallSign, Freq, CachedMode, Spotter, Format(Timestamp, "yyyy-MM-dd HH:mm"), Comment)
    End Function

    ''' <summary>A plain contact holding the spot's data, for loading into the entry window.</summary>
    Public Function ToContact() As Contact
        Dim c As New Contact
        c.CopyFrom(Me)
        Return c
    End Function

#Region "Spot modes"
    ''' <summary>
    ''' CW, PH (phone) or DG (digital) for a radio or contest mode.
    ''' </summary>
    Public Shared Function ModeGroup(ByVal aMode As String) As String
        Select Case UCase(aMode)
            Case "CW", "CW-R"
                Return "CW"
            Case "SSB", "USB", "LSB", "PH", "AM", "FM"
                Return "PH"
            Case Else
                Return "DG"
        End Select
    End Function

    ''' <summary>
    ''' The mode a spot names in its comment (CW, RTTY, FT8, USB, SSB...), or "".
    ''' </summary>
    Public Shared Function ModeNamedIn(ByVal aComment As String) As String
        For Each word As String In UCase(aComment & "").Split({" "c, ","c, ";"c}, StringSplitOptions.RemoveEmptyEntries)
            Select Case word
                Case "CW", "RTTY", "FT8", "FT4", "JT65", "JT9", "PSK31", "PSK63", "PSK125", "PSK250", "MFSK", "OLIVIA", "SSTV", "USB", "LSB", "AM", "FM"
                    Return word
                Case "PSK", "BPSK", "BPSK31"
                    Return "PSK31"
                Case "SSB", "PH"
                    Return "SSB"
            End Select
        Next
        Return ""
    End Function

    ''' <summary>
    ''' The band plan's mode at a frequency: CW, RTTY in the digital segment, otherwise LSB below
    ''' 10 MHz and USB above.
    ''' </summary>
    Public Shared Function BandPlanMode(ByVal aFreq As Double) As String
        If IsCW(aFreq) Then Return "CW"
        If IsDigi(aFreq) Then Return "RTTY"
        Return If(aFreq < 10000, "LSB", "USB")
    End Function
#End Region

End Class
End Namespace
