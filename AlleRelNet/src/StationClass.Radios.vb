' Maps radio numbers to the matching radio, contact and entry window, offers Raise wrappers that
' fire the class's events, and builds the station object and reports its details. Radio 1 is the
' left side and other numbers mostly the right side, though each helper draws that line a little
' differently. The "active" helpers key off ActiveRadio.RadioNr and the "focus" helpers key off
' FocusWindowNr. Some helpers also check IsTwoWindow and whether SO2RWindow exists, so the same
' number can resolve to different windows or contacts. The constructor creates the contest objects
' and the country before LoadStationInfo runs.
Imports System.Text
Imports NorveNix


Namespace AlleRel.Net
Partial Friend Class StationClass

    ''' <summary>
    ''' Each of these eight events is fired by a matching Raise wrapper in this part, which lets
    ''' code outside the class trigger it.
    ''' </summary>
    Public Event MouseWheel As MouseWheelEventHandler
    Public Event MultClicked As MultClickedEventHandler
    Public Event MultiUserMasterChanged As MultiUserMasterChangedEventHandler
    Public Event NeededMults As NeededMultsEventHandler
    Public Event RefreshLogGrid As RefreshLogGridEventHandler
    Public Event RefreshMultsByBand As RefreshMultsByBandEventHandler
    Public Event RefreshDupeGrid As RefreshDupeGridEventHandler
    Public Event Run1Run2Changed As Run1Run2ChangedEventHandler

    ''' <summary>
    ''' Both contacts are created with the object, so neither field starts as Nothing.
    ''' </summary>
    Private mvarLeftContact As New Contact
    Private mvarRightContact As New Contact
    Private mvarMyCall As String = ""

    ''' <summary>
    ''' Only RadioNr 1 selects the left contact; 2 and any other value, such as 0, select the right
    ''' one, and IsTwoWindow is not consulted, unlike FocusContact.
    ''' </summary>
    Public Function ActiveContact() As Contact
        If ActiveRadio.RadioNr = 1 Then
            Return LeftContact
        Else
            Return RightContact
        End If

    End Function

    Public Function FocusWindow() As EntryWindow
        Return EntryWindowFor(FocusWindowNr)
    End Function

    ''' <summary>
    ''' Passes FocusWindowNr straight to RadioFor, so 0 and 1 give the left radio and everything
    ''' else gives the right. It differs from FocusRadio only for negative numbers: with -1 this
    ''' gives the right radio while FocusRadio gives the left.
    ''' </summary>
    Public Function FocusWindowRadio() As RadioInterface
        Return RadioFor(FocusWindowNr)
    End Function

    ''' <summary>
    ''' Any FocusWindowNr of 0 or below falls back to radio 1, so a negative number still yields the
    ''' left radio.
    ''' </summary>
    Public Function FocusRadio() As RadioInterface
        If FocusWindowNr > 0 Then
            Return RadioFor(FocusWindowNr)
        Else
            Return RadioFor(1)
        End If

    End Function

    ''' <summary>
    ''' Only FocusWindowNr 1 yields the right radio. With FocusWindowNr 0 this returns the left
    ''' radio, the same one FocusRadio returns.
    ''' </summary>
    Public Function NonFocusRadio() As RadioInterface
        If FocusWindowNr = 1 Then
            Return rightRadio
        Else
            Return leftRadio
        End If
    End Function

    ''' <summary>
    ''' The right contact is chosen only when window 2 has focus and two-window mode is on. With
    ''' FocusWindowNr 2 in single-window mode the left contact is returned, while ActiveContact
    ''' would return the right one for radio 2.
    ''' </summary>
    Public Function FocusContact() As Contact
        Dim RV = LeftContact
        If FocusWindowNr = 2 And IsTwoWindow Then RV = RightContact
        Return RV
    End Function

    ''' <summary>
    ''' Starts from the main window and switches only for radio 2 in two-window mode with an
    ''' existing SO2RWindow, so a missing second window falls back to the main one.
    ''' </summary>
    Public Function EntryWindowFor(RadioNR As Integer) As EntryWindow
        Dim RV As EntryWindow = MainEntryWindow
        If RadioNR = 2 And IsTwoWindow Then
            If SO2RWindow IsNot Nothing Then RV = SO2RWindow
        End If
        Return RV
    End Function

    ''' <summary>
    ''' For radio 1 in two-window mode this returns SO2RWindow without the Nothing check
    ''' EntryWindowFor makes, so it yields Nothing if that window is not set. For radio 2, or
    ''' outside two-window mode, it returns the main window, which can be the same window
    ''' EntryWindowFor returns.
    ''' </summary>
    Public Function OtherEntryWindow(RadioNR As Integer) As EntryWindow
        If RadioNR = 1 And IsTwoWindow Then
            Return SO2RWindow
        Else
            Return MainEntryWindow
        End If
    End Function

    Public Sub RaiseGMTTimer()
        RaiseEvent GMTTimer()
    End Sub

    Public Sub RaiseIsTx(ByVal aComputerName As String, ByVal aBool As Boolean, ByVal FKeyCaption As String)
        RaiseEvent IsTx(aComputerName, aBool, FKeyCaption)

    End Sub

    ''' <summary>
    ''' Takes Object, so Select Case compares the value loosely. Both 0 and 1 give the left radio,
    ''' and any other value, including 2 or -1, gives the right radio.
    ''' </summary>
    Public Function RadioFor(RadioNR As Object) As RadioInterface
        Select Case RadioNR
            Case 0, 1
                Return leftRadio
            Case Else
                Return rightRadio
        End Select

    End Function

    ''' <summary>
    ''' Toggles between 1 and 2. Any value other than 1, such as 0 on first use, becomes 1, so calls
    ''' run 0 → 1 → 2 → 1.
    ''' </summary>
    Public Sub FlipDuelingRadio()
        Select Case DuelingRadio
            Case 1
                DuelingRadio = 2
            Case Else
                DuelingRadio = 1
        End Select
    End Sub

    Public Sub RaiseLookupChanged()
        RaiseEvent LookupChanged()
    End Sub

    Public Sub RaiseRun1Run2Changed()
        RaiseEvent Run1Run2Changed()
    End Sub

    Public Sub RaiseWindowFocusSwapped(ByVal RadioNR As Integer)
        RaiseEvent WindowFocusSwapped(RadioNR)
    End Sub

    Public Sub RaiseNeededMults(ByVal S As String)
        RaiseEvent NeededMults(S)
    End Sub

    Public Function ContactFor(ByVal RadioNR As Integer) As Contact
        If RadioNR = 1 Then
            Return LeftContact
        Else
            Return RightContact
        End If
    End Function
    ''' <summary>
    ''' Mirrors ActiveContact: an active RadioNr of 1 gives radio 2, and any other number gives
    ''' radio 1.
    ''' </summary>
    Public Function InActiveRadio() As RadioInterface
        If ActiveRadio.RadioNr = 1 Then
            Return RadioFor(2)
        Else
            Return RadioFor(1)
        End If
    End Function

    ''' <summary>
    ''' Goes through EntryWindowFor, so active radio 2 still lands on the main window when
    ''' two-window mode is off or SO2RWindow is Nothing.
    ''' </summary>
    Public Function ActiveWindow() As EntryWindow
        Return EntryWindowFor(ActiveRadio.RadioNr)
    End Function

    Public Function AreBothCallsBlank() As Boolean
        ' if VFO split and both calls blank return true (used in PrepSplit(), PrepAllmodes, PrepRTTY())
        ' both calls blank. Expected in RightContact.Callsign,  LeftContact.Callsign
        Dim NewReturn = (Len(LeftContact.CallSign) = 0) And (Len(RightContact.CallSign) = 0)
        ' With no second window, the answer rests only on the two contacts' callsigns.
        If SO2RWindow Is Nothing Then Return NewReturn
        ' With a second window, the two entry text boxes decide the result. The contact-based
        ' value is used only to detect disagreement, which is written to two LogError lines and
        ' does not change what is returned. For example, if both contacts are blank but the SO2R
        ' box holds text, the method logs the mismatch and returns False.
        Dim Result = (Len(MainEntryWindow.CallSign.Text) = 0) And (Len(SO2RWindow.CallSign.Text) = 0)
        If Result <> NewReturn Then
            'Warning!!! this may not be correct state for new method. (use pwindow in return)
            LogError("AreBothCallsBlank Mismatch Old = " & NewReturn & " LeftContact.Callsign = " + LeftContact.CallSign + " RightContact.Callsign = " + RightContact.CallSign, "", False)
            LogError("MainEntryWindow.Callsign.Text = " + MainEntryWindow.CallSign.Text + " SO2RWindow.Callsign.Text = " + SO2RWindow.CallSign.Text, "", False)
        End If
        Return Result
    End Function

    Public Sub RaiseMultClicked(ByVal S As String)
        RaiseEvent MultClicked(S)
    End Sub

    Public Sub RaiseMouseWheel(ByRef sender As Object, ByRef e As MouseEventArgs)
        RaiseEvent MouseWheel(sender, e)
    End Sub

    ''' <summary>
    ''' Replaces MyCountry with a new object and repeats the constructor's country steps, so it can
    ''' be called again after MyCall or the coordinates change. Latitude and Longitude are written
    ''' after FindCountry, so the station's values are the last ones set on the object.
    ''' </summary>
    Public Sub InitCountry()
        MyCountry = New CountryClass
        MyCountry.FindCountry(MyCall)
        MyCountry.Latitude = Latitude
        MyCountry.Longitude = Longitude
    End Sub

#Region " Database "

    ''' <summary>
    ''' Being private, instances can only be created from inside the class. The country lookup runs
    ''' before LoadStationInfo, so FindCountry sees MyCall as it stands before station info is
    ''' loaded; InitCountry can redo it afterwards.
    ''' </summary>
    Private Sub New()
        CurrentContest = New Contest
        CurrentContestInstance = New ContestInstance
        MyCountry = New CountryClass
        MyCountry.FindCountry(MyCall)
        MyCountry.Latitude = Latitude
        MyCountry.Longitude = Longitude
        Call LoadStationInfo()
    End Sub

    ''' <summary>
    ''' Selects every DxLog column for rows matching the current contest instance's where clause.
    ''' The reader is returned unread and unclosed, so the caller must consume and close it.
    ''' </summary>
    Friend Function LogDataReader() As SQLite.SQLiteDataReader
        Dim RV As SQLite.SQLiteDataReader

        RV = DXLogDb.ExecuteQuery(Format("Select * from DxLog where {0}", CurrentContestInstance.SQLWhereString))
        Return RV
    End Function

    Friend Sub RaiseClearSelectedContacts()
        RaiseEvent ClearSelectedContacts()
    End Sub

    Friend Sub RaiseFindNextContact(ByVal Callsign As String)
        RaiseEvent FindNextContact(Callsign)
    End Sub

    Friend Sub RaiseRefreshLogGrid()
        RaiseEvent RefreshLogGrid()
    End Sub

    Friend Sub RaiseRefreshDupeGrid(ByVal Callsign As String)
        RaiseEvent RefreshDupeGrid(Callsign)
    End Sub

    Friend Sub RaiseMultiUserMasterChanged()
        RaiseEvent MultiUserMasterChanged()
    End Sub

    Friend Sub RaiseRefreshMultsByBand()
        RaiseEvent RefreshMultsByBand()
    End Sub

    Friend Sub RaiseAboutToShutdown()
        RaiseEvent AboutToShutdown()
    End Sub

    ''' <summary>
    ''' Fires the event only on the first call. DoEvents processes pending window messages before
    ''' handlers run. The flag is set after the event, so a call made from inside a handler still
    ''' sees it unset and raises the event again.
    ''' </summary>
    Friend Sub RaiseAllFormsFirstLoadCompleted()
        If Not IsAllFormsFirstLoadCompleted Then
            Application.DoEvents()
            RaiseEvent AllFormsFirstLoadCompleted()
        End If
        IsAllFormsFirstLoadCompleted = True
    End Sub

    ''' <summary>
    ''' Produces one "Label: value" line per field, each ended by CRLF, in a fixed order. It reads
    ''' MyCountry, which the constructor guarantees has been created.
    ''' </summary>
    Friend Function FullDescription() As String
        ' report Station information for debugging.

        Dim SB = New StringBuilder

        SB.Append("Callsign: ")
        SB.Append(MyCall)
        SB.Append(vbCrLf)

        SB.Append("Street 1: ")
        SB.Append(Street1)
        SB.Append(vbCrLf)

        SB.Append("Street 2: ")
        SB.Append(Street2)
        SB.Append(vbCrLf)

        SB.Append("City: ")
        SB.Append(City)
        SB.Append(vbCrLf)

        SB.Append("State: ")
        SB.Append(State)
        SB.Append(vbCrLf)

        SB.Append("Country: ")
        SB.Append(Country)
        SB.Append(vbCrLf)

        SB.Append("ZIP: ")
        SB.Append(Zip)
        SB.Append(vbCrLf)

        SB.Append("GridSquare: ")
        SB.Append(GridSquare)
        SB.Append(vbCrLf)

        SB.Append("RoverQTH: ")
        SB.Append(RoverQTH)
        SB.Append(vbCrLf)

        SB.Append("Latitude: ")
        SB.Append(Latitude)
        SB.Append(vbCrLf)

        SB.Append("Longitude: ")
        SB.Append(Longitude)
        SB.Append(vbCrLf)

        SB.Append("Licenseclass: ")
        SB.Append(LicenseClass)
        SB.Append(vbCrLf)

        SB.Append("PacketNode: ")
        SB.Append(PacketNode)
        SB.Append(vbCrLf)

        SB.Append("Name: ")
        SB.Append(Name)
        SB.Append(vbCrLf)

        SB.Append("Country Description: ")
        SB.Append(MyCountry.CountryDescription(False))
        SB.Append(vbCrLf)

        SB.Append("ARRL Section: ")
        SB.Append(ARRLSection)
        SB.Append(vbCrLf)

        SB.Append("Club: ")
        SB.Append(Club)
        SB.Append(vbCrLf)

        SB.Append("IARU Zone: ")
        SB.Append(IARUZone)
        SB.Append(vbCrLf)

        SB.Append("CQ Zone: ")
        SB.Append(CQZone)
        SB.Append(vbCrLf)

        Return SB.ToString

    End Function

#End Region

    ''' <summary>
    ''' Delegate signatures for the class's events. Several take ByRef parameters, and whether a
    ''' handler's change reaches the original caller depends on how the matching Raise wrapper
    ''' receives its argument.
    ''' </summary>
    Public Delegate Sub AboutToShutdownEventHandler()
    Public Delegate Sub ActiveRadioChangedEventHandler(ByVal r As RadioInterface)
    Public Delegate Sub AddPacketSpotEventHandler(ByVal spots As IEnumerable(Of PacketSpot))
    Public Delegate Sub AllFormsFirstLoadCompletedEventHandler()
    Public Delegate Sub AudioMonitorMessageArrivedEventHandler(S As String, Color As Color)
    Public Delegate Sub AudioPlayBackTimerStartStopArrivedEventHandler(ByVal B As Boolean)
    Public Delegate Sub AudioPlayerMessageArrivedEventHandler(S As String, Color As Color)
    Public Delegate Sub AudioRecorderMessageArrivedEventHandler(S As String, Color As Color)
    Public Delegate Sub CWIncrChangeEventHandler()
    Public Delegate Sub CallFrameChangedEventHandler(ByVal S As String)
    Public Delegate Sub CallFrameOrCallSignForeColorCalculatedEventHandler(sender As Object, callSign As String, currentCallSignForeColor As Color, radioNumber As Short)
    Public Delegate Sub CallSelectedForPreloadEventHandler(ByVal S As String)
    Public Delegate Sub CallStackedEventHandler(c As Contact)
    Public Delegate Sub CheckCallSelectedForPreloadEventHandler(ByVal S As String)
    Public Delegate Sub CheckExchSelectedForPreloadEventHandler(ByVal S As String)
    Public Delegate Sub ClearSelectedContactsEventHandler()
    Public Delegate Sub ContactChangedEventHandler(ByRef c As Contact)
    Public Delegate Sub ContactDeletedEventHandler(ByRef CallSign As String, ByRef Freq As Double, ByRef Mode As String)
    Public Delegate Sub ContactLoggedEventHandler(ByVal c As Contact)
    Friend Delegate Sub ContestChangedEventHandler(ByRef c As Contest, IsClearSerialNumbers As Boolean)
    Public Delegate Sub ContestScoreUpdatedEventHandler(sender As Object)
    Public Delegate Sub ContestStartChangeEventHandler()
    Public Delegate Sub EWNoCallSignNoCallFrameEnteredEventHandler(sender As Object, ByVal radioNumber As Short)
    Public Delegate Sub EntryWindowWipedEventHandler(sender As Object, ByVal radioNumber As Short)
    Public Delegate Sub ExactCallMatchFoundEventHandler(ByRef CallSign As String)
    Public Delegate Sub FindNextContactEventHandler(ByVal Callsign As String)
    Public Delegate Sub ForceInfoWinUpdateEventHandler()
    Public Delegate Sub ForceSkedsRefreshEventHandler()
    Public Delegate Sub GMTTimerEventHandler()
    Public Delegate Sub InfoWindowStatusTextEventHandler(ByVal TextStr As String)
    Public Delegate Sub IsExactExchMatchFoundEventHandler(ByRef Exch As String, IsMatch As Boolean)
    Public Delegate Sub IsTxEventHandler(ByVal aComputerName As String, ByVal aBool As Boolean, ByVal FKeyCaption As String)
    Public Delegate Sub LanguageChangedEventHandler()
    Public Delegate Sub LeftContactChangedEventHandler(ByVal c As Contact)
    Public Delegate Sub LoadNextCheckCallEventHandler(ByVal IsReverse As Boolean, radioNumber As Short, EWtextbox As String)
    Public Delegate Sub LogTableRefreshedEventHandler()
    Public Delegate Sub LookupChangedEventHandler()
    Public Delegate Sub MessageArrivedEventHandler(ByVal S As String, ByVal Color As Color)
    ''' <summary>
    ''' RaiseMouseWheel also takes sender and e ByRef, so a handler that replaces either one
    ''' replaces the caller's variable.
    ''' </summary>
    Public Delegate Sub MouseWheelEventHandler(ByRef sender As Object, ByRef e As MouseEventArgs)
    ''' <summary>
    ''' RaiseMultClicked receives S ByVal, so a handler that reassigns S changes only the wrapper's
    ''' copy, not the caller's string. The same holds for NeededMults.
    ''' </summary>
    Public Delegate Sub MultClickedEventHandler(ByRef S As String)
    Public Delegate Sub MultiUserMasterChangedEventHandler()
    Public Delegate Sub MyStationSpottedEventHandler(ByVal ps As PacketSpotMyCQ)
    Public Delegate Sub NeededMultsEventHandler(ByRef S As String)
    Public Delegate Sub NetworkMessageArrivedEventHandler(S As String, Color As Color)
    Public Delegate Sub NetworkStationsChangedEventHandler()
    Public Delegate Sub NetworkStatusEventHandler()
    Public Delegate Sub NextDigitalElementReceivedEventHandler(ByVal aStr As String)
    Public Delegate Sub PTTEventEventHandler()
    Public Delegate Sub PreContactSavedEventHandler(ByRef c As Contact)
    Public Delegate Sub ReadyForSuperCheckPartialEventHandler(ByVal args As SuperCheckPartialEventArgs, ByVal radioNumber As Short)
    Public Delegate Sub RecordLevelEventHandler(ByVal Level As Integer)
    Public Delegate Sub RefreshDupeGridEventHandler(ByVal callsign As String)
    Public Delegate Sub RefreshLogGridEventHandler()
    Public Delegate Sub RefreshMultsByBandEventHandler()
    Public Delegate Sub RejectedQSONrEventHandler(ByVal radio As Integer)
    Public Delegate Sub ResyncCompletedEventHandler()
    Public Delegate Sub RightContactChangedEventHandler(ByVal c As Contact)
    Public Delegate Sub Run1Run2ChangedEventHandler()
    Public Delegate Sub SelectedContestNrEventHandler(ByVal NR As Long)
    Public Delegate Sub ShowRatesFromLogEventHandler(TS As DateTime)
    Public Delegate Sub ShutdownEventHandler()
    Public Delegate Sub SpotAtFrequencyEventHandler(ByVal ps As PacketSpot, ByVal RadioNR As Integer, ByVal noSCPSearch As Boolean, ByVal useCachedMultCount As Boolean)
    Public Delegate Sub SpotDeletedEventHandler(ByVal spots As IEnumerable(Of PacketSpot))
    Public Delegate Sub SpotRulesChangedEventHandler()
    Public Delegate Sub SpotSelectedEventHandler(ByVal p As PacketSpot, ByVal RadioNR As Integer, ByVal MakeActive As Boolean)
    Public Delegate Sub SpotSelectedForPreloadEventHandler(ByVal p As PacketSpot, ByVal RadioNR As Integer)
    Public Delegate Sub SpotsRefreshedEventHandler()
    Public Delegate Sub StartMorseRunnerEventHandler()
    Public Delegate Sub StationInstanceChangedEventHandler()
    Public Delegate Sub StationSpottedEventHandler(ByVal spots As IEnumerable(Of PacketSpot))
    Public Delegate Sub StationStatusUpdateEventHandler(ByRef stn As MultiStation)
    Public Delegate Sub StopMorseRunnerEventHandler()
    Public Delegate Sub StoreCallsignForSCPEventHandler(ByVal Callsign As String, ByVal Comment As String)
    Public Delegate Sub TalkMessageArrivedEventHandler(ByVal S As String, ByVal Color As Color)
    Public Delegate Sub ToolTipStyleChangedEventHandler()
    Public Delegate Sub VFOFreqsSwappedEventHandler()
    Public Delegate Sub WWVArrivedEventHandler(ByRef S As String)
    ''' <summary>
    ''' RaiseWindowFocusSwapped takes RadioNR ByVal, so a handler that reassigns it does not change
    ''' the caller's value.
    ''' </summary>
    Public Delegate Sub WindowFocusSwappedEventHandler(ByRef RadioNR As Integer)
    Public Delegate Sub ZoomSpectrumEventHandler(ByVal direction As String)

End Class
End Namespace
