' The partial StationClass declares the station's events and a lazily created shared instance. It
' also holds properties that store station details, zones, contest selection, radios and the
' selected spot in backing fields. Every property except ActiveRadio simply stores and returns its
' field. The ActiveRadio setter stores the new radio and then, through CYRETECPorts and the left
' and right radios' control ports, sets keying pins. When the radio actually changes, it may also
' bind the active LPT port and rotor forms. Callers get the shared object from
' InitializeSingletonStationInstance.
Namespace AlleRel.Net
Partial Friend Class StationClass

    Public Event SpotSelected As SpotSelectedEventHandler
    Public Event SpotSelectedForPreload As SpotSelectedForPreloadEventHandler
    Public Event SpotsRefreshed As SpotsRefreshedEventHandler
    Public Event StationInstanceChanged As StationInstanceChangedEventHandler

    Public Event StationSpotted As StationSpottedEventHandler
    Public Event MyStationSpotted As MyStationSpottedEventHandler

    Public Event StationStatusUpdate As StationStatusUpdateEventHandler

    Public Event ToolTipStyleChanged As ToolTipStyleChangedEventHandler
    Public Event ContestScoreUpdated As ContestScoreUpdatedEventHandler
    Public Event ContestStartChange As ContestStartChangeEventHandler
    Public Event CWIncrChange As CWIncrChangeEventHandler
    Public Event VFOFreqsSwapped As VFOFreqsSwappedEventHandler
    Public Event WindowFocusSwapped As WindowFocusSwappedEventHandler
    Public Event WWVArrived As WWVArrivedEventHandler
    Public Event ZoomSpectrum As ZoomSpectrumEventHandler
    Public Event StartMorseRunner As StartMorseRunnerEventHandler
    Public Event StopMorseRunner As StopMorseRunnerEventHandler
    Public Event AllFormsFirstLoadCompleted As AllFormsFirstLoadCompletedEventHandler

    Public Event ForceSkedsRefresh As ForceSkedsRefreshEventHandler
    ''' <summary>
    ''' Creates the shared _station only on the first call; every later call returns that same
    ''' object, so state set through these properties is shared by all callers.
    ''' </summary>
    Public Shared Function InitializeSingletonStationInstance() As StationClass
        If _station Is Nothing Then
            _station = New StationClass()
        End If

        Return _station
    End Function

    ''' <summary>
    ''' Stored without validation or events; CurrentContest and CurrentContestInstance are separate
    ''' fields, so setting one leaves the other unchanged.
    ''' </summary>
    Public Property CurrentContest() As Contest

        Get
            Return mvarCurrentContest
        End Get
        Set(ByVal value As Contest)
            mvarCurrentContest = value
        End Set

    End Property

    Public Property CurrentContestInstance() As ContestInstance

        Get
            Return mvarCurrentContestInstance
        End Get
        Set(ByVal value As ContestInstance)

            mvarCurrentContestInstance = value
        End Set

    End Property


    Public Property STXEq() As String
        Get
            Return mvarStationTXEquipment
        End Get
        Set(ByVal value As String)
            mvarStationTXEquipment = value
        End Set
    End Property

    Public Property SPowe() As String
        Get
            Return mvarStationPower
        End Get
        Set(ByVal value As String)
            mvarStationPower = value
        End Set
    End Property

    ''' <summary>
    ''' SecondRadio is its own field; the ActiveRadio setter below works with leftRadio and
    ''' rightRadio and never reads SecondRadio.
    ''' </summary>
    Public Property SecondRadio() As RadioInterface
        Get
            Return mvarSecondRadio
        End Get
        Set(ByVal value As RadioInterface)
            mvarSecondRadio = value
        End Set
    End Property

    Public Property SAnte() As String
        Get
            Return mvarStationAntenna
        End Get
        Set(ByVal value As String)
            mvarStationAntenna = value
        End Set
    End Property

    Public Property SantH1() As String
        Get
            Return mvarStationAntennaHight
        End Get
        Set(ByVal value As String)
            mvarStationAntennaHight = value
        End Set
    End Property

    Public Property SantH2() As String
        Get
            Return mvarStationAntennaASL
        End Get
        Set(ByVal value As String)
            mvarStationAntennaASL = value
        End Set
    End Property
    Public Property Stack() As StackManager
        Get
            Return mvarStack
        End Get
        Set(ByVal Value As StackManager)
            mvarStack = Value
        End Set
    End Property

    Public Property leftRadio() As RadioInterface
        Get
            Return mvarLeftRadio
        End Get
        Set(ByVal value As RadioInterface)
            mvarLeftRadio = value
        End Set
    End Property

    Public Property rightRadio() As RadioInterface
        Get
            Return mvarRightRadio
        End Get
        Set(ByVal value As RadioInterface)
            mvarRightRadio = value
        End Set
    End Property

    ''' <summary>
    ''' Zones are plain Integers stored with no range check, so any value, including 0, is kept as
    ''' given.
    ''' </summary>
    Public Property IARUZone() As Integer
        Get
            Return mvarIARUZone
        End Get
        Set(ByVal Value As Integer)
            mvarIARUZone = Value
        End Set
    End Property

    Public Property CQZone() As Integer
        Get
            Return mvarCQZone
        End Get
        Set(ByVal Value As Integer)
            mvarCQZone = Value
        End Set
    End Property

    ''' <summary>
    ''' Assigning to the property name inside Get is VB's way of setting the return value, so this
    ''' returns mvarDuelingRadio; Club, ARRLSection, ActiveRadio, MyCountry and SelectedSpot use the
    ''' same pattern.
    ''' </summary>
    Public Property DuelingRadio() As Integer
        Get
            DuelingRadio = mvarDuelingRadio
        End Get
        Set(ByVal Value As Integer)
            mvarDuelingRadio = Value
        End Set
    End Property

    Public Property Club() As String
        Get
            Club = mvarClub
        End Get
        Set(ByVal Value As String)
            mvarClub = Value
        End Set
    End Property

    Public Property ARRLSection() As String
        Get
            ARRLSection = mvarARRLSection
        End Get
        Set(ByVal Value As String)
            mvarARRLSection = Value
        End Set
    End Property

    Public Property ActiveRadio() As RadioInterface
        Get
            ActiveRadio = mvarActiveRadio
        End Get
        Set(ByVal Value As RadioInterface)
            ' radioChange is True when no radio was active before, or when the radio number
            ' differs. For example, going from radio 1 to 2 gives True, and going from 1 to 1
            ' gives False: pins are still set, but the LPT binding at the end is skipped.
            Dim radioChange As Boolean

            If IsNotObject(mvarActiveRadio) Then
                radioChange = True

            Else
                radioChange = (mvarActiveRadio.RadioNr <> Value.RadioNr)
            End If

            ' The field is stored before any port work, so the ActiveRadio reads below see the new
            ' radio. When CYRETECPorts is Nothing, storing the field is all this setter does.
            mvarActiveRadio = Value

            If Not CYRETECPorts Is Nothing Then
                CYRETECPorts.SetActiveRadio(Value.RadioNr)

                ' Despite its name, LeftLpt is the LPT port for the newly active radio. All pin
                ' work below runs only when that port exists and the left radio has a control
                ' port.
                Dim LeftLpt As CYRETECPort = CYRETECPorts.LPTPortFor(ActiveRadio.RadioNr)

                If Not AlleRelCommon.IsNotObject(LeftLpt) Then

                    If Not AlleRelCommon.IsNotObject(leftRadio.RadioControlPort) Then

                        ' Pins 14 and 3 are driven in opposite senses. With radio 1 active, pin 14
                        ' is True and pin 3 False; with radio 2 active, both flip. Pin 3 is left
                        ' alone while a DVK is active for that radio.
                        leftRadio.RadioControlPort.PinSet(14, (ActiveRadio.RadioNr = 1))

                        'COM1 Software DTR key control
                        If Not AlleRelCommon.IsDVKActive(leftRadio.RadioNr) Then leftRadio.RadioControlPort.PinSet(3, ActiveRadio.RadioNr <> 1)

                        ' Gives the right radio a new PrinterPort when it has none, so the PinSet
                        ' calls on it below have an object to act on.
                        If AlleRelCommon.IsNotObject(rightRadio.RadioControlPort) Then
                            rightRadio.RadioControlPort = New PrinterPort
                        End If

                        ' When IsSO1V is set, the right radio's pins are not touched at all.
                        ' Otherwise pin 14 is set only if an LPT port exists for radio 2, and pin
                        ' 3 only when no DVK is active for the right radio.
                        If Not IsSO1V Then
                            If Not AlleRelCommon.IsNotObject(CYRETECPorts.LPTPortFor(2)) Then
                                rightRadio.RadioControlPort.PinSet(14, ActiveRadio.RadioNr = 1)
                            End If
                            'COM2 Software DTR key control
                            If Not AlleRelCommon.IsDVKActive(rightRadio.RadioNr) Then rightRadio.RadioControlPort.PinSet(3, ActiveRadio.RadioNr <> 1)
                        End If
                        ' Repeats the lookup for the active radio's LPT port. Only if it has no
                        ' radio associated (AssociatedRadioNr is 0) does the active radio bind to
                        ' it and set up its rotor forms.
                        If radioChange = True Then
                            Dim ActiveLpt = AlleRelCommon.CYRETECPorts.LPTPortFor(ActiveRadio.RadioNr)
                            If ActiveLpt.AssociatedRadioNr = 0 Then
                                ActiveRadio.setLPTPort(True)
                                ActiveRadio.SetRotorForms()
                            End If
                        End If
                    End If
                End If
            End If
        End Set
    End Property

    Public Property MyCountry() As CountryClass
        Get
            MyCountry = mvarMyCountry
        End Get
        Set(ByVal Value As CountryClass)
            mvarMyCountry = Value
        End Set
    End Property

    ''' <summary>
    ''' Only stores the reference; assigning a spot here raises none of the spot events declared
    ''' above.
    ''' </summary>
    Public Property SelectedSpot As PacketSpot
        Get
            SelectedSpot = mvarSelectedSpot
        End Get
        Set(ByVal Value As PacketSpot)
            mvarSelectedSpot = Value
        End Set
    End Property

End Class
End Namespace
