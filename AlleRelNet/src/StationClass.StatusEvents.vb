' Declares the events of the partial StationClass that subscribers attach handlers to; none is
' raised here, and each event's arguments are set by its named delegate type, so changing a
' signature means changing that delegate.
Option Strict On
Option Explicit On
Option Infer Off

Imports AlleRel.Net.StationClass.ContestMultiplier
Imports AlleRel.Net

Namespace AlleRel.Net
Partial Friend Class StationClass

#Region "Events"

    ''' <summary>
    ''' Every event below follows this form, using an EventHandler delegate instead of an inline
    ''' parameter list.
    ''' </summary>
    Event InfoWindowStatusText As InfoWindowStatusTextEventHandler
    Event NextDigitalElementReceived As NextDigitalElementReceivedEventHandler
    Event NetworkStationsChanged As NetworkStationsChangedEventHandler
    Event NetworkStatus As NetworkStatusEventHandler
    Event PTTEvent As PTTEventEventHandler
    Event RecordLevel As RecordLevelEventHandler
    Event RejectedQSONr As RejectedQSONrEventHandler
    Event SelectedContestNr As SelectedContestNrEventHandler
    Event Shutdown As ShutdownEventHandler

    Event ShowRatesFromLog As ShowRatesFromLogEventHandler 'Rate form requests rates from log
    Event ForceInfoWinUpdate As ForceInfoWinUpdateEventHandler

    Event SpotAtFrequency As SpotAtFrequencyEventHandler
    Event StoreCallsignForSCP As StoreCallsignForSCPEventHandler

#End Region

End Class
End Namespace
