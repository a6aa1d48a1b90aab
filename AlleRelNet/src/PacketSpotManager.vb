Imports System.Data.SQLite

Namespace AlleRel.Net
''' <summary>
''' The spots the program holds (the global PacketManager): cluster, local, network and spectrum
''' spots, one per call, band and mode group, kept sorted by frequency in Col. Adding a spot works
''' out its dupe, mult and workable states and tells the windows through the station's
''' StationSpotted event; removing spots tells them through SpotDeleted. Spots are aged out by
''' DeleteOldSpots, which the entry window's DeleteSpotTimer calls with MaxSpotAge (minutes).
''' </summary>
Public Class PacketSpotManager

    Friend ReadOnly Col As New SpecializedPacketSpotCollection(Of PacketSpotFrequencyAgeAndCallComparer)

    Public ReadOnly Property count As Integer
        Get
            Return Col.Count
        End Get
    End Property

    Public Function AllSpots() As List(Of PacketSpot)
        Return Col.FindAll(Function(ps) True)
    End Function

    Public Function AllMults() As List(Of PacketSpot)
        Return Col.FindAll(Function(ps) ps.IsMult AndAlso Not ps.IsCQ())
    End Function

#Region "Adding"
    ''' <summary>
    ''' Stores the spots (a newer spot of the same call, band and mode group replaces the older),
    ''' saves them to the packet database when spots are saved, raises StationSpotted and then,
    ''' on the main window's thread, SpotsRefreshed.
    ''' </summary>
    Public Sub Add(ByVal spots As IEnumerable(Of PacketSpot))
        If spots Is Nothing Then Return
        Dim added As New List(Of PacketSpot)
        For Each ps As PacketSpot In spots
            If ps Is Nothing Then Continue For
            If Len(ps.Mode) = 0 Then ps.SetModeFromComment()
            If ps.Timestamp = Date.MinValue Then ps.Timestamp = SharedCode.GMTNow()
            ps.SetAllStates()
            Dim old As PacketSpot = Nothing
            Col.AddOrUpdate(ps, old)
            added.Add(ps)
            If IsSaveSpotsToDatabase AndAlso Not ps.IsCQ() AndAlso Not ps.IsBusy() AndAlso
               Not ps.CallSign.StartsWith(SpectrumScopeSpotCallString) Then
                SaveToPacketDb(ps)
            End If
        Next
        If added.Count > 0 AndAlso Station IsNot Nothing Then Station.RaiseStationSpotted(added)
        ' The windows that redraw on SpotsRefreshed (the bandmap) are told after those handlers.
        If added.Count > 0 AndAlso MainEntryWindow IsNot Nothing Then MainEntryWindow.SpotsRefreshedInvoke()
    End Sub

    Private Sub SaveToPacketDb(ByVal ps As PacketSpot)
        If PacketDb Is Nothing OrElse Not PacketDatabase.IsPacketDatabaseActive Then Return
        Try
            Dim quality As Integer = New CYLAVEX_Filter().SpotQuality(ps.CallSign, ps.Timestamp, ps.Freq)
            Dim p As New List(Of SQLiteParameter) From {
                New SQLiteParameter("@Call", ps.CallSign), New SQLiteParameter("@Freq", ps.Freq),
                New SQLiteParameter("@QSXFreq", ps.QSXFreq), New SQLiteParameter("@Spotter", ps.Spotter),
                New SQLiteParameter("@Comment", ps.Comment), New SQLiteParameter("@TS", uTS(ps.Timestamp)),
                New SQLiteParameter("@Band", BandFor(ps.Freq)), New SQLiteParameter("@SpotQuality", quality)}
            PacketDb.ExecuteNonQuery("Insert into PacketSpots (Call, Freq, QSXFreq, Spotter, Comment, TS, Band, SpotQuality) " &
                                     "Values (@Call, @Freq, @QSXFreq, @Spotter, @Comment, @TS, @Band, @SpotQuality)", p)
        Catch ex As Exception
            HandleError(ex, "", "SaveToPacketDb " & ps.CallSign, "")
        End Try
    End Sub

    ''' <summary>
    ''' Loads the spots saved in the packet database that are younger than MaxSpotAge.
    ''' </summary>
    Public Sub ReloadOldSpots()
        If PacketDb Is Nothing Then Return
        Dim spots As New List(Of PacketSpot)
        Try
            Dim p As New List(Of SQLiteParameter) From {
                New SQLiteParameter("@Oldest", uTS(DateAdd(DateInterval.Minute, -MaxSpotAge, SharedCode.GMTNow())))}
            Using rdr As SQLiteDataReader = PacketDb.ExecuteQuery("Select Call, Freq, QSXFreq, Spotter, Comment, TS from PacketSpots where TS >= @Oldest order by TS", p)
                While rdr.Read()
                    Dim ps As New PacketSpot
                    ps.CallSign = CStr(rdr("Call"))
                    ps.Freq = CDbl(rdr("Freq"))
                    ps.QSXFreq = If(IsDBNull(rdr("QSXFreq")), 0.0, CDbl(rdr("QSXFreq")))
                    ps.Spotter = If(IsDBNull(rdr("Spotter")), "", CStr(rdr("Spotter")))
                    ps.Comment = If(IsDBNull(rdr("Comment")), "", CStr(rdr("Comment")))
                    ps.Timestamp = CDate(rdr("TS"))
                    ps.SetModeFromComment()
                    spots.Add(ps)
                End While
            End Using
        Catch ex As Exception
            HandleError(ex, "", "ReloadOldSpots", "")
        End Try
        ' Reloaded spots are not saved a second time.
        Dim saving As Boolean = IsSaveSpotsToDatabase
        IsSaveSpotsToDatabase = False
        Try
            Add(spots)
        Finally
            IsSaveSpotsToDatabase = saving
        End Try
    End Sub
#End Region

#Region "Removing"
    ''' <summary>
    ''' Removes the spots from Col and tells the windows on the main window's thread.
    ''' </summary>
    Private Sub Remove(ByVal spots As IEnumerable(Of PacketSpot))
        Dim removed As New List(Of PacketSpot)
        For Each ps As PacketSpot In spots
            If ps IsNot Nothing AndAlso Col.TryRemove(ps) Then removed.Add(ps)
        Next
        If removed.Count = 0 Then Return
        If MainEntryWindow IsNot Nothing AndAlso MainEntryWindow.IsHandleCreated Then
            MainEntryWindow.RaiseStationsDeletedWithSleep(removed, 0)
        ElseIf Station IsNot Nothing Then
            Station.RaiseSpotDeleted(removed)
        End If
    End Sub

    Public Sub DeleteSpot(ByVal ps As PacketSpot)
        If ps IsNot Nothing Then Remove({ps})
    End Sub

    ''' <summary>Removes the spots of the call on the band of aFreq.</summary>
    Public Sub DeleteSpot(ByVal aCall As String, ByVal aFreq As Double)
        Dim band As Single = BandFor(aFreq)
        Remove(Col.FindAll(Function(ps) ps.CallSign = aCall AndAlso ps.Band = band))
    End Sub

    Public Sub DeleteSpotWithMode(ByVal aCall As String, ByVal aFreq As Double, ByVal aMode As String)
        Dim band As Single = BandFor(aFreq)
        Dim group As String = PacketSpot.ModeGroup(aMode)
        Remove(Col.FindAll(Function(ps) ps.CallSign = aCall AndAlso ps.Band = band AndAlso PacketSpot.ModeGroup(ps.CachedMode) = group))
        If IsMultiUser AndAlso MultiOpMgr IsNot Nothing Then MultiOpMgr.SendDeleteSpot(aCall, aFreq)
    End Sub

    ''' <summary>Removes the spot of the call at exactly this frequency.</summary>
    Public Sub DeleteExactSpot(ByVal aCall As String, ByVal aFreq As Double)
        Dim ps As PacketSpot = FindExactSpot(aCall, aFreq)
        If ps Is Nothing Then Return
        Remove({ps})
        If IsMultiUser AndAlso MultiOpMgr IsNot Nothing Then MultiOpMgr.SendDeleteSpot(aCall, aFreq)
    End Sub

    ''' <summary>
    ''' Removes every spot older than ageMinutes (all of them for 0). CQ frequency marks are kept
    ''' by the timed ageing; KeepSelfSpots keeps the spots made at this station.
    ''' </summary>
    Public Sub DeleteOldSpots(ByVal ageMinutes As Long, ByVal KeepSelfSpots As Boolean)
        Dim oldest As Date = DateAdd(DateInterval.Minute, -ageMinutes, SharedCode.GMTNow())
        Remove(Col.FindAll(Function(ps)
                               If KeepSelfSpots AndAlso ps.IsSelfSpot() Then Return False
                               If ageMinutes = 0 Then Return True
                               Return Not ps.IsCQ() AndAlso ps.Timestamp < oldest
                           End Function))
    End Sub

    Public Sub DeleteBandSpots(ByVal aFreq As Double, ByVal KeepSelfSpots As Boolean)
        Dim band As Single = BandFor(aFreq)
        Remove(Col.FindAll(Function(ps) ps.Band = band AndAlso Not (KeepSelfSpots AndAlso ps.IsSelfSpot())))
    End Sub

    ''' <summary>Removes the spectrum display's signal spots (calls starting with "@") on the band.</summary>
    Public Sub DeleteSpectrumBandSpots(ByVal aFreq As Double)
        Dim band As Single = BandFor(aFreq)
        Remove(Col.FindAll(Function(ps) ps.Band = band AndAlso ps.CallSign.StartsWith(SpectrumScopeSpotCallString)))
    End Sub

    ''' <summary>
    ''' The call is calling CQ: on each band where one of its spots says so (comment starting
    ''' with CQ), its other spots (where it was heard searching and pouncing) are removed, so it is
    ''' found on its run frequency.
    ''' </summary>
    Public Sub PreferCqSpotOverSp(ByVal aCall As String)
        Dim isCqSpot As Func(Of PacketSpot, Boolean) = Function(ps) UCase(Trim(ps.SpotComment & "")).StartsWith("CQ")
        Dim cqBands As List(Of Single) = Col.FindAll(Function(ps) ps.CallSign = aCall AndAlso isCqSpot(ps)).Select(Function(ps) ps.Band).ToList()
        If cqBands.Count = 0 Then Return
        Remove(Col.FindAll(Function(ps) ps.CallSign = aCall AndAlso Not isCqSpot(ps) AndAlso cqBands.Contains(ps.Band)))
    End Sub
#End Region

#Region "States"
    ''' <summary>After a contest change: every spot's states against the new contest.</summary>
    Public Sub SetAllIsWorkable()
        Col.ForEach(Sub(ps) ps.SetAllStates())
        If Station IsNot Nothing Then Station.RaiseSpotsRefreshed()
    End Sub

    ''' <summary>
    ''' After the station moved (rover QTH, grid): states and headings are worked out again and
    ''' the spots are shown anew.
    ''' </summary>
    Public Sub ReSpotAll()
        SetAllIsWorkable()
    End Sub

    ''' <summary>
    ''' A contact was logged: the call's spots become dupes and every spot's mult state is worked
    ''' out again, as the contact may have taken a mult.
    ''' </summary>
    Public Sub StationWorked(ByVal aContact As Contact)
        If aContact Is Nothing Then Return
        Col.ForEach(Sub(ps)
                        If ps.CallSign = aContact.CallSign Then ps.SetIsDupe()
                        If ps.IsMult Then ps.SetIsMult()
                    End Sub)
        If Station IsNot Nothing Then Station.RaiseSpotsRefreshed()
    End Sub

    ''' <summary>
    ''' After the band plan changed: spot modes taken from the band plan are worked out again.
    ''' Keys hold the mode group, so the spots are stored anew.
    ''' </summary>
    Public Sub ClearCachedMode()
        Dim spots As IEnumerable(Of PacketSpot) = Col.GetAndRemoveAll()
        For Each ps As PacketSpot In spots
            If ps Is Nothing Then Continue For
            ps.ClearCachedMode()
            Dim old As PacketSpot = Nothing
            Col.AddOrUpdate(ps, old)
        Next
        If Station IsNot Nothing Then Station.RaiseSpotsRefreshed()
    End Sub
#End Region

#Region "Finding"
    Public Function GetAllSpotsForFrequencyRange(ByVal StartFreq As Double, ByVal EndFreq As Double, Optional ByVal match As Predicate(Of PacketSpot) = Nothing) As List(Of PacketSpot)
        Return Col.GetAllSpotsForFrequencyRange(StartFreq, EndFreq, match)
    End Function

    Private Shared Function IsAvailable(ByVal ps As PacketSpot) As Boolean
        Return Not ps.IsCQ() AndAlso Not ps.IsBusy() AndAlso ps.IsWorkable AndAlso Not ps.IsDupe
    End Function

    ''' <summary>
    ''' Spots within tolerance of aFreq that can be worked (not dupes, CQ marks or busy marks);
    ''' IsMultOnly keeps only the mults.
    ''' </summary>
    Public Function GetAvailableSpotsInTuningRange(ByVal aFreq As Double, ByVal IsMultOnly As Boolean, ByVal tolerance As Double) As List(Of PacketSpot)
        Return Col.GetAllSpotsForFrequencyRange(aFreq - tolerance, aFreq + tolerance,
                                                Function(ps) IsAvailable(ps) AndAlso (Not IsMultOnly OrElse ps.IsMult))
    End Function

    Private Function SpotsNear(ByVal aFreq As Double, ByVal spread As Double) As List(Of PacketSpot)
        Dim tolerance As Double = If(spread > 0, spread, TuningTolerance())
        Return Col.GetAllSpotsForFrequencyRange(aFreq - tolerance, aFreq + tolerance, Function(ps) Not ps.IsCQ())
    End Function

    Public Function IsOnlyNonWorkableSpotAtFrequency(ByVal aFreq As Double, ByVal spread As Double) As Boolean
        Dim spots = SpotsNear(aFreq, spread)
        Return spots.Count > 0 AndAlso Not spots.Any(Function(ps) IsAvailable(ps))
    End Function

    Public Function IsWorkableSpotAtFrequency(ByVal aFreq As Double, ByVal spread As Double) As Boolean
        Return SpotsNear(aFreq, spread).Any(Function(ps) IsAvailable(ps))
    End Function

    Public Function IsmultAtFrequency(ByVal aFreq As Double, ByVal spread As Double) As Boolean
        Return SpotsNear(aFreq, spread).Any(Function(ps) IsAvailable(ps) AndAlso ps.IsMult)
    End Function

    Public Function FindExactSpot(ByVal aCall As String, ByVal aFreq As Double) As PacketSpot
        Return Col.GetAllSpotsForFrequencyRange(aFreq - 0.001, aFreq + 0.001, Function(ps) ps.CallSign = aCall).FirstOrDefault()
    End Function

    ''' <summary>The newest spot of the call on the band of aFreq in the mode group of aMode.</summary>
    Public Function FindspotOnThisBand(ByVal aCall As String, ByVal aFreq As Double, ByVal aMode As String) As PacketSpot
        Dim band As Single = BandFor(aFreq)
        Dim group As String = PacketSpot.ModeGroup(aMode)
        Return Newest(Col.FindAll(Function(ps) ps.CallSign = aCall AndAlso ps.Band = band AndAlso
                                                PacketSpot.ModeGroup(ps.CachedMode) = group))
    End Function

    ''' <summary>The spot of the call within tuning range of aFreq, whatever its mode.</summary>
    Public Function SpotNearFreqIgnoreMode(ByVal aCall As String, ByVal aFreq As Double) As PacketSpot
        Return Newest(Col.FindAll(Function(ps) ps.CallSign = aCall AndAlso IsNear(ps.Freq, aFreq)))
    End Function

    Private Shared Function Newest(ByVal spots As List(Of PacketSpot)) As PacketSpot
        If spots Is Nothing OrElse spots.Count = 0 Then Return Nothing
        Return spots.OrderByDescending(Function(ps) ps.Timestamp).First()
    End Function

    Public Function LatestSpotForAFreqBand(ByVal aFreq As Double) As PacketSpot
        Dim band As Single = BandFor(aFreq)
        Return Newest(Col.FindAll(Function(ps) ps.Band = band AndAlso IsAvailable(ps)))
    End Function

    Private Shared Function MultValue(ByVal ps As PacketSpot, ByVal MultType As String) As String
        Dim value As Object = CallByName(ps, MultType, CallType.Get)
        Return UCase(If(value Is Nothing, "", CStr(value)))
    End Function

    ''' <summary>
    ''' The newest mult spot whose field MultType (a spot property such as GridSquare or Sect)
    ''' starts with aMult, on the band in the mode group of aMode.
    ''' </summary>
    Public Function FindMultOnThisBand(ByVal MultType As String, ByVal aMult As String, ByVal band As Single, ByVal aMode As String) As PacketSpot
        Dim group As String = PacketSpot.ModeGroup(aMode)
        Dim mult As String = UCase(aMult)
        Return Newest(Col.FindAll(Function(ps) ps.IsMult AndAlso ps.Band = band AndAlso IsAvailable(ps) AndAlso
                                                PacketSpot.ModeGroup(ps.CachedMode) = group AndAlso MultValue(ps, MultType).StartsWith(mult)))
    End Function

    Public Function FindLatestMult(ByVal MultType As String, ByVal aMult As String) As PacketSpot
        Dim mult As String = UCase(aMult)
        Return Newest(Col.FindAll(Function(ps) ps.IsMult AndAlso IsAvailable(ps) AndAlso MultValue(ps, MultType).StartsWith(mult)))
    End Function

    ''' <summary>
    ''' The nearest spot above aFreq on its band that can be worked (a mult when IsMultOnly);
    ''' CQ frequency marks count, so that a caller can step over them. Nothing when none is left.
    ''' </summary>
    Public Function SpotAbove(ByVal aFreq As Double, ByVal aCall As String, ByVal IsMultOnly As Boolean) As PacketSpot
        Return Col.GetAllSpotsForFrequencyRange(aFreq + 0.001, BandTop(aFreq, ""),
                                                Function(ps) IsStepTarget(ps, aCall, IsMultOnly)).FirstOrDefault()
    End Function

    Public Function SpotBelow(ByVal aFreq As Double, ByVal aCall As String, ByVal IsMultOnly As Boolean) As PacketSpot
        Return Col.GetAllSpotsForFrequencyRange(BandBottom(aFreq, ""), aFreq - 0.001,
                                                Function(ps) IsStepTarget(ps, aCall, IsMultOnly)).LastOrDefault()
    End Function

    Public Function MultAbove(ByVal aFreq As Double, ByVal aCall As String) As PacketSpot
        Return SpotAbove(aFreq, aCall, True)
    End Function

    Public Function MultBelow(ByVal aFreq As Double, ByVal aCall As String) As PacketSpot
        Return SpotBelow(aFreq, aCall, True)
    End Function

    Private Shared Function IsStepTarget(ByVal ps As PacketSpot, ByVal aCall As String, ByVal IsMultOnly As Boolean) As Boolean
        If ps.IsCQ() Then Return True
        If ps.IsBusy() OrElse ps.CallSign.StartsWith(SpectrumScopeSpotCallString) Then Return False
        If Not IsAvailable(ps) Then Return False
        Return Not IsMultOnly OrElse ps.IsMult
    End Function

    ''' <summary>The frequency of the CQ mark on the band of aFreq for the mode group of aMode, or 0.</summary>
    Public Function CQFrequencyFor(ByVal aFreq As Double, ByVal aMode As String) As Double
        Dim cq As PacketSpot = FindspotOnThisBand(CQLiteral, aFreq, aMode)
        Return If(cq Is Nothing, 0.0, cq.Freq)
    End Function

    Public Function IsCQFrequency(ByVal aFreq As Double) As Boolean
        Return Col.GetAllSpotsForFrequencyRange(aFreq - TuningTolerance(), aFreq + TuningTolerance(), Function(ps) ps.IsCQ()).Count > 0
    End Function

    ''' <summary>
    ''' The spot to show for a radio tuned to aFreq: within tuning tolerance, the nearest one,
    ''' workable spots before the others and the newest first. IsIgnoreCQ leaves CQ marks out.
    ''' </summary>
    Public Function TryFindBestSpotAtFrequency(ByVal aFreq As Double, ByVal IsIgnoreCQ As Boolean) As PacketSpot
        Dim spots = Col.GetAllSpotsForFrequencyRange(aFreq - TuningTolerance(), aFreq + TuningTolerance(),
                                                     Function(ps) Not (IsIgnoreCQ AndAlso ps.IsCQ()) AndAlso Not ps.CallSign.StartsWith(SpectrumScopeSpotCallString))
        If spots Is Nothing OrElse spots.Count = 0 Then Return Nothing
        Return spots.OrderBy(Function(ps) If(IsAvailable(ps), 0, 1)) _
                    .ThenBy(Function(ps) Math.Round(Math.Abs(ps.Freq - aFreq), 1)) _
                    .ThenByDescending(Function(ps) ps.Timestamp).First()
    End Function

    ''' <summary>The spot of aCall near aFreq when there is one, else the best spot there.</summary>
    Public Function TryFindCallSignOrBestSpotAtFrequency(ByVal aFreq As Double, ByVal aCall As String, Optional ByVal IsIgnoreCQ As Boolean = False) As PacketSpot
        If Len(aCall) > 0 Then
            Dim own As PacketSpot = Col.GetAllSpotsForFrequencyRange(aFreq - TuningTolerance(), aFreq + TuningTolerance(),
                                                                     Function(ps) ps.CallSign = aCall).FirstOrDefault()
            If own IsNot Nothing Then Return own
        End If
        Return TryFindBestSpotAtFrequency(aFreq, IsIgnoreCQ)
    End Function

    ''' <summary>
    ''' The next call on the station's call stack that was stacked near aFreq, as a spot; it is
    ''' taken off the stack unless IsPeek.
    ''' </summary>
    Public Function GetNextStackedCallAtFrequency(ByVal aFreq As Double, Optional ByVal IsPeek As Boolean = False) As PacketSpot
        If Station Is Nothing OrElse Station.Stack Is Nothing Then Return Nothing
        Dim c As Contact = Station.Stack.FindNear(aFreq, IsPeek)
        If c Is Nothing Then Return Nothing
        Dim ps As New PacketSpot
        ps.CopyFrom(c)
        ps.Spotter = c.NetBiosName
        ps.Source = "call stack"
        Return ps
    End Function
#End Region

End Class
End Namespace
