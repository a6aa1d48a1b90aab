Imports System.Collections.Concurrent
Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace AlleRel.Net
''' <summary>
''' Where spots come in (the global Packet): lines from the DX cluster, and spots made at this or
''' a networked station. A cluster line is sorted by kind; a spot line is parsed into a
''' PacketSpot, passed through the spotting filter and handed to the packet manager, through the
''' radio 1 entry window (Station.RaiseAddPacketSpot). Spots from the network come in batches and
''' are handed on together every half second.
''' </summary>
Friend NotInheritable Class Packet

    Private Sub New()
    End Sub

    ' DX de SPOTTER-#:  14025.0  K1ABC   CW 12 dB 25 WPM CQ   1204Z FN42 (the spotter keeps its "-#",
    ' which marks a skimmer for the bandmap)
    Private Shared ReadOnly SpotLine As New Regex("^DX de\s+([^:\s]+):?\s+(\d+(?:\.\d+)?)\s+(\S+)\s*(.*?)\s*(\d{4})Z(?:\s+(\S+))?\s*$",
                                                    RegexOptions.IgnoreCase Or RegexOptions.Compiled)
    ' Answer to SH/DX:  14025.0  K1ABC   12-Jan-2024 1204Z  comment  <SPOTTER>
    Private Shared ReadOnly OldSpotLine As New Regex("^\s*(\d+\.\d+)\s+(\S+)\s+(\d{1,2}-[A-Za-z]{3}-\d{4})\s+(\d{4})Z\s*(.*?)\s*<([^>]+)>\s*$",
                                                       RegexOptions.Compiled)
    Private Shared ReadOnly QsxText As New Regex("\b(?:QSX|UP)\s*(\d+(?:\.\d+)?)", RegexOptions.IgnoreCase Or RegexOptions.Compiled)

    Private Shared ReadOnly batch As New ConcurrentQueue(Of PacketSpot)
    Private Shared batchTimer As Threading.Timer
    Private Shared ReadOnly batchTimerLock As New Object

    ''' <summary>
    ''' Parses a cluster spot line ("DX de ...") into a spot, or Nothing for any other line. The
    ''' time is today's (UTC) at the given hour, or yesterday's when that lies ahead of now.
    ''' </summary>
    Public Shared Function ParseSpotLine(ByVal line As String, ByVal now As Date) As PacketSpot
        Dim m As Match = SpotLine.Match(line.TrimEnd(ControlChars.Cr, ControlChars.Lf))
        If Not m.Success Then Return Nothing
        Dim ps As New PacketSpot
        ps.Spotter = UCase(m.Groups(1).Value)
        ps.Freq = Double.Parse(m.Groups(2).Value, CultureInfo.InvariantCulture)
        ps.CallSign = UCase(m.Groups(3).Value)
        ps.Comment = m.Groups(4).Value
        ps.QSXFreq = QsxFor(ps.Freq, ps.Comment)
        Dim hhmm As Integer = CInt(m.Groups(5).Value)
        Dim ts As Date = now.Date.AddHours(hhmm \ 100).AddMinutes(hhmm Mod 100)
        If ts > now.AddMinutes(5) Then ts = ts.AddDays(-1)
        ps.Timestamp = ts
        If m.Groups(6).Success AndAlso Len(ComputeGridErrorString(m.Groups(6).Value, m.Groups(6).Value.Length)) = 0 Then ps.GridSquare = UCase(m.Groups(6).Value)
        ps.SetModeFromComment()
        Return ps
    End Function

    ''' <summary>Parses a line of a SH/DX answer into a spot, or Nothing.</summary>
    Public Shared Function ParseOldSpotLine(ByVal line As String) As PacketSpot
        Dim m As Match = OldSpotLine.Match(line.TrimEnd(ControlChars.Cr, ControlChars.Lf))
        If Not m.Success Then Return Nothing
        Dim day As Date
        If Not Date.TryParseExact(m.Groups(3).Value, "d-MMM-yyyy", CultureInfo.InvariantCulture, DateTimeStyles.None, day) Then Return Nothing
        Dim ps As New PacketSpot
        ps.Freq = Double.Parse(m.Groups(1).Value, CultureInfo.InvariantCulture)
        ps.CallSign = UCase(m.Groups(2).Value)
        Dim hhmm As Integer = CInt(m.Groups(4).Value)
        ps.Timestamp = day.AddHours(hhmm \ 100).AddMinutes(hhmm Mod 100)
        ps.Comment = m.Groups(5).Value
        ps.Spotter = UCase(m.Groups(6).Value)
        ps.QSXFreq = QsxFor(ps.Freq, ps.Comment)
        ps.SetModeFromComment()
        Return ps
    End Function

    ''' <summary>
    ''' The split frequency a comment gives: "QSX 14028.5" (kHz) or "UP 2" (kHz above the spot);
    ''' 0 when none.
    ''' </summary>
    Private Shared Function QsxFor(ByVal aFreq As Double, ByVal aComment As String) As Double
        Dim m As Match = QsxText.Match(aComment)
        If Not m.Success Then Return 0
        Dim v As Double = Double.Parse(m.Groups(1).Value, CultureInfo.InvariantCulture)
        If v >= 1000 Then Return v
        If v < 100 Then Return aFreq + v
        Return 0
    End Function

    ''' <summary>
    ''' Handles one line from the cluster (or from the master station of the network) and tells
    ''' the telnet window what kind of line it was. Spot lines that pass the spotting filter become
    ''' spots; a spot of this station's call raises MyStationSpotted instead.
    ''' </summary>
    Public Shared Function PacketArrived(ByVal line As String) As PacketMessageExtraInfo
        Dim text As String = line.TrimEnd(ControlChars.Cr, ControlChars.Lf)
        Try
            If text.StartsWith("WWV de", StringComparison.OrdinalIgnoreCase) OrElse text.StartsWith("WCY de", StringComparison.OrdinalIgnoreCase) Then
                If MainEntryWindow IsNot Nothing Then MainEntryWindow.RaiseWWVArrivedInvoke(text)
                Return PacketMessageExtraInfo.Create(AlleRelCommon.PacketMessageType.PacketWWV, False)
            End If
            If text.StartsWith("To ALL", StringComparison.OrdinalIgnoreCase) Then
                Return PacketMessageExtraInfo.Create(AlleRelCommon.PacketMessageType.PacketAnnouncement, False)
            End If

            Dim isOld As Boolean = False
            Dim ps As PacketSpot = ParseSpotLine(text, SharedCode.GMTNow())
            If ps Is Nothing Then
                ps = ParseOldSpotLine(text)
                isOld = True
            End If
            If ps Is Nothing Then Return PacketMessageExtraInfo.Create(AlleRelCommon.PacketMessageType.PacketMessage, False)

            ps.Source = "cluster"
            ps.SpottedByPreferredSpotter = IsPreferredSpotter(ps.Spotter)
            LastSpotReceived = TimeGetTime()

            If Station IsNot Nothing AndAlso UCase(ps.CallSign) = UCase(Station.MyCall) Then
                Dim mine As New PacketSpotMyCQ
                mine.CopyFrom(ps)
                mine.Spotter = ps.Spotter
                mine.Source = ps.Source
                Station.RaiseMyStationSpotted(mine)
                Return PacketMessageExtraInfo.Create(AlleRelCommon.PacketMessageType.PacketMyCallSpotted, ps.SpottedByPreferredSpotter)
            End If

            If SpottingFilter IsNot Nothing AndAlso
               Not SpottingFilter.IsUseableSpot(ps.CallSign, ps.Freq, ps.QSXFreq, ps.Spotter, ps.Comment, True) Then
                Return PacketMessageExtraInfo.Create(AlleRelCommon.PacketMessageType.PacketFilteredSpot, ps.SpottedByPreferredSpotter)
            End If

            Enqueue(ps)
            If isOld Then Return PacketMessageExtraInfo.Create(AlleRelCommon.PacketMessageType.PacketOldSpot, ps.SpottedByPreferredSpotter)
            Select Case PacketSpot.ModeGroup(ps.Mode)
                Case "CW"
                    Return PacketMessageExtraInfo.Create(AlleRelCommon.PacketMessageType.CWSpot, ps.SpottedByPreferredSpotter)
                Case "PH"
                    Return PacketMessageExtraInfo.Create(AlleRelCommon.PacketMessageType.SSBSpot, ps.SpottedByPreferredSpotter)
                Case Else
                    Return PacketMessageExtraInfo.Create(AlleRelCommon.PacketMessageType.DigiSpot, ps.SpottedByPreferredSpotter)
            End Select
        Catch ex As Exception
            HandleError(ex, "", "PacketArrived " & text, "")
            Return PacketMessageExtraInfo.Create(AlleRelCommon.PacketMessageType.PacketMessage, False)
        End Try
    End Function

    Private Shared Function IsPreferredSpotter(ByVal aSpotter As String) As Boolean
        If UCase(GetCYRETECSetting(PreferredSpottersEnabledKeyName, "False")) <> "TRUE" Then Return False
        Dim spotter As String = UCase(aSpotter)
        If InStr(spotter, "-") > 0 Then spotter = Left(spotter, InStr(spotter, "-") - 1)
        For Each preferred As String In UCase(GetCYRETECSetting(PreferredSpottersCommaSeparatedListKeyName, "")).Split(","c)
            If preferred.Trim.Length > 0 AndAlso preferred.Trim = spotter Then Return True
        Next
        Return False
    End Function

    Private Shared Function NewSpot(ByVal aCall As String, ByVal ts As Date, ByVal aFreq As Double, ByVal aComment As String,
                                    ByVal qsx As Double, ByVal aSpotter As String, ByVal ct As Contact) As PacketSpot
        Dim ps As New PacketSpot
        If ct IsNot Nothing Then ps.CopyFrom(ct)
        ps.CallSign = aCall
        ps.Timestamp = ts
        ps.Freq = aFreq
        ps.Comment = Trim(aComment)
        ps.QSXFreq = If(qsx <> aFreq, qsx, 0)
        ps.Spotter = aSpotter
        ' A spot of a contact keeps the contact's mode; other spots take it from the comment.
        If ct Is Nothing OrElse Len(ct.Mode) = 0 Then
            ps.SetModeFromComment()
        ElseIf ps.Mode = "SSB" Then
            ps.Mode = If(aFreq < 10000, "LSB", "USB")
        End If
        Return ps
    End Function

    ''' <summary>
    ''' Adds a spot made here (or passed by a networked station) at once. IsSendToNetwork passes it
    ''' to the other stations of the network.
    ''' </summary>
    Public Shared Sub AddRowForImmediateProcessing(ByVal aCall As String, ByVal ts As Date, ByVal aFreq As Double, ByVal aComment As String,
                                                   ByVal qsx As Double, ByVal aSpotter As String, Optional ByVal IsWorked As Boolean = False,
                                                   Optional ByVal IsSendToNetwork As Boolean = False, Optional ByVal ct As Contact = Nothing,
                                                   Optional ByVal IsCallStackCall As Boolean = False)
        AddRow(aCall, ts, aFreq, aComment, qsx, aSpotter, IsWorked, IsSendToNetwork, ct, If(IsCallStackCall, "call stack", "local spot"), True)
    End Sub

    ''' <summary>
    ''' As AddRowForImmediateProcessing, but the spot waits for the next batch, so that many
    ''' spots arriving together are handed on in one go.
    ''' </summary>
    Public Shared Sub AddRowForBatchedProcessing(ByVal aCall As String, ByVal ts As Date, ByVal aFreq As Double, ByVal aComment As String,
                                                 ByVal qsx As Double, ByVal aSpotter As String, Optional ByVal IsWorked As Boolean = False,
                                                 Optional ByVal IsSendToNetwork As Boolean = False, Optional ByVal ct As Contact = Nothing,
                                                 Optional ByVal IsCallStackCall As Boolean = False)
        AddRow(aCall, ts, aFreq, aComment, qsx, aSpotter, IsWorked, IsSendToNetwork, ct, "network", False)
    End Sub

    ''' <summary>
    ''' The spot from source, handed on now (immediate) or with the next batch, and passed to the
    ''' network's other stations when IsSendToNetwork is set on a networked station.
    ''' </summary>
    Private Shared Sub AddRow(ByVal aCall As String, ByVal ts As Date, ByVal aFreq As Double, ByVal aComment As String,
                              ByVal qsx As Double, ByVal aSpotter As String, ByVal IsWorked As Boolean, ByVal IsSendToNetwork As Boolean,
                              ByVal ct As Contact, ByVal source As String, ByVal immediate As Boolean)
        Dim ps As PacketSpot = NewSpot(aCall, ts, aFreq, aComment, qsx, aSpotter, ct)
        ps.Source = source
        If immediate Then HandOn({ps}) Else Enqueue(ps)
        If IsSendToNetwork AndAlso IsMultiUser AndAlso MultiOpMgr IsNot Nothing Then
            MultiOpMgr.AddSpot(aCall, uTS(ts), aFreq, aComment, qsx, aSpotter, IsWorked)
        End If
    End Sub

    ''' <summary>
    ''' Marks aFreq as the CQ frequency of this band in the mode the comment names. With
    ''' IsReplaceOldCQ the other CQ marks of the band are removed first.
    ''' </summary>
    Public Shared Sub AddCQLiteralRowAndSpot(ByVal aFreq As Double, ByVal aComment As String, ByVal splitFreq As Double, ByVal aSpotter As String,
                                             ByVal IsReplaceOldCQ As Boolean, ByVal IsSendToNetwork As Boolean)
        If IsReplaceOldCQ AndAlso PacketManager IsNot Nothing Then PacketManager.DeleteSpot(CQLiteral, aFreq)
        AddRowForImmediateProcessing(CQLiteral, SharedCode.GMTNow(), aFreq, aComment, splitFreq, aSpotter, False, IsSendToNetwork)
    End Sub

    Private Shared Sub HandOn(ByVal spots As IEnumerable(Of PacketSpot))
        If Station IsNot Nothing Then Station.RaiseAddPacketSpot(spots)
    End Sub

    Private Shared Sub Enqueue(ByVal ps As PacketSpot)
        batch.Enqueue(ps)
        SyncLock batchTimerLock
            If batchTimer Is Nothing Then batchTimer = New Threading.Timer(AddressOf FlushBatch, Nothing, 500, 500)
        End SyncLock
    End Sub

    Private Shared Sub FlushBatch(ByVal state As Object)
        If batch.IsEmpty Then Return
        Dim spots As New List(Of PacketSpot)
        Dim ps As PacketSpot = Nothing
        While batch.TryDequeue(ps)
            spots.Add(ps)
        End While
        Try
            HandOn(spots)
        Catch ex As Exception
            HandleError(ex, "", "Packet.FlushBatch", "")
        End Try
    End Sub

End Class
End Namespace
