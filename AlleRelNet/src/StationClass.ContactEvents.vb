' Declares the events that StationClass publishes about contacts, contests, clock ticks, language,
' log refreshes, lookups, incoming messages, audio and shutdown, each typed by a delegate named
' after it.
Imports System.Collections.Concurrent
Imports AlleRel.Classes
Imports System.Net.Sockets
Imports System.Media
Imports AlleRel.Forms
Imports My.Resources.Resources
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates

Namespace AlleRel.Net
Partial Friend Class StationClass


    ''' <summary>
    ''' In Visual Basic, RaiseEvent on any of these events with no handler attached does nothing, so
    ''' the code that raises them needs no null check.
    ''' </summary>
    Public Event ClearSelectedContacts As ClearSelectedContactsEventHandler
    ''' <summary>
    ''' This is the only event here declared Friend rather than Public.
    ''' </summary>
    Friend Event ContestChanged As ContestChangedEventHandler
    Public Event PreContactSaved As PreContactSavedEventHandler
    Public Event ContactChanged As ContactChangedEventHandler
    Public Event ContactLogged As ContactLoggedEventHandler
    Public Event ContactDeleted As ContactDeletedEventHandler
    Public Event ExactCallMatchFound As ExactCallMatchFoundEventHandler
    Public Event IsExactExchMatchFound As IsExactExchMatchFoundEventHandler
    Public Event FindNextContact As FindNextContactEventHandler
    Public Event GMTTimer As GMTTimerEventHandler
    Public Event IsTx As IsTxEventHandler
    Public Event LanguageChanged As LanguageChangedEventHandler
    Public Event LogTableRefreshed As LogTableRefreshedEventHandler
    Public Event LookupChanged As LookupChangedEventHandler
    Public Event LoadNextCheckCall As LoadNextCheckCallEventHandler
    ''' <summary>
    ''' Messages are split into separate events for general, audio monitor, player, recorder,
    ''' playback timer, network and talk traffic, so a subscriber attaches only to the kind it
    ''' handles.
    ''' </summary>
    Public Event MessageArrived As MessageArrivedEventHandler
    Public Event AboutToShutdown As AboutToShutdownEventHandler
    Public Event AudioMonitorMessageArrived As AudioMonitorMessageArrivedEventHandler
    Public Event AudioPlayerMessageArrived As AudioPlayerMessageArrivedEventHandler
    Public Event AudioRecorderMessageArrived As AudioRecorderMessageArrivedEventHandler
    Public Event AudioPlayBackTimerStartStopArrived As AudioPlayBackTimerStartStopArrivedEventHandler
    Public Event NetworkMessageArrived As NetworkMessageArrivedEventHandler
    Public Event TalkMessageArrived As TalkMessageArrivedEventHandler

End Class
End Namespace
