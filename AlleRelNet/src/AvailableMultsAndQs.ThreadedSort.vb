' Reorders the form's in-memory spot list to match the column headers the user last chose for
' primary and secondary sorting. ThreadedSortPacketSpots reads the header text of LastSortColumn
' and LastSecondarySortColumn, where an arrow suffix sets the direction. It builds a LINQ ordering
' over OLVSpots and then replaces OLVSpots with the sorted copy. The whole body runs under
' AMQLock, so other code that also takes AMQLock never sees the list halfway through being
' replaced. When NextSortTime has passed, it also calls CheckPointsCalculationThread before
' sorting.
Imports AlleRel
Imports NAudio.Wave
Imports System.Data.SqlClient
Imports System.Math

Namespace AlleRel.Net
Partial Public Class AvailableMultsAndQs
    Inherits CYRETECBaseForm

    ''' <summary>
    ''' Only reads header text and swaps the list reference; it does no control redraw itself.
    ''' </summary>
    Public Sub ThreadedSortPacketSpots()
        Dim Sw As Stopwatch = Stopwatch.StartNew

        ' Checked before taking the lock, so a call that arrives during shutdown returns at once
        ' instead of waiting for AMQLock.
        If IsAMQShuttingDown Then Exit Sub
        SyncLock AMQLock
            ' The comparison is strict, so CheckPointsCalculationThread runs only when TimeGetTime
            ' is later than NextSortTime, not when the two are equal.
            If AlleRelCommon.TimeGetTime > NextSortTime Then
                CheckPointsCalculationThread()
            End If

            Try


                ' Stays Nothing when the primary header text matches none of the cases below,
                ' which ends the method without sorting.
                Dim orderedlist As IOrderedEnumerable(Of PacketSpot) = Nothing

                ' The header text is the column name, a space and one arrow, where ▲ means
                ' ascending and ▼ descending. For example, "Freq ▼" puts the highest frequency
                ' first.
                Select Case LastSortColumn.Text
                    Case "Call ▲"
                        orderedlist = OLVSpots.OrderBy(Function(x) x.Call)
                    Case "Call ▼"
                        orderedlist = OLVSpots.OrderByDescending(Function(x) x.Call)
                    Case "Freq ▲"
                        ' The default Double comparer orders NaN before every other value, so
                        ' spots with a NaN frequency come first when ascending and last when
                        ' descending.
                        orderedlist = OLVSpots.OrderBy(Function(x) x.Frequency, Comparer(Of Double).Default)
                    Case "Freq ▼"
                        orderedlist = OLVSpots.OrderByDescending(Function(x) x.Frequency, Comparer(Of Double).Default)
                    Case "Dir ▲"
                        orderedlist = OLVSpots.OrderBy(Function(x) x.Azimuth, Comparer(Of Double).Default)
                    Case "Dir ▼"
                        orderedlist = OLVSpots.OrderByDescending(Function(x) x.Azimuth, Comparer(Of Double).Default)
                    Case "TS ▲"
                        orderedlist = OLVSpots.OrderBy(Function(x) x.TimeStamp)
                    Case "TS ▼"
                        orderedlist = OLVSpots.OrderByDescending(Function(x) x.TimeStamp)
                    Case "SN ▲"
                        orderedlist = OLVSpots.OrderBy(Function(x) x.Snr, Comparer(Of Double).Default)
                    Case "SN ▼"
                        orderedlist = OLVSpots.OrderByDescending(Function(x) x.Snr, Comparer(Of Double).Default)
                    Case "Mode ▲"
                        orderedlist = OLVSpots.OrderBy(Function(x) x.Mode)
                    Case "Mode ▼"
                        orderedlist = OLVSpots.OrderByDescending(Function(x) x.Mode)
                    Case "Spotter ▲"
                        orderedlist = OLVSpots.OrderBy(Function(x) x.Spotter)
                    Case "Spotter ▼"
                        orderedlist = OLVSpots.OrderByDescending(Function(x) x.Spotter)
                    Case "Mlt ▲"
                        orderedlist = OLVSpots.OrderBy(Function(x) x.MultString)
                    Case "Mlt ▼"
                        orderedlist = OLVSpots.OrderByDescending(Function(x) x.MultString)
                    Case "Sun ▲"
                        orderedlist = OLVSpots.OrderBy(Function(x) x.Sun)
                    Case "Sun ▼"
                        orderedlist = OLVSpots.OrderByDescending(Function(x) x.Sun)
                    Case "Pts ▲"
                        orderedlist = OLVSpots.OrderBy(Function(x) x.Points)
                    Case "Pts ▼"
                        orderedlist = OLVSpots.OrderByDescending(Function(x) x.Points)

                    ' Booleans compare False before True, so "★ ▲" lists non-favourites first and
                    ' "★ ▼" lists favourites first; the ♥ cases work the same way on bMyCall.
                    Case "★ ▲"
                        orderedlist = OLVSpots.OrderBy(Function(x) x.bFavorite)
                    Case "★ ▼"
                        orderedlist = OLVSpots.OrderByDescending(Function(x) x.bFavorite)

                    Case "♥ ▲"
                        orderedlist = OLVSpots.OrderBy(Function(x) x.bMyCall)
                    Case "♥ ▼"
                        orderedlist = OLVSpots.OrderByDescending(Function(x) x.bMyCall)

                    Case "🔊 ▲"
                        orderedlist = OLVSpots.OrderBy(Function(x) x.VolumeIndicator, Comparer(Of Integer).Default)
                    Case "🔊 ▼"
                        orderedlist = OLVSpots.OrderByDescending(Function(x) x.VolumeIndicator, Comparer(Of Double).Default)

                End Select
                ' Leaving from inside Try and SyncLock still releases AMQLock, and OLVSpots keeps
                ' its previous order.
                If orderedlist Is Nothing Then
                    Exit Sub
                End If
                ' ThenBy only breaks ties in the primary key. For example, primary "Mode ▲" with
                ' secondary "Freq ▼▼" groups spots by mode, and within each mode the highest
                ' frequency comes first.
                If LastSecondarySortColumn IsNot Nothing Then
                    ' Secondary headers use doubled arrows (▲▲ or ▼▼). Text that matches no case
                    ' leaves the primary-only ordering unchanged.
                    Select Case LastSecondarySortColumn.Text
                        Case "Call ▲▲"
                            orderedlist = orderedlist.ThenBy(Function(x) x.Call)
                        Case "Call ▼▼"
                            orderedlist = orderedlist.ThenByDescending(Function(x) x.Call)

                        Case "Freq ▲▲"
                            orderedlist = orderedlist.ThenBy(Function(x) x.Frequency, Comparer(Of Double).Default)
                        Case "Freq ▼▼"
                            orderedlist = orderedlist.ThenByDescending(Function(x) x.Frequency, Comparer(Of Double).Default)

                        Case "Dir ▲▲"
                            orderedlist = orderedlist.ThenBy(Function(x) x.Azimuth, Comparer(Of Double).Default)
                        Case "Dir ▼▼"
                            orderedlist = orderedlist.ThenByDescending(Function(x) x.Azimuth, Comparer(Of Double).Default)

                        Case "TS ▲▲"
                            orderedlist = orderedlist.ThenBy(Function(x) x.TimeStamp)
                        Case "TS ▼▼"
                            orderedlist = orderedlist.ThenByDescending(Function(x) x.TimeStamp)

                        Case "SN ▲▲"
                            orderedlist = orderedlist.ThenBy(Function(x) x.Snr, Comparer(Of Double).Default)
                        Case "SN ▼▼"
                            orderedlist = orderedlist.ThenByDescending(Function(x) x.Snr, Comparer(Of Double).Default)

                        Case "Mode ▲▲"
                            orderedlist = orderedlist.ThenBy(Function(x) x.Mode)
                        Case "Mode ▼▼"
                            orderedlist = orderedlist.ThenByDescending(Function(x) x.Mode)

                        Case "Spotter ▲▲"
                            orderedlist = orderedlist.ThenBy(Function(x) x.Spotter)
                        Case "Spotter ▼▼"
                            orderedlist = orderedlist.ThenByDescending(Function(x) x.Spotter)

                        Case "Mlt ▲▲"
                            orderedlist = orderedlist.ThenBy(Function(x) x.MultString)
                        Case "Mlt ▼▼"
                            orderedlist = orderedlist.ThenByDescending(Function(x) x.MultString)

                        Case "Sun ▲▲"
                            orderedlist = orderedlist.ThenBy(Function(x) x.Sun)
                        Case "Sun ▼▼"
                            orderedlist = orderedlist.ThenByDescending(Function(x) x.Sun)

                        Case "Pts ▲▲"
                            orderedlist = orderedlist.ThenBy(Function(x) x.Points)
                        Case "Pts ▼▼"
                            orderedlist = orderedlist.ThenByDescending(Function(x) x.Points)

                        Case "★ ▲▲"
                            orderedlist = orderedlist.ThenBy(Function(x) x.bFavorite)
                        Case "★ ▼▼"
                            orderedlist = orderedlist.ThenByDescending(Function(x) x.bFavorite)

                        Case "♥ ▲▲"
                            orderedlist = orderedlist.ThenBy(Function(x) x.bMyCall)
                        Case "♥ ▼▼"
                            orderedlist = orderedlist.ThenByDescending(Function(x) x.bMyCall)

                        Case "🔊 ▲▲"
                            ' With no comparer given, the default comparer for the property's own
                            ' type is used.
                            orderedlist = orderedlist.ThenBy(Function(x) x.VolumeIndicator)
                        Case "🔊 ▼▼"
                            orderedlist = orderedlist.ThenByDescending(Function(x) x.VolumeIndicator)

                    End Select


                End If
                ' ToList forces the deferred LINQ query, so the actual sort happens here while the
                ' lock is still held. LINQ ordering is stable, so spots that tie on every key keep
                ' their earlier relative order. OLVSpots is given a new list object; the old list
                ' is not reordered in place.
                If orderedlist IsNot Nothing Then
                    OLVSpots = orderedlist.ToList
                End If

            Catch ex As Exception
                ' The exception is handled here and not rethrown. Because the assignment happens
                ' only after ToList succeeds, a failure during sorting leaves OLVSpots holding the
                ' previous list.
                HandleError(ex, "", "", "")
            End Try
        End SyncLock

    End Sub

End Class
End Namespace
