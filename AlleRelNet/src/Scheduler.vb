' Keeps flags for pending display updates, which are raised through the properties and Set methods
' and carried out by TimerPop. Each TimerPop call runs at most one pending task, chosen by a fixed
' priority, and clears that task's flag before acting, so other tasks wait for later calls. The
' station's focus contact and focus window supply the data for the log and multiplier updates.
Imports NorveNix

Namespace AlleRel.Net
Friend Class Scheduler
    Private mvarIsFindCountryScheduled As Boolean
    Private mvarIsDupeCheckScheduled As Boolean
    Private mvarIsMult1Scheduled As Boolean
    Private mvarIsMult2Scheduled As Boolean
    Private mvarIsLogRefreshScheduled As Boolean
    Private mvarIsFullLogRefreshScheduled As Boolean
    Private mvarIsSuperCheckScheduled As Boolean
    Private mvarIsAvailableMultsScheduled As Boolean
    Private mvarIsRefreshScoreSummaryScheduled As Boolean
    Private mvarIsMultsWindowScheduled As Boolean

    Public Property IsMultsWindowScheduled() As Boolean
        Get
            IsMultsWindowScheduled = mvarIsMultsWindowScheduled
        End Get
        Set(ByVal Value As Boolean)
            mvarIsMultsWindowScheduled = Value
        End Set
    End Property

    Public Property IsRefreshScoreSummaryScheduled() As Boolean
        Get
            IsRefreshScoreSummaryScheduled = mvarIsRefreshScoreSummaryScheduled
        End Get
        Set(ByVal Value As Boolean)
            mvarIsRefreshScoreSummaryScheduled = Value
        End Set
    End Property

    Public Property IsFindCountryScheduled() As Boolean
        Get
            IsFindCountryScheduled = mvarIsFindCountryScheduled
        End Get
        Set(ByVal Value As Boolean)
            mvarIsFindCountryScheduled = Value
        End Set
    End Property

    Public Property IsLogRefreshScheduled() As Boolean
        Get
            IsLogRefreshScheduled = mvarIsLogRefreshScheduled
        End Get
        Set(ByVal Value As Boolean)
            mvarIsLogRefreshScheduled = Value
        End Set
    End Property
    Public Property IsFullLogRefreshScheduled() As Boolean
        Get
            IsFullLogRefreshScheduled = mvarIsFullLogRefreshScheduled
        End Get
        Set(ByVal Value As Boolean)
            mvarIsFullLogRefreshScheduled = Value
        End Set
    End Property
    Public Property IsMult2Scheduled() As Boolean
        Get
            IsMult2Scheduled = mvarIsMult2Scheduled
        End Get
        Set(ByVal Value As Boolean)
            mvarIsMult2Scheduled = Value
        End Set
    End Property

    Public Property IsMult1Scheduled() As Boolean
        Get
            IsMult1Scheduled = mvarIsMult1Scheduled
        End Get
        Set(ByVal Value As Boolean)
            mvarIsMult1Scheduled = Value
        End Set
    End Property

    Public Sub SetCallChangeGroup()
        IsMult1Scheduled = True
    End Sub

    ''' <summary>
    ''' Only a multiplier contact schedules anything; with the default False, the call does nothing.
    ''' </summary>
    Public Sub SetLogContactGroup(Optional ByRef IsMult As Boolean = False)

        If IsMult = True Then
            IsMultsWindowScheduled = True
        End If

    End Sub

    Public Sub SetRefreshScoreSummary()
        IsRefreshScoreSummaryScheduled = True
    End Sub
    Public Sub New()

    End Sub
    Public Sub TimerPop()

        ' The focus contact is read on every call but used only by the log refresh branch, which
        ' passes its call sign to the dupe grid refresh.
        Dim aContact As Contact = Station.FocusContact()

        ' Select Case True takes the first flag that is set, in this order: log refresh, first
        ' multiplier, score summary, multiplier window, full log refresh. If both log refresh and
        ' score summary are set, only the log refresh runs now, and the summary waits for the next
        ' call.
        Select Case True
            Case IsLogRefreshScheduled
                IsLogRefreshScheduled = False
                Station.RaiseRefreshDupeGrid(aContact.CallSign)

            Case IsMult1Scheduled
                Dim WorkingEntryWindow As EntryWindow = Station.FocusWindow()
                WorkingEntryWindow.SetMultColor(False)
                IsMult1Scheduled = False

            Case IsRefreshScoreSummaryScheduled
                IsRefreshScoreSummaryScheduled = False
                Dim aForm As ScoreSummary = Nothing
                If SharedLib.TryGetFormIfOpen(aForm) Then
                    aForm.RefreshScoreSummary()
                Else
                    ' Leaving here skips clearing the country and second multiplier flags at the
                    ' end of the method. The multiplier window branch does the same when its form
                    ' is not loaded.
                    Exit Sub
                End If

            Case IsMultsWindowScheduled
                IsMultsWindowScheduled = False
                If Not IsLoaded("MultsByBand") Then
                    Exit Sub
                End If

            Case IsFullLogRefreshScheduled
                IsFullLogRefreshScheduled = False

        End Select

        aContact = Nothing

        ' These two flags are cleared whenever no branch exits early, even when no case matched,
        ' and no work is done for them here.
        IsFindCountryScheduled = False
        IsMult2Scheduled = False

    End Sub

End Class
End Namespace
