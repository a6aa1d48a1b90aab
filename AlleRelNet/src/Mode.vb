' Works out which mode string a contact is logged under and which mode a radio should be set to.
' It draws on saved settings, the radios' current state and the contest's mode category.
' ContactMode is the core: it picks the logging mode by LogModeRule, preferring a reported digital
' mode when one applies. RadioMode and RadioModeWithFreq pass that result through RadioModeFor,
' which maps it to a radio mode using per-radio RTTY and PSK settings. IsCW and IsPhone classify
' ContactMode's result, and Initialize, called by the constructor, loads the shared settings.
Namespace AlleRel.Net
Friend Class Mode
    ''' <summary>
    ''' The numeric values are what LogModeRule holds and what the saved "Log Mode Rule" setting
    ''' stores, and ContactMode selects its branch on them.
    ''' </summary>
    Public Enum LogModeRuleOption
        UseRadioMode = 0
        FollowBandPlan = 1
        ContestModeOrBandplan = 2
        ContestOrRadioMode = 3
        FixedMode = 4
    End Enum

    ''' <summary>
    ''' Holds a LogModeRuleOption value as a Short so ContactMode can select on it.
    ''' </summary>
    Private mvarLogModeRule As Short
    ''' <summary>
    ''' Read only by the FixedMode rule in ContactMode.
    ''' </summary>
    Private mvarForcedLogMode As String

    ''' <summary>
    ''' Per-radio target modes indexed by radio number; Initialize fills indices 1 and 2 only, and
    ''' the text "No Change" tells RadioModeFor to keep the radio's present mode.
    ''' </summary>
    Private mvarRTTYRadioMode(0 To 2) As String
    Private mvarPSKRadioMode(0 To 2) As String


    Public Property RTTYRadioMode(ByVal Index As Short) As String
        Get
            RTTYRadioMode = mvarRTTYRadioMode(Index)
        End Get
        Set(ByVal Value As String)
            mvarRTTYRadioMode(Index) = Value
        End Set
    End Property


    ''' <summary>
    ''' As the default property, indexing the object itself, as in m(2), reads or writes the PSK
    ''' setting for radio 2.
    ''' </summary>
    Default Public Property PSKRadioMode(ByVal Index As Short) As String
        Get
            PSKRadioMode = mvarPSKRadioMode(Index)
        End Get
        Set(ByVal Value As String)
            mvarPSKRadioMode(Index) = Value
        End Set
    End Property

    Public Property ForcedLogMode() As String
        Get
            ForcedLogMode = mvarForcedLogMode
        End Get
        Set(ByVal Value As String)
            mvarForcedLogMode = Value
        End Set
    End Property

    Public Property LogModeRule() As Short
        Get
            LogModeRule = mvarLogModeRule
        End Get
        Set(Value As Short)
            mvarLogModeRule = Value
        End Set
    End Property
    ''' <summary>
    ''' Reads every setting with a fallback default, so a missing entry yields rule
    ''' ContestOrRadioMode, forced mode RTTY, RTTY radio mode RTTY and PSK radio mode USB; calling
    ''' it again reloads the values.
    ''' </summary>
    Public Sub Initialize()
        Dim I As Short

        ' The default is passed as text because settings are text, and Val turns the stored text
        ' back into a number before it is kept as a Short.
        LogModeRule = Val(GetCYRETECSetting("Log Mode Rule", CStr(LogModeRuleOption.ContestOrRadioMode)))
        ForcedLogMode = GetCYRETECSetting("Forced Log Mode", "RTTY")
        For I = 1 To 2
            ' Str puts a leading space before a positive number and Trim removes it, so the key
            ' for radio 1 is "RTTY Radio Mode1".
            RTTYRadioMode(I) = GetCYRETECSetting("RTTY Radio Mode" & Trim(Str(I)), "RTTY")
            PSKRadioMode(I) = GetCYRETECSetting("PSK Radio Mode" & Trim(Str(I)), "USB")
        Next
    End Sub
    ''' <summary>
    ''' Freq reaches ContactMode only; RadioModeFor gets no frequency, so for sideband modes it
    ''' decides USB or LSB from the radio's current Frequency.
    ''' </summary>
    Public Function RadioMode(ByRef RadioNR As Short, Optional ByRef Freq As Double = -1) As Object
        Dim TempMode As String = ContactMode(RadioNR, Freq)
        Return RadioModeFor(TempMode, RadioNR)
    End Function
    ''' <summary>
    ''' Turns a logging mode into the mode to send to the radio: RTTY and the listed digital modes
    ''' use the per-radio setting, sideband modes are resolved from frequency, and anything else is
    ''' returned as given.
    ''' </summary>
    Public Function RadioModeFor(ByRef aMode As String, RadioNr As Integer, Optional ByVal Freq As Double = -1) As String
        Dim TempMode As String
        Select Case aMode
            ' With the default settings, RTTY on radio 1 yields "RTTY"; with the setting "No
            ' Change" the radio keeps whatever mode it already reports.
            Case "RTTY"
                ' Select Case contest modes
                If RTTYRadioMode(RadioNr) = "No Change" Then
                    TempMode = Station.RadioFor(RadioNr).Mode
                Else
                    TempMode = RTTYRadioMode(RadioNr)
                End If

                ' QuickFix for S1+V
                If IsSO1V And RadioNr = 2 Then
                    ' When IsSO1V is set, radio 2 takes radio 1's mode; this check comes after the
                    ' setting lookup so that it overrides it.
                    TempMode = Station.RadioFor(1).Mode
                End If

            ' Every name DigitalModeFor can return, apart from RTTY, lands here and uses the PSK
            ' radio setting. Example: aMode "FT8" on radio 1 with default settings gives "USB".
            Case "PSK31", "PSK63", "PSK125", "PSK250", "QPSK31", "QPSK63", "QPSK125", "QPSK250", "FSK", "GMSK", "DOMINO", "HELL", "FMHELL", "HELL80", "MT63", "THOR", "THRB", "THRBX", "OLIVIA", "MFSK8", "MFSK16", "JTTY", "FT8", "FT4", "FT2"
                If PSKRadioMode(RadioNr) = "No Change" Then
                    TempMode = Station.RadioFor(RadioNr).Mode
                Else
                    TempMode = PSKRadioMode(RadioNr)
                End If
                ' QuickFix for S1+V
                If IsSO1V And RadioNr = 2 Then
                    TempMode = Station.RadioFor(1).Mode
                End If

            Case "USB", "LSB", "SSB"
                ' A positive Freq wins over the radio's reading. Example: Freq 7100 gives LSB,
                ' while 14200 or exactly 8000 gives USB, because the test is strictly less than
                ' 8000.
                If Freq > 0 Then
                    If Freq < 8000 Then
                        TempMode = "LSB"
                    Else
                        TempMode = "USB"
                    End If
                Else
                    If Station.RadioFor(RadioNr).Frequency < 8000 Then
                        TempMode = "LSB"
                    Else
                        TempMode = "USB"
                    End If
                End If

            ' Unlisted modes such as CW or FM pass through unchanged.
            Case Else
                ' Don't Change
                TempMode = aMode

        End Select
        Return TempMode
    End Function
    ''' <summary>
    ''' Same as RadioMode, except that the frequency also reaches RadioModeFor, so a sideband mode
    ''' follows the given Freq rather than the radio's reading.
    ''' </summary>
    Public Function RadioModeWithFreq(ByRef RadioNR As Short, ByRef Freq As Double) As Object
        Dim TempMode As String = ContactMode(RadioNR, Freq)
        Return RadioModeFor(TempMode, RadioNR, Freq)
    End Function


    Public Function ContactMode(ByRef RadioNR As Short, Optional ByRef Freq As Double = -1) As Object
        ' Returns the mode based on the LogModeRule option, ContactFreq and ActiveRadio

        Dim Result As Object
        Dim ContactFreq As Double
        Dim TempMode As String = ""
        Result = Nothing

        ' A negative Freq, the default -1, means the radio's TXFreq is used; ContactFreq is
        ' consulted only by the FollowBandPlan and FixedMode rules, while the others read the
        ' radio directly.
        If Freq < 0 Then
            ContactFreq = Station.RadioFor(RadioNR).TXFreq
        Else
            ContactFreq = Freq
        End If
        Select Case LogModeRule
            Case LogModeRuleOption.UseRadioMode
                ' A non-empty digital mode overrides the radio's own mode; DigitalModeFor returns
                ' empty for SSB or CW contests, so those fall through.
                If Len(DigitalModeFor(RadioNR)) > 0 Then
                    Result = DigitalModeFor(RadioNR)
                Else
                    ' On a split radio outside SO2R, the mode is taken from the other radio, 1
                    ' from 2 and 2 from 1; any other radio number leaves TempMode empty, so the
                    ' result is an empty string.
                    If Station.RadioFor(RadioNR).IsSplit And Not IsSO2R Then
                        Select Case RadioNR
                            Case 1
                                TempMode = Station.RadioFor(2).Mode
                            Case 2
                                TempMode = Station.RadioFor(1).Mode
                        End Select
                    Else
                        TempMode = Station.RadioFor(RadioNR).Mode
                    End If

                    ' Reverse variants are folded into their base logging modes, and SSB is
                    ' narrowed to a sideband: a Frequency above 8000 gives USB, and 8000 or below
                    ' gives LSB.
                    Select Case TempMode
                        Case "CW-R"
                            TempMode = "CW"
                        Case "RTTY-R", "AFSK-R"
                            TempMode = "RTTY"
                        Case "PSK-R"
                            TempMode = "PSK31"
                        Case "SSB"
                            If Station.RadioFor(RadioNR).Frequency > 8000 Then
                                TempMode = "USB"
                            Else
                                TempMode = "LSB"
                            End If
                    End Select
                    Result = TempMode
                End If


            Case LogModeRuleOption.FollowBandPlan
                ' NormalMode decides from the contact frequency alone, ignoring the radio's mode
                ' and any digital mode.
                Result = NormalMode(ContactFreq)


            Case LogModeRuleOption.ContestModeOrBandplan
                If Len(DigitalModeFor(RadioNR)) > 0 Then
                    Result = DigitalModeFor(RadioNR)
                Else
                    ' For mixed or digital contests the band plan decides; otherwise the contest's
                    ' mode category is logged, with SSB narrowed to a sideband from the radio's
                    ' Frequency.
                    If IsModeCatgryMixedOrDigital() Then
                        Result = NormalMode(ContactFreq)
                    Else
                        Result = Station.CurrentContestInstance.ModeCategory
                        If Station.CurrentContestInstance.ModeCategory = "SSB" Then
                            If Station.RadioFor(RadioNR).Frequency > 8000 Then
                                Result = "USB"
                            Else
                                Result = "LSB"
                            End If
                        End If
                    End If
                End If

            Case LogModeRuleOption.ContestOrRadioMode
                If Len(DigitalModeFor(RadioNR)) > 0 Then
                    Result = DigitalModeFor(RadioNR)
                Else
                    ' Works like UseRadioMode but without the split lookup, and an SSB reading
                    ' from the radio is returned as is rather than turned into USB or LSB.
                    If IsModeCatgryMixedOrDigital() Then
                        TempMode = Station.RadioFor(RadioNR).Mode
                        Select Case TempMode
                            Case "CW-R"
                                TempMode = "CW"
                            Case "RTTY-R", "AFSK-R"
                                TempMode = "RTTY"
                            Case "PSK-R"
                                TempMode = "PSK31"
                        End Select
                        Result = TempMode
                    Else
                        Result = Station.CurrentContestInstance.ModeCategory
                        If Station.CurrentContestInstance.ModeCategory = "SSB" Then
                            If Station.RadioFor(RadioNR).Frequency > 8000 Then
                                Result = "USB"
                            Else
                                Result = "LSB"
                            End If
                        End If
                    End If
                End If

            Case LogModeRuleOption.FixedMode
                ' Only SSB is adjusted, and by ContactFreq, so a given Freq decides the sideband;
                ' any other forced text is returned unchanged.
                Select Case ForcedLogMode
                    Case "SSB"
                        If ContactFreq > 8000 Then
                            Result = "USB"
                        Else
                            Result = "LSB"
                        End If

                    Case Else
                        Result = ForcedLogMode


                End Select
        End Select

        ' Result is still Nothing when LogModeRule holds a value outside the enum, since no branch
        ' matches.
        Return Result


    End Function

    ''' <summary>
    ''' True for CW and CW-R; CW-R can still arrive through FixedMode or the contest category, which
    ''' are not normalized.
    ''' </summary>
    Public Function IsCW(ByRef RadioNR As Short, Optional ByRef Freq As Double = -1) As Boolean
        Dim TempMode As Object
        TempMode = ContactMode(RadioNR, Freq)
        If TempMode = "CW" OrElse TempMode = "CW-R" Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Only resolved sidebands and the FM and AM names count as phone; the plain text SSB does not.
    ''' </summary>
    Public Function IsPhone(ByRef RadioNR As Short, Optional ByRef Freq As Double = -1) As Boolean
        Dim TempMode As Object
        TempMode = ContactMode(RadioNR, Freq)
        If TempMode = "USB" OrElse TempMode = "LSB" OrElse TempMode = "FM" OrElse TempMode = "AM" Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Maps the numeric digital mode code for radio 1 or 2 to a mode name, or to an empty string
    ''' when none applies; ContactMode treats any non-empty result as overriding its other rules.
    ''' </summary>
    Public Function DigitalModeFor(ByRef RadioNR As Short) As String
        Dim result As String = ""
        ' SSB and CW contests never log digital modes, so the code lookup is skipped for them.
        If Station.CurrentContestInstance.ModeCategory = "SSB" Or Station.CurrentContestInstance.ModeCategory = "CW" Then
            Return ""
        End If


        Select Case RadioNR
            Case 1
                ' Codes 1 to 26 map to names and any other code, such as 0, gives an empty string;
                ' radio 2 reads DigitalMode2 through the same table.
                Select Case DigitalMMTYIo.DigitalMode
                    Case 1
                        result = "RTTY"
                    Case 2
                        result = "PSK31"
                    Case 3
                        result = "PSK63"
                    Case 4
                        result = "PSK125"
                    Case 5
                        result = "PSK250"
                    Case 6
                        result = "QPSK31"
                    Case 7
                        result = "QPSK63"
                    Case 8
                        result = "QPSK125"
                    Case 9
                        result = "QPSK250"
                    Case 10
                        result = "FSK"
                    Case 11
                        result = "GMSK"
                    Case 12
                        result = "DOMINO"
                    Case 13
                        result = "HELL"
                    Case 14
                        result = "FMHELL"
                    Case 15
                        result = "HELL80"
                    Case 16
                        result = "MT63"
                    Case 17
                        result = "THOR"
                    Case 18
                        result = "THRB"
                    Case 19
                        result = "THRBX"
                    Case 20
                        result = "OLIVIA"
                    Case 21
                        result = "MFSK8"
                    Case 22
                        result = "MFSK16"
                    Case 23
                        result = "FT8"
                    Case 24
                        result = "FT4"
                    Case 25
                        result = "FT2"
                    Case 26
                        result = "JTTY"
                    Case Else
                        result = ""
                End Select
            Case 2
                Select Case DigitalMMTYIo.DigitalMode2
                    Case 1
                        result = "RTTY"
                    Case 2
                        result = "PSK31"
                    Case 3
                        result = "PSK63"
                    Case 4
                        result = "PSK125"
                    Case 5
                        result = "PSK250"
                    Case 6
                        result = "QPSK31"
                    Case 7
                        result = "QPSK63"
                    Case 8
                        result = "QPSK125"
                    Case 9
                        result = "QPSK250"
                    Case 10
                        result = "FSK"
                    Case 11
                        result = "GMSK"
                    Case 12
                        result = "DOMINO"
                    Case 13
                        result = "HELL"
                    Case 14
                        result = "FMHELL"
                    Case 15
                        result = "HELL80"
                    Case 16
                        result = "MT63"
                    Case 17
                        result = "THOR"
                    Case 18
                        result = "THRB"
                    Case 19
                        result = "THRBX"
                    Case 20
                        result = "OLIVIA"
                    Case 21
                        result = "MFSK8"
                    Case 22
                        result = "MFSK16"
                    Case 23
                        result = "FT8"
                    Case 24
                        result = "FT4"
                    Case 25
                        result = "FT2"
                    Case 26
                        result = "JTTY"
                    Case Else
                        result = ""
                End Select
                ' No Rig1 in STN2
            Case Else
                ' Radio numbers other than 1 and 2 have no digital mode source.
                result = ""
        End Select
        Return result
    End Function

    ''' <summary>
    ''' Settings are loaded as soon as the object is created, so the properties hold saved values
    ''' before any method is called.
    ''' </summary>
    Public Sub New()
        Initialize()
    End Sub
End Class
End Namespace
