Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace AlleRel.Net
''' <summary>
''' The check window: while a call is typed in an entry window (Station.ReadyForSuperCheckPartial)
''' it lists the calls of the contest's master file that match it, closest first, worked calls in
''' the dupe colour. The search runs in a SuperCheckPartialManager; each pass it reports is merged
''' into the cached results of that typed call, so typing back over a call shows it at once.
''' </summary>
Public Class SuperCheckPartial
    Inherits SingletonWinform

    ''' <summary>Thresholds of the three passes of a search (see SuperCheckPartialManager).</summary>
    Private Const PartialThreshold As Byte = 25, SimilarThreshold As Byte = 25, FullListThreshold As Byte = 21

    Private WithEvents stn As StationClass
    Private WithEvents AppStyler As ApplicationStyles
    Private WithEvents searcher As SuperCheckPartialManager
    Private ReadOnly ResultsBox As New RichTextBox With {.Dock = DockStyle.Fill, .ReadOnly = True, .BorderStyle = BorderStyle.None, .WordWrap = True}
    Private ReadOnly cache As New Dictionary(Of String, CachedSearchResults)
    Private currentArgs As CallSearchWorkerArgs
    Private pendingCall As String

    Public Sub New()
        Name = "SuperCheckPartial"
        Text = "Check"
        ClientSize = New Size(280, 150)
        ShowInTaskbar = False
        Controls.Add(ResultsBox)
        stn = Station
        AppStyler = AppStyles
        AppStyler_ColorsChanged()
        AppStyler_FontsChanged()
    End Sub

    ''' <summary>Drops every cached result, e.g. after the master file was read again.</summary>
    Public Sub InvalidateAllCachedItems()
        SyncLock cache
            cache.Clear()
        End SyncLock
    End Sub

    Private Sub stn_ReadyForSuperCheckPartial(ByVal args As SuperCheckPartialEventArgs, ByVal radioNumber As Short) Handles stn.ReadyForSuperCheckPartial
        If IsDisposed OrElse Not IsHandleCreated Then Return
        BeginInvoke(Sub() Search(UCase(Trim(args.Calltext))))
    End Sub

    ''' <summary>
    ''' Shows what is cached for the typed call and starts a search when nothing is; a search still
    ''' running for an older call is cancelled first and the new one starts when it has stopped.
    ''' </summary>
    Private Sub Search(ByVal typedCall As String)
        If typedCall.Length < 2 Then
            ResultsBox.Clear()
            Return
        End If
        Dim cached As CachedSearchResults = Nothing
        SyncLock cache
            If cache.TryGetValue(typedCall, cached) Then
                Show(cached)
                Return
            End If
        End SyncLock
        If searcher IsNot Nothing AndAlso searcher.IsBusy Then
            pendingCall = typedCall
            searcher.CancelAsync()
            Return
        End If
        Dim calls As String() = MasterDtaCallsArray.GetInstance().Array
        If calls Is Nothing OrElse calls.Length = 0 Then Return
        SyncLock cache
            cache(typedCall) = New CachedSearchResults(typedCall)
        End SyncLock
        currentArgs = New CallSearchWorkerArgs With {.UniqueSearchName = typedCall, .typedCall = typedCall, .listToSearchFor = calls,
            .argPass1 = PartialThreshold, .argPass2 = SimilarThreshold, .argPass3 = FullListThreshold,
            .IsWinKey = IsWinkeyInUse(), .Mode = If(Station IsNot Nothing AndAlso Station.ActiveRadio IsNot Nothing, Station.ActiveRadio.Mode, "")}
        searcher = New SuperCheckPartialManager With {.WorkerReportsProgress = True, .WorkerSupportsCancellation = True}
        ResultsBox.Clear()
        searcher.RunWorkerAsync(currentArgs)
    End Sub

    Private Shared Function IsWinkeyInUse() As Boolean
        Try
            Return CW.CWPort IsNot Nothing AndAlso CW.CWPort.IsWinkey
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub searcher_ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs) Handles searcher.ProgressChanged
        Dim state As CallResultUserState = TryCast(e.UserState, CallResultUserState)
        If state Is Nothing Then Return
        Dim cached As CachedSearchResults = Nothing
        SyncLock cache
            If Not cache.TryGetValue(state.Args.typedCall, cached) Then Return
        End SyncLock
        cached.Add(state.Result)
        If state.Args Is currentArgs Then Show(cached)
    End Sub

    Private Sub searcher_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles searcher.RunWorkerCompleted
        If e.Cancelled AndAlso currentArgs IsNot Nothing Then
            ' A cancelled search leaves an incomplete cache entry behind.
            SyncLock cache
                cache.Remove(currentArgs.typedCall)
            End SyncLock
        End If
        If pendingCall IsNot Nothing Then
            Dim nextCall As String = pendingCall
            pendingCall = Nothing
            Search(nextCall)
        End If
    End Sub

    Private Overloads Sub Show(ByVal cached As CachedSearchResults)
        Dim results As CallResult() = cached.SearchResults
        ResultsBox.Clear()
        For Each r As CallResult In results
            r.DisplayAsDupe = DBSupport.Calls IsNot Nothing AndAlso DBSupport.Calls.Contains(r.CallSign)
            ResultsBox.SelectionColor = If(r.DisplayAsDupe, AppStyles.DupeColor, ForeColor)
            ResultsBox.AppendText(r.CallSign & " ")
        Next
    End Sub

    Private Sub AppStyler_ColorsChanged() Handles AppStyler.ColorsChanged
        If AppStyler Is Nothing Then Return
        BackColor = AppStyler.GridMainColor
        ForeColor = AppStyler.GridForeColor
        ResultsBox.BackColor = BackColor
        ResultsBox.ForeColor = ForeColor
    End Sub

    Private Sub AppStyler_FontsChanged() Handles AppStyler.FontsChanged
        If AppStyler Is Nothing Then Return
        ResultsBox.Font = AppStyler.AdjustedFont(Name, AppStyler.FixedFont)
    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        If searcher IsNot Nothing AndAlso searcher.IsBusy Then searcher.CancelAsync()
        stn = Nothing
        AppStyler = Nothing
        MyBase.OnFormClosed(e)
    End Sub

End Class
End Namespace
