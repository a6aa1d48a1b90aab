' Holds one station's descriptive and operating state in private fields: postal address, grid
' square and coordinates, licence and club details, zones, radios, contest selection, stack and
' transmit equipment. It also declares events that other code can subscribe to for radio, packet
' spot, call frame and entry window changes, each typed by its own handler delegate.
Imports AlleRel.EntryWindow

Namespace AlleRel.Net
Friend Partial Class StationClass
    ''' <summary>
    ''' Declared Shared, so every StationClass instance locks on this one object rather than on its
    ''' own.
    ''' </summary>
    Shared SwapLock As New Object

    Private mvarCurrentContest As Contest
    Private mvarSelectedSpot As PacketSpot
    Private mvarStreet1 As String
    Private mvarStreet2 As String
    Private mvarCity As String
    Private mvarState As String
    Private mvarCountry As String
    Private mvarZip As String
    Private mvarGridSquare As String
    Private mvarRoverQTH As String
    ''' <summary>
    ''' Coordinates are kept as Doubles apart from the grid square string, and nothing here keeps
    ''' the two in step.
    ''' </summary>
    Private mvarLatitude As Double
    Private mvarLongitude As Double
    Private mvarLicenseClass As String
    Private mvarPacketNode As String
    Private mvarName As String
    Private mvarMyCountry As CountryClass
    Private mvarDuelingRadio As Integer
    ''' <summary>
    ''' The four RadioInterface references are held independently, and these declarations neither
    ''' require them to differ nor to be set.
    ''' </summary>
    Private mvarActiveRadio As RadioInterface
    Private mvarSecondRadio As RadioInterface
    Private mvarLeftRadio As RadioInterface
    Private mvarRightRadio As RadioInterface
    Private mvarARRLSection As String
    Private mvarClub As String
    Private mvarCurrentContestInstance As ContestInstance
    Private mvarIARUZone As Integer
    Private mvarCQZone As Integer
    Private mvarStack As StackManager
    Private mvarFocusWindowNr As Integer
    Private mvarStationTXEquipment As String
    Private mvarStationPower As String
    Private mvarStationAntenna As String
    Private mvarStationAntennaHight As String
    Private mvarStationAntennaASL As String

    ''' <summary>
    ''' These events are Public, but the class is Friend, so they can only be reached from within
    ''' its own assembly.
    ''' </summary>
    Public Event ActiveRadioChanged As ActiveRadioChangedEventHandler
    Public Event AddPacketSpot As AddPacketSpotEventHandler
    Public Event CallStacked As CallStackedEventHandler
    Public Event CallSelectedForPreload As CallSelectedForPreloadEventHandler
    Public Event CheckCallSelectedForPreload As CheckCallSelectedForPreloadEventHandler
    Public Event CheckExchSelectedForPreload As CheckExchSelectedForPreloadEventHandler
    Public Event CallFrameChanged As CallFrameChangedEventHandler
    Public Event ReadyForSuperCheckPartial As ReadyForSuperCheckPartialEventHandler
    Public Event EWNoCallSignNoCallFrameEntered As EWNoCallSignNoCallFrameEnteredEventHandler
    Public Event CallFrameOrCallSignForeColorCalculated As CallFrameOrCallSignForeColorCalculatedEventHandler
    Public Event EntryWindowWiped As EntryWindowWipedEventHandler
    Public Event LeftContactChanged As LeftContactChangedEventHandler
    Public Event RightContactChanged As RightContactChangedEventHandler
End Class
End Namespace
